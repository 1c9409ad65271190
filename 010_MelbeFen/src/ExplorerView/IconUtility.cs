/*
 * Turns a System.Drawing icon into a WPF ImageSource by drawing it to a GDI bitmap handle, letting
 * WPF copy the pixels, and then freeing the handle.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Interop;
using System.Windows.Media;
using System.Windows.Media.Imaging;

namespace MelbeFen.ExplorerView
{
    public static class IconUtility
    {
        /// <summary>
        /// Converts Icon to ImageSource
        /// </summary>
        /// <param name="icon">Icon needs to be converted</param>
        /// <returns>Converted icon in ImageSource format</returns>
        public static ImageSource ToImageSource(this Icon icon)
        {
            if (icon == null)
            {
                return null;
            }

            // GetHbitmap allocates a GDI object owned by this method, so it has to reach
            // DeleteObject below.
            IntPtr hbitmap = icon.ToBitmap().GetHbitmap();

            ImageSource wpfBitmap = Imaging.CreateBitmapSourceFromHBitmap(
                hbitmap,
                IntPtr.Zero,
                System.Windows.Int32Rect.Empty,
                BitmapSizeOptions.FromEmptyOptions());

            // The BitmapSource already holds its own copy of the pixels, so the handle can be
            // freed here. A failed delete raises the Win32 error recorded through SetLastError.
            if (!DeleteObject(hbitmap))
            {
                throw new System.ComponentModel.Win32Exception();
            }

            return wpfBitmap;

        }

        [DllImport("gdi32.dll", SetLastError = true)]
        private static extern bool DeleteObject(IntPtr hObject);
    }
}
