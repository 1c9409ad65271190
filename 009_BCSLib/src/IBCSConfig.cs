/*
 * Declares a dual COM interface for reading and changing stored settings: devices, connections,
 * server values, convert tables, log limits and per-section parameters. Almost all of this data is
 * exchanged as BSTR strings: getters return it through out strings and setters take it as in
 * strings. Each int result is a retval value, and a failing HRESULT is thrown as a COMException.
 * Error is the one member that reports an error number, a system number and a text, all through
 * out parameters.
 */
namespace BCSLib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// FDual plus FDispatchable (0x1040) means both vtable order and DispIds bind calls. The 40
    /// members must keep this order and these ids, which run from 1 to 40 without gaps, mixing hex
    /// and decimal (0x13 is 19, then 20).
    /// </summary>
    [Guid("47F810E3-2902-11D4-A81E-444553540000"), ComImport, TypeLibType((short) 0x1040)]
    public interface IBCSConfig
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)]
        int Open([In, MarshalAs(UnmanagedType.BStr)] string szIdentUser);
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int Close();
        /// <summary>
        /// The ref BSTR is marshaled in both directions: the caller's current string goes in, and
        /// the variable is overwritten with whatever string the native side returns.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)]
        int ReceiveAuthorizationRequest([In, Out, MarshalAs(UnmanagedType.BStr)] ref string szLicenseKey);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)]
        int SendAuthorizationResponse([In, MarshalAs(UnmanagedType.BStr)] string szLicenseKey);
        /// <summary>
        /// SetLicense and SendAuthorizationResponse only send a key string in. Neither returns any
        /// string.
        /// </summary>
        [DispId(5), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int SetLicense([In, MarshalAs(UnmanagedType.BStr)] string szLicenseKey);
        /// <summary>
        /// GetDevice takes no key and returns a single string. GetDevicePara, SetDevicePara and
        /// DeleteDevice are each keyed by a device string passed in.
        /// </summary>
        [DispId(6), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetDevice([Out, MarshalAs(UnmanagedType.BStr)] out string szDeviceString);
        [DispId(7), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetDevicePara([In, MarshalAs(UnmanagedType.BStr)] string szDevice, [Out, MarshalAs(UnmanagedType.BStr)] out string szDeviceParaString);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(8)]
        int DeleteDevice([In, MarshalAs(UnmanagedType.BStr)] string szDevice);
        /// <summary>
        /// The device, server and connection file-version getters each take no input and yield one
        /// string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(9)]
        int GetDeviceFileVersion([Out, MarshalAs(UnmanagedType.BStr)] out string szDeviceFileVersion);
        [DispId(10), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetServerFileVersion([Out, MarshalAs(UnmanagedType.BStr)] out string szServerFileVersion);
        /// <summary>
        /// Get and Set pairs like this one share a parameter name: it is out on the getter and in
        /// on the setter, so a value read here can be passed straight back to the setter.
        /// </summary>
        [DispId(11), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetServerLocalAddress([Out, MarshalAs(UnmanagedType.BStr)] out string szServerLocalAddress);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(12)]
        int SetServerLocalAddress([In, MarshalAs(UnmanagedType.BStr)] string szServerLocalAddress);
        [DispId(13), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetServerErrorLogLevel([Out, MarshalAs(UnmanagedType.BStr)] out string szServerErrorLogLevel);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(14)]
        int SetServerErrorLogLevel([In, MarshalAs(UnmanagedType.BStr)] string szServerErrorLogLevel);
        /// <summary>
        /// Connection members follow the device pattern. GetConnPara, SetConnPara and DeleteConn
        /// are keyed by a connection string, while GetConn takes no key.
        /// </summary>
        [DispId(15), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetConn([Out, MarshalAs(UnmanagedType.BStr)] out string szConnString);
        [DispId(0x10), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetConnPara([In, MarshalAs(UnmanagedType.BStr)] string szConn, [Out, MarshalAs(UnmanagedType.BStr)] out string szConnParaString);
        [DispId(0x11), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int DeleteConn([In, MarshalAs(UnmanagedType.BStr)] string szConn);
        [DispId(0x12), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int SetConnPara([In, MarshalAs(UnmanagedType.BStr)] string szConn, [In, MarshalAs(UnmanagedType.BStr)] string szConnParaString);
        [DispId(0x13), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetServerLanguage([Out, MarshalAs(UnmanagedType.BStr)] out string szLanguage);
        [DispId(20), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int SetServerLanguage([In, MarshalAs(UnmanagedType.BStr)] string szLanguage);
        /// <summary>
        /// SetDevicePara takes the device key first and the full parameter string second. Swapping
        /// the two arguments compiles fine, because both are strings.
        /// </summary>
        [DispId(0x15), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int SetDevicePara([In, MarshalAs(UnmanagedType.BStr)] string szDevice, [In, MarshalAs(UnmanagedType.BStr)] string szDeviceParaString);
        [DispId(0x16), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetConnFileVersion([Out, MarshalAs(UnmanagedType.BStr)] out string szConnFileVersion);
        /// <summary>
        /// Error is void, so unlike the int members it has no retval. Its three out parameters are
        /// its only results.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x17)]
        void Error([Out] out int lErrNr, [Out] out int lSystemNr, [Out, MarshalAs(UnmanagedType.BStr)] out string szErrTxt);
        /// <summary>
        /// DeleteAllConn and DeleteAllDevice take no arguments, unlike DeleteConn and DeleteDevice,
        /// which need a key string.
        /// </summary>
        [DispId(0x18), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int DeleteAllConn();
        [DispId(0x19), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int DeleteAllDevice();
        /// <summary>
        /// The log file size and the day value are passed as strings, not numbers, so callers
        /// format them as text before the call and read text back.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x1a)]
        int SetErrorLogFileSize([In, MarshalAs(UnmanagedType.BStr)] string szErrorLogFileSize);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x1b)]
        int GetErrorLogFileSize([Out, MarshalAs(UnmanagedType.BStr)] out string szErrorLogFileSize);
        [DispId(0x1c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int SetKillCommLog([In, MarshalAs(UnmanagedType.BStr)] string szDay);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x1d)]
        int GetKillCommLog([Out, MarshalAs(UnmanagedType.BStr)] out string szDay);
        /// <summary>
        /// The In and Out tables each have their own getter, setter and parameterless delete, six
        /// members in all at DispIds 30 to 35.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(30)]
        int GetConvertTableIn([Out, MarshalAs(UnmanagedType.BStr)] out string szConvertTableIn);
        [DispId(0x1f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetConvertTableOut([Out, MarshalAs(UnmanagedType.BStr)] out string szConvertTableOut);
        [DispId(0x20), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int SetConvertTableIn([In, MarshalAs(UnmanagedType.BStr)] string szConvertTableIn);
        [DispId(0x21), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int SetConvertTableOut([In, MarshalAs(UnmanagedType.BStr)] string szConvertTableOut);
        [DispId(0x22), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int DeleteConvertTableIn();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x23)]
        int DeleteConvertTableOut();
        /// <summary>
        /// GetNtScale takes no input and returns a single string through an out parameter named
        /// szDevices.
        /// </summary>
        [DispId(0x24), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetNtScale([Out, MarshalAs(UnmanagedType.BStr)] out string szDevices);
        /// <summary>
        /// GetServerPara and SetServerPara are keyed by a server string, and GetSapPara and
        /// SetSapPara by a section string. Each setter takes the whole parameter string for its
        /// key.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x25)]
        int GetServerPara([In, MarshalAs(UnmanagedType.BStr)] string szServer, [Out, MarshalAs(UnmanagedType.BStr)] out string szServerParaString);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x26)]
        int SetServerPara([In, MarshalAs(UnmanagedType.BStr)] string szServer, [In, MarshalAs(UnmanagedType.BStr)] string szServerParaString);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x27)]
        int GetSapPara([In, MarshalAs(UnmanagedType.BStr)] string szSection, [Out, MarshalAs(UnmanagedType.BStr)] out string szSapParaString);
        [DispId(40), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int SetSapPara([In, MarshalAs(UnmanagedType.BStr)] string szSection, [In, MarshalAs(UnmanagedType.BStr)] string szSapParaString);
    }
}
