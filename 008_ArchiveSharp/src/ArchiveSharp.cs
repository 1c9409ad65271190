using System.Runtime.InteropServices;
using System.Runtime.ExceptionServices;
using System;

#pragma warning disable 1591

namespace ArchiveSharp
{
    unsafe public partial class ArchiveSharp : IDisposable
    {
        private Archive.CArchiver* m_pArchiver;

        unsafe public ArchiveSharp()
        {
            Archive.CArchiver* memory = (Archive.CArchiver*)Module1.@new(8u);
            bool constructed = false;
            Archive.CArchiver* archiver;
            try
            {
                archiver = memory != null ? Module1.nv(memory) : null;
                constructed = true;
            }
            finally
            {
                if (!constructed)
                {
                    Module1.delete(memory, 8u);
                }
            }
            m_pArchiver = archiver;
            // Keeps this instance reachable until the pointer is stored, so it cannot be collected
            // mid-construction.
            GC.KeepAlive(this);
        }

        private void Release()
        {
            Destroy();
        }

        /// <summary>
        /// Dispose(bool disposing) executes in two distinct scenarios.
        /// If disposing equals true, the method has been called directly
        /// or indirectly by a user's code.
        /// If disposing equals false, the method has been called by the
        /// runtime from inside the finalizer.
        /// In both cases the native archiver is destroyed.
        /// </summary>
        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            Destroy();
        }

        public void Dispose()
        {
            Dispose(true);
            // Destroy has already run, so finalization is skipped.
            GC.SuppressFinalize(this);
        }
    }
}
