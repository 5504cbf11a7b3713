using System.IO;
using System.Windows.Media;
using System.Windows.Media.Imaging;

namespace WPFCommon
{
    /// <summary>
    /// Converts GDI+ images (resource bitmaps, icons through ToBitmap) for WPF windows and views.
    /// </summary>
    public static class ImageConverter
    {
        /// <summary>
        /// The image is copied as PNG, so transparency is kept. The result is frozen and may be
        /// handed from a worker thread to the UI thread.
        /// </summary>
        public static ImageSource ConvertImgToImageSource(System.Drawing.Image img)
        {
            using (MemoryStream ms = new MemoryStream())
            {
                img.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                ms.Position = 0;
                BitmapImage bmp = new BitmapImage();
                bmp.BeginInit();
                bmp.CacheOption = BitmapCacheOption.OnLoad;
                bmp.StreamSource = ms;
                bmp.EndInit();
                bmp.Freeze();
                return bmp;
            }
        }
    }
}
