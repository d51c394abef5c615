// Stand-in for the imaging SDK's file readers: loads a page of any image file the stand-ins write
// (TIFF through LibTiff.NET; BMP, JPEG, GIF and PNG through System.Drawing; the other formats
// through Codecs). Files are opened through streams so that MONO_IOMAP serves '\' paths.
namespace ImagingSdkStubs
{
    using System;
    using System.Drawing;
    using System.IO;

    public static class ImageIO
    {
        /// <summary>Number of pages in an image file; 0 when it can't be read.</summary>
        public static int PageCount(string path)
        {
            if (string.IsNullOrEmpty(path) || !File.Exists(path))
            {
                return 0;
            }
            if (TiffIO.IsTiff(path))
            {
                return TiffIO.PageCount(path);
            }
            int n = Codecs.PageCount(path);
            if (n >= 0)
            {
                return n;
            }
            return Load(path, 0) == null ? 0 : 1;
        }

        /// <summary>Page n (0-based) of an image file as a new bitmap, or null.</summary>
        public static Bitmap Load(string path, int page)
        {
            if (string.IsNullOrEmpty(path) || !File.Exists(path))
            {
                return null;
            }
            try
            {
                if (TiffIO.IsTiff(path))
                {
                    TiffIO.Page p = TiffIO.Read(path, page);
                    return p == null ? null : p.Image;
                }
                Bitmap b = Codecs.Load(path, page);
                if (b != null || page != 0)
                {
                    return b;
                }
                return LoadGdi(File.ReadAllBytes(path));
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>BMP, JPEG, GIF or PNG bytes as a bitmap that no longer needs the stream.</summary>
        public static Bitmap LoadGdi(byte[] bytes)
        {
            try
            {
                using (var ms = new MemoryStream(bytes))
                using (var img = new Bitmap(ms))
                {
                    Bitmap copy = DibTable.Copy(img);
                    if (bytes.Length >= 46 && bytes[0] == 'B' && bytes[1] == 'M' && BitConverter.ToInt32(bytes, 14) >= 40)
                    {
                        // libgdiplus reports 0 dpi for BMP: the header holds pixels per metre.
                        copy.SetResolution(DibTable.Dpi((float)Math.Round(BitConverter.ToInt32(bytes, 38) * 0.0254)), DibTable.Dpi((float)Math.Round(BitConverter.ToInt32(bytes, 42) * 0.0254)));
                    }
                    return copy;
                }
            }
            catch (Exception)
            {
                return null;
            }
        }
    }
}
