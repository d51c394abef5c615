// Stand-in for the imaging SDK's DIB component (ProgId BIDIB.BIDIBCtrl.1): geometric and depth
// conversions of DIBs of the shared table, each giving a new DIB, and saving a DIB as a BMP file.
namespace BIDIB
{
    using System;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Drawing.Imaging;
    using System.IO;
    using System.Runtime.InteropServices;
    using ImagingSdkStubs;

    [ProgId("BIDIB.BIDIBCtrl.1")]
    public partial class BIDIBCtrl
    {
        private static long Turn(long hDib, RotateFlipType how)
        {
            Bitmap src = DibTable.Get(hDib);
            if (src == null)
            {
                return 0;
            }
            Bitmap dst = DibTable.Copy(src);
            dst.RotateFlip(how);
            return DibTable.Add(dst);
        }

        public long RotateDIB90(long hDib)
        {
            return Turn(hDib, RotateFlipType.Rotate90FlipNone);
        }

        public long RotateDIB180(long hDib)
        {
            return Turn(hDib, RotateFlipType.Rotate180FlipNone);
        }

        public long RotateDIB270(long hDib)
        {
            return Turn(hDib, RotateFlipType.Rotate270FlipNone);
        }

        public long FlipDIBHorizontal(long hDib)
        {
            return Turn(hDib, RotateFlipType.RotateNoneFlipX);
        }

        public long FlipDIBVertical(long hDib)
        {
            return Turn(hDib, RotateFlipType.RotateNoneFlipY);
        }

        /// <summary>An 8-bit DIB as 24 bits; 0 for any other depth.</summary>
        public long Convert8to24(long hDib)
        {
            Bitmap src = DibTable.Get(hDib);
            return src == null || DibTable.Depth(src) != 8 ? 0 : DibTable.Add(DibTable.To24(src));
        }

        /// <summary>A 32-bit DIB as 24 bits; 0 for any other depth.</summary>
        public long Convert32BitDIBTo24Bit(long hDib)
        {
            Bitmap src = DibTable.Get(hDib);
            return src == null || DibTable.Depth(src) != 32 ? 0 : DibTable.Add(DibTable.To24(src));
        }

        /// <summary>
        /// The DIB scaled to width x height; mode 0 samples the nearest pixel, so a 1-bit DIB stays
        /// black and white. Any other depth keeps its depth as well.
        /// </summary>
        public long ScaleDIB(long hDib, int mode, int width, int height)
        {
            Bitmap src = DibTable.Get(hDib);
            if (src == null || width <= 0 || height <= 0)
            {
                return 0;
            }
            int depth = DibTable.Depth(src);
            if (depth <= 8)
            {
                Color[] pal;
                byte[] idx = DibTable.GetIndexes(src, out pal);
                var dst = new byte[width * height];
                for (int y = 0; y < height; y++)
                {
                    for (int x = 0; x < width; x++)
                    {
                        dst[y * width + x] = idx[(y * src.Height / height) * src.Width + x * src.Width / width];
                    }
                }
                return DibTable.Add(DibTable.FromIndexes(dst, width, height, depth == 1 ? 1 : 8, pal, src.HorizontalResolution, src.VerticalResolution));
            }
            var bmp = new Bitmap(width, height, src.PixelFormat);
            bmp.SetResolution(src.HorizontalResolution, src.VerticalResolution);
            using (Graphics g = Graphics.FromImage(bmp))
            {
                g.InterpolationMode = mode == 0 ? InterpolationMode.NearestNeighbor : InterpolationMode.HighQualityBicubic;
                g.PixelOffsetMode = PixelOffsetMode.Half;
                g.DrawImage(src, new Rectangle(0, 0, width, height));
            }
            return DibTable.Add(bmp);
        }

        /// <summary>
        /// The colour space a DIB's channels hold: the flag a colour-space conversion or split
        /// left in its Tag (10 to 17), or 0 for an ordinary RGB DIB.
        /// </summary>
        public int GetDIBColorSpace(long hDib)
        {
            Bitmap src = DibTable.Get(hDib);
            return src != null && src.Tag is int ? (int)src.Tag : 0;
        }

        /// <summary>Writes the DIB as a Windows bitmap in its own depth.</summary>
        public bool SaveDIB(string fileName, long hDib)
        {
            Bitmap src = DibTable.Get(hDib);
            return src != null && Save(fileName, src, ImageFormat.Bmp);
        }

        /// <summary>
        /// Writes a 32-bit Windows bitmap: the 32-bit DIB when one is given, else the DIB
        /// converted to 32 bits.
        /// </summary>
        public bool Save32BitDIB(string fileName, long hDib, long hDib32)
        {
            Bitmap src = DibTable.Get(hDib32 != 0 ? hDib32 : hDib);
            if (src == null)
            {
                return false;
            }
            using (var bmp = new Bitmap(src.Width, src.Height, PixelFormat.Format32bppRgb))
            {
                bmp.SetResolution(src.HorizontalResolution, src.VerticalResolution);
                using (Graphics g = Graphics.FromImage(bmp))
                {
                    g.DrawImage(src, new Rectangle(0, 0, src.Width, src.Height), 0, 0, src.Width, src.Height, GraphicsUnit.Pixel);
                }
                return Save(fileName, bmp, ImageFormat.Bmp);
            }
        }

        internal static bool Save(string fileName, Image img, ImageFormat format)
        {
            try
            {
                using (var fs = new FileStream(fileName, FileMode.Create))
                {
                    img.Save(fs, format);
                }
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}
