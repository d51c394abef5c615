// Stand-in for the imaging SDK's DIB component (ProgId BIDIB.BIDIBCtrl.1), its metafile and clipboard
// files: a Windows metafile (META_STRETCHDIB) or enhanced metafile (EMR_STRETCHDIBITS) holding one
// 24-bit DIB record, a clipboard file holding the DIB as CF_DIB; Codecs reads them back.
namespace BIDIB
{
    using System;
    using System.Drawing;
    using System.IO;
    using ImagingSdkStubs;

    public partial class BIDIBCtrl
    {
        /// <summary>The DIB as a 24-bit packed DIB: BITMAPINFOHEADER, then rows from the bottom, each padded to 4 bytes.</summary>
        private static byte[] PackedDib(Bitmap src)
        {
            int w = src.Width, h = src.Height, stride = (w * 3 + 3) & ~3;
            byte[] bgr = DibTable.GetBgr(src);
            var dib = new byte[40 + stride * h];
            int[] head = { 40, w, h, 1 | (24 << 16), 0, stride * h, (int)(src.HorizontalResolution / 0.0254), (int)(src.VerticalResolution / 0.0254) };
            for (int i = 0; i < head.Length; i++)
            {
                BitConverter.GetBytes(head[i]).CopyTo(dib, i * 4);
            }
            for (int y = 0; y < h; y++)
            {
                Buffer.BlockCopy(bgr, (h - 1 - y) * w * 3, dib, 40 + y * stride, w * 3);
            }
            return dib;
        }

        private static void Put(BinaryWriter o, params int[] values)
        {
            foreach (int v in values)
            {
                o.Write(v);
            }
        }

        private static void Put16(BinaryWriter o, params int[] values)
        {
            foreach (int v in values)
            {
                o.Write((short)v);
            }
        }

        private static bool WriteFile(string fileName, MemoryStream data)
        {
            try
            {
                File.WriteAllBytes(fileName, data.ToArray());
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Writes a placeable Windows metafile: the placeable header (bounds in pixels at the DIB's
        /// dpi), the metafile header, one META_STRETCHDIB record of the 24-bit DIB, the end record.
        /// </summary>
        public bool SaveDIBIntoMetaFile(string fileName, long hDib)
        {
            Bitmap src = DibTable.Get(hDib);
            if (src == null)
            {
                return false;
            }
            int w = src.Width, h = src.Height;
            byte[] dib = PackedDib(src);
            var ms = new MemoryStream();
            var o = new BinaryWriter(ms);
            var placeable = new short[] { unchecked((short)0xCDD7), unchecked((short)0x9AC6), 0, 0, 0, (short)w, (short)h, (short)src.HorizontalResolution, 0, 0 };
            short sum = 0;
            foreach (short s in placeable)
            {
                o.Write(s);
                sum ^= s;
            }
            o.Write(sum);
            int record = (28 + dib.Length) / 2;
            Put16(o, 1, 9, 0x300);
            Put(o, 9 + record + 3);
            Put16(o, 0);
            Put(o, record);
            Put16(o, 0);
            Put(o, record);
            Put16(o, 0x0F43);
            Put(o, 0x00CC0020);
            Put16(o, 0, h, w, 0, 0, h, w, 0, 0);
            o.Write(dib);
            Put(o, 3);
            Put16(o, 0);
            return WriteFile(fileName, ms);
        }

        /// <summary>
        /// Writes an enhanced metafile: the header (bounds in pixels, frame in 0.01 mm at the DIB's
        /// dpi), one EMR_STRETCHDIBITS record of the 24-bit DIB, the end record.
        /// </summary>
        public bool SaveDIBIntoEnhMetaFile(string fileName, long hDib)
        {
            Bitmap src = DibTable.Get(hDib);
            if (src == null)
            {
                return false;
            }
            int w = src.Width, h = src.Height;
            int mmW = (int)(w * 25.4 / src.HorizontalResolution), mmH = (int)(h * 25.4 / src.VerticalResolution);
            byte[] dib = PackedDib(src);
            var ms = new MemoryStream();
            var o = new BinaryWriter(ms);
            Put(o, 1, 88, 0, 0, w - 1, h - 1, 0, 0, mmW * 100, mmH * 100, 0x464D4520, 0x10000, 88 + 80 + dib.Length + 20, 3, 1, 0, 0, 0, w, h, Math.Max(1, mmW), Math.Max(1, mmH));
            Put(o, 81, 80 + dib.Length, 0, 0, w - 1, h - 1, 0, 0, 0, 0, w, h, 80, 40, 120, dib.Length - 40, 0, 0x00CC0020, w, h);
            o.Write(dib);
            Put(o, 14, 20, 0, 16, 20);
            return WriteFile(fileName, ms);
        }

        /// <summary>Writes a clipboard file (0xC350) with one entry: the DIB as CF_DIB (8), 24 bits.</summary>
        public bool SaveClipboardFormat(string fileName, long hDib)
        {
            Bitmap src = DibTable.Get(hDib);
            if (src == null)
            {
                return false;
            }
            byte[] dib = PackedDib(src);
            var ms = new MemoryStream();
            var o = new BinaryWriter(ms);
            Put16(o, 0xC350, 1, 8);
            Put(o, dib.Length, 4 + 89);
            o.Write(new byte[79]);
            o.Write(dib);
            return WriteFile(fileName, ms);
        }

        /// <summary>The picture of a metafile (Windows or enhanced) as a new 24-bit DIB, or 0.</summary>
        public long LoadMetaFileIntoBitmap(string fileName)
        {
            try
            {
                return DibTable.Add(Codecs.Metafile(File.ReadAllBytes(fileName)));
            }
            catch (Exception)
            {
                return 0;
            }
        }
    }
}
