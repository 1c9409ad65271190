/*
 * Declares the creatable COM class behind IBCSInfo and BCSInfo, which callers use to query licence
 * counts, expiry dates, the version, the serial number and BCF keys. Creating an instance with new
 * makes the runtime create the COM object registered under this class's GUID. Every member is
 * extern with InternalCall, so the runtime supplies each body and forwards the call to the
 * matching IBCSInfo method on that object. Each member must keep the name, signature and DispId of
 * the IBCSInfo member it implements, or the class no longer satisfies the interface or dispatches
 * to the wrong entry.
 */
namespace BCSLib
{
    #pragma warning disable CS1591

    /// <summary>
    /// Type-library flag 2 marks the class as creatable. ClassInterface 0 (None) means no automatic
    /// class interface is generated, so the COM object is reached only through the interfaces it
    /// implements.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("958384C2-3023-11D4-A81E-444553540000")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    public class BCSInfoClass : IBCSInfo, BCSInfo
    {
        /// <summary>
        /// The ID comes back as an out BSTR, and the int return is the server's result code.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        public virtual extern int GetLicenseHardlockID([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szHardlockID);

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        public virtual extern int GetBCSVersion([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szVersion);

        /// <summary>
        /// Unlike the other members, Error returns void, so it has no result code of its own; the
        /// error number, the system-specific number and the text all come back as outputs.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        public virtual extern void Error(
                    out int lErrNr,
                    out int lSystemNr,
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szErrTxt);

        /// <summary>
        /// Open takes only the identification string and returns a result code. It returns no
        /// session handle, so later calls on the same instance pass no identifier.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        public virtual extern int Open([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szIdentUser);

        /// <summary>
        /// The device category is a 16-bit short, so a caller holding an int must cast it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        public virtual extern int GetLicenseCount(
            short nDevCategory,
            out int lLicensCount);

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        public virtual extern int GetLicenseCountLight(
            short nDevCategory,
            out int lLicenseCountLight);

        /// <summary>
        /// Returns a string together with a separate count in lCount.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        public virtual extern int GetDevice(
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szDeviceString,
            out int lCount);

        /// <summary>
        /// Unlike GetLicenseCountLight, this takes no category, and it returns only the free count.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        public virtual extern int GetLicenseCountLightFree(out int lLicenseCountLight);

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(9)]
        public virtual extern int GetSerialNumber([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szSerialNumber);

        /// <summary>
        /// Has the same shape as GetBCF in IBCSBcf but sits at DispId 10 here rather than 9, so
        /// late-bound callers must use the DispId of the interface they hold.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        public virtual extern int GetBCF(
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szSystem,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szPara);

        /// <summary>
        /// Sits at DispId 11 here against 8 in IBCSBcf; the value comes back through szParaValue.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(11)]
        public virtual extern int GetBCFPara(
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szSystem,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szParaName,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szParaValue);

        /// <summary>
        /// Sits at DispId 12 here and 7 in IBCSBcf, with the same three string inputs.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(12)]
        public virtual extern int SetBCFPara(
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szSystem,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szParaName,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szParaValue);

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(13)]
        public virtual extern int GetOEMCode([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szOEMCode);

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(14)]
        public virtual extern int GetLicenseCountVirtualES(out int lLicenseCountVirtualES);

        /// <summary>
        /// Has the same outputs as GetDevice plus a third input string, szDComPC.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(15)]
        public virtual extern int GetDeviceDCom(
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szDevice,
            out int lCount,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szDComPC);

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(16)]
        public virtual extern int GetNeedLicenseCount(
            short nDevCategory,
            out int lLicensCount);

        /// <summary>
        /// The demo flag arrives as an int, not a bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(17)]
        public virtual extern int GetDemo(out int bDemo);

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(18)]
        public virtual extern int GetLicenseSystemName([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string licensingSystemName);

        /// <summary>
        /// The licensing details come back as one string, named as XML; parsing it is left to the
        /// caller.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(19)]
        public virtual extern int GetLicenseInformations([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string xmlLicensingInformations);

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(20)]
        public virtual extern int GetLicenseNameForProductVersion([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string licenseProductVersion);

        /// <summary>
        /// A DateTime out parameter is marshaled by default as an OLE Automation DATE, so the value
        /// is converted from that form on return.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(21)]
        public virtual extern int GetLicenseExpirationDateForProductVersion(out System.DateTime date);

        /// <summary>
        /// licenseType is a plain int, so a BCSLicenseTypes member must be cast; for example,
        /// (int)BCSLicenseTypes.BCS_LICENSE_TYPE_LIGHT_VERSION passes 1. The InAttribute only
        /// states the by-value direction.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(22)]
        public virtual extern int GetLicenseCountForSpecificLicense(
            [System.Runtime.InteropServices.InAttribute()] int licenseType,
            out int licenseCount);

        /// <summary>
        /// Pairs with GetLicenseCountForSpecificLicense: the same int licenseType selects the
        /// licence whose expiry date is returned as a DATE-marshaled DateTime.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(23)]
        public virtual extern int GetLicenseExpirationDateForSpecificLicense(
            [System.Runtime.InteropServices.InAttribute()] int licenseType,
            out System.DateTime date);
    }

    #pragma warning restore CS1591
}
