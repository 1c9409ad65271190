/*
 * Exposes a COM communication object to .NET: callers create it with new, which the runtime turns
 * into a COM activation by the class id, and each extern call is dispatched to the object under
 * its DispId. Every string crosses as a BSTR in both directions, and results come back as an int
 * return value plus out parameters. Send and SendOne hand back a handle string, and Receive,
 * SendCheck, Reset and the acknowledge calls take that kind of string as input. CreateReceiveQueue
 * hands back a queue name that the other two queue calls take. Error details are read by separate
 * calls, Error or ErrorHeaderData.
 */
namespace BCSLib
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// COM coclass wrapper: instances are created through COM by the registered class id, and the
    /// InternalCall externs forward each call to the native object, so no method body exists in
    /// managed code. The source-interface list lets .NET code subscribe to the server's two event
    /// interfaces. Only _ICBCSCommunicationEvents_Event is implemented here: IBcsCommunicationEvent_Event
    /// has the same event names with other delegate types, and C# cannot declare that second set on a
    /// ComImport class (explicit events need bodies, ComImport members must be extern).
    /// </summary>
    [ComImport, Guid("47F810E2-2902-11D4-A81E-444553540000"), TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("BCSLib._ICBCSCommunicationEvents\0BCSLib.IBcsCommunicationEvent\0\0")]
    public class BCSCommunicationClass : IBCSCommunication, BCSCommunication, _ICBCSCommunicationEvents_Event
    {
        /// <summary>
        /// nTelegramType, nAccess and bLightLicenceEnable are 16-bit shorts, matching the COM
        /// signature; what each number means is not defined in this code.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1)]
        public virtual extern int Open([MarshalAs(UnmanagedType.BStr)] string szIdentUser, [MarshalAs(UnmanagedType.BStr)] string szDeviceName, short nTelegramType, short nAccess, short bLightLicenceEnable);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(2)]
        public virtual extern int Close();
        /// <summary>
        /// lTimeout goes in as a 32-bit int, while szHandle and lStatus are filled by the server;
        /// the szHandle string is the same kind of value that Receive, SendCheck, Reset and the
        /// acknowledge methods take as input.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(3)]
        public virtual extern int Send([MarshalAs(UnmanagedType.BStr)] string szHeader, [MarshalAs(UnmanagedType.BStr)] string szData, [MarshalAs(UnmanagedType.BStr)] out string szHandle, int lTimeout, out int lStatus);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(4)]
        public virtual extern int Receive([MarshalAs(UnmanagedType.BStr)] out string szHeader, [MarshalAs(UnmanagedType.BStr)] out string szData, [MarshalAs(UnmanagedType.BStr)] string szHandle, int lTimeout, out int lStatus);
        /// <summary>
        /// The key is passed by ref, so the BSTR goes to the server and whatever the server writes
        /// back replaces the caller's string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(5)]
        public virtual extern int ReceiveAuthorizationRequest([MarshalAs(UnmanagedType.BStr)] ref string szLizenzKey);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(6)]
        public virtual extern int SendAuthorizationResponse([MarshalAs(UnmanagedType.BStr)] string szLizenzKey);
        /// <summary>
        /// Error returns void, so all of its output comes through the three out parameters;
        /// ErrorHeaderData at DispId 14 returns those three plus a header and a data string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(7)]
        public virtual extern void Error(out int lErrNr, out int lSystemNr, [MarshalAs(UnmanagedType.BStr)] out string szErrTxt);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(8)]
        public virtual extern int SendCheck([MarshalAs(UnmanagedType.BStr)] string szHandle, int lTimeout, out int lStatus);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(9)]
        public virtual extern int Reset([MarshalAs(UnmanagedType.BStr)] string szHandle);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(10)]
        public virtual extern int CreateReceiveQueue([MarshalAs(UnmanagedType.BStr)] out string szQueueName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(11)]
        public virtual extern int DeleteReceiveQueue([MarshalAs(UnmanagedType.BStr)] string szQueueName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(12)]
        public virtual extern int SetReceiveQueueFilter([MarshalAs(UnmanagedType.BStr)] string szQueueName, [MarshalAs(UnmanagedType.BStr)] string szFilter);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(13)]
        public virtual extern int GetCategory(out short nCategory);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(14)]
        public virtual extern void ErrorHeaderData(out int lErrNr, out int lSystemNr, [MarshalAs(UnmanagedType.BStr)] out string szErrTxt, [MarshalAs(UnmanagedType.BStr)] out string szErrHeader, [MarshalAs(UnmanagedType.BStr)] out string szErrData);
        /// <summary>
        /// ReceiveWithoutAck has the same signature as Receive. SendAcknowledge and
        /// SendAcknowledgeNeg take the same handle string, and the negative form adds an error
        /// number and a text.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(15)]
        public virtual extern int ReceiveWithoutAck([MarshalAs(UnmanagedType.BStr)] out string szHeader, [MarshalAs(UnmanagedType.BStr)] out string szData, [MarshalAs(UnmanagedType.BStr)] string szHandle, int lTimeout, out int lStatus);
        /// <summary>
        /// DispIds switch between hex and decimal from here on: 0x10 is 16 and follows 15, and the
        /// run goes on to 22, with DispId(20) written in decimal between 0x13 (19) and 0x15 (21). A
        /// new member needs an id that is not already used in this list.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x10)]
        public virtual extern int SendAcknowledge([MarshalAs(UnmanagedType.BStr)] string szHandle);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x11)]
        public virtual extern int SendAcknowledgeNeg([MarshalAs(UnmanagedType.BStr)] string szHandle, int lError, [MarshalAs(UnmanagedType.BStr)] string szErrTxt);
        /// <summary>
        /// SendOne and ReceiveOne carry header and data in a single szHeaderData string, where Send
        /// and Receive use separate szHeader and szData strings.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x12)]
        public virtual extern int SendOne([MarshalAs(UnmanagedType.BStr)] string szHeaderData, [MarshalAs(UnmanagedType.BStr)] out string szHandle, int lTimeout, out int lStatus);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x13)]
        public virtual extern int ReceiveOne([MarshalAs(UnmanagedType.BStr)] out string szHeaderData, [MarshalAs(UnmanagedType.BStr)] string szHandle, int lTimeout, out int lStatus);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(20)]
        public virtual extern int ReceiveOneWithoutAck([MarshalAs(UnmanagedType.BStr)] out string szHeaderData, [MarshalAs(UnmanagedType.BStr)] string szHandle, int lTimeout, out int lStatus);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x15)]
        public virtual extern int IsUnicodeDevice(out short bIsUnicodeDevice);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x16)]
        public virtual extern void SetParam(int nKey, [MarshalAs(UnmanagedType.BStr)] string szValue);
        /// <summary>
        /// The add and remove accessors are extern; with the ComSourceInterfaces list on the class,
        /// the runtime routes each subscription to the COM object's event source.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event _ICBCSCommunicationEvents_DataArrivalEventHandler DataArrival;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event _ICBCSCommunicationEvents_RemoteDataArrivalEventHandler RemoteDataArrival;
    }
}
