// Stand-in for the imaging SDK's DIB component (ProgId BIDIB.BIDIBCtrl.1), its image operations:
// monochrome to grayscale, halftoning and skewing, each giving a new DIB.
namespace BIDIB
{
    using System;
    using System.Drawing;
    using ImagingSdkStubs;

    public partial class BIDIBCtrl
    {
        /// <summary>
        /// An 8-bit gray DIB from a 1-bit one: each block of factor x factor pixels becomes one pixel
        /// as light as the share of white pixels in it. 0 for a DIB that is not 1-bit.
        /// </summary>
        public long ConvertMonoToGray(long hDib, short factor)
        {
            Bitmap src = DibTable.Get(hDib);
            if (src == null || DibTable.Depth(src) != 1 || factor < 1)
            {
                return 0;
            }
            Color[] pal;
            byte[] idx = DibTable.GetIndexes(src, out pal);
            int w = Math.Max(1, src.Width / factor), h = Math.Max(1, src.Height / factor);
            var gray = new byte[w * h];
            for (int y = 0; y < h; y++)
            {
                for (int x = 0; x < w; x++)
                {
                    int sum = 0, n = 0;
                    for (int dy = 0; dy < factor && y * factor + dy < src.Height; dy++)
                    {
                        for (int dx = 0; dx < factor && x * factor + dx < src.Width; dx++)
                        {
                            sum += pal[idx[(y * factor + dy) * src.Width + x * factor + dx]].R;
                            n++;
                        }
                    }
                    gray[y * w + x] = (byte)(sum / n);
                }
            }
            return DibTable.Add(DibTable.FromIndexes(gray, w, h, 8, null, src.HorizontalResolution / factor, src.VerticalResolution / factor));
        }

        /// <summary>
        /// A 1-bit halftone of the DIB: the image is cut into cells of cell x cell pixels and each
        /// becomes a round black dot whose area matches the cell's mean darkness.
        /// </summary>
        public long HalftoneDIB(long hDib, short cell)
        {
            Bitmap src = DibTable.Get(hDib);
            if (src == null || cell < 2)
            {
                return 0;
            }
            byte[] bgr = DibTable.GetBgr(src);
            int w = src.Width, h = src.Height;
            var idx = new byte[w * h];
            for (int cy = 0; cy < h; cy += cell)
            {
                for (int cx = 0; cx < w; cx += cell)
                {
                    double dark = 0;
                    int n = 0;
                    for (int y = cy; y < Math.Min(h, cy + cell); y++)
                    {
                        for (int x = cx; x < Math.Min(w, cx + cell); x++, n++)
                        {
                            int i = (y * w + x) * 3;
                            dark += 1 - (bgr[i] * 0.114 + bgr[i + 1] * 0.587 + bgr[i + 2] * 0.299) / 255;
                        }
                    }
                    // A dot of radius r covers pi r^2 of the cell's cell^2 pixels.
                    double r2 = dark / n * cell * cell / Math.PI, c = (cell - 1) / 2.0;
                    for (int y = cy; y < Math.Min(h, cy + cell); y++)
                    {
                        for (int x = cx; x < Math.Min(w, cx + cell); x++)
                        {
                            double d2 = (x - cx - c) * (x - cx - c) + (y - cy - c) * (y - cy - c);
                            idx[y * w + x] = (byte)(d2 < r2 ? 0 : 1);
                        }
                    }
                }
            }
            return DibTable.Add(DibTable.FromIndexes(idx, w, h, 1, null, src.HorizontalResolution, src.VerticalResolution));
        }

        /// <summary>
        /// The DIB skewed horizontally by angle degrees: each row shifts by its height times the
        /// angle's tangent, on a wider white page. The depth stays as it was.
        /// </summary>
        public long SkewDIB(long hDib, short angle)
        {
            Bitmap src = DibTable.Get(hDib);
            if (src == null || Math.Abs(angle) >= 90)
            {
                return 0;
            }
            double t = Math.Tan(angle * Math.PI / 180);
            int extra = (int)Math.Ceiling(Math.Abs(t) * src.Height), w = src.Width + extra, h = src.Height;
            int depth = DibTable.Depth(src);
            Color[] pal = null;
            byte[] pixels = depth <= 8 ? DibTable.GetIndexes(src, out pal) : DibTable.GetBgr(src);
            int size = depth <= 8 ? 1 : 3;
            byte white = depth <= 8 ? Lightest(pal) : (byte)255;
            var dst = new byte[w * h * size];
            for (int i = 0; i < dst.Length; i++)
            {
                dst[i] = white;
            }
            for (int y = 0; y < h; y++)
            {
                int shift = (int)Math.Round(t >= 0 ? (h - 1 - y) * t : -y * t);
                Buffer.BlockCopy(pixels, y * src.Width * size, dst, (y * w + shift) * size, src.Width * size);
            }
            return DibTable.Add(depth <= 8
                ? DibTable.FromIndexes(dst, w, h, depth == 1 ? 1 : 8, pal, src.HorizontalResolution, src.VerticalResolution)
                : DibTable.FromBgr(dst, w, h, src.HorizontalResolution, src.VerticalResolution));
        }

        private static byte Lightest(Color[] pal)
        {
            int best = 0;
            for (int i = 1; i < pal.Length; i++)
            {
                if (pal[i].GetBrightness() > pal[best].GetBrightness())
                {
                    best = i;
                }
            }
            return (byte)best;
        }
    }
}
