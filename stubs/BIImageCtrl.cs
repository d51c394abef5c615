// Stand-in for the imaging SDK's image-processing control (ProgId BIIMAGE.BIImageCtrl.1): colour-space
// conversions of single values, buffers and DIBs, colour adjustments (asking for their values in
// the SDK's dialog, ValuesDialog), convolution, dithers, channel split, version and last error.
// Images are DibTable handles; each function that changes an image returns a new handle, 0 on
// failure with the reason in GetLastColorConvertError.
namespace BIIMAGE
{
    using System;
    using System.Drawing;
    using System.Drawing.Imaging;
    using System.IO;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;
    using BIIMAGELib;
    using ImagingSdkStubs;

    [ProgId("BIIMAGE.BIImageCtrl.1")]
    public class BIImageCtrl : _DBIImage
    {
        // Colour spaces by their ColorFormats number, with the value ranges of the short values
        // (XtoY conversions, ConvertColorSpace). A DIB in a space (ConvertDIBColorSpace,
        // SplitColorChannels) holds each component mapped linearly from its range to 0..255.
        //   1 RGB   R, G, B 0..255
        //   2 YUV   Y 0..255, U -112..112, V -157..157    U = 0.492 (B - Y), V = 0.877 (R - Y)
        //   3 CMY   C, M, Y 0..255                        C = 255 - R ...
        //   4 CMYK  C, M, Y, K 0..255                     K = min(C, M, Y), taken off C, M and Y
        //   5 YIQ   Y 0..255, I -152..152, Q -134..134    NTSC
        //   6 HSV   H 0..360 degrees, S 0..255, V 0..255  V = max(R, G, B)
        //   7 HSI   H 0..360 degrees, S 0..255, I 0..255  I = (R + G + B) / 3, S = 1 - min / I
        //   8 XYZ   X 0..951, Y 0..1000, Z 0..1089        CIE XYZ of sRGB; D65 white 950.5, 1000, 1089
        //   9 LAB   L 0..100, a, b -128..127              CIE L*a*b* with that white
        // Y of YUV and YIQ is 0.299 R + 0.587 G + 0.114 B; HSV and HSI share the hexagonal hue.
        // Every conversion goes through RGB; RGB results are clipped to 0..255.
        private const int RGB = 1, YUV = 2, CMY = 3, CMYK = 4, YIQ = 5, HSV = 6, HSI = 7, XYZ = 8, LAB = 9;

        // GetLastColorConvertError: 0 none, 1 no image behind the handle, 2 a value out of range
        // (format, bit count, matrix, size, kernel), 3 cancelled in the dialog, 7 no dialog could be shown.
        private const int NoImage = 1, BadValue = 2, Cancelled = 3, DisplayError = (int)ColorConvertErrors.hscDisplayError;

        private const double Xn = 950.5, Yn = 1000, Zn = 1089;

        private sealed class Space
        {
            public readonly double[] Min, Max;
            public readonly Func<double[], double[]> FromRgb, ToRgb;

            public Space(double[] min, double[] max, Func<double[], double[]> fromRgb, Func<double[], double[]> toRgb)
            {
                Min = min;
                Max = max;
                FromRgb = fromRgb;
                ToRgb = toRgb;
            }
        }

        private static readonly Space[] Spaces =
        {
            null,
            new Space(new double[] { 0, 0, 0 }, new double[] { 255, 255, 255 }, c => c, c => c),
            new Space(new double[] { 0, -112, -157 }, new double[] { 255, 112, 157 },
                c => new[] { Luma(c), 0.492 * (c[2] - Luma(c)), 0.877 * (c[0] - Luma(c)) },
                c => { double r = c[0] + c[2] / 0.877, b = c[0] + c[1] / 0.492; return new[] { r, (c[0] - 0.299 * r - 0.114 * b) / 0.587, b }; }),
            new Space(new double[] { 0, 0, 0 }, new double[] { 255, 255, 255 },
                c => new[] { 255 - c[0], 255 - c[1], 255 - c[2] },
                c => new[] { 255 - c[0], 255 - c[1], 255 - c[2] }),
            new Space(new double[] { 0, 0, 0, 0 }, new double[] { 255, 255, 255, 255 },
                c => { double k = 255 - Math.Max(c[0], Math.Max(c[1], c[2])); return new[] { 255 - c[0] - k, 255 - c[1] - k, 255 - c[2] - k, k }; },
                c => new[] { 255 - c[0] - c[3], 255 - c[1] - c[3], 255 - c[2] - c[3] }),
            new Space(new double[] { 0, -152, -134 }, new double[] { 255, 152, 134 },
                c => new[] { Luma(c), 0.596 * c[0] - 0.274 * c[1] - 0.322 * c[2], 0.211 * c[0] - 0.523 * c[1] + 0.312 * c[2] },
                c => new[] { c[0] + 0.956 * c[1] + 0.621 * c[2], c[0] - 0.272 * c[1] - 0.647 * c[2], c[0] - 1.106 * c[1] + 1.703 * c[2] }),
            new Space(new double[] { 0, 0, 0 }, new double[] { 360, 255, 255 }, c => HueSpace(c, false), c => FromHueSpace(c, false)),
            new Space(new double[] { 0, 0, 0 }, new double[] { 360, 255, 255 }, c => HueSpace(c, true), c => FromHueSpace(c, true)),
            new Space(new double[] { 0, 0, 0 }, new double[] { Xn, Yn, Zn }, Xyz, FromXyz),
            new Space(new double[] { 0, -128, -128 }, new double[] { 100, 127, 127 }, c => Lab(Xyz(c)), c => FromXyz(FromLab(c))),
        };

