namespace BCSLib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    // IBCSInfo is built from Interop.BCSLib.dll.cs; this repeat has the same members, order and
    // DispIds and differs only in its GUID (958384C1 here, 958384C3 there): one copy is built.
#if false
    /// <summary>
    /// Dual COM interface for querying the licensing server; the GUID must match the registered
    /// type library, so it cannot be changed here.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable), Guid("958384C1-3023-11D4-A81E-444553540000")]
    public interface IBCSInfo
    {
        /// <summary>
        /// Most members return an int status and pass results through out parameters; the return
        /// value is the server's result code, not the data.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)]
        int GetLicenseHardlockID([MarshalAs(UnmanagedType.BStr)] out string szHardlockID);
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetBCSVersion([MarshalAs(UnmanagedType.BStr)] out string szVersion);
        /// <summary>
        /// Call after a failing method to read the server's error number, system error number and
        /// message text.
        /// </summary>
        [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Error(out int lErrNr, out int lSystemNr, [MarshalAs(UnmanagedType.BStr)] out string szErrTxt);
        /// <summary>
        /// Presumably needed before the query methods; szIdentUser identifies the calling user to
        /// the server.
        /// </summary>
        [DispId(4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int Open([MarshalAs(UnmanagedType.BStr)] string szIdentUser);
        /// <summary>
        /// Device category is a 16-bit short here, unlike the int license type used by the later
        /// methods.
        /// </summary>
        [DispId(5), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetLicenseCount(short nDevCategory, out int lLicensCount);
        [DispId(6), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetLicenseCountLight(short nDevCategory, out int lLicenseCountLight);
        [DispId(7), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetDevice([MarshalAs(UnmanagedType.BStr)] out string szDeviceString, out int lCount);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(8)]
        int GetLicenseCountLightFree(out int lLicenseCountLight);
        [DispId(9), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetSerialNumber([MarshalAs(UnmanagedType.BStr)] out string szSerialNumber);
        [DispId(10), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetBCF([MarshalAs(UnmanagedType.BStr)] string szSystem, [MarshalAs(UnmanagedType.BStr)] out string szPara);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(11)]
        int GetBCFPara([MarshalAs(UnmanagedType.BStr)] string szSystem, [MarshalAs(UnmanagedType.BStr)] string szParaName, [MarshalAs(UnmanagedType.BStr)] out string szParaValue);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(12)]
        int SetBCFPara([MarshalAs(UnmanagedType.BStr)] string szSystem, [MarshalAs(UnmanagedType.BStr)] string szParaName, [MarshalAs(UnmanagedType.BStr)] string szParaValue);
        [DispId(13), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetOEMCode([MarshalAs(UnmanagedType.BStr)] out string szOEMCode);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(14)]
        int GetLicenseCountVirtualES(out int lLicenseCountVirtualES);
        [DispId(15), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetDeviceDCom([MarshalAs(UnmanagedType.BStr)] out string szDevice, out int lCount, [MarshalAs(UnmanagedType.BStr)] string szDComPC);
        /// <summary>
        /// DispIds continue in hexadecimal from here; 0x10 is 16, following 15 above.
        /// </summary>
        [DispId(0x10), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetNeedLicenseCount(short nDevCategory, out int lLicensCount);
        /// <summary>
        /// bDemo arrives as an int rather than a bool, so nonzero must be tested rather than
        /// comparing with true.
        /// </summary>
        [DispId(0x11), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetDemo(out int bDemo);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x12)]
        int GetLicenseSystemName([MarshalAs(UnmanagedType.BStr)] out string licensingSystemName);
        [DispId(0x13), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetLicenseInformations([MarshalAs(UnmanagedType.BStr)] out string xmlLicensingInformations);
        /// <summary>
        /// DispId 20 equals 0x14, so the sequence has no gap despite the change of notation.
        /// </summary>
        [DispId(20), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetLicenseNameForProductVersion([MarshalAs(UnmanagedType.BStr)] out string licenseProductVersion);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x15)]
        int GetLicenseExpirationDateForProductVersion(out DateTime date);
        /// <summary>
        /// licenseType takes the numeric values of LicenseTypes; the enum must be cast to int at
        /// the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x16)]
        int GetLicenseCountForSpecificLicense([In] int licenseType, out int licenseCount);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x17)]
        int GetLicenseExpirationDateForSpecificLicense([In] int licenseType, out DateTime date);
    }
#endif

    /// <summary>
    /// Second dual interface, for authorization request and response exchange and for LW parameter
    /// storage.
    /// </summary>
    [ComImport, Guid("53850569-1FB1-4830-A59A-BA964C1E51C6"), TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface IBCSLw
    {
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int Open([MarshalAs(UnmanagedType.BStr)] string szIdentUser);
        /// <summary>
        /// Pairs with Open; calls made after Close are not expected to succeed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
        int Close();
        [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int ReceiveAuthorizationRequest([MarshalAs(UnmanagedType.BStr)] out string szLicenseKey);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)]
        int SendAuthorizationResponse([MarshalAs(UnmanagedType.BStr)] string szLicenseKey);
        /// <summary>
        /// Removes every LW entry at once; DeleteLW removes only the one for szSystem.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(5)]
        int DeleteAllLW();
        [DispId(6), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int DeleteLW([MarshalAs(UnmanagedType.BStr)] string szSystem);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(7)]
        int SetLWPara([MarshalAs(UnmanagedType.BStr)] string szSystem, [MarshalAs(UnmanagedType.BStr)] string szParaName, [MarshalAs(UnmanagedType.BStr)] string szParaValue);
        [DispId(8), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetLWPara([MarshalAs(UnmanagedType.BStr)] string szSystem, [MarshalAs(UnmanagedType.BStr)] string szParaName, [MarshalAs(UnmanagedType.BStr)] out string szParaValue);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(9)]
        int GetLW([MarshalAs(UnmanagedType.BStr)] string szSystem, [MarshalAs(UnmanagedType.BStr)] out string szPara);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(10)]
        int SetLW([MarshalAs(UnmanagedType.BStr)] string szSystem, [MarshalAs(UnmanagedType.BStr)] string szPara);
    }

    /// <summary>
    /// Dispatch-only event interface; handlers answer through IDispatch, so DispIds must match the
    /// server's.
    /// </summary>
    [Guid("EC2E521A-A74D-4EBF-820F-6DF4D6F6EF17"), ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IBcsCommunicationEvent
    {
        /// <summary>
        /// PreserveSig keeps the int result as the return value instead of turning failure codes
        /// into exceptions.
        /// </summary>
        [DispId(1), PreserveSig, MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int DataArrival([MarshalAs(UnmanagedType.BStr)] string szQueueName);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(2)]
        int RemoteDataArrival([MarshalAs(UnmanagedType.BStr)] string szQueueName);
    }
}
