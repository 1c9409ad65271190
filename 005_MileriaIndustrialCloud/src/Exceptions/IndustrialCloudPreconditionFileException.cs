/*
 * Used when a blob upload fails its If-Unmodified-Since check. It reports the Conflict text and
 * result code, not the PreconditionFailed ones the base class would map.
 */
using System.Net;

namespace Mileria.IndustrialCloud.Exceptions {
    public class IndustrialCloudPreconditionFileException : IndustrialCloudHttpResponseException{
        public IndustrialCloudPreconditionFileException(HttpStatusCode code = HttpStatusCode.PreconditionFailed, bool showMessage = false) : base(code, showMessage) { }
        public override string GetErrorMessage() {
            return Properties.Resources.Conflict;
        }
        public override IndustrialCloudResult GetResultCode() {
            return IndustrialCloudResult.Conflict;
        }
    }
}
