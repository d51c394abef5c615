// Stand-in for the imaging SDK's readers of the formats System.Drawing and LibTiff.NET don't serve:
// CALS type 1, CCITT raw (.RAW) and IBM MMR (.ICA) (CCITT data decoded by TiffIO), PCX and DCX, TGA,
// WMF and EMF (the DIB record they hold), clipboard files (their CF_DIB) and text (drawn on pages).
// ColorFax (.FAX) files are JPEG data, which System.Drawing reads. The RAW and ICA files the
// stand-in writes hold the CCITT data behind an 8-byte header of little-endian 16-bit numbers (SDK
// compression code, width, height, dpi): data without one would not tell the page width.
namespace ImagingSdkStubs
{
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Drawing.Imaging;
    using System.IO;
    using System.Text;

    public static class Codecs
    {
        private const int LinesPerPage = 60;
        private static readonly string[] Known = { ".cal", ".raw", ".ica", ".pcx", ".dcx", ".tga", ".wmf", ".emf", ".clp", ".txt" };

        /// <summary>Pages in a file of one of these formats, or -1 when it is none of them.</summary>
        public static int PageCount(string path)
        {
            string ext = Path.GetExtension(path).ToLowerInvariant();
            if (ext == ".dcx")
            {
                return DcxOffsets(File.ReadAllBytes(path)).Count;
            }
            return ext == ".txt" ? (Lines(File.ReadAllBytes(path)).Length + LinesPerPage - 1) / LinesPerPage : -1;
        }

        /// <summary>Page n of a file of one of these formats, or null.</summary>
        public static Bitmap Load(string path, int page)
        {
            string ext = Path.GetExtension(path).ToLowerInvariant();
            if (Array.IndexOf(Known, ext) < 0)
            {
                return null;
            }
            byte[] b = File.ReadAllBytes(path);
            if (ext == ".dcx")
            {
                List<int> at = DcxOffsets(b);
                return page < at.Count ? Pcx(b, at[page]) : null;
            }
            if (ext == ".txt")
            {
                return Text(b, page);
            }
            if (page != 0)
            {
                return null;
            }
            switch (ext)
            {
                case ".cal": return Cals(b);
                case ".raw":
                case ".ica": return TiffIO.DecodeCcitt(b, 8, U16(b, 2), U16(b, 4), U16(b, 0), U16(b, 6));
                case ".pcx": return Pcx(b, 0);
                case ".tga": return Tga(b);
                case ".clp": return Clp(b);
                default: return Metafile(b);
            }
        }

        public static int U16(byte[] b, int at)
        {
            return b[at] | (b[at + 1] << 8);
        }

        public static int I32(byte[] b, int at)
        {
            return BitConverter.ToInt32(b, at);
        }

        /// <summary>
        /// CALS type 1: 128-byte text records (rorient, rpelcnt, rdensty among them) filling 2048
        /// bytes, then Group 4 data of the raster, turned by the pel path angle; turned back here.
        /// </summary>
        private static Bitmap Cals(byte[] b)
        {
            string head = Encoding.ASCII.GetString(b, 0, 2048);
            int[] pels = Numbers(head, "rpelcnt", 0);
            Bitmap bmp = TiffIO.DecodeCcitt(b, 2048, pels[0], pels[1], 208, Numbers(head, "rdensty", 200)[0]);
            bmp.RotateFlip((RotateFlipType)((4 - Numbers(head, "rorient", 0)[0] / 90) % 4));
            return bmp;
        }

        /// <summary>The numbers in the header record that starts with name, or def when there is none.</summary>
        private static int[] Numbers(string head, string name, int def)
        {
            int i = head.IndexOf(name + ":", StringComparison.Ordinal);
            if (i < 0)
            {
                return new[] { def, def };
            }
            i += name.Length + 1;
            string text = head.Substring(i, (i / 128 + 1) * 128 - i);
            return Array.ConvertAll(text.Split(new[] { ',', ' ' }, StringSplitOptions.RemoveEmptyEntries), int.Parse);
        }

        /// <summary>Offsets of the PCX pages a DCX file lists after its 0x3ADE68B1 mark.</summary>
        public static List<int> DcxOffsets(byte[] b)
        {
            var at = new List<int>();
            for (int i = 4; I32(b, 0) == 0x3ADE68B1 && i < 4100 && I32(b, i) != 0; i += 4)
            {
                at.Add(I32(b, i));
            }
            return at;
        }

        /// <summary>
        /// A PCX image (run-length coded scan lines) at offset at: 1 plane of 1 bit (colours in the
        /// header), 1 plane of 8 bits (palette after the data) or 3 planes of 8 bits (red, green, blue).
        /// </summary>
        private static Bitmap Pcx(byte[] b, int at)
        {
            int bits = b[at + 3], w = U16(b, at + 8) - U16(b, at + 4) + 1, h = U16(b, at + 10) - U16(b, at + 6) + 1;
            int dpi = U16(b, at + 12), planes = b[at + 65], bpl = U16(b, at + 66), pos = at + 128;
            var line = new byte[planes * bpl];
            var px = new byte[w * h * (planes == 3 ? 3 : 1)];
            for (int y = 0; y < h; y++)
            {
                for (int n = 0; n < line.Length; pos++)
                {
                    int count = b[pos] >= 0xC0 ? b[pos++] & 0x3F : 1;
                    for (; count > 0; count--)
                    {
                        line[n++] = b[pos];
                    }
                }
                for (int x = 0; x < w; x++)
                {
                    if (planes == 3)
                    {
                        for (int c = 0; c < 3; c++)
                        {
                            px[(y * w + x) * 3 + 2 - c] = line[c * bpl + x];
                        }
                    }
                    else
                    {
                        px[y * w + x] = (byte)(bits == 1 ? (line[x >> 3] >> (7 - (x & 7))) & 1 : line[x]);
                    }
                }
            }
            if (planes == 3)
            {
                return DibTable.FromBgr(px, w, h, dpi, dpi);
            }
            Color[] pal = bits == 1 ? new[] { Color.FromArgb(b[at + 16], b[at + 17], b[at + 18]), Color.FromArgb(b[at + 19], b[at + 20], b[at + 21]) } : null;
            if (bits == 8 && pos + 769 <= b.Length && b[pos] == 0x0C)
            {
                pal = new Color[256];
                for (int i = 0; i < 256; i++)
                {
                    pal[i] = Color.FromArgb(b[pos + 1 + i * 3], b[pos + 2 + i * 3], b[pos + 3 + i * 3]);
                }
            }
            return DibTable.FromIndexes(px, w, h, bits, pal, dpi, dpi);
        }

