/*
 * Mirrors the Win32 SHFILEINFO layout, so a shell call can fill the icon handle, attributes,
 * display name and type name in one struct.
 */
using System;
using System.Runtime.InteropServices;

namespace MelbeFen.ExplorerView {
    [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
    public struct SHFILEINFO
    {
        public IntPtr hIcon;
        public IntPtr iIcon;
        public uint dwAttributes;
        /// <summary>
        /// Fixed-length inline character buffers, sized to match the native struct.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 260)]
        public string szDisplayName;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 80)]
        public string szTypeName;
    };
}
