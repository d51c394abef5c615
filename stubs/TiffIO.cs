// Stand-in for the imaging SDK's TIFF engine: reads and writes TIFF pages through
// BitMiracle.LibTiff.NET, with the SDK's compression codes (201 none, 202 PackBits, 203 LZW,
// 204 LZW with differencing, 205 CCITT 1D without EOL, 206 CCITT Group 3 1D, 207 CCITT Group 3 2D,
// 208 CCITT Group 4, 209 JPEG).
namespace ImagingSdkStubs
{
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Drawing.Imaging;
    using System.IO;
    using BitMiracle.LibTiff.Classic;

    public static class TiffIO
    {
        /// <summary>One page as read from a file, with the SDK code of the compression it was written with.</summary>
        public class Page
        {
            public Bitmap Image;
            public int Code;
        }

        static TiffIO()
        {
            Tiff.SetErrorHandler(new QuietHandler());
        }

        private class QuietHandler : TiffErrorHandler
        {
            public override void WarningHandler(Tiff tif, string method, string format, params object[] args)
            {
            }

            public override void WarningHandlerExt(Tiff tif, object clientData, string method, string format, params object[] args)
            {
            }

            public override void ErrorHandler(Tiff tif, string method, string format, params object[] args)
            {
            }

            public override void ErrorHandlerExt(Tiff tif, object clientData, string method, string format, params object[] args)
            {
            }
        }

        public static bool IsTiff(string path)
        {
            try
            {
                using (var fs = new FileStream(path, FileMode.Open, FileAccess.Read))
                {
                    int a = fs.ReadByte(), b = fs.ReadByte();
                    return (a == 'I' && b == 'I') || (a == 'M' && b == 'M');
                }
            }
            catch (Exception)
            {
                return false;
            }
        }

        public static int PageCount(string path)
        {
            if (!IsTiff(path))
            {
                return 0;
            }
            using (var tif = Open(path, "r"))
            {
                return tif == null ? 0 : tif.NumberOfDirectories();
            }
        }

        private static Tiff Open(string path, string mode)
        {
            try
            {
                var fs = mode == "r" ? new FileStream(path, FileMode.Open, FileAccess.Read) : new FileStream(path, FileMode.Create, FileAccess.ReadWrite);
                return Tiff.ClientOpen(path, mode, fs, new TiffStream());
            }
            catch (IOException)
            {
                return null;
            }
            catch (UnauthorizedAccessException)
            {
                return null;
            }
        }

        /// <summary>Every page of a TIFF file; an empty list when it can't be read.</summary>
        public static List<Page> ReadAll(string path)
        {
            var pages = new List<Page>();
            if (!IsTiff(path))
            {
                return pages;
            }
            using (var tif = Open(path, "r"))
            {
                if (tif == null)
                {
                    return pages;
                }
                do
                {
                    pages.Add(ReadCurrent(tif));
                }
                while (tif.ReadDirectory());
            }
            return pages;
        }

        /// <summary>Page n (0-based) of a TIFF file, or null.</summary>
        public static Page Read(string path, int n)
        {
            if (n < 0 || !IsTiff(path))
            {
                return null;
            }
            using (var tif = Open(path, "r"))
            {
                if (tif == null || n >= tif.NumberOfDirectories() || !tif.SetDirectory((short)n))
                {
                    return null;
                }
                return ReadCurrent(tif);
            }
        }

        private static int Int(Tiff tif, TiffTag tag, int def)
        {
            FieldValue[] v = tif.GetField(tag);
            return v == null ? def : v[0].ToInt();
        }

