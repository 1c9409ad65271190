/*
 * Declares a small dual COM interface, bound by its Guid, that returns a version string and a
 * connection string and has its own Open taking an identity string. Strings cross as BSTRs, and
 * failing HRESULTs become COMException.
 */
namespace BCSLib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [Guid("47F810E5-2902-11D4-A81E-444553540000"), TypeLibType((short) 0x1040), ComImport]
    public interface IBCSDiag
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)]
        int GetVersion([Out, MarshalAs(UnmanagedType.BStr)] out string szVersion);
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetConnection([Out, MarshalAs(UnmanagedType.BStr)] out string szConnection);
        [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int Open([In, MarshalAs(UnmanagedType.BStr)] string szIdentUser);
    }
}
