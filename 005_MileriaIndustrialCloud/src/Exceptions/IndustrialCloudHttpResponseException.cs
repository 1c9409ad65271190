/*
 * Turns a web API status code into a user-facing text and a result code, logs through the base
 * constructor, and can show a warning box straight away. Subclasses override GetErrorMessage and
 * GetResultCode. Because ShowMessageBox is virtual and the constructor calls it, the box shows the
 * subclass's text.
 */
using System.Net;
using System.Windows;
using Mileria.IndustrialCloud.Properties;

namespace Mileria.IndustrialCloud.Exceptions
{
    public class IndustrialCloudHttpResponseException : IndustrialCloudException
    {
        /// <summary>
        /// The logged message is built from the code, e.g. "Web API Response Code: NotFound",
        /// because interpolating an enum prints its name.
        /// </summary>
        public IndustrialCloudHttpResponseException(HttpStatusCode code, bool showMessage = false, bool isRetryable = true) : base($"Web API Response Code: {code}") {
            this.StatusCode = code;
            this.IsRetryable = isRetryable;
            if(showMessage) {
                ShowMessageBox();
            }
        }

        /// <summary>
        /// IsRetryable is not assigned here, so it keeps its initializer value of true.
        /// </summary>
        public IndustrialCloudHttpResponseException(string message, HttpStatusCode code, bool showMessage = false) : base(message) {
            this.StatusCode = code;
            if(showMessage) {
                ShowMessageBox();
            }
        }

        /// <summary>
        /// The setter is public, so changing the code after construction changes both the mapped
        /// text and the result code.
        /// </summary>
        public HttpStatusCode StatusCode { set; get; }

        /// <summary>
        /// False when trying the same request again cannot help (no tenant, no access).
        /// </summary>
        public bool IsRetryable { get; } = true;

        /// <summary>
        /// This is a modal WPF box with one OK button, and it blocks the calling thread until it is
        /// dismissed.
        /// </summary>
        public virtual void ShowMessageBox() {
            MessageBox.Show(GetErrorMessage(), Resources.Title, MessageBoxButton.OK, MessageBoxImage.Warning);
        }

        public virtual string GetErrorMessage() {
            // RequestEntityTooLarge (413) is shown with the payload-too-large text. BadGateway shares
            // the timeout text, and any unlisted code, including 400, falls back to the
            // internal-error text.
            return StatusCode switch {
                HttpStatusCode.Unauthorized => Resources.Unauthorized,
                HttpStatusCode.Forbidden => Resources.Forbidden,
                HttpStatusCode.NotFound => Resources.NotFound,
                HttpStatusCode.RequestTimeout => Resources.Timeout,
                HttpStatusCode.Conflict => Resources.Conflict,
                HttpStatusCode.PreconditionFailed => Resources.PreconditionFailed,
                HttpStatusCode.RequestEntityTooLarge => Resources.PayloadTooLarge,
                HttpStatusCode.BadGateway => Resources.Timeout,
                _ => Resources.InternalError,
            };
        }

        /// <summary>
        /// Follows the GetErrorMessage table case for case, so a change to one must also be made to
        /// the other. For example, BadGateway gives Timeout and 400 gives InternalError.
        /// </summary>
        public virtual IndustrialCloudResult GetResultCode() {
            return StatusCode switch {
                HttpStatusCode.Unauthorized => IndustrialCloudResult.Unauthorized,
                HttpStatusCode.Forbidden => IndustrialCloudResult.Forbidden,
                HttpStatusCode.NotFound => IndustrialCloudResult.NotFound,
                HttpStatusCode.RequestTimeout => IndustrialCloudResult.Timeout,
                HttpStatusCode.Conflict => IndustrialCloudResult.Conflict,
                HttpStatusCode.PreconditionFailed => IndustrialCloudResult.PreconditionFailed,
                HttpStatusCode.RequestEntityTooLarge => IndustrialCloudResult.PayloadTooLarge,
                HttpStatusCode.BadGateway => IndustrialCloudResult.Timeout,
                _ => IndustrialCloudResult.InternalError,
            };
        }
    }
}