        private static Page ReadCurrent(Tiff tif)
        {
            int w = Int(tif, TiffTag.IMAGEWIDTH, 0);
            int h = Int(tif, TiffTag.IMAGELENGTH, 0);
            int bps = Int(tif, TiffTag.BITSPERSAMPLE, 1);
            int spp = Int(tif, TiffTag.SAMPLESPERPIXEL, 1);
            var photo = (Photometric)Int(tif, TiffTag.PHOTOMETRIC, 0);
            var comp = (Compression)Int(tif, TiffTag.COMPRESSION, 1);
            float dpiX = 96, dpiY = 96;
            FieldValue[] xr = tif.GetField(TiffTag.XRESOLUTION), yr = tif.GetField(TiffTag.YRESOLUTION);
            if (xr != null && yr != null && xr[0].ToFloat() > 0 && yr[0].ToFloat() > 0)
            {
                float unit = Int(tif, TiffTag.RESOLUTIONUNIT, 2) == 3 ? 2.54f : 1f;
                dpiX = xr[0].ToFloat() * unit;
                dpiY = yr[0].ToFloat() * unit;
            }
            int code = ToSdk(comp);
            if (code == 203 && Int(tif, TiffTag.PREDICTOR, 1) == (int)Predictor.HORIZONTAL)
            {
                code = 204;
            }
            if (code == 206 && (Int(tif, TiffTag.GROUP3OPTIONS, 0) & (int)Group3Opt.ENCODING2D) != 0)
            {
                code = 207;
            }
            var page = new Page { Code = code };
            bool indexed = spp == 1 && (bps == 1 || (bps == 8 && comp != Compression.JPEG && comp != Compression.OJPEG))
                && (photo == Photometric.MINISWHITE || photo == Photometric.MINISBLACK || photo == Photometric.PALETTE);
            if (indexed)
            {
                var idx = new byte[w * h];
                var line = new byte[tif.ScanlineSize()];
                for (int y = 0; y < h; y++)
                {
                    tif.ReadScanline(line, y);
                    for (int x = 0; x < w; x++)
                    {
                        int v = bps == 1 ? (line[x >> 3] >> (7 - (x & 7))) & 1 : line[x];
                        if (photo == Photometric.MINISWHITE)
                        {
                            v = (bps == 1 ? 1 : 255) - v;
                        }
                        idx[y * w + x] = (byte)v;
                    }
                }
                Color[] pal = null;
                if (photo == Photometric.PALETTE)
                {
                    FieldValue[] map = tif.GetField(TiffTag.COLORMAP);
                    short[] r = map[0].ToShortArray(), g = map[1].ToShortArray(), b = map[2].ToShortArray();
                    pal = new Color[r.Length];
                    for (int i = 0; i < r.Length; i++)
                    {
                        pal[i] = Color.FromArgb((r[i] >> 8) & 255, (g[i] >> 8) & 255, (b[i] >> 8) & 255);
                    }
                }
                page.Image = DibTable.FromIndexes(idx, w, h, bps, pal, dpiX, dpiY);
                return page;
            }

            var raster = new int[w * h];
            tif.ReadRGBAImageOriented(w, h, raster, Orientation.TOPLEFT);
            bool alpha = spp == 4 && photo == Photometric.RGB;
            var bmp = new Bitmap(w, h, alpha ? PixelFormat.Format32bppArgb : PixelFormat.Format24bppRgb);
            bmp.SetResolution(DibTable.Dpi(dpiX), DibTable.Dpi(dpiY));
            var bgr = new byte[w * h * 3];
            for (int i = 0; i < raster.Length; i++)
            {
                int p = raster[i];
                bgr[i * 3] = (byte)(p >> 16);
                bgr[i * 3 + 1] = (byte)(p >> 8);
                bgr[i * 3 + 2] = (byte)p;
            }
            if (!alpha)
            {
                bmp.Dispose();
                page.Image = DibTable.FromBgr(bgr, w, h, dpiX, dpiY);
                return page;
            }
            var data = bmp.LockBits(new Rectangle(0, 0, w, h), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb);
            var argb = new int[w];
            for (int y = 0; y < h; y++)
            {
                for (int x = 0; x < w; x++)
                {
                    int p = raster[y * w + x];
                    argb[x] = (int)((uint)(p & unchecked((int)0xFF000000)) | (uint)((p & 0xFF) << 16) | (uint)(p & 0xFF00) | (uint)((p >> 16) & 0xFF));
                }
                System.Runtime.InteropServices.Marshal.Copy(argb, 0, data.Scan0 + y * data.Stride, w);
            }
            bmp.UnlockBits(data);
            page.Image = bmp;
            return page;
        }

        /// <summary>The LibTiff compression for one of the SDK's codes; unknown codes write none.</summary>
        public static Compression FromSdk(int code)
        {
            switch (code)
            {
                case 202: return Compression.PACKBITS;
                case 203: return Compression.LZW;
                case 204: return Compression.LZW;
                case 205: return Compression.CCITTRLE;
                case 206: return Compression.CCITTFAX3;
                case 207: return Compression.CCITTFAX3;
                case 208: return Compression.CCITTFAX4;
                case 209: return Compression.JPEG;
                default: return Compression.NONE;
            }
        }

        /// <summary>
        /// Writes pages to a file as one TIFF. sdkCodes holds the SDK compression code of each
        /// page; CCITT codes turn a page into black and white first, JPEG writes a page under 8 bits as LZW.
        /// </summary>
        public static bool WriteAll(string path, IList<Bitmap> images, IList<int> sdkCodes)
        {
            string tmp = path + ".tmp";
            using (var tif = Open(tmp, "w"))
            {
                if (tif == null)
                {
                    return false;
                }
                for (int i = 0; i < images.Count; i++)
                {
                    WritePage(tif, images[i], sdkCodes[i], i, images.Count);
                    if (!tif.WriteDirectory())
                    {
                        return false;
                    }
                }
            }
            File.Copy(tmp, path, true);
            File.Delete(tmp);
            return true;
        }

