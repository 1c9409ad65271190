/*
 * Declares the managed view of a COM interface for exchanging messages with a device. Open binds
 * to a named device, Send and SendOne return a handle string, and SendCheck, Reset and the receive
 * and acknowledge methods take such a handle back in. Receive queues follow the same pattern:
 * CreateReceiveQueue returns the name that SetReceiveQueueFilter and DeleteReceiveQueue expect.
 * The runtime marshals every string as a BSTR, raises a failing HRESULT as a COMException, and
 * passes the server's own result code back as the int return value.
 */
namespace BCSLib
{
    #pragma warning disable CS1591

    /// <summary>
    /// ComImport with this GUID makes the runtime query the COM object for exactly this interface.
    /// The type-library flags 4160 mark it as dual and dispatchable, so early-bound calls go
    /// through the vtable in declaration order and members must not be reordered, removed or
    /// inserted; DispIds serve late-bound callers.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("47F810E1-2902-11D4-A81E-444553540000")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    public interface IBCSCommunication
    {
        /// <summary>
        /// Telegram type, access and the licence flag are all 16-bit shorts, so a caller holding an
        /// enum or a bool must convert it before the call.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        int Open(
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szIdentUser,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szDeviceName,
            short nTelegramType,
            short nAccess,
            short bLightLicenceEnable);

        [System.Runtime.InteropServices.DispIdAttribute(2)]
        int Close();

        /// <summary>
        /// Header and data travel as separate strings. The int return is the call's result code and
        /// lStatus is a separate status output; szHandle is the value later passed to SendCheck or
        /// Reset.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        int Send(
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szHeader,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szData,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szHandle,
            int lTimeout,
            out int lStatus);

        /// <summary>
        /// Unlike Send, the header and data are outputs here and szHandle is an input.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        int Receive(
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szHeader,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szData,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szHandle,
            int lTimeout,
            out int lStatus);

        /// <summary>
        /// Declared ref here, where IBCSBcf and BCSLwClass use out, so the caller must assign
        /// szLizenzKey before the call; that BSTR goes to the server and may be replaced on return.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        int ReceiveAuthorizationRequest([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string szLizenzKey);

        [System.Runtime.InteropServices.DispIdAttribute(6)]
        int SendAuthorizationResponse([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szLizenzKey);

        /// <summary>
        /// Returns void, so it yields no result code; all three values come back through out
        /// parameters.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        void Error(
            out int lErrNr,
            out int lSystemNr,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szErrTxt);

        /// <summary>
        /// Takes a handle such as the one Send or SendOne returns, plus a timeout, and reports
        /// through lStatus.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        int SendCheck(
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szHandle,
            int lTimeout,
            out int lStatus);

        [System.Runtime.InteropServices.DispIdAttribute(9)]
        int Reset([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szHandle);

        /// <summary>
        /// The queue name is produced here and is the key that SetReceiveQueueFilter and
        /// DeleteReceiveQueue take.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        int CreateReceiveQueue([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szQueueName);

        [System.Runtime.InteropServices.DispIdAttribute(11)]
        int DeleteReceiveQueue([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szQueueName);

        [System.Runtime.InteropServices.DispIdAttribute(12)]
        int SetReceiveQueueFilter(
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szQueueName,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szFilter);

        [System.Runtime.InteropServices.DispIdAttribute(13)]
        int GetCategory(out short nCategory);

        /// <summary>
        /// Adds two further outputs, szErrHeader and szErrData, to the three that Error returns.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(14)]
        void ErrorHeaderData(
            out int lErrNr,
            out int lSystemNr,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szErrTxt,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szErrHeader,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szErrData);

        /// <summary>
        /// Has the same signature as Receive; SendAcknowledge and SendAcknowledgeNeg take the same
        /// kind of szHandle string.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(15)]
        int ReceiveWithoutAck(
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szHeader,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szData,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szHandle,
            int lTimeout,
            out int lStatus);

        [System.Runtime.InteropServices.DispIdAttribute(16)]
        int SendAcknowledge([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szHandle);

        /// <summary>
        /// The negative acknowledgement carries an int error code and a text alongside the handle.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(17)]
        int SendAcknowledgeNeg(
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szHandle,
            int lError,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szErrTxt);

        /// <summary>
        /// Header and data arrive combined in one szHeaderData string, whereas Send takes them as
        /// two.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(18)]
        int SendOne(
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szHeaderData,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szHandle,
            int lTimeout,
            out int lStatus);

        [System.Runtime.InteropServices.DispIdAttribute(19)]
        int ReceiveOne(
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szHeaderData,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szHandle,
            int lTimeout,
            out int lStatus);

        [System.Runtime.InteropServices.DispIdAttribute(20)]
        int ReceiveOneWithoutAck(
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] out string szHeaderData,
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szHandle,
            int lTimeout,
            out int lStatus);

        /// <summary>
        /// The flag comes back as a short, while BCSIsUnicodeDeviceTypes is an int enum with
        /// members 0 and 1, so a comparison against it needs a cast.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(21)]
        int IsUnicodeDevice(out short bIsUnicodeDevice);

        /// <summary>
        /// nKey is a plain Int32, so a BCSParamKeys member must be cast; for example,
        /// (int)BCSParamKeys.BCS_DEVICE_PARAM_PORT gives 31. Because the method returns void, it
        /// gives no result code.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(22)]
        void SetParam(System.Int32 nKey, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szValue);
    }

    #pragma warning restore CS1591
}
