// Stand-in for the native archiver that ArchiveSharp wraps (a C++ class Archive::CArchiver and the
// C++/CLI module functions operator new, its constructor and operator delete). The real archiver
// is outside code and not present here; this does the allocation and lifetime the wrapper calls,
// nothing more.
using System;
using System.Runtime.InteropServices;
using System.Threading;

namespace Archive
{
    /// <summary>
    /// The native archiver object: 8 bytes, one pointer (its vtable in the native class).
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 8)]
    public unsafe struct CArchiver
    {
        public void* m_vfptr;
    }
}

/// <summary>
/// The module functions of the mixed-mode assembly: native new, the CArchiver constructor and
/// native delete, over the unmanaged heap.
/// </summary>
public static unsafe class Module1
{
    private static int s_liveBlocks;

    /// <summary>Blocks allocated by @new and not yet released by delete.</summary>
    public static int LiveBlocks => Volatile.Read(ref s_liveBlocks);

    public static void* @new(uint size)
    {
        void* memory = (void*)Marshal.AllocHGlobal((IntPtr)size);
        Interlocked.Increment(ref s_liveBlocks);
        return memory;
    }

    /// <summary>Constructs a CArchiver in place and returns it.</summary>
    public static Archive.CArchiver* nv(Archive.CArchiver* archiver)
    {
        archiver->m_vfptr = null;
        return archiver;
    }

    public static void delete(void* memory, uint size)
    {
        Marshal.FreeHGlobal((IntPtr)memory);
        Interlocked.Decrement(ref s_liveBlocks);
    }
}