        // Error-diffusion kernels: the divisor, then (dx, dy, weight) for each pixel ahead.
        private static readonly int[] FloydSteinberg = { 16, 1, 0, 7, -1, 1, 3, 0, 1, 5, 1, 1, 1 };
        private static readonly int[] JarvisJudiceNinke = { 48, 1, 0, 7, 2, 0, 5, -2, 1, 3, -1, 1, 5, 0, 1, 7, 1, 1, 5, 2, 1, 3, -2, 2, 1, -1, 2, 3, 0, 2, 5, 1, 2, 3, 2, 2, 1 };
        private static readonly int[] Stucki = { 42, 1, 0, 8, 2, 0, 4, -2, 1, 2, -1, 1, 4, 0, 1, 8, 1, 1, 4, 2, 1, 2, -2, 2, 1, -1, 2, 2, 0, 2, 4, 1, 2, 2, 2, 2, 1 };
        private static readonly int[] Burkes = { 32, 1, 0, 8, 2, 0, 4, -2, 1, 2, -1, 1, 4, 0, 1, 8, 1, 1, 4, 2, 1, 2 };
        private static readonly int[] Sierra = { 32, 1, 0, 5, 2, 0, 3, -2, 1, 2, -1, 1, 4, 0, 1, 5, 1, 1, 4, 2, 1, 2, -1, 2, 2, 0, 2, 3, 1, 2, 2 };
        private static readonly int[] StevensonArce = { 200, 2, 0, 32, -3, 1, 12, -1, 1, 26, 1, 1, 30, 3, 1, 16, -2, 2, 12, 0, 2, 26, 2, 2, 12, -3, 3, 5, -1, 3, 12, 1, 3, 12, 3, 3, 5 };
        // Smooth: two-row Sierra (spreads all of the error widely); Sharp: Atkinson (spreads 6/8
        // of it to near pixels, which keeps edges and contrast).
        private static readonly int[] SmoothKernel = { 16, 1, 0, 4, 2, 0, 3, -2, 1, 1, -1, 1, 2, 0, 1, 3, 1, 1, 2, 2, 1, 1 };
        private static readonly int[] SharpKernel = { 8, 1, 0, 1, 2, 0, 1, -1, 1, 1, 0, 1, 1, 1, 1, 1, 0, 2, 1 };

        private int lastError;
        private Bitmap lastConvolved;

        public string GetBiImageVersion()
        {
            return "BIImage stand-in " + typeof(BIImageCtrl).Assembly.GetName().Version;
        }

        public int GetLastColorConvertError()
        {
            return lastError;
        }

        public void AboutBox()
        {
            MessageBox.Show("Image-processing control stand-in (BIIMAGE.BIImageCtrl.1)\n" + GetBiImageVersion(), "About BIImage");
        }

        /// <summary>
        /// A 24-bit DIB (32-bit for CMYK, K in the alpha byte) whose channels R, G, B (, A) hold the
        /// destination space's components scaled to 0..255, tagged with its space (Image.Tag =
        /// format + 8, none for RGB). The source is read as a DIB of nFormatSrc in the same layout.
        /// </summary>
        public long ConvertDIBColorSpace(long hDib, short nFormatSrc, short nFormatDest, bool bShowProgress, long hParent)
        {
            Bitmap bmp = Source(hDib);
            if (bmp == null || !Valid(nFormatSrc) || !Valid(nFormatDest))
            {
                return 0;
            }
            return Add(Recode(Components(bmp, Count(nFormatSrc)), nFormatSrc, nFormatDest), bmp, nFormatDest);
        }

        /// <summary>
        /// Converts size pixels (3 shorts each, 4 for CMYK, ranges as above) from the buffer that
        /// starts at bufferSrc into the one that starts at bufferDest; returns size, 0 on failure.
        /// As with the SDK, which gets the addresses, each ref must be the first element of an
        /// array that long (the wrapper passes it on unchanged); the buffers must not overlap.
        /// </summary>
        public unsafe int ConvertColorSpace(ref short bufferSrc, ref short bufferDest, int size, short nFormatSrc, short nFormatDest, bool bShowProgress, long hParent)
        {
            lastError = 0;
            if (!Valid(nFormatSrc) || !Valid(nFormatDest) || size <= 0)
            {
                lastError = BadValue;
                return 0;
            }
            int n = Count(nFormatSrc), m = Count(nFormatDest);
            var v = new short[n];
            fixed (short* src = &bufferSrc, dst = &bufferDest)
            {
                for (int i = 0; i < size; i++)
                {
                    for (int k = 0; k < n; k++)
                    {
                        v[k] = src[i * n + k];
                    }
                    short[] o = Conv(nFormatSrc, nFormatDest, v);
                    for (int k = 0; k < m; k++)
                    {
                        dst[i * m + k] = o[k];
                    }
                }
            }
            return size;
        }

        /// <summary>
        /// Convolves the image with a size x size kernel (size odd, 1..15): filter 0 reads it from
        /// the text file fileName (size * size integers), 1 blur, 2 sharpen, 3 edges. The kernel's
        /// sum (1 when 0) divides; filterBuf receives that divisor and error the error code.
        /// psychovisual filters only the luminance (Y of YIQ). undo gives a copy of the image the
        /// control's previous convolution started from.
        /// </summary>
        public long ColorConvolution(long dib, bool undo, bool psychovisual, short filter, short size, string fileName, ref short filterBuf, ref short error, short iShowProgress, long hParent)
        {
            long result = Convolve(dib, undo, psychovisual, filter, size, fileName, ref filterBuf);
            error = (short)lastError;
            return result;
        }

        public long DitherFS4(long hDib, short nBitCount)
        {
            return Diffuse(hDib, nBitCount, FloydSteinberg);
        }

        public long DitherJJN(long hDib, short nBitCount)
        {
            return Diffuse(hDib, nBitCount, JarvisJudiceNinke);
        }

        public long DitherStucki(long hDib, short nBitCount)
        {
            return Diffuse(hDib, nBitCount, Stucki);
        }

        public long DitherBurkes(long hDib, short nBitCount)
        {
            return Diffuse(hDib, nBitCount, Burkes);
        }

        public long DitherSierra(long hDib, short nBitCount)
        {
            return Diffuse(hDib, nBitCount, Sierra);
        }

        public long DitherSA(long hDib, short nBitCount)
        {
            return Diffuse(hDib, nBitCount, StevensonArce);
        }

        public long DitherSmooth(long hDib, short nBitCount)
        {
            return Diffuse(hDib, nBitCount, SmoothKernel);
        }

        public long DitherSharp(long hDib, short nBitCount)
        {
            return Diffuse(hDib, nBitCount, SharpKernel);
        }

        /// <summary>
        /// Ordered dither of the luminance to a black and white 1-bit DIB. nMatrix 0, 1, 2:
        /// clustered-dot cells of 4, 6, 8 pixels; 3, 4, 5: dispersed-dot (Bayer) matrices of 2, 4, 8.
        /// </summary>
        public long DitherOrdered(long hDib, short nMatrix)
        {
            Bitmap bmp = Source(hDib);
            if (bmp == null)
            {
                return 0;
            }
            if (nMatrix < 0 || nMatrix > 5)
            {
                lastError = BadValue;
                return 0;
            }
            int[,] matrix = nMatrix < 3 ? Clustered(4 + 2 * nMatrix) : Bayer(2 << (nMatrix - 3));
            int n = matrix.GetLength(0), w = bmp.Width;
            byte[] p = ReadRgb(bmp);
            var idx = new byte[w * bmp.Height];
            for (int i = 0; i < idx.Length; i++)
            {
                idx[i] = (byte)(Luma(p, i * 3) > (matrix[i / w % n, i % w % n] + 0.5) * 255 / (n * n) ? 1 : 0);
            }
            return DibTable.Add(DibTable.FromIndexes(idx, w, bmp.Height, 1, null, bmp.HorizontalResolution, bmp.VerticalResolution));
        }

