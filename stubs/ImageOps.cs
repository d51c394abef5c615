// Stand-in helpers of the imaging SDK shared by its components: pixel-format conversions that the
// DIB, TIFF and image-processing stand-ins all need.
namespace ImagingSdkStubs
{
    using System.Drawing;

    public static class ImageOps
    {
        /// <summary>True when every palette entry is a gray.</summary>
        public static bool IsGray(Color[] pal)
        {
            foreach (Color c in pal)
            {
                if (c.R != c.G || c.G != c.B)
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>Black and white copy, thresholded at half brightness (palette: black, white).</summary>
        public static Bitmap ToMono(Bitmap src)
        {
            byte[] bgr = DibTable.GetBgr(src);
            var idx = new byte[src.Width * src.Height];
            for (int i = 0; i < idx.Length; i++)
            {
                int lum = (bgr[i * 3] * 114 + bgr[i * 3 + 1] * 587 + bgr[i * 3 + 2] * 299) / 1000;
                idx[i] = (byte)(lum >= 128 ? 1 : 0);
            }
            return DibTable.FromIndexes(idx, src.Width, src.Height, 1, null, src.HorizontalResolution, src.VerticalResolution);
        }
    }
}
