namespace ArchiveSharp
{
    unsafe public partial class ArchiveSharp
    {
        ~ArchiveSharp()
        {
            Dispose(false);
        }

        /// <summary>
        /// Releases the native archiver once; later calls find no pointer and do nothing.
        /// </summary>
        private void Destroy()
        {
            Archive.CArchiver* archiver = m_pArchiver;
            if (archiver != null)
            {
                m_pArchiver = null;
                Module1.delete(archiver, 8u);
            }
        }
    }
}