        // The adjustments below ask for their values in the SDK's dialog when bShowDialog is set or
        // the display mode has bit 1 (dmDispNormal, or 3 as 002 passes); otherwise they apply the
        // values passed, brought into the dialog's ranges. An indexed DIB gets a changed palette,
        // any other becomes 24-bit RGB.

        /// <summary>brightness and contrast -100..100 (0 leaves the image as it is).</summary>
        public long ColorBrightnessContrast(long dib, short brightness, short contrast, bool bShowDialog)
        {
            Bitmap bmp = Source(dib);
            int[] v = bmp == null ? null : Ask(bShowDialog, 0, "Brightness and Contrast", "Brightness -100 100;Contrast -100 100", brightness, contrast);
            if (v == null)
            {
                return 0;
            }
            double f = Math.Tan((v[1] + 100) * Math.PI / 400), add = v[0] * 2.55;
            return Adjust(bmp, c =>
            {
                for (int k = 0; k < 3; k++)
                {
                    c[k] = (c[k] - 128) * f + 128 + add;
                }
            });
        }

        /// <summary>Each colour becomes the gray of its luminance; the dialog only confirms.</summary>
        public long Desaturate(long hDib, short iShowProgress, long hParent)
        {
            Bitmap bmp = Source(hDib);
            if (bmp == null || Ask(ShowsDialog(iShowProgress), hParent, "Desaturate", "") == null)
            {
                return 0;
            }
            return Adjust(bmp, c => c[0] = c[1] = c[2] = Luma(c));
        }

        /// <summary>Gamma per channel in hundredths (100 leaves it): out = 255 (in / 255) ^ (100 / gamma).</summary>
        public long GammaCorrection(long hDib, short red, short green, short blue, short iShowProgress, long hParent)
        {
            Bitmap bmp = Source(hDib);
            int[] v = bmp == null ? null : Ask(ShowsDialog(iShowProgress), hParent, "Gamma Correction", "Red 1 1000;Green 1 1000;Blue 1 1000", red, green, blue);
            if (v == null)
            {
                return 0;
            }
            return Adjust(bmp, c =>
            {
                for (int k = 0; k < 3; k++)
                {
                    c[k] = 255 * Math.Pow(c[k] / 255, 100.0 / v[k]);
                }
            });
        }

        /// <summary>
        /// Turns the HSI hue by hue degrees and changes saturation and intensity by that many
        /// percent, for the colours whose hue lies from min to max degrees (all when min = max).
        /// </summary>
        public long ColorHueSaturation(long hDib, short hue, short saturation, short intensity, short min, short max, short iShowProgress, long hParent)
        {
            Bitmap bmp = Source(hDib);
            int[] v = bmp == null ? null : Ask(ShowsDialog(iShowProgress), hParent, "Hue Saturation Intensity",
                "Hue -180 180;Saturation -100 100;Intensity -100 100;Min-hue 0 360;Max-hue 0 360", hue, saturation, intensity, min, max);
            if (v == null)
            {
                return 0;
            }
            return Adjust(bmp, c => ShiftHsi(c, v[0], v[1], v[2], v[3], v[4]));
        }

        /// <summary>
        /// The colours within intRed, intGreen, intBlue of (red, green, blue) get their HSI hue
        /// turned by hue degrees and saturation and intensity changed by that many percent.
        /// </summary>
        public long ReplaceColor(long hDib, short red, short green, short blue, short intRed, short intGreen, short intBlue, short hue, short saturation, short intensity, short iShowProgress, long hParent)
        {
            Bitmap bmp = Source(hDib);
            int[] v = bmp == null ? null : Ask(ShowsDialog(iShowProgress), hParent, "Replace Color",
                "Red 0 255;Green 0 255;Blue 0 255;Red-range 0 255;Green-range 0 255;Blue-range 0 255;Hue -180 180;Saturation -100 100;Intensity -100 100",
                red, green, blue, intRed, intGreen, intBlue, hue, saturation, intensity);
            if (v == null)
            {
                return 0;
            }
            return Adjust(bmp, c =>
            {
                if (Math.Abs(c[0] - v[0]) <= v[3] && Math.Abs(c[1] - v[1]) <= v[4] && Math.Abs(c[2] - v[2]) <= v[5])
                {
                    ShiftHsi(c, v[6], v[7], v[8], 0, 0);
                }
            });
        }

        /// <summary>Adds cyan, magenta, yellow and black ink, -100..100 percent of full ink, to each colour.</summary>
        public long ColorCMYKLevels(long hDib, short cyan, short magenta, short yellow, short black, short iShowProgress, long hParent)
        {
            Bitmap bmp = Source(hDib);
            int[] v = bmp == null ? null : Ask(ShowsDialog(iShowProgress), hParent, "Selective Color",
                "Cyan -100 100;Magenta -100 100;Yellow -100 100;Black -100 100", cyan, magenta, yellow, black);
            if (v == null)
            {
                return 0;
            }
            return Adjust(bmp, c =>
            {
                double[] ink = Spaces[CMYK].FromRgb(c);
                for (int k = 0; k < 4; k++)
                {
                    ink[k] = Math.Max(0, Math.Min(255, ink[k] + v[k] * 2.55));
                }
                Array.Copy(Spaces[CMYK].ToRgb(ink), c, 3);
            });
        }

        /// <summary>
        /// The image's planes in iFormat as 8-bit gray DIBs (tagged with the space, except RGB),
        /// in the order of the components (C, M, Y, K for CMYK); returns their number, 3 or 4.
        /// </summary>
        public short SplitColorChannels(long hDib, ref long hDibRed, ref long hDibGreen, ref long hDibBlue, ref long hDibBlack, short iFormat)
        {
            Bitmap bmp = Source(hDib);
            if (bmp == null || !Valid(iFormat))
            {
                return 0;
            }
            int n = Count(iFormat), size = bmp.Width * bmp.Height;
            byte[] p = Recode(ReadRgb(bmp), RGB, iFormat);
            var planes = new long[4];
            for (int k = 0; k < n; k++)
            {
                var idx = new byte[size];
                for (int i = 0; i < size; i++)
                {
                    idx[i] = p[i * n + k];
                }
                Bitmap plane = DibTable.FromIndexes(idx, bmp.Width, bmp.Height, 8, null, bmp.HorizontalResolution, bmp.VerticalResolution);
                if (iFormat != RGB)
                {
                    plane.Tag = iFormat + 8;
                }
                planes[k] = DibTable.Add(plane);
            }
            hDibRed = planes[0];
            hDibGreen = planes[1];
            hDibBlue = planes[2];
            hDibBlack = planes[3];
            return (short)n;
        }

