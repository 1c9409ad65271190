using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace MelbeFen.ExplorerView
{
    class IconExtractor
    {
        #region Constants

        /// <summary>
        /// These are shell SHGetFileInfo flags. They are bit values, so adding distinct flags
        /// equals OR-ing them: ICON + SMALLICON = 0x101.
        /// </summary>
        public const uint SHGFI_ICON = 0x000000100;     // get icon
        public const uint SHGFI_LARGEICON = 0x000000000;     // get large icon
        public const uint SHGFI_SMALLICON = 0x000000001;     // get small icon
        public const uint SHGFI_OPENICON = 0x000000002;     // get open icon
        #endregion


        [DllImport("shell32.dll", CharSet = CharSet.Unicode)]
        public static extern IntPtr SHGetFileInfoW(
                                     string pszPath,
                                     uint dwFileAttributes,
                                     ref SHFILEINFO psfi,
                                     uint cbSizeFileInfo,
                                     uint uFlags);

        /// <summary>
        /// Icons returned by SHGetFileInfo belong to the caller and must be freed with DestroyIcon.
        /// </summary>
        [DllImport("user32.dll", SetLastError = true)]
        static extern bool DestroyIcon(IntPtr hIcon);

        /// <summary>
        /// Returns an icon for a given file - indicated by the name parameter.
        /// </summary>
        /// <param name="cFile">Pathname for file.</param>
        /// <returns>System.Drawing.Icon</returns>
        public static System.Drawing.Icon GetFileIcon(string cFile)
        {
            // Create the struct instance.
            SHFILEINFO shfi = new SHFILEINFO();
            // Add in the system small icon flag.
            uint flags = SHGFI_ICON; // get icon
            // Only the icon handle in shfi is used here. The return value is not checked.
            flags += SHGFI_SMALLICON;     // get small icon
                                          // Attempt to retrieve the IntPtr for the icon.
            IntPtr hIcon = SHGetFileInfoW(cFile,
               0, ref shfi, (uint)Marshal.SizeOf(shfi), flags);
            if (shfi.hIcon != IntPtr.Zero)
            {
                // Icon.FromHandle does not own the handle, so it is cloned before DestroyIcon
                // frees the native icon. Using the unclone icon after that would point at a freed
                // handle.
                Icon oIcon = (Icon)System.Drawing.Icon.FromHandle(shfi.hIcon).Clone();
                DestroyIcon(shfi.hIcon); // Cleanup
                return oIcon;
            }
            else
                return null;
        }

        /// <summary>
        /// Returns an icon representing a specific shell folder.
        /// </summary>
        /// <param name="cFolder">Folder requested.</param>
        /// <returns>System.Drawing.Icon</returns>
        public static System.Drawing.Icon GetFolderIcon(string cFolder, bool Open = false)
        {
            // Create the struct instance.
            SHFILEINFO shfi = new SHFILEINFO();

            // Add in the system small icon flag.
            uint flags = SHGFI_ICON; // get icon
            flags += SHGFI_SMALLICON;     // get small icon
            // With Open set, the flags become 0x103 and the shell returns the open-folder version
            // of the icon.
            if (Open)
            {
                flags += SHGFI_OPENICON; // get open icon
            }
            // Attempt to retrieve the IntPtr for the icon.
            IntPtr hIcon = SHGetFileInfoW(cFolder,
               0, ref shfi, (uint)Marshal.SizeOf(shfi), flags);

            if (shfi.hIcon != IntPtr.Zero)
            {
                Icon oIcon = (Icon)System.Drawing.Icon.FromHandle(shfi.hIcon).Clone();
                DestroyIcon(shfi.hIcon); // Cleanup
                return oIcon;
            }
            else
                return null;
        }
    }
}