        /// <summary>An uncompressed true-colour TGA (type 2, 24 or 32 bits), rows from the bottom unless descriptor bit 5 says top.</summary>
        private static Bitmap Tga(byte[] b)
        {
            int w = U16(b, 12), h = U16(b, 14), size = b[16] / 8, pos = 18 + b[0];
            bool top = (b[17] & 0x20) != 0;
            if (b[2] != 2 || size < 3)
            {
                return null;
            }
            var bgr = new byte[w * h * 3];
            for (int y = 0; y < h; y++)
            {
                for (int x = 0; x < w; x++)
                {
                    Buffer.BlockCopy(b, pos + ((top ? y : h - 1 - y) * w + x) * size, bgr, (y * w + x) * 3, 3);
                }
            }
            return DibTable.FromBgr(bgr, w, h, 96, 96);
        }

        /// <summary>
        /// The picture of a metafile holding a DIB record, played into 24 bits: an enhanced
        /// metafile's EMR_STRETCHDIBITS, or a Windows metafile's META_STRETCHDIB (after the
        /// placeable header when there is one).
        /// </summary>
        public static Bitmap Metafile(byte[] b)
        {
            Bitmap dib = null;
            if (b.Length > 44 && I32(b, 40) == 0x464D4520)
            {
                for (int at = 0; dib == null && at < b.Length && I32(b, at) != 14 && I32(b, at + 4) > 0; at += I32(b, at + 4))
                {
                    if (I32(b, at) == 81)
                    {
                        var packed = new byte[I32(b, at + 52) + I32(b, at + 60)];
                        Buffer.BlockCopy(b, at + I32(b, at + 48), packed, 0, I32(b, at + 52));
                        Buffer.BlockCopy(b, at + I32(b, at + 56), packed, I32(b, at + 52), I32(b, at + 60));
                        dib = Dib(packed, 0, packed.Length);
                    }
                }
            }
            else
            {
                int at = I32(b, 0) == unchecked((int)0x9AC6CDD7) ? 22 : 0;
                for (at += U16(b, at + 2) * 2; dib == null && at < b.Length && U16(b, at + 4) != 0 && I32(b, at) > 0; at += I32(b, at) * 2)
                {
                    if (U16(b, at + 4) == 0x0F43)
                    {
                        dib = Dib(b, at + 28, I32(b, at) * 2 - 28);
                    }
                }
            }
            return dib == null ? null : DibTable.To24(dib);
        }

        /// <summary>The CF_DIB entry of a clipboard file (0xC350, entries of 89 bytes: id, length, offset, name).</summary>
        private static Bitmap Clp(byte[] b)
        {
            for (int i = 0, at = 4; U16(b, 0) == 0xC350 && i < U16(b, 2); i++, at += 89)
            {
                if (U16(b, at) == 8)
                {
                    return Dib(b, I32(b, at + 6), I32(b, at + 2));
                }
            }
            return null;
        }

        /// <summary>A packed DIB (header, colours, bits) read as the BMP file it becomes with a file header.</summary>
        private static Bitmap Dib(byte[] b, int at, int length)
        {
            int bits = U16(b, at + 14), used = I32(b, at + 32);
            int colors = used != 0 ? used : bits <= 8 ? 1 << bits : 0;
            var file = new byte[14 + length];
            file[0] = (byte)'B';
            file[1] = (byte)'M';
            BitConverter.GetBytes(file.Length).CopyTo(file, 2);
            BitConverter.GetBytes(14 + I32(b, at) + colors * 4 + (I32(b, at + 16) == 3 ? 12 : 0)).CopyTo(file, 10);
            Buffer.BlockCopy(b, at, file, 14, length);
            return ImageIO.LoadGdi(file);
        }

        private static string[] Lines(byte[] b)
        {
            return Encoding.UTF8.GetString(b).Replace("\r", "").TrimEnd('\n').Split('\n');
        }

        /// <summary>Page n of a text file: 60 lines drawn in a fixed-pitch font on a white letter page at 96 dpi.</summary>
        private static Bitmap Text(byte[] b, int page)
        {
            string[] lines = Lines(b);
            if (page * LinesPerPage >= lines.Length)
            {
                return null;
            }
            var bmp = new Bitmap(816, 1056, PixelFormat.Format24bppRgb);
            using (Graphics g = Graphics.FromImage(bmp))
            using (var font = new Font(FontFamily.GenericMonospace, 10))
            {
                g.Clear(Color.White);
                for (int i = 0; i < LinesPerPage && page * LinesPerPage + i < lines.Length; i++)
                {
                    g.DrawString(lines[page * LinesPerPage + i], font, Brushes.Black, 48, 48 + i * 16);
                }
            }
            return bmp;
        }
    }
}