        /// <summary>
        /// The CCITT data (one strip, first bit in the high bit) of a page made black and white,
        /// coded as the SDK code says (206 Group 3 1D, 207 Group 3 2D, 208 Group 4).
        /// </summary>
        public static byte[] EncodeCcitt(Bitmap bmp, int sdkCode)
        {
            var ms = new MemoryStream();
            using (Tiff tif = Tiff.ClientOpen("ccitt", "w", ms, new TiffStream()))
            {
                WritePage(tif, bmp, sdkCode, 0, 1);
                tif.WriteDirectory();
            }
            using (Tiff tif = Tiff.ClientOpen("ccitt", "r", new MemoryStream(ms.ToArray()), new TiffStream()))
            {
                var raw = new byte[tif.RawStripSize(0)];
                tif.ReadRawStrip(0, raw, 0, raw.Length);
                return raw;
            }
        }

        /// <summary>A black and white bitmap from CCITT data that starts at offset, as EncodeCcitt gives it.</summary>
        public static Bitmap DecodeCcitt(byte[] data, int offset, int width, int height, int sdkCode, float dpi)
        {
            var ms = new MemoryStream();
            using (Tiff tif = Tiff.ClientOpen("ccitt", "w", ms, new TiffStream()))
            {
                tif.SetField(TiffTag.IMAGEWIDTH, width);
                tif.SetField(TiffTag.IMAGELENGTH, height);
                tif.SetField(TiffTag.BITSPERSAMPLE, 1);
                tif.SetField(TiffTag.PHOTOMETRIC, Photometric.MINISWHITE);
                tif.SetField(TiffTag.ROWSPERSTRIP, height);
                tif.SetField(TiffTag.XRESOLUTION, dpi);
                tif.SetField(TiffTag.YRESOLUTION, dpi);
                tif.SetField(TiffTag.COMPRESSION, FromSdk(sdkCode));
                if (sdkCode == 206 || sdkCode == 207)
                {
                    tif.SetField(TiffTag.GROUP3OPTIONS, sdkCode == 207 ? Group3Opt.ENCODING2D : 0);
                }
                tif.WriteRawStrip(0, data, offset, data.Length - offset);
                tif.WriteDirectory();
            }
            using (Tiff tif = Tiff.ClientOpen("ccitt", "r", new MemoryStream(ms.ToArray()), new TiffStream()))
            {
                return ReadCurrent(tif).Image;
            }
        }

        /// <summary>The SDK code of a LibTiff compression, without the predictor and 2-D options.</summary>
        private static int ToSdk(Compression c)
        {
            switch (c)
            {
                case Compression.PACKBITS: return 202;
                case Compression.LZW: return 203;
                case Compression.CCITTRLE: return 205;
                case Compression.CCITTFAX3: return 206;
                case Compression.CCITTFAX4: return 208;
                case Compression.JPEG: return 209;
                default: return 201;
            }
        }