        private Bitmap Source(long hDib)
        {
            Bitmap bmp = DibTable.Get(hDib);
            lastError = bmp == null ? NoImage : 0;
            return bmp;
        }

        private bool Valid(int format)
        {
            if (format < RGB || format > LAB)
            {
                lastError = BadValue;
                return false;
            }
            return true;
        }

        private static bool ShowsDialog(short displayMode)
        {
            return (displayMode & (int)enumDisplayModes.dmDispNormal) != 0;
        }

        /// <summary>
        /// The values of an adjustment: from the dialog when asked for (null on Cancel, or when no
        /// dialog can be shown: hscDisplayError), else the values passed, brought into range.
        /// </summary>
        private int[] Ask(bool dialog, long hParent, string title, string fields, params int[] values)
        {
            if (!dialog)
            {
                return ValuesDialog.Clamp(fields, values);
            }
            try
            {
                using (var dlg = new ValuesDialog(title, fields, values))
                {
                    if (dlg.ShowDialog(Control.FromHandle(new IntPtr(hParent))) == DialogResult.OK)
                    {
                        return dlg.Values;
                    }
                }
                lastError = Cancelled;
            }
            catch (Exception)
            {
                lastError = DisplayError;
            }
            return null;
        }

        /// <summary>A new DIB with fn applied to each colour (R, G, B 0..255, changed in place).</summary>
        private static long Adjust(Bitmap bmp, Action<double[]> fn)
        {
            var c = new double[3];
            if (DibTable.Depth(bmp) <= 8)
            {
                Bitmap copy = DibTable.Copy(bmp);
                ColorPalette pal = copy.Palette;
                for (int i = 0; i < pal.Entries.Length; i++)
                {
                    Color e = pal.Entries[i];
                    c[0] = e.R;
                    c[1] = e.G;
                    c[2] = e.B;
                    fn(c);
                    pal.Entries[i] = Color.FromArgb(Byte(c[0]), Byte(c[1]), Byte(c[2]));
                }
                copy.Palette = pal;
                return DibTable.Add(copy);
            }
            byte[] p = ReadRgb(bmp);
            for (int i = 0; i < p.Length; i += 3)
            {
                c[0] = p[i];
                c[1] = p[i + 1];
                c[2] = p[i + 2];
                fn(c);
                p[i] = Byte(c[0]);
                p[i + 1] = Byte(c[1]);
                p[i + 2] = Byte(c[2]);
            }
            return Add(p, bmp, RGB);
        }

        /// <summary>
        /// Error diffusion with the kernel to nBitCount bits: 1 black and white; 4 and 8 a palette
        /// of 16 or 256 grays for a gray image, else of 2x4x2 or 8x8x4 levels of R, G, B.
        /// </summary>
        private long Diffuse(long hDib, int bits, int[] kernel)
        {
            Bitmap bmp = Source(hDib);
            if (bmp == null)
            {
                return 0;
            }
            if (bits != 1 && bits != 4 && bits != 8)
            {
                lastError = BadValue;
                return 0;
            }
            byte[] p = ReadRgb(bmp);
            int w = bmp.Width, h = bmp.Height;
            bool gray = bits == 1 || IsGray(p);
            int[] levels = gray ? new[] { 1 << bits } : bits == 4 ? new[] { 2, 4, 2 } : new[] { 8, 8, 4 };
            int n = levels.Length;
            var e = new double[w * h * n];
            for (int i = 0; i < w * h; i++)
            {
                for (int k = 0; k < n; k++)
                {
                    e[i * n + k] = gray ? Luma(p, i * 3) : p[i * 3 + k];
                }
            }
            var idx = new byte[w * h];
            for (int y = 0; y < h; y++)
            {
                for (int x = 0; x < w; x++)
                {
                    int index = 0;
                    for (int k = 0; k < n; k++)
                    {
                        double v = Math.Max(0, Math.Min(255, e[(y * w + x) * n + k])), step = 255.0 / (levels[k] - 1);
                        int q = (int)Math.Round(v / step);
                        index = index * levels[k] + q;
                        for (int t = 1; t < kernel.Length; t += 3)
                        {
                            int xx = x + kernel[t], yy = y + kernel[t + 1];
                            if (xx >= 0 && xx < w && yy < h)
                            {
                                e[(yy * w + xx) * n + k] += (v - q * step) * kernel[t + 2] / kernel[0];
                            }
                        }
                    }
                    idx[y * w + x] = (byte)index;
                }
            }
            var palette = new Color[gray ? levels[0] : levels[0] * levels[1] * levels[2]];
            for (int j = 0; j < palette.Length; j++)
            {
                var v = new int[3];
                for (int k = n - 1, r = j; k >= 0; r /= levels[k], k--)
                {
                    v[k] = r % levels[k] * 255 / (levels[k] - 1);
                }
                palette[j] = gray ? Color.FromArgb(v[0], v[0], v[0]) : Color.FromArgb(v[0], v[1], v[2]);
            }
            return DibTable.Add(DibTable.FromIndexes(idx, w, h, bits, palette, bmp.HorizontalResolution, bmp.VerticalResolution));
        }

        private long Convolve(long dib, bool undo, bool psychovisual, int filter, int size, string fileName, ref short filterBuf)
        {
            if (undo)
            {
                lastError = lastConvolved == null ? NoImage : 0;
                return lastConvolved == null ? 0 : DibTable.Add(DibTable.Copy(lastConvolved));
            }
            Bitmap bmp = Source(dib);
            if (bmp == null)
            {
                return 0;
            }
            int[] kernel = Kernel(filter, size, fileName);
            if (kernel == null)
            {
                lastError = BadValue;
                return 0;
            }
            int sum = 0;
            foreach (int k in kernel)
            {
                sum += k;
            }
            filterBuf = (short)(sum == 0 ? 1 : sum);
            int w = bmp.Width, h = bmp.Height, r = size / 2;
            byte[] src = ReadRgb(bmp);
            if (psychovisual)
            {
                src = Recode(src, RGB, YIQ);
            }
            var dst = (byte[])src.Clone();
            for (int y = 0; y < h; y++)
            {
                for (int x = 0; x < w; x++)
                {
                    for (int ch = 0; ch < (psychovisual ? 1 : 3); ch++)
                    {
                        double acc = 0;
                        for (int j = 0; j < size * size; j++)
                        {
                            int xx = Math.Max(0, Math.Min(w - 1, x + j % size - r)), yy = Math.Max(0, Math.Min(h - 1, y + j / size - r));
                            acc += kernel[j] * src[(yy * w + xx) * 3 + ch];
                        }
                        dst[(y * w + x) * 3 + ch] = Byte(acc / filterBuf);
                    }
                }
            }
            lastConvolved = DibTable.Copy(bmp);
            return Add(psychovisual ? Recode(dst, YIQ, RGB) : dst, bmp, RGB);
        }

