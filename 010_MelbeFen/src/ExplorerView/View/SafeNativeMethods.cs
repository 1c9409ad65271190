/*
 * Exposes the shell's logical string comparison, which treats runs of digits as numbers when
 * sorting names.
 */
using System;
using System.Windows;
using System.Runtime.InteropServices;
using System.Security;
using Microsoft.Win32.SafeHandles;
using Utiities;
using System.Windows.Threading;

namespace MelbeFen.ExplorerView.View
{
    [SuppressUnmanagedCodeSecurity]
    internal static class SafeNativeMethods
    {
        /// <summary>
        /// Returns negative, zero or positive; "file2" sorts before "file10".
        /// </summary>
        [DllImport("shlwapi.dll", CharSet = CharSet.Unicode)]
        public static extern int StrCmpLogicalW(String psz1, String psz2);
    }
}
