/*
 * Reports an over-long file path that the service rejected. The message and result code are fixed
 * whatever status code is given, and showMessage is passed to the base constructor.
 */
using System.Net;

namespace Mileria.IndustrialCloud.Exceptions {
    public class IndustrialCloudFilePathExcedRangException : IndustrialCloudHttpResponseException{
        public IndustrialCloudFilePathExcedRangException(HttpStatusCode code = HttpStatusCode.BadRequest, bool showMessage = false) : base(code, showMessage) { }
        public override string GetErrorMessage() {
            return Properties.Resources.FilePathExcedRange;
        }
        public override IndustrialCloudResult GetResultCode() {
            return IndustrialCloudResult.FilePathExcedRange;
        }
    }
}