        private static int[] Kernel(int filter, int size, string fileName)
        {
            if (size < 1 || size > 15 || size % 2 == 0)
            {
                return null;
            }
            var kernel = new int[size * size];
            if (filter == 0)
            {
                try
                {
                    string[] words = File.ReadAllText(fileName).Split((char[])null, StringSplitOptions.RemoveEmptyEntries);
                    return words.Length == kernel.Length ? Array.ConvertAll(words, int.Parse) : null;
                }
                catch (Exception)
                {
                    return null;
                }
            }
            if (filter < 1 || filter > 3)
            {
                return null;
            }
            for (int i = 0; i < kernel.Length; i++)
            {
                kernel[i] = filter == 1 ? 1 : -1;
            }
            kernel[kernel.Length / 2] = filter == 1 ? 1 : filter == 2 ? kernel.Length : kernel.Length - 1;
            return kernel;
        }

        /// <summary>Dispersed-dot (Bayer) threshold matrix of size n, a power of 2.</summary>
        private static int[,] Bayer(int n)
        {
            var m = new int[n, n];
            if (n == 1)
            {
                return m;
            }
            int[,] half = Bayer(n / 2);
            int[] offset = { 0, 2, 3, 1 };
            for (int y = 0; y < n; y++)
            {
                for (int x = 0; x < n; x++)
                {
                    m[y, x] = 4 * half[y % (n / 2), x % (n / 2)] + offset[y / (n / 2) * 2 + x / (n / 2)];
                }
            }
            return m;
        }

        /// <summary>
        /// Clustered-dot threshold matrix of an n x n cell: the dot grows from the centre, a ring
        /// at a time, in quarter turns.
        /// </summary>
        private static int[,] Clustered(int n)
        {
            var order = new int[n * n];
            var keys = new double[n * n];
            for (int i = 0; i < order.Length; i++)
            {
                double dx = i % n + 0.5 - n / 2.0, dy = i / n + 0.5 - n / 2.0;
                order[i] = i;
                keys[i] = -(dx * dx + dy * dy) + (Math.Atan2(dy, dx) + 2 * Math.PI) % (Math.PI / 2) * 1e-3;
            }
            Array.Sort(keys, order);
            var m = new int[n, n];
            for (int rank = 0; rank < order.Length; rank++)
            {
                m[order[rank] / n, order[rank] % n] = rank;
            }
            return m;
        }

        /// <summary>Turns the HSI hue by dh degrees, changes S and I by ds and di percent, for hues min..max (all when equal).</summary>
        private static void ShiftHsi(double[] c, double dh, double ds, double di, double min, double max)
        {
            double[] hsi = Spaces[HSI].FromRgb(c);
            if (min != max && (min < max ? hsi[0] < min || hsi[0] > max : hsi[0] < min && hsi[0] > max))
            {
                return;
            }
            hsi[0] = (hsi[0] + dh + 360) % 360;
            hsi[1] = Math.Min(255, hsi[1] * (1 + ds / 100));
            hsi[2] = Math.Min(255, hsi[2] * (1 + di / 100));
            Array.Copy(Spaces[HSI].ToRgb(hsi), c, 3);
        }

        private static bool IsGray(byte[] p)
        {
            for (int i = 0; i < p.Length; i += 3)
            {
                if (p[i] != p[i + 1] || p[i] != p[i + 2])
                {
                    return false;
                }
            }
            return true;
        }

        private static int Count(int format)
        {
            return format == CMYK ? 4 : 3;
        }

        private static double Luma(double[] c)
        {
            return 0.299 * c[0] + 0.587 * c[1] + 0.114 * c[2];
        }

        private static double Luma(byte[] p, int i)
        {
            return 0.299 * p[i] + 0.587 * p[i + 1] + 0.114 * p[i + 2];
        }

        private static byte Byte(double v)
        {
            return (byte)(v <= 0 ? 0 : v >= 255 ? 255 : v + 0.5);
        }

        /// <summary>A colour of one space in another, rounded, through RGB (clipped to 0..255).</summary>
        private static short[] Conv(int from, int to, params short[] v)
        {
            double[] rgb = Spaces[from].ToRgb(Array.ConvertAll(v, x => (double)x));
            double[] o = Spaces[to].FromRgb(Array.ConvertAll(rgb, x => Math.Max(0, Math.Min(255, x))));
            return Array.ConvertAll(o, x => (short)Math.Round(x));
        }

        /// <summary>Pixels of one space in another, each component a byte scaled from its range.</summary>
        private static byte[] Recode(byte[] p, int from, int to)
        {
            if (from == to)
            {
                return p;
            }
            Space a = Spaces[from], b = Spaces[to];
            int n = Count(from), m = Count(to);
            var result = new byte[p.Length / n * m];
            var c = new double[n];
            for (int i = 0; i < p.Length / n; i++)
            {
                for (int k = 0; k < n; k++)
                {
                    c[k] = a.Min[k] + p[i * n + k] * (a.Max[k] - a.Min[k]) / 255;
                }
                double[] rgb = a.ToRgb(c);
                for (int k = 0; k < 3; k++)
                {
                    rgb[k] = Math.Max(0, Math.Min(255, rgb[k]));
                }
                double[] o = b.FromRgb(rgb);
                for (int k = 0; k < m; k++)
                {
                    result[i * m + k] = Byte((o[k] - b.Min[k]) * 255 / (b.Max[k] - b.Min[k]));
                }
            }
            return result;
        }

        /// <summary>The colour space a DIB's tag names (24 and 32-bit DIBs only); RGB when none.</summary>
        private static int SpaceOf(Bitmap bmp)
        {
            return DibTable.Depth(bmp) >= 24 && bmp.Tag is int t && t >= 10 && t <= 17 ? t - 8 : RGB;
        }

        /// <summary>R, G, B bytes a pixel; a DIB tagged with another space is converted.</summary>
        private static byte[] ReadRgb(Bitmap bmp)
        {
            int space = SpaceOf(bmp);
            return Recode(Components(bmp, Count(space)), space, RGB);
        }

