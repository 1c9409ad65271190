using System.Threading.Tasks; using System.Reflection; using System.Diagnostics; using System.Collections.ObjectModel; using System.Collections.Generic; using System.Net; using System.Net.Http.Headers; 
#pragma warning disable CS0612
#pragma warning restore CS0612
#pragma warning disable CS0108
#pragma warning restore CS0108
#pragma warning disable CS0169
#pragma warning restore CS0169
#pragma warning disable CS0219
#pragma warning restore CS0219
#pragma warning disable CS0414
#pragma warning restore CS0414
#pragma warning disable CS8625
#pragma warning restore CS8625
#nullable enable
#pragma warning disable CS0162
#pragma warning disable CS0164
#pragma warning disable CS0186
#pragma warning disable CS0252
#pragma warning disable CS0253
#pragma warning disable CS0415
#pragma warning disable CS1522
#pragma warning disable CS1570
#pragma warning disable CS1587
#pragma warning disable CS1591
#pragma warning disable CS1634
#pragma warning disable CS1712
#pragma warning disable CS1957
#pragma warning disable CS1998
#pragma warning disable CS8601
#pragma warning disable CS8602
#pragma warning disable CS8603
#pragma warning disable CS8604
#pragma warning disable CS8618
#pragma warning disable CS8714
#pragma warning disable CS8762
#pragma warning disable CS8765
#pragma warning disable CS8766
#pragma warning disable CS8767
#pragma warning disable CS8768
#pragma warning disable CS8769
#pragma warning disable CS8774
#pragma warning disable CS8776
#pragma warning disable SYSLIB0011
#pragma warning disable SYSLIB0012
#pragma warning disable SYSLIB0013
#pragma warning disable SYSLIB0014
#pragma warning disable SYSLIB0023
#pragma warning disable SYSLIB0027
#pragma warning disable SYSLIB0036
#pragma warning disable SYSLIB0039
#pragma warning disable SYSLIB0041
#pragma warning disable SYSLIB0042
#pragma warning disable SYSLIB0044
#pragma warning disable SYSLIB0045
#pragma warning disable SYSLIB0050
#pragma warning disable SYSLIB0051
namespace Mileria.IndustrialCloud {
    /// <summary>
    /// The result of an action.
    /// </summary>
    public enum IndustrialCloudResult {
        /// <summary>
        /// The action was successful.
        /// </summary>
        Success = 0,
        /// <summary>
        /// No result has been set yet; the same value as Success.
        /// </summary>
        NotSet = 0,
        /// <summary>
        /// The action has been accepted by the server and is being processed.
        /// </summary>
        Accepted = 1,
        /// <summary>
        /// The action is processing by the server.
        /// </summary>
        Processing = 2,
        /// <summary>
        /// The action has completed by the server.
        /// </summary>
        Completed = 3,
        /// <summary>
        /// The action was canceled.
        /// </summary>
        Canceled = 4,
        /// <summary>
        /// An Internal Error occurred.
        /// </summary>
        InternalError = -2147483647,
        /// <summary>
        /// The client is not initialized.
        /// </summary>
        Uninitialized = -2147483646,
        /// <summary>
        /// Access denied.
        /// </summary>
        AccessDenied = -2147483645,
        /// <summary>
        /// Unauthorized access.
        /// </summary>
        Unauthorized = -2147418111,
        /// <summary>
        /// Forbidden access.
        /// </summary>
        Forbidden = -2147418110,
        /// <summary>
        /// Not Found.
        /// </summary>
        NotFound = -2147418109,
        /// <summary>
        /// Request Timeout.
        /// </summary>
        Timeout = -2147418108,
        /// <summary>
        /// Conflict.
        /// </summary>
        Conflict = -2147418107,
        /// <summary>
        /// Precondition Failed.
        /// </summary>
        PreconditionFailed = -2147418106,
        /// <summary>
        /// Payload Too Large.
        /// </summary>
        PayloadTooLarge = -2147418105,
        /// <summary>
        /// Deprecation Expaired.
        /// </summary>
        DeprecationExpaired = -2147418104,
        /// <summary>
        /// NotSupported Error.
        /// </summary>
        NotSupported = -2147352575,
        /// <summary>
        /// ExecutionFailed Error.
        /// </summary>
        ExecutionFailed = -2147352574,
        /// <summary>
        /// Elvivia Error.
        /// </summary>
        ElviviaFailed = -2147352573,
        /// <summary>
        /// Downlaod Failed.
        /// </summary>
        DownloadFailed = -2130640895,
        /// <summary>
        /// Blob Failed.
        /// </summary>
        BlobPathNotFound = -2130640894,
        /// <summary>
        /// FilePath Excedded the range.
        /// </summary>
        FilePathExcedRange = -2130575359,
        /// <summary>
        /// File or directory name is missing or invalid.
        /// </summary>
        InvalidName = -2130575358,
    }
}
namespace Mileria.IndustrialCloud.Environments {
    /// <summary>
    /// Elvivia Type.
    /// </summary>
    public enum ElviviaType {
        /// <summary>
        /// GTDesigner3.
        /// </summary>
        GTWorks3 = 0,
        /// <summary>
        /// GXWorks2.
        /// </summary>
        GXWorks2 = 1,
        /// <summary>
        /// GXWorks3.
        /// </summary>
        GXWorks3 = 2,
        /// <summary>
        /// Not Specified.
        /// </summary>
        NotSpecified = 3,
    }
    /// <summary>
    /// Operation.
    /// </summary>
    public enum Operation {
        /// <summary>
        /// Login Operation.
        /// </summary>
        Login = 0,
        /// <summary>
        /// Open Operation.
        /// </summary>
        Open = 1,
        /// <summary>
        /// Save Operation.
        /// </summary>
        Save = 2,
        /// <summary>
        /// Save As Operation.
        /// </summary>
        SaveAs = 3,
        /// <summary>
        /// Version Operation.
        /// </summary>
        Version = 4,
        /// <summary>
        /// Not Specified.
        /// </summary>
        NotSpecified = 5,
    }
}
namespace Mileria.IndustrialCloud.Models {
    /// <summary>
    /// Members have no explicit values, so they number from zero in declaration order. Inserting or
    /// reordering members changes the numbers of those after them, which matters wherever a value
    /// is stored or compared as an integer.
    /// </summary>
    public enum PathValidationResults {
        /// <summary>
        /// Ok is 0, the default of the enum, so a field or array element that was never assigned
        /// reads as Ok rather than as a failure.
        /// </summary>
        Ok,
        /// <summary>
        /// PathTooLong is 1 and ContainsIllegalCharacters is 2; any new outcome added at the end
        /// takes 3.
        /// </summary>
        PathTooLong,
        ContainsIllegalCharacters,
    }
    /// <summary>
    /// Numbering starts at 1, so the later members count on from it: Sbx = 1, Tst = 2, Dev = 3, Stg
    /// = 4, Evl = 5, Poc = 6, Pre = 7, Prd = 8. No member has the value 0, so
    /// default(ResourceGroup) matches no named group, and Enum.IsDefined returns false for it. An
    /// unset group can therefore be told apart from a chosen one. Adding a member anywhere but the
    /// end shifts the values of every member after it, so existing stored or compared values would
    /// then name a different environment.
    /// </summary>
    public enum ResourceGroup {
        /// <summary>
        /// Sandbox.
        /// </summary>
        Sbx = 1,
        /// <summary>
        /// Test.
        /// </summary>
        Tst,
        /// <summary>
        /// Development.
        /// </summary>
        Dev,
        /// <summary>
        /// Staging.
        /// </summary>
        Stg,
        /// <summary>
        /// Evaluation.
        /// </summary>
        Evl,
        /// <summary>
        /// Poc.
        /// </summary>
        Poc,
        /// <summary>
        /// Pre Production.
        /// </summary>
        Pre,
        /// <summary>
        /// Production.
        /// </summary>
        Prd,
    }
}
#pragma warning restore CS0162
#pragma warning restore CS0164
#pragma warning restore CS0186
#pragma warning restore CS0252
#pragma warning restore CS0253
#pragma warning restore CS0415
#pragma warning restore CS1522
#pragma warning restore CS1570
#pragma warning restore CS1587
#pragma warning restore CS1591
#pragma warning restore CS1634
#pragma warning restore CS1712
#pragma warning restore CS1957
#pragma warning restore CS1998
#pragma warning restore CS8601
#pragma warning restore CS8602
#pragma warning restore CS8603
#pragma warning restore CS8604
#pragma warning restore CS8618
#pragma warning restore CS8714
#pragma warning restore CS8762
#pragma warning restore CS8765
#pragma warning restore CS8766
#pragma warning restore CS8767
#pragma warning restore CS8768
#pragma warning restore CS8769
#pragma warning restore CS8774
#pragma warning restore CS8776
#pragma warning restore SYSLIB0011
#pragma warning restore SYSLIB0012
#pragma warning restore SYSLIB0013
#pragma warning restore SYSLIB0014
#pragma warning restore SYSLIB0023
#pragma warning restore SYSLIB0027
#pragma warning restore SYSLIB0036
#pragma warning restore SYSLIB0039
#pragma warning restore SYSLIB0041
#pragma warning restore SYSLIB0042
#pragma warning restore SYSLIB0044
#pragma warning restore SYSLIB0045
#pragma warning restore SYSLIB0050
#pragma warning restore SYSLIB0051
