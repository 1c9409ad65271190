/*
 * COM coclass wrapper for diagnostics, created by class id, with three dispatched calls: version
 * and connection come back as BSTR out strings, and Open takes a user identity string the way the
 * other classes' Open calls do.
 */
namespace BCSLib
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), Guid("47F810E6-2902-11D4-A81E-444553540000"), ComImport]
    public class BCSDiagClass : IBCSDiag, BCSDiag
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1)]
        public virtual extern int GetVersion([MarshalAs(UnmanagedType.BStr)] out string szVersion);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(2)]
        public virtual extern int GetConnection([MarshalAs(UnmanagedType.BStr)] out string szConnection);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(3)]
        public virtual extern int Open([MarshalAs(UnmanagedType.BStr)] string szIdentUser);
    }
}