        /// <summary>The bytes of the channels R, G, B (and A when n is 4) a pixel.</summary>
        private static byte[] Components(Bitmap bmp, int n)
        {
            byte[] p;
            if (n == 3)
            {
                p = DibTable.GetBgr(bmp);
            }
            else
            {
                p = new byte[bmp.Width * bmp.Height * 4];
                BitmapData data = bmp.LockBits(new Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb);
                for (int y = 0; y < bmp.Height; y++)
                {
                    Marshal.Copy(data.Scan0 + y * data.Stride, p, y * bmp.Width * 4, bmp.Width * 4);
                }
                bmp.UnlockBits(data);
            }
            SwapRB(p, n);
            return p;
        }

        /// <summary>A new DIB the size of like from channel bytes of a space (4 a pixel for CMYK), tagged with it.</summary>
        private static long Add(byte[] p, Bitmap like, int space)
        {
            int n = Count(space), w = like.Width, h = like.Height;
            SwapRB(p, n);
            Bitmap bmp;
            if (n == 3)
            {
                bmp = DibTable.FromBgr(p, w, h, like.HorizontalResolution, like.VerticalResolution);
            }
            else
            {
                bmp = new Bitmap(w, h, PixelFormat.Format32bppArgb);
                bmp.SetResolution(DibTable.Dpi(like.HorizontalResolution), DibTable.Dpi(like.VerticalResolution));
                BitmapData data = bmp.LockBits(new Rectangle(0, 0, w, h), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb);
                for (int y = 0; y < h; y++)
                {
                    Marshal.Copy(p, y * w * 4, data.Scan0 + y * data.Stride, w * 4);
                }
                bmp.UnlockBits(data);
            }
            if (space != RGB)
            {
                bmp.Tag = space + 8;
            }
            return DibTable.Add(bmp);
        }

        private static void SwapRB(byte[] p, int n)
        {
            for (int i = 0; i < p.Length; i += n)
            {
                byte t = p[i];
                p[i] = p[i + 2];
                p[i + 2] = t;
            }
        }

        /// <summary>Hue (hexagonal, 0..360) with S 0..255 and V (HSV) or I (HSI) of an RGB colour.</summary>
        private static double[] HueSpace(double[] c, bool hsi)
        {
            double max = Math.Max(c[0], Math.Max(c[1], c[2])), min = Math.Min(c[0], Math.Min(c[1], c[2])), d = max - min;
            double h = d == 0 ? 0 : max == c[0] ? (c[1] - c[2]) / d : max == c[1] ? 2 + (c[2] - c[0]) / d : 4 + (c[0] - c[1]) / d;
            double level = hsi ? (c[0] + c[1] + c[2]) / 3 : max;
            double s = level == 0 ? 0 : hsi ? 1 - min / level : d / max;
            return new[] { (h * 60 + 360) % 360, s * 255, level };
        }

        /// <summary>
        /// RGB of a hue-space colour: min + (max - min) w, with w the hue's weight of each channel
        /// (1 for the strongest, 0 for the weakest); min = level (1 - S), and max - min is level S
        /// for HSV or chosen so the mean is I for HSI.
        /// </summary>
        private static double[] FromHueSpace(double[] c, bool hsi)
        {
            double s = c[1] / 255, level = c[2], min = level * (1 - s);
            var w = new double[3];
            for (int k = 0; k < 3; k++)
            {
                double t = (c[0] / 60 + (k == 0 ? 5 : k == 1 ? 3 : 1)) % 6;
                w[k] = 1 - Math.Max(0, Math.Min(1, Math.Min(t, 4 - t)));
            }
            double d = hsi ? (level - min) * 3 / (w[0] + w[1] + w[2]) : level * s;
            return new[] { min + d * w[0], min + d * w[1], min + d * w[2] };
        }

        private static double[] Xyz(double[] c)
        {
            var l = Array.ConvertAll(c, v => v / 255 <= 0.04045 ? v / 255 / 12.92 : Math.Pow((v / 255 + 0.055) / 1.055, 2.4));
            return new[]
            {
                1000 * (0.4124 * l[0] + 0.3576 * l[1] + 0.1805 * l[2]),
                1000 * (0.2126 * l[0] + 0.7152 * l[1] + 0.0722 * l[2]),
                1000 * (0.0193 * l[0] + 0.1192 * l[1] + 0.9505 * l[2]),
            };
        }

        private static double[] FromXyz(double[] c)
        {
            double x = c[0] / 1000, y = c[1] / 1000, z = c[2] / 1000;
            var l = new[] { 3.2406 * x - 1.5372 * y - 0.4986 * z, -0.9689 * x + 1.8758 * y + 0.0415 * z, 0.0557 * x - 0.2040 * y + 1.0570 * z };
            return Array.ConvertAll(l, v => v <= 0.0031308 ? 255 * 12.92 * Math.Max(0, v) : 255 * (1.055 * Math.Pow(v, 1 / 2.4) - 0.055));
        }

        private static double[] Lab(double[] c)
        {
            Func<double, double> f = t => t > 0.008856 ? Math.Pow(t, 1.0 / 3) : 7.787 * t + 16.0 / 116;
            double fx = f(c[0] / Xn), fy = f(c[1] / Yn), fz = f(c[2] / Zn);
            return new[] { 116 * fy - 16, 500 * (fx - fy), 200 * (fy - fz) };
        }

        private static double[] FromLab(double[] c)
        {
            Func<double, double> g = f => f * f * f > 0.008856 ? f * f * f : (f - 16.0 / 116) / 7.787;
            double fy = (c[0] + 16) / 116;
            return new[] { Xn * g(fy + c[1] / 500), Yn * g(fy), Zn * g(fy - c[2] / 200) };
        }

        private static void Put(short[] o, ref short a, ref short b, ref short c)
        {
            a = o[0];
            b = o[1];
            c = o[2];
        }

        private static void Put(short[] o, ref short a, ref short b, ref short c, ref short d)
        {
            Put(o, ref a, ref b, ref c);
            d = o[3];
        }

