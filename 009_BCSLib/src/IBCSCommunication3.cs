/*
 * Declares a second dual COM interface of the same family, imported by its own Guid. Its calls are
 * likewise dispatched by the runtime, with BSTR strings and a COMException on failing HRESULTs.
 * Here Send and Receive exchange only a status through out parameters, Open and GetCategory use
 * 32-bit ints, and no Error or ReceiveAuthorizationRequest member is declared.
 */
namespace BCSLib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [Guid("4E82AF15-8945-4866-B138-FCADC3BCB653"), ComImport, TypeLibType((short) 0x1040)]
    public interface IBCSCommunication3
    {
        /// <summary>
        /// nAccess and bLightLicenceEnable are 32-bit here, not 16-bit as in IBCSCommunication2.
        /// Arguments must match this interface's own native signature.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)]
        int Open([In, MarshalAs(UnmanagedType.BStr)] string szIdentUser, [In, MarshalAs(UnmanagedType.BStr)] string szDeviceName, [In] int nAccess, [In] int bLightLicenceEnable);
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int Close();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)]
        int Send([In, MarshalAs(UnmanagedType.BStr)] string szHeader, [In, MarshalAs(UnmanagedType.BStr)] string szData, [In] int lTimeout, [Out] out int lStatus);
        [DispId(5), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int SendCheck([In, MarshalAs(UnmanagedType.BStr)] string szHandle, [In] int lTimeout, [Out] out int lStatus);
        [DispId(6), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int Reset([In, MarshalAs(UnmanagedType.BStr)] string szHandle);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(7)]
        int Receive([In, MarshalAs(UnmanagedType.BStr)] string szHandle, [In] int lTimeout, [Out] out int lStatus);
        [DispId(11), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int SendAuthorizationResponse([In, MarshalAs(UnmanagedType.BStr)] string szLizenzKey);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(13)]
        int GetCategory([Out] out int nCategory);
        /// <summary>
        /// The DispIds skip values, for example 5 follows 3 and 11 follows 7, and 0x13 is 19, just
        /// below the 20 used by SetParam. They must match the type library and cannot be renumbered
        /// to close the gaps.
        /// </summary>
        [DispId(0x13), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int IsUnicodeDevice([Out] out short bIsUnicodeDevice);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(20)]
        void SetParam([In] int nKey, [In, MarshalAs(UnmanagedType.BStr)] string szValue);
    }
}
