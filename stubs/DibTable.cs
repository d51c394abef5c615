// Stand-in for the imaging SDK's DIB handles: one process-wide table that maps a handle (a small
// positive number; 0 means failure) to a Bitmap with its resolution. Every stand-in component
// shares it, and each function that changes an image returns a new handle.
namespace ImagingSdkStubs
{
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Drawing.Imaging;
    using System.Runtime.InteropServices;

    public static class DibTable
    {
        private static readonly Dictionary<long, Bitmap> table = new Dictionary<long, Bitmap>();
        private static long next = 1;

        /// <summary>Puts a bitmap in the table; null gives 0.</summary>
        public static long Add(Bitmap bmp)
        {
            if (bmp == null)
            {
                return 0;
            }
            lock (table)
            {
                table[next] = bmp;
                return next++;
            }
        }

        /// <summary>The bitmap behind a handle, or null for 0 or an unknown handle.</summary>
        public static Bitmap Get(long handle)
        {
            lock (table)
            {
                Bitmap bmp;
                return table.TryGetValue(handle, out bmp) ? bmp : null;
            }
        }

        /// <summary>Bits per pixel as the SDK reports them: 1, 4, 8, 16, 24, 32 or 48 (64 counts as 32).</summary>
        public static int Depth(Bitmap bmp)
        {
            return Image.GetPixelFormatSize(bmp.PixelFormat) == 64 ? 32 : Image.GetPixelFormatSize(bmp.PixelFormat);
        }

        /// <summary>A 24-bit copy of any bitmap, with its resolution.</summary>
        public static Bitmap To24(Bitmap src)
        {
            var dst = new Bitmap(src.Width, src.Height, PixelFormat.Format24bppRgb);
            dst.SetResolution(Dpi(src.HorizontalResolution), Dpi(src.VerticalResolution));
            using (var g = Graphics.FromImage(dst))
            {
                g.Clear(Color.White);
                g.DrawImage(src, new Rectangle(0, 0, src.Width, src.Height), 0, 0, src.Width, src.Height, GraphicsUnit.Pixel);
            }
            return dst;
        }

        /// <summary>BGR bytes of the bitmap, 3 a pixel, rows packed without padding.</summary>
        public static byte[] GetBgr(Bitmap src)
        {
            Bitmap b24 = src.PixelFormat == PixelFormat.Format24bppRgb ? src : To24(src);
            var data = b24.LockBits(new Rectangle(0, 0, b24.Width, b24.Height), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb);
            var result = new byte[b24.Width * 3 * b24.Height];
            for (int y = 0; y < b24.Height; y++)
            {
                Marshal.Copy(data.Scan0 + y * data.Stride, result, y * b24.Width * 3, b24.Width * 3);
            }
            b24.UnlockBits(data);
            if (b24 != src)
            {
                b24.Dispose();
            }
            return result;
        }

        /// <summary>A 24-bit bitmap from packed BGR bytes.</summary>
        public static Bitmap FromBgr(byte[] bgr, int width, int height, float dpiX, float dpiY)
        {
            var dst = new Bitmap(width, height, PixelFormat.Format24bppRgb);
            dst.SetResolution(Dpi(dpiX), Dpi(dpiY));
            var data = dst.LockBits(new Rectangle(0, 0, width, height), ImageLockMode.WriteOnly, PixelFormat.Format24bppRgb);
            for (int y = 0; y < height; y++)
            {
                Marshal.Copy(bgr, y * width * 3, data.Scan0 + y * data.Stride, width * 3);
            }
            dst.UnlockBits(data);
            return dst;
        }

        /// <summary>
        /// An indexed bitmap (1, 4 or 8 bits) from one palette index a pixel; palette null gives
        /// black and white for 1 bit and a gray ramp for 4 and 8 bits.
        /// </summary>
        public static Bitmap FromIndexes(byte[] idx, int width, int height, int bits, Color[] palette, float dpiX, float dpiY)
        {
            var fmt = bits == 1 ? PixelFormat.Format1bppIndexed : bits == 4 ? PixelFormat.Format4bppIndexed : PixelFormat.Format8bppIndexed;
            var dst = new Bitmap(width, height, fmt);
            dst.SetResolution(Dpi(dpiX), Dpi(dpiY));
            var pal = dst.Palette;
            for (int i = 0; i < pal.Entries.Length; i++)
            {
                int v = bits == 1 ? i * 255 : bits == 4 ? i * 17 : i;
                pal.Entries[i] = palette != null && i < palette.Length ? palette[i] : Color.FromArgb(v, v, v);
            }
            dst.Palette = pal;
            var data = dst.LockBits(new Rectangle(0, 0, width, height), ImageLockMode.WriteOnly, fmt);
            var row = new byte[data.Stride];
            for (int y = 0; y < height; y++)
            {
                Array.Clear(row, 0, row.Length);
                for (int x = 0; x < width; x++)
                {
                    byte v = idx[y * width + x];
                    if (bits == 1)
                    {
                        if (v != 0)
                        {
                            row[x >> 3] |= (byte)(0x80 >> (x & 7));
                        }
                    }
                    else if (bits == 4)
                    {
                        row[x >> 1] |= (byte)(v << ((x & 1) == 0 ? 4 : 0));
                    }
                    else
                    {
                        row[x] = v;
                    }
                }
                Marshal.Copy(row, 0, data.Scan0 + y * data.Stride, data.Stride);
            }
            dst.UnlockBits(data);
            return dst;
        }

        /// <summary>
        /// One palette index a pixel of a 1, 4 or 8 bit indexed bitmap, rows packed without
        /// padding, with its palette.
        /// </summary>
        public static byte[] GetIndexes(Bitmap src, out Color[] palette)
        {
            int bits = Depth(src);
            palette = src.Palette.Entries;
            var data = src.LockBits(new Rectangle(0, 0, src.Width, src.Height), ImageLockMode.ReadOnly, src.PixelFormat);
            var row = new byte[data.Stride];
            var result = new byte[src.Width * src.Height];
            for (int y = 0; y < src.Height; y++)
            {
                Marshal.Copy(data.Scan0 + y * data.Stride, row, 0, data.Stride);
                for (int x = 0; x < src.Width; x++)
                {
                    int v;
                    if (bits == 1)
                    {
                        v = (row[x >> 3] >> (7 - (x & 7))) & 1;
                    }
                    else if (bits == 4)
                    {
                        v = (row[x >> 1] >> ((x & 1) == 0 ? 4 : 0)) & 15;
                    }
                    else
                    {
                        v = row[x];
                    }
                    result[y * src.Width + x] = (byte)v;
                }
            }
            src.UnlockBits(data);
            return result;
        }

        /// <summary>A copy that keeps the pixel format (indexed formats included) and resolution.</summary>
        public static Bitmap Copy(Bitmap src)
        {
            if (Depth(src) <= 8)
            {
                // libgdiplus's Clone fills the last columns of an indexed image with junk.
                Color[] pal;
                return FromIndexes(GetIndexes(src, out pal), src.Width, src.Height, Depth(src), pal, src.HorizontalResolution, src.VerticalResolution);
            }
            var dst = src.Clone(new Rectangle(0, 0, src.Width, src.Height), src.PixelFormat);
            dst.SetResolution(Dpi(src.HorizontalResolution), Dpi(src.VerticalResolution));
            return dst;
        }

        /// <summary>A resolution as read from a file; none (or an aspect ratio only) counts as 96 dpi.</summary>
        public static float Dpi(float dpi)
        {
            return dpi > 1 ? dpi : 96;
        }
    }
}