        // The single-colour conversions: the inputs in one space, the outputs in another.
        public void RGBtoYUV(short r, short g, short b, ref short y, ref short u, ref short v) { Put(Conv(RGB, YUV, r, g, b), ref y, ref u, ref v); }
        public void RGBtoCMY(short r, short g, short b, ref short c, ref short m, ref short y) { Put(Conv(RGB, CMY, r, g, b), ref c, ref m, ref y); }
        public void RGBtoCMYK(short r, short g, short b, ref short c, ref short m, ref short y, ref short k) { Put(Conv(RGB, CMYK, r, g, b), ref c, ref m, ref y, ref k); }
        public void RGBtoYIQ(short r, short g, short b, ref short y, ref short i, ref short q) { Put(Conv(RGB, YIQ, r, g, b), ref y, ref i, ref q); }
        public void RGBtoHSV(short r, short g, short b, ref short h, ref short s, ref short v) { Put(Conv(RGB, HSV, r, g, b), ref h, ref s, ref v); }
        public void RGBtoHSI(short r, short g, short b, ref short h, ref short s, ref short i) { Put(Conv(RGB, HSI, r, g, b), ref h, ref s, ref i); }
        public void RGBtoXYZ(short r, short g, short b, ref short x, ref short y, ref short z) { Put(Conv(RGB, XYZ, r, g, b), ref x, ref y, ref z); }
        public void RGBtoLAB(short r, short g, short b, ref short _l, ref short _a, ref short _b) { Put(Conv(RGB, LAB, r, g, b), ref _l, ref _a, ref _b); }
        public void YUVtoRGB(short y, short u, short v, ref short r, ref short g, ref short b) { Put(Conv(YUV, RGB, y, u, v), ref r, ref g, ref b); }
        public void YUVtoCMY(short y, short u, short v, ref short _c, ref short _m, ref short _y) { Put(Conv(YUV, CMY, y, u, v), ref _c, ref _m, ref _y); }
        public void YUVtoCMYK(short y, short u, short v, ref short _c, ref short _m, ref short _y, ref short _k) { Put(Conv(YUV, CMYK, y, u, v), ref _c, ref _m, ref _y, ref _k); }
        public void YUVtoYIQ(short y, short u, short v, ref short _y, ref short _i, ref short _q) { Put(Conv(YUV, YIQ, y, u, v), ref _y, ref _i, ref _q); }
        public void YUVtoHSV(short y, short u, short v, ref short _h, ref short _s, ref short _v) { Put(Conv(YUV, HSV, y, u, v), ref _h, ref _s, ref _v); }
        public void YUVtoHSI(short y, short u, short v, ref short h, ref short s, ref short i) { Put(Conv(YUV, HSI, y, u, v), ref h, ref s, ref i); }
        public void YUVtoXYZ(short y, short u, short v, ref short _x, ref short _y, ref short _z) { Put(Conv(YUV, XYZ, y, u, v), ref _x, ref _y, ref _z); }
        public void YUVtoLAB(short y, short u, short v, ref short l, ref short a, ref short b) { Put(Conv(YUV, LAB, y, u, v), ref l, ref a, ref b); }
        public void CMYtoRGB(short c, short m, short y, ref short r, ref short g, ref short b) { Put(Conv(CMY, RGB, c, m, y), ref r, ref g, ref b); }
        public void CMYtoYUV(short c, short m, short y, ref short _y, ref short _u, ref short _v) { Put(Conv(CMY, YUV, c, m, y), ref _y, ref _u, ref _v); }
        public void CMYtoCMYK(short c, short m, short y, ref short _c, ref short _m, ref short _y, ref short _k) { Put(Conv(CMY, CMYK, c, m, y), ref _c, ref _m, ref _y, ref _k); }
        public void CMYtoYIQ(short c, short m, short y, ref short _y, ref short _i, ref short _q) { Put(Conv(CMY, YIQ, c, m, y), ref _y, ref _i, ref _q); }
        public void CMYtoHSV(short c, short m, short y, ref short h, ref short s, ref short v) { Put(Conv(CMY, HSV, c, m, y), ref h, ref s, ref v); }
        public void CMYtoHSI(short c, short m, short y, ref short h, ref short s, ref short i) { Put(Conv(CMY, HSI, c, m, y), ref h, ref s, ref i); }
        public void CMYtoXYZ(short c, short m, short y, ref short _x, ref short _y, ref short _z) { Put(Conv(CMY, XYZ, c, m, y), ref _x, ref _y, ref _z); }
        public void CMYtoLAB(short c, short m, short y, ref short l, ref short a, ref short b) { Put(Conv(CMY, LAB, c, m, y), ref l, ref a, ref b); }
        public void CMYKtoRGB(short c, short m, short y, short k, ref short r, ref short g, ref short b) { Put(Conv(CMYK, RGB, c, m, y, k), ref r, ref g, ref b); }
        public void CMYKtoYUV(short c, short m, short y, short k, ref short _y, ref short _u, ref short _v) { Put(Conv(CMYK, YUV, c, m, y, k), ref _y, ref _u, ref _v); }
        public void CMYKtoCMY(short c, short m, short y, short k, ref short _c, ref short _m, ref short _y) { Put(Conv(CMYK, CMY, c, m, y, k), ref _c, ref _m, ref _y); }
        public void CMYKtoYIQ(short c, short m, short y, short k, ref short _y, ref short _i, ref short _q) { Put(Conv(CMYK, YIQ, c, m, y, k), ref _y, ref _i, ref _q); }
        public void CMYKtoHSV(short c, short m, short y, short k, ref short h, ref short s, ref short v) { Put(Conv(CMYK, HSV, c, m, y, k), ref h, ref s, ref v); }
        public void CMYKtoHSI(short c, short m, short y, short k, ref short h, ref short s, ref short i) { Put(Conv(CMYK, HSI, c, m, y, k), ref h, ref s, ref i); }
        public void CMYKtoXYZ(short c, short m, short y, short k, ref short _x, ref short _y, ref short _z) { Put(Conv(CMYK, XYZ, c, m, y, k), ref _x, ref _y, ref _z); }
        public void CMYKtoLAB(short c, short m, short y, short k, ref short l, ref short a, ref short b) { Put(Conv(CMYK, LAB, c, m, y, k), ref l, ref a, ref b); }
        public void YIQtoRGB(short y, short i, short q, ref short r, ref short g, ref short b) { Put(Conv(YIQ, RGB, y, i, q), ref r, ref g, ref b); }
        public void YIQtoYUV(short y, short i, short q, ref short _y, ref short _u, ref short _v) { Put(Conv(YIQ, YUV, y, i, q), ref _y, ref _u, ref _v); }
        public void YIQtoCMY(short y, short i, short q, ref short _c, ref short _m, ref short _y) { Put(Conv(YIQ, CMY, y, i, q), ref _c, ref _m, ref _y); }
        public void YIQtoCMYK(short y, short i, short q, ref short _c, ref short _m, ref short _y, ref short _k) { Put(Conv(YIQ, CMYK, y, i, q), ref _c, ref _m, ref _y, ref _k); }
        public void YIQtoHSV(short y, short i, short q, ref short h, ref short s, ref short v) { Put(Conv(YIQ, HSV, y, i, q), ref h, ref s, ref v); }
        public void YIQtoHSI(short y, short i, short q, ref short _h, ref short _s, ref short _i) { Put(Conv(YIQ, HSI, y, i, q), ref _h, ref _s, ref _i); }
        public void YIQtoXYZ(short y, short i, short q, ref short _x, ref short _y, ref short _z) { Put(Conv(YIQ, XYZ, y, i, q), ref _x, ref _y, ref _z); }
        public void YIQtoLAB(short y, short i, short q, ref short l, ref short a, ref short b) { Put(Conv(YIQ, LAB, y, i, q), ref l, ref a, ref b); }
        public void HSVtoRGB(short h, short s, short v, ref short r, ref short g, ref short b) { Put(Conv(HSV, RGB, h, s, v), ref r, ref g, ref b); }
        public void HSVtoYUV(short h, short s, short v, ref short _y, ref short _u, ref short _v) { Put(Conv(HSV, YUV, h, s, v), ref _y, ref _u, ref _v); }
        public void HSVtoCMY(short h, short s, short v, ref short c, ref short m, ref short y) { Put(Conv(HSV, CMY, h, s, v), ref c, ref m, ref y); }
        public void HSVtoCMYK(short h, short s, short v, ref short c, ref short m, ref short y, ref short k) { Put(Conv(HSV, CMYK, h, s, v), ref c, ref m, ref y, ref k); }
        public void HSVtoYIQ(short h, short s, short v, ref short y, ref short i, ref short q) { Put(Conv(HSV, YIQ, h, s, v), ref y, ref i, ref q); }
        public void HSVtoHSI(short h, short s, short v, ref short _h, ref short _s, ref short _i) { Put(Conv(HSV, HSI, h, s, v), ref _h, ref _s, ref _i); }
        public void HSVtoXYZ(short h, short s, short v, ref short x, ref short y, ref short z) { Put(Conv(HSV, XYZ, h, s, v), ref x, ref y, ref z); }
        public void HSVtoLAB(short h, short s, short v, ref short l, ref short a, ref short b) { Put(Conv(HSV, LAB, h, s, v), ref l, ref a, ref b); }
        public void HSItoRGB(short h, short s, short i, ref short r, ref short g, ref short b) { Put(Conv(HSI, RGB, h, s, i), ref r, ref g, ref b); }
        public void HSItoYUV(short h, short s, short i, ref short y, ref short u, ref short v) { Put(Conv(HSI, YUV, h, s, i), ref y, ref u, ref v); }
        public void HSItoCMY(short h, short s, short i, ref short c, ref short m, ref short y) { Put(Conv(HSI, CMY, h, s, i), ref c, ref m, ref y); }
        public void HSItoCMYK(short h, short s, short i, ref short c, ref short m, ref short y, ref short k) { Put(Conv(HSI, CMYK, h, s, i), ref c, ref m, ref y, ref k); }
        public void HSItoYIQ(short h, short s, short i, ref short _y, ref short _i, ref short _q) { Put(Conv(HSI, YIQ, h, s, i), ref _y, ref _i, ref _q); }
        public void HSItoHSV(short h, short s, short i, ref short _h, ref short _s, ref short _v) { Put(Conv(HSI, HSV, h, s, i), ref _h, ref _s, ref _v); }
        public void HSItoXYZ(short h, short s, short i, ref short x, ref short y, ref short z) { Put(Conv(HSI, XYZ, h, s, i), ref x, ref y, ref z); }
        public void HSItoLAB(short h, short s, short i, ref short l, ref short a, ref short b) { Put(Conv(HSI, LAB, h, s, i), ref l, ref a, ref b); }
        public void XYZtoRGB(short x, short y, short z, ref short r, ref short g, ref short b) { Put(Conv(XYZ, RGB, x, y, z), ref r, ref g, ref b); }
        public void XYZtoYUV(short x, short y, short z, ref short _y, ref short _u, ref short _v) { Put(Conv(XYZ, YUV, x, y, z), ref _y, ref _u, ref _v); }
        public void XYZtoCMY(short x, short y, short z, ref short _c, ref short _m, ref short _y) { Put(Conv(XYZ, CMY, x, y, z), ref _c, ref _m, ref _y); }
        public void XYZtoCMYK(short x, short y, short z, ref short _c, ref short _m, ref short _y, ref short _k) { Put(Conv(XYZ, CMYK, x, y, z), ref _c, ref _m, ref _y, ref _k); }
        public void XYZtoYIQ(short x, short y, short z, ref short _y, ref short _i, ref short _q) { Put(Conv(XYZ, YIQ, x, y, z), ref _y, ref _i, ref _q); }
        public void XYZtoHSV(short x, short y, short z, ref short h, ref short s, ref short v) { Put(Conv(XYZ, HSV, x, y, z), ref h, ref s, ref v); }
        public void XYZtoHSI(short x, short y, short z, ref short h, ref short s, ref short i) { Put(Conv(XYZ, HSI, x, y, z), ref h, ref s, ref i); }
        public void XYZtoLAB(short x, short y, short z, ref short l, ref short a, ref short b) { Put(Conv(XYZ, LAB, x, y, z), ref l, ref a, ref b); }
        public void LABtoRGB(short l, short a, short b, ref short _r, ref short _g, ref short _b) { Put(Conv(LAB, RGB, l, a, b), ref _r, ref _g, ref _b); }
        public void LABtoYUV(short l, short a, short b, ref short y, ref short u, ref short v) { Put(Conv(LAB, YUV, l, a, b), ref y, ref u, ref v); }
        public void LABtoCMY(short l, short a, short b, ref short c, ref short m, ref short y) { Put(Conv(LAB, CMY, l, a, b), ref c, ref m, ref y); }
        public void LABtoCMYK(short l, short a, short b, ref short c, ref short m, ref short y, ref short k) { Put(Conv(LAB, CMYK, l, a, b), ref c, ref m, ref y, ref k); }
        public void LABtoYIQ(short l, short a, short b, ref short y, ref short i, ref short q) { Put(Conv(LAB, YIQ, l, a, b), ref y, ref i, ref q); }
        public void LABtoHSV(short l, short a, short b, ref short h, ref short s, ref short v) { Put(Conv(LAB, HSV, l, a, b), ref h, ref s, ref v); }
        public void LABtoHSI(short l, short a, short b, ref short h, ref short s, ref short i) { Put(Conv(LAB, HSI, l, a, b), ref h, ref s, ref i); }
        public void LABtoXYZ(short l, short a, short b, ref short x, ref short y, ref short z) { Put(Conv(LAB, XYZ, l, a, b), ref x, ref y, ref z); }
    }
}
