/*
 * Reports a name that the service rejected. Both overrides return fixed values, so the status code
 * passed in affects only the logged message and StatusCode.
 */
using System.Net;

namespace Mileria.IndustrialCloud.Exceptions
{
    public class IndustrialCloudInvalidNameException : IndustrialCloudHttpResponseException{
        public IndustrialCloudInvalidNameException(HttpStatusCode code = HttpStatusCode.BadRequest, bool showMessage = false) : base(code, showMessage) { }
        public override string GetErrorMessage() {
            return Properties.Resources.InvalidName;
        }
        public override IndustrialCloudResult GetResultCode() {
            return IndustrialCloudResult.InvalidName;
        }
    }
}
