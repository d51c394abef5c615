// Stand-in for the imaging SDK's TIFF component (ProgId BITIFF.BITiffCtrl.1), its fax formats: CALS
// type 1, CCITT raw (.RAW) and IBM MMR (.ICA) files (CCITT data coded by TiffIO, read back by
// Codecs) and the GammaLink, Bicom/NMS and Dialogic TIFFs (black and white CCITT Group 3 pages).
namespace BITIFF
{
    using System;
    using System.Drawing;
    using System.IO;
    using System.Text;
    using ImagingSdkStubs;

    public partial class BITiffCtrl
    {
        /// <summary>
        /// Writes a CALS type 1 file: 128-byte header records (rorient holds pelPath and
        /// lineProgression) filling 2048 bytes, then Group 4 data of the picture made black and white
        /// and turned pelPath degrees clockwise (0, 90, 180 or 270), as rorient tells a reader.
        /// </summary>
        public bool SaveCALS(string fileName, long hDib, int pelPath, int lineProgression, bool showProgress)
        {
            Bitmap src = DibTable.Get(hDib);
            if (src == null)
            {
                return Fail(2);
            }
            using (Bitmap bmp = DibTable.Copy(src))
            {
                bmp.RotateFlip((RotateFlipType)(pelPath / 90 % 4));
                var head = new StringBuilder();
                foreach (string record in new[]
                {
                    "srcdocid: NONE", "dstdocid: NONE", "txtfilid: NONE", "figid: NONE", "srcgph: NONE", "doccls: NONE", "rtype: 1",
                    string.Format("rorient: {0:000},{1:000}", pelPath, lineProgression),
                    string.Format("rpelcnt: {0:000000},{1:000000}", bmp.Width, bmp.Height),
                    string.Format("rdensty: {0:0000}", (int)src.HorizontalResolution), "notes: NONE",
                })
                {
                    head.Append(record.PadRight(128));
                }
                return WriteFile(fileName, Encoding.ASCII.GetBytes(head.ToString().PadRight(2048)), TiffIO.EncodeCcitt(bmp, 208));
            }
        }

        /// <summary>Writes a CCITT raw file in the SDK compression (206, 207 or 208); see Codecs for its header.</summary>
        public bool EncodeCcittImage(string fileName, long hDib, short compression)
        {
            Bitmap bmp = DibTable.Get(hDib);
            if (bmp == null || compression < 206 || compression > 208)
            {
                return Fail(2);
            }
            var head = new byte[8];
            int[] values = { compression, bmp.Width, bmp.Height, (int)bmp.HorizontalResolution };
            for (int i = 0; i < 4; i++)
            {
                BitConverter.GetBytes((ushort)values[i]).CopyTo(head, i * 2);
            }
            return WriteFile(fileName, head, TiffIO.EncodeCcitt(bmp, compression));
        }

        /// <summary>Writes an IBM MMR file: the same CCITT data and header as a CCITT raw file.</summary>
        public bool EncodeMMRImage(string fileName, long hDib, short compression)
        {
            return EncodeCcittImage(fileName, hDib, compression);
        }

        private bool WriteFile(string fileName, byte[] head, byte[] data)
        {
            try
            {
                using (var fs = new FileStream(fileName, FileMode.Create))
                {
                    fs.Write(head, 0, head.Length);
                    fs.Write(data, 0, data.Length);
                }
                lastError = 0;
                return true;
            }
            catch (IOException)
            {
                return Fail(1);
            }
            catch (UnauthorizedAccessException)
            {
                return Fail(1);
            }
        }

        /// <summary>Writes a GammaLink fax TIFF page (Group 3 1D), after the file's pages with append.</summary>
        public bool SaveDIBInGammaTiffFile(string fileName, long hDib, bool append)
        {
            return SaveDIBInTiffFormat(fileName, hDib, 206, append);
        }

        /// <summary>Writes a Bicom/NMS fax TIFF (Group 3 1D).</summary>
        public bool SaveDIBInBicomTiffFile(string fileName, long hDib)
        {
            return SaveDIBInTiffFormat(fileName, hDib, 206, false);
        }

        /// <summary>Writes a Dialogic fax TIFF in the given CCITT compression.</summary>
        public bool SaveDIBInDialogicTiffFile(string fileName, long hDib, int compression)
        {
            return SaveDIBInTiffFormat(fileName, hDib, compression, false);
        }

        /// <summary>Rewrites the file, each page's PAGENUMBER tag then holding its index and the page count.</summary>
        public bool UpdatePageNumbers(string fileName)
        {
            return ReorderTiffFile(fileName);
        }
    }
}
