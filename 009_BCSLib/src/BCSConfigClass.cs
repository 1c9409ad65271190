/*
 * Wraps a COM configuration object, created by class id, with each extern call dispatched by its
 * DispId. Settings are read and written as BSTR strings, mostly in Get/Set pairs: the Get form
 * returns the string through an out parameter and the Set form takes it by value. Device,
 * connection, server and SAP section parameters are selected by a name string. Every member except
 * Error returns an int; Error returns nothing and reports an error number, a system number and a
 * text through out parameters.
 */
namespace BCSLib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The Guid is the class id used at creation. It differs from the ids of BCSCommunicationClass
    /// and BCSDiagClass only in the first group, so attributes copied between these files need
    /// their Guid checked.
    /// </summary>
    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("47F810E4-2902-11D4-A81E-444553540000"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class BCSConfigClass : IBCSConfig, BCSConfig
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1)]
        public virtual extern int Open([MarshalAs(UnmanagedType.BStr)] string szIdentUser);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(2)]
        public virtual extern int Close();
        /// <summary>
        /// The license key goes in and may come back changed, because the BSTR is passed by ref;
        /// SetLicense and SendAuthorizationResponse take the key by value only.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(3)]
        public virtual extern int ReceiveAuthorizationRequest([MarshalAs(UnmanagedType.BStr)] ref string szLicenseKey);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(4)]
        public virtual extern int SendAuthorizationResponse([MarshalAs(UnmanagedType.BStr)] string szLicenseKey);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(5)]
        public virtual extern int SetLicense([MarshalAs(UnmanagedType.BStr)] string szLicenseKey);
        /// <summary>
        /// GetDevice takes no input and returns a single string. GetDevicePara, SetDevicePara and
        /// DeleteDevice each take a device string that selects what they read, write or delete.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(6)]
        public virtual extern int GetDevice([MarshalAs(UnmanagedType.BStr)] out string szDeviceString);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(7)]
        public virtual extern int GetDevicePara([MarshalAs(UnmanagedType.BStr)] string szDevice, [MarshalAs(UnmanagedType.BStr)] out string szDeviceParaString);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(8)]
        public virtual extern int DeleteDevice([MarshalAs(UnmanagedType.BStr)] string szDevice);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(9)]
        public virtual extern int GetDeviceFileVersion([MarshalAs(UnmanagedType.BStr)] out string szDeviceFileVersion);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(10)]
        public virtual extern int GetServerFileVersion([MarshalAs(UnmanagedType.BStr)] out string szServerFileVersion);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(11)]
        public virtual extern int GetServerLocalAddress([MarshalAs(UnmanagedType.BStr)] out string szServerLocalAddress);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(12)]
        public virtual extern int SetServerLocalAddress([MarshalAs(UnmanagedType.BStr)] string szServerLocalAddress);
        /// <summary>
        /// Numeric-looking settings also cross as strings: the log level here, and the values of
        /// SetErrorLogFileSize and SetKillCommLog further down. Formatting and parsing of any
        /// numbers is therefore left to the caller and the server.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(13)]
        public virtual extern int GetServerErrorLogLevel([MarshalAs(UnmanagedType.BStr)] out string szServerErrorLogLevel);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(14)]
        public virtual extern int SetServerErrorLogLevel([MarshalAs(UnmanagedType.BStr)] string szServerErrorLogLevel);
        /// <summary>
        /// The connection calls mirror the device calls: GetConn has no input, and GetConnPara,
        /// SetConnPara and DeleteConn take a connection string. SetConnPara sits at 0x12 (18),
        /// while SetDevicePara sits at 0x15 (21).
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(15)]
        public virtual extern int GetConn([MarshalAs(UnmanagedType.BStr)] out string szConnString);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x10)]
        public virtual extern int GetConnPara([MarshalAs(UnmanagedType.BStr)] string szConn, [MarshalAs(UnmanagedType.BStr)] out string szConnParaString);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x11)]
        public virtual extern int DeleteConn([MarshalAs(UnmanagedType.BStr)] string szConn);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x12)]
        public virtual extern int SetConnPara([MarshalAs(UnmanagedType.BStr)] string szConn, [MarshalAs(UnmanagedType.BStr)] string szConnParaString);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x13)]
        public virtual extern int GetServerLanguage([MarshalAs(UnmanagedType.BStr)] out string szLanguage);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(20)]
        public virtual extern int SetServerLanguage([MarshalAs(UnmanagedType.BStr)] string szLanguage);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x15)]
        public virtual extern int SetDevicePara([MarshalAs(UnmanagedType.BStr)] string szDevice, [MarshalAs(UnmanagedType.BStr)] string szDeviceParaString);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x16)]
        public virtual extern int GetConnFileVersion([MarshalAs(UnmanagedType.BStr)] out string szConnFileVersion);
        /// <summary>
        /// Error is at 0x17 (23), after GetConnFileVersion, so its DispId differs from Error in the
        /// communication class (7); a late-bound caller must use this class's id.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x17)]
        public virtual extern void Error(out int lErrNr, out int lSystemNr, [MarshalAs(UnmanagedType.BStr)] out string szErrTxt);
        /// <summary>
        /// DeleteAllConn and DeleteAllDevice take no argument, unlike DeleteConn and DeleteDevice,
        /// which select one entry by a string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x18)]
        public virtual extern int DeleteAllConn();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x19)]
        public virtual extern int DeleteAllDevice();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x1a)]
        public virtual extern int SetErrorLogFileSize([MarshalAs(UnmanagedType.BStr)] string szErrorLogFileSize);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x1b)]
        public virtual extern int GetErrorLogFileSize([MarshalAs(UnmanagedType.BStr)] out string szErrorLogFileSize);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x1c)]
        public virtual extern int SetKillCommLog([MarshalAs(UnmanagedType.BStr)] string szDay);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x1d)]
        public virtual extern int GetKillCommLog([MarshalAs(UnmanagedType.BStr)] out string szDay);
        /// <summary>
        /// The convert table calls come in In and Out pairs, and the delete forms take no argument.
        /// DispId(30) is decimal and sits between 0x1d (29) and 0x1f (31).
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(30)]
        public virtual extern int GetConvertTableIn([MarshalAs(UnmanagedType.BStr)] out string szConvertTableIn);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x1f)]
        public virtual extern int GetConvertTableOut([MarshalAs(UnmanagedType.BStr)] out string szConvertTableOut);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x20)]
        public virtual extern int SetConvertTableIn([MarshalAs(UnmanagedType.BStr)] string szConvertTableIn);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x21)]
        public virtual extern int SetConvertTableOut([MarshalAs(UnmanagedType.BStr)] string szConvertTableOut);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x22)]
        public virtual extern int DeleteConvertTableIn();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x23)]
        public virtual extern int DeleteConvertTableOut();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x24)]
        public virtual extern int GetNtScale([MarshalAs(UnmanagedType.BStr)] out string szDevices);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x25)]
        public virtual extern int GetServerPara([MarshalAs(UnmanagedType.BStr)] string szServer, [MarshalAs(UnmanagedType.BStr)] out string szServerParaString);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x26)]
        public virtual extern int SetServerPara([MarshalAs(UnmanagedType.BStr)] string szServer, [MarshalAs(UnmanagedType.BStr)] string szServerParaString);
        /// <summary>
        /// Only the SAP calls mark their input strings [In] explicitly. For a by-value BSTR that is
        /// already the default direction, so marshaling matches the other setters. DispId(40) is
        /// 0x28, the last id, following 0x27 (39).
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x27)]
        public virtual extern int GetSapPara([In, MarshalAs(UnmanagedType.BStr)] string szSection, [MarshalAs(UnmanagedType.BStr)] out string szSapParaString);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(40)]
        public virtual extern int SetSapPara([In, MarshalAs(UnmanagedType.BStr)] string szSection, [In, MarshalAs(UnmanagedType.BStr)] string szSapParaString);
    }
}