        private static void WritePage(Tiff tif, Bitmap src, int sdkCode, int pageNo, int pageCount)
        {
            Compression comp = FromSdk(sdkCode);
            int depth = DibTable.Depth(src);
            bool ccitt = comp == Compression.CCITTRLE || comp == Compression.CCITTFAX3 || comp == Compression.CCITTFAX4;
            Bitmap bmp = src;
            if (ccitt && depth != 1)
            {
                bmp = ImageOps.ToMono(src);
                depth = 1;
            }
            if (comp == Compression.JPEG && depth < 8)
            {
                comp = Compression.LZW;
            }
            int w = bmp.Width, h = bmp.Height;
            tif.SetField(TiffTag.IMAGEWIDTH, w);
            tif.SetField(TiffTag.IMAGELENGTH, h);
            tif.SetField(TiffTag.XRESOLUTION, bmp.HorizontalResolution);
            tif.SetField(TiffTag.YRESOLUTION, bmp.VerticalResolution);
            tif.SetField(TiffTag.RESOLUTIONUNIT, ResUnit.INCH);
            tif.SetField(TiffTag.PLANARCONFIG, PlanarConfig.CONTIG);
            tif.SetField(TiffTag.ROWSPERSTRIP, h);
            tif.SetField(TiffTag.SUBFILETYPE, FileType.PAGE);
            tif.SetField(TiffTag.PAGENUMBER, pageNo, pageCount);
            tif.SetField(TiffTag.COMPRESSION, comp);
            if (sdkCode == 204)
            {
                tif.SetField(TiffTag.PREDICTOR, Predictor.HORIZONTAL);
            }
            if (comp == Compression.CCITTFAX3)
            {
                tif.SetField(TiffTag.GROUP3OPTIONS, sdkCode == 207 ? Group3Opt.ENCODING2D : 0);
            }
            if (comp == Compression.JPEG)
            {
                tif.SetField(TiffTag.JPEGQUALITY, 75);
            }

            byte[] rows;
            int stride;
            if (depth == 1)
            {
                Color[] pal;
                byte[] idx = DibTable.GetIndexes(bmp, out pal);
                // MINISWHITE: a set bit is black, as fax readers expect.
                bool oneIsWhite = pal.Length > 1 && pal[1].GetBrightness() > pal[0].GetBrightness();
                stride = (w + 7) / 8;
                rows = new byte[stride * h];
                for (int y = 0; y < h; y++)
                {
                    for (int x = 0; x < w; x++)
                    {
                        bool white = (idx[y * w + x] == 1) == oneIsWhite;
                        if (!white)
                        {
                            rows[y * stride + (x >> 3)] |= (byte)(0x80 >> (x & 7));
                        }
                    }
                }
                tif.SetField(TiffTag.BITSPERSAMPLE, 1);
                tif.SetField(TiffTag.SAMPLESPERPIXEL, 1);
                tif.SetField(TiffTag.PHOTOMETRIC, Photometric.MINISWHITE);
                tif.SetField(TiffTag.FILLORDER, FillOrder.MSB2LSB);
            }
            else if ((depth == 8 || depth == 4) && comp != Compression.JPEG)
            {
                Color[] pal;
                rows = DibTable.GetIndexes(bmp, out pal);
                stride = w;
                tif.SetField(TiffTag.BITSPERSAMPLE, 8);
                tif.SetField(TiffTag.SAMPLESPERPIXEL, 1);
                if (ImageOps.IsGray(pal))
                {
                    tif.SetField(TiffTag.PHOTOMETRIC, Photometric.MINISBLACK);
                    for (int i = 0; i < rows.Length; i++)
                    {
                        rows[i] = pal[rows[i]].R;
                    }
                }
                else
                {
                    tif.SetField(TiffTag.PHOTOMETRIC, Photometric.PALETTE);
                    var r = new short[256];
                    var g = new short[256];
                    var b = new short[256];
                    for (int i = 0; i < pal.Length && i < 256; i++)
                    {
                        r[i] = (short)(pal[i].R * 257);
                        g[i] = (short)(pal[i].G * 257);
                        b[i] = (short)(pal[i].B * 257);
                    }
                    tif.SetField(TiffTag.COLORMAP, r, g, b);
                }
            }
            else if (depth == 32)
            {
                stride = w * 4;
                rows = new byte[stride * h];
                var data = bmp.LockBits(new Rectangle(0, 0, w, h), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb);
                var line = new byte[w * 4];
                for (int y = 0; y < h; y++)
                {
                    System.Runtime.InteropServices.Marshal.Copy(data.Scan0 + y * data.Stride, line, 0, w * 4);
                    for (int x = 0; x < w; x++)
                    {
                        rows[y * stride + x * 4] = line[x * 4 + 2];
                        rows[y * stride + x * 4 + 1] = line[x * 4 + 1];
                        rows[y * stride + x * 4 + 2] = line[x * 4];
                        rows[y * stride + x * 4 + 3] = line[x * 4 + 3];
                    }
                }
                bmp.UnlockBits(data);
                tif.SetField(TiffTag.BITSPERSAMPLE, 8);
                tif.SetField(TiffTag.SAMPLESPERPIXEL, 4);
                tif.SetField(TiffTag.EXTRASAMPLES, 1, new short[] { (short)ExtraSample.UNASSALPHA });
                tif.SetField(TiffTag.PHOTOMETRIC, Photometric.RGB);
            }
            else
            {
                rows = DibTable.GetBgr(bmp);
                stride = w * 3;
                for (int i = 0; i < rows.Length; i += 3)
                {
                    byte t = rows[i];
                    rows[i] = rows[i + 2];
                    rows[i + 2] = t;
                }
                tif.SetField(TiffTag.BITSPERSAMPLE, 8);
                tif.SetField(TiffTag.SAMPLESPERPIXEL, 3);
                tif.SetField(TiffTag.PHOTOMETRIC, Photometric.RGB);
            }
            var row = new byte[stride];
            for (int y = 0; y < h; y++)
            {
                Buffer.BlockCopy(rows, y * stride, row, 0, stride);
                tif.WriteScanline(row, y);
            }
            if (bmp != src)
            {
                bmp.Dispose();
            }
        }
    }
}
