// Stand-in for the imaging SDK's image-format component (ProgId BIIMGFRM.BIImgFrmCtrl.1): writes
// DIBs of the shared table as JPEG, GIF and PNG files through System.Drawing.
namespace BIIMGFRM
{
    using System.Drawing;
    using System.Drawing.Imaging;
    using System.IO;
    using System.Runtime.InteropServices;
    using ImagingSdkStubs;

    [ProgId("BIIMGFRM.BIImgFrmCtrl.1")]
    public partial class BIImgFrmCtrl
    {
        /// <summary>Writes a JPEG of that quality (0 to 100); returns 0 on success, 1 on failure.</summary>
        public int SaveDIBInJPEGFile(string fileName, long hDib, int quality)
        {
            Bitmap src = DibTable.Get(hDib);
            if (src == null)
            {
                return 1;
            }
            ImageCodecInfo jpeg = null;
            foreach (ImageCodecInfo codec in ImageCodecInfo.GetImageEncoders())
            {
                if (codec.FormatID == ImageFormat.Jpeg.Guid)
                {
                    jpeg = codec;
                }
            }
            var parameters = new EncoderParameters(1);
            parameters.Param[0] = new EncoderParameter(Encoder.Quality, (long)quality);
            try
            {
                using (Bitmap bmp = DibTable.To24(src))
                using (var fs = new FileStream(fileName, FileMode.Create))
                {
                    bmp.Save(fs, jpeg, parameters);
                }
                return 0;
            }
            catch (System.Exception)
            {
                return 1;
            }
        }

        /// <summary>Writes a GIF of the DIB; pages and compression are the GIF encoder's own.</summary>
        public bool SaveDIBInGIFFormat(string fileName, long hDib, int transparent, short compression)
        {
            Bitmap src = DibTable.Get(hDib);
            return src != null && BIDIB.BIDIBCtrl.Save(fileName, src, ImageFormat.Gif);
        }

        public bool SaveDIBInPNGFormat(string fileName, long hDib, short compression)
        {
            Bitmap src = DibTable.Get(hDib);
            return src != null && BIDIB.BIDIBCtrl.Save(fileName, src, ImageFormat.Png);
        }
    }
}
