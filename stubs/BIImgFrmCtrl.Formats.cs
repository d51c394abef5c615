// Stand-in for the imaging SDK's image-format component (ProgId BIIMGFRM.BIImgFrmCtrl.1), its other
// formats: PCX, DCX (PCX pages listed after a header), TGA and ColorFax (JPEG data); Codecs reads them.
namespace BIIMGFRM
{
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.IO;
    using ImagingSdkStubs;

    public partial class BIImgFrmCtrl
    {
        /// <summary>Writes a DCX file without pages; pageNumber gets 0, where the first page goes.</summary>
        public bool MakeDCXFile(string fileName, ref short pageNumber)
        {
            var head = new byte[4100];
            BitConverter.GetBytes(0x3ADE68B1).CopyTo(head, 0);
            pageNumber = 0;
            return Write(fileName, head);
        }

        /// <summary>Puts the DIB as PCX page pageNumber (0-based) into a DCX file, over the page there if any.</summary>
        public bool SaveDIBInDCXFormat(string fileName, long hDib, short pageNumber)
        {
            Bitmap src = DibTable.Get(hDib);
            byte[] old = File.Exists(fileName) ? File.ReadAllBytes(fileName) : new byte[0];
            List<int> at = old.Length >= 4100 ? Codecs.DcxOffsets(old) : new List<int>();
            if (src == null || pageNumber < 0 || pageNumber > at.Count || at.Count == 1023)
            {
                return false;
            }
            var pages = new List<byte[]>();
            for (int i = 0; i < at.Count; i++)
            {
                int end = i + 1 < at.Count ? at[i + 1] : old.Length;
                pages.Add(new byte[end - at[i]]);
                Buffer.BlockCopy(old, at[i], pages[i], 0, end - at[i]);
            }
            if (pageNumber < pages.Count)
            {
                pages.RemoveAt(pageNumber);
            }
            pages.Insert(pageNumber, Pcx(src));
            var file = new MemoryStream();
            file.Write(BitConverter.GetBytes(0x3ADE68B1), 0, 4);
            for (int i = 0, offset = 4100; i < 1024; i++)
            {
                file.Write(BitConverter.GetBytes(i < pages.Count ? offset : 0), 0, 4);
                offset += i < pages.Count ? pages[i].Length : 0;
            }
            foreach (byte[] page in pages)
            {
                file.Write(page, 0, page.Length);
            }
            return Write(fileName, file.ToArray());
        }

        public bool SaveDIBInPCXFormat(string fileName, long hDib, short compression)
        {
            Bitmap src = DibTable.Get(hDib);
            return src != null && Write(fileName, Pcx(src));
        }

        /// <summary>
        /// A PCX image, run-length coded: 1 plane of 1 bit (header palette: black, white) for a black and white
        /// DIB, 1 plane of 8 bits with a 256-colour palette at the end for 4 and 8 bits, else 3 planes
        /// of 8 bits (red, green, blue lines).
        /// </summary>
        private static byte[] Pcx(Bitmap src)
        {
            int depth = DibTable.Depth(src), w = src.Width, h = src.Height;
            int bits = depth == 1 ? 1 : 8, planes = depth > 8 ? 3 : 1, bpl = ((bits == 1 ? (w + 7) / 8 : w) + 1) & ~1;
            var o = new MemoryStream();
            var head = new byte[128];
            head[0] = 10;
            head[1] = 5;
            head[2] = 1;
            head[3] = (byte)bits;
            int dpi = (int)src.HorizontalResolution;
            int[] words = { 0, 0, w - 1, h - 1, dpi, dpi };
            for (int i = 0; i < words.Length; i++)
            {
                BitConverter.GetBytes((ushort)words[i]).CopyTo(head, 4 + i * 2);
            }
            head[19] = head[20] = head[21] = 255;
            head[65] = (byte)planes;
            BitConverter.GetBytes((ushort)bpl).CopyTo(head, 66);
            head[68] = 1;
            o.Write(head, 0, 128);
            Color[] pal = null;
            byte[] px = planes == 3 ? DibTable.GetBgr(src) : DibTable.GetIndexes(src, out pal);
            var line = new byte[bpl];
            for (int y = 0; y < h; y++)
            {
                for (int c = 0; c < planes; c++)
                {
                    Array.Clear(line, 0, bpl);
                    for (int x = 0; x < w; x++)
                    {
                        if (bits == 1)
                        {
                            line[x >> 3] |= (byte)(pal[px[y * w + x]].GetBrightness() >= 0.5f ? 0x80 >> (x & 7) : 0);
                        }
                        else
                        {
                            line[x] = planes == 3 ? px[(y * w + x) * 3 + 2 - c] : px[y * w + x];
                        }
                    }
                    for (int x = 0; x < bpl;)
                    {
                        int n = 1;
                        while (n < 63 && x + n < bpl && line[x + n] == line[x])
                        {
                            n++;
                        }
                        if (n > 1 || line[x] >= 0xC0)
                        {
                            o.WriteByte((byte)(0xC0 | n));
                        }
                        o.WriteByte(line[x]);
                        x += n;
                    }
                }
            }
            if (bits == 8 && planes == 1)
            {
                o.WriteByte(12);
                for (int i = 0; i < 256; i++)
                {
                    Color c = i < pal.Length ? pal[i] : Color.Black;
                    o.Write(new[] { c.R, c.G, c.B }, 0, 3);
                }
            }
            return o.ToArray();
        }

        /// <summary>
        /// Writes an uncompressed 24-bit TGA (type 2); rows go from the bottom when bottomUp is set,
        /// else from the top. The caller's compress flag (False) asks for no run-length coding.
        /// </summary>
        public bool SaveDIBInTGAFormat(string fileName, long hDib, bool compress, bool bottomUp)
        {
            Bitmap src = DibTable.Get(hDib);
            if (src == null)
            {
                return false;
            }
            int w = src.Width, h = src.Height;
            byte[] bgr = DibTable.GetBgr(src);
            var file = new byte[18 + bgr.Length];
            file[2] = 2;
            BitConverter.GetBytes((ushort)w).CopyTo(file, 12);
            BitConverter.GetBytes((ushort)h).CopyTo(file, 14);
            file[16] = 24;
            file[17] = (byte)(bottomUp ? 0 : 0x20);
            for (int y = 0; y < h; y++)
            {
                Buffer.BlockCopy(bgr, (bottomUp ? h - 1 - y : y) * w * 3, file, 18 + y * w * 3, w * 3);
            }
            return Write(fileName, file);
        }

        /// <summary>Writes a ColorFax file: JPEG data of that quality. Returns 0 on success, 1 on failure.</summary>
        public int SaveDIBInColorFaxJPEG(string fileName, long hDib, int quality)
        {
            return SaveDIBInJPEGFile(fileName, hDib, quality);
        }

        private static bool Write(string fileName, byte[] bytes)
        {
            try
            {
                File.WriteAllBytes(fileName, bytes);
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}
