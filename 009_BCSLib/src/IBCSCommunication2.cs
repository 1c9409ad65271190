/*
 * Declares a dual COM interface that the runtime binds to the native object named by the Guid, so
 * every call is forwarded through a runtime-generated stub rather than managed code. Strings cross
 * as BSTRs. Each int result is the method's retval value, and since PreserveSig is not set, a
 * failing HRESULT is thrown as a COMException instead of being returned. Send hands back a handle
 * string through an out parameter, and Receive, SendCheck and Reset each take a handle string as
 * input.
 */
namespace BCSLib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// TypeLibType 0x1040 is FDual (0x40) plus FDispatchable (0x1000), so callers can bind early
    /// through the vtable or late through the DispIds. The Guid must stay equal to the native
    /// interface ID or the cast to this interface fails.
    /// </summary>
    [Guid("CFD273C3-785A-48DA-87C7-80A806A8E73C"), ComImport, TypeLibType((short) 0x1040)]
    public interface IBCSCommunication2
    {
        /// <summary>
        /// Members fill vtable slots in declaration order. Reordering a member or inserting one
        /// misroutes every early-bound call after it, even though the DispIds still look correct.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int Open([In, MarshalAs(UnmanagedType.BStr)] string szIdentUser, [In, MarshalAs(UnmanagedType.BStr)] string szDeviceName, [In] short nAccess, [In] short bLightLicenceEnable);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
        int Close();
        [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int Send([In, MarshalAs(UnmanagedType.BStr)] string szHeader, [In, MarshalAs(UnmanagedType.BStr)] string szData, [Out, MarshalAs(UnmanagedType.BStr)] out string szHandle, [In] int lTimeout, [Out] out int lStatus);
        [DispId(4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int Receive([Out, MarshalAs(UnmanagedType.BStr)] out string szHeader, [Out, MarshalAs(UnmanagedType.BStr)] out string szData, [In, MarshalAs(UnmanagedType.BStr)] string szHandle, [In] int lTimeout, [Out] out int lStatus);
        /// <summary>
        /// The ref BSTR is marshaled both ways: the caller's current string goes in, and the
        /// variable is replaced by the string the native side returns.
        /// </summary>
        [DispId(5), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int ReceiveAuthorizationRequest([In, Out, MarshalAs(UnmanagedType.BStr)] ref string szLizenzKey);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(6)]
        int SendAuthorizationResponse([In, MarshalAs(UnmanagedType.BStr)] string szLizenzKey);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(7)]
        void Error([Out] out int lErrNr, [Out] out int lSystemNr, [Out, MarshalAs(UnmanagedType.BStr)] out string szErrTxt);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(8)]
        int SendCheck([In, MarshalAs(UnmanagedType.BStr)] string szHandle, [In] int lTimeout, [Out] out int lStatus);
        [DispId(9), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int Reset([In, MarshalAs(UnmanagedType.BStr)] string szHandle);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(10)]
        int GetCategory([Out] out short nCategory);
        /// <summary>
        /// Fills the same three values as Error plus two more strings. Each out string is allocated
        /// natively and freed by the marshaler after it is copied into a managed string.
        /// </summary>
        [DispId(11), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ErrorHeaderData([Out] out int lErrNr, [Out] out int lSystemNr, [Out, MarshalAs(UnmanagedType.BStr)] out string szErrTxt, [Out, MarshalAs(UnmanagedType.BStr)] out string szErrHeader, [Out, MarshalAs(UnmanagedType.BStr)] out string szErrData);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(12)]
        int IsUnicodeDevice([Out] out short bIsUnicodeDevice);
        [DispId(13), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SetParam([In] int nKey, [In, MarshalAs(UnmanagedType.BStr)] string szValue);
    }
}
