/*
 * Signals that the web API is past, or close to, its deprecation date, and shows its warning at
 * most once per process through a static flag that every instance shares.
 */
using System.Net;

namespace Mileria.IndustrialCloud.Exceptions {
    public class IndustrialCloudDeprecationException : IndustrialCloudHttpResponseException{
        private static bool shown = false;
        private readonly string expairedDate;
        /// <summary>
        /// The box is shown here, after the date is stored, not through the base constructor, so
        /// GetErrorMessage already sees the date.
        /// </summary>
        public IndustrialCloudDeprecationException(string expairedDate,  HttpStatusCode code = HttpStatusCode.Gone, bool showMessage = false) : base(code) { 
            this.expairedDate = expairedDate;
            if (showMessage) {
                ShowMessageBox();
            }
        }
        public override string GetErrorMessage() {
            return string.IsNullOrEmpty(expairedDate) ? Properties.Resources.DescriptionExpired : string.Format(Properties.Resources.DescriptionExpiredSoon, expairedDate);
        }
        public override IndustrialCloudResult GetResultCode() {
            return IndustrialCloudResult.DeprecationExpaired;
        }
        public override void ShowMessageBox() {
            if (!shown) {
                base.ShowMessageBox();
                shown = true;
            }
        }
    }
}
