/*
 * Turns System.Drawing bitmaps into WPF BitmapImage objects by encoding them as PNG in memory,
 * optionally after stamping a lock icon in the bottom-right corner.
 */
using System.Diagnostics.CodeAnalysis;
using System.IO;
using System.Windows.Media.Imaging;

namespace Mileria.IndustrialCloud.Services
{
    [ExcludeFromCodeCoverage]
    internal static class Converter
    {
        internal static BitmapImage ConvertBitmaptToBitmapImage(System.Drawing.Bitmap bitmap)
        {
            using (new Logger())
            {
                using (var memory = new MemoryStream())
                {
                    var bitmapImage = new BitmapImage();
                    bitmap.Save(memory, System.Drawing.Imaging.ImageFormat.Png);
                    bitmapImage.BeginInit();
                    // The bytes are copied into a new stream, so the image keeps a source that
                    // outlives the using block that disposes memory.
                    bitmapImage.StreamSource = new MemoryStream(memory.ToArray());
                    bitmapImage.EndInit();

                    return bitmapImage;
                }
            }
        }
        internal static BitmapImage ConvertBitmaptToBitmapImageWithLock(System.Drawing.Bitmap bitmap)
        {
            using (new Logger())
            {
                // Matching the resolution makes DrawImage place the icon at its pixel size. A
                // 64×64 bitmap and a 16×16 icon put it at (48, 48). The passed bitmap itself is
                // drawn on.
                var lockImage = Properties.Resources.locked;
                lockImage.SetResolution(bitmap.HorizontalResolution, bitmap.VerticalResolution);

                int posX = bitmap.Width - lockImage.Width;
                int posY = bitmap.Height - lockImage.Height;
                using (var graph = System.Drawing.Graphics.FromImage(bitmap))
                {
                    graph.DrawImage(lockImage, new System.Drawing.Point(posX, posY));
                    return ConvertBitmaptToBitmapImage(bitmap);
                }
            }
        }
    }
}
