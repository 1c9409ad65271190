/*
 * Shows warning message boxes and a box linking to a file's directory, and centers a WPF window
 * over the native host window whose handle ApplicationEnvironment holds. Centering reads that host
 * window's screen rectangle in device pixels, converts its midpoint to device-independent units
 * through the target window's own presentation source, then offsets by half the window's size.
 */
using Mileria.IndustrialCloud.Environments;
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Windows;
using System.Windows.Media;

namespace Mileria.IndustrialCloud.Dialog
{
    internal static class CloudWindowService
    {
        public struct RECT
        {
            public int Left;
            public int Top;
            public int Right;
            public int Bottom;
        }

        [DllImport("user32.dll", SetLastError = true)]
        static extern bool GetWindowRect(IntPtr hwnd, out RECT lpRect);

        public static void Show(string message)
        {
            MessageBox.Show(message, Properties.Resources.Title, MessageBoxButton.OK, MessageBoxImage.Warning);
        }

        public static void ShowWithFileLink(string message, string filePath)
        {
            string directoryPath = Path.GetDirectoryName(filePath);

            // A bare file name gives an empty directory and a root path gives null, and in either
            // case no box is shown.
            if (!string.IsNullOrEmpty(directoryPath))
            {
                var messageBoxWithHyperLink = new MessageBoxWithHyperLink(message, directoryPath);
                messageBoxWithHyperLink.Show();
            }
        }

        public static void SetPosition(Window window)
        {
            GetWindowRect(ApplicationEnvironment.GetInstance().Hwnd, out RECT window_rect);

            // ウィンドウの中心位置を取得
            var window_x = (window_rect.Left + ((window_rect.Right - window_rect.Left) / 2d));
            var window_y = (window_rect.Top + ((window_rect.Bottom - window_rect.Top) / 2d));

            // FromVisual needs the window to already have a presentation source, as it does in
            // SourceInitialized. At 150% scaling, a pixel midpoint of (900, 600) becomes (600,
            // 400) units.
            Matrix dpiMatrix = PresentationSource.FromVisual(window).CompositionTarget.TransformFromDevice;
            var dpi = dpiMatrix.Transform(new System.Windows.Point(window_x, window_y));

            // A 400-unit-wide window centered at X 600 gets Left 400.
            window.Left = dpi.X - (window.Width / 2);
            window.Top = dpi.Y - (window.Height / 2);
        }
    }
}
