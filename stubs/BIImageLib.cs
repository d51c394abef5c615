// Stand-in for the interop types of the imaging SDK's image-processing control (BIIMAGELib): the
// control's interface with the members AxBIIMAGELib.AxBIImage calls, its (empty) event interface
// and the enums 002_Annotation names. BIIMAGE.BIImageCtrl (BIImageCtrl.cs) implements them.
namespace BIIMAGELib
{
    /// <summary>Dialog and progress flags of the adjustments (iShowProgress): 1 shows the dialog, 2 progress.</summary>
    public enum enumDisplayModes
    {
        dmDispNormal = 1,
    }

    /// <summary>GetLastColorConvertError codes; 7: the adjustment's dialog could not be shown.</summary>
    public enum ColorConvertErrors
    {
        hscDisplayError = 7,
    }

    /// <summary>Colour spaces by number (SplitColorChannels, ConvertDIBColorSpace, ConvertColorSpace).</summary>
    public enum ColorFormats
    {
        RGB = 1,
        YUV = 2,
        CMY = 3,
        CMYK = 4,
        YIQ = 5,
        HSV = 6,
        HSI = 7,
        XYZ = 8,
        LAB = 9,
    }

    /// <summary>The control raises no events.</summary>
    public interface _DBIImageEvents
    {
    }

    public interface _DBIImage
    {
        long ConvertDIBColorSpace(long hDib, short nFormatSrc, short nFormatDest, bool bShowProgress, long hParent);
        int ConvertColorSpace(ref short bufferSrc, ref short bufferDest, int size, short nFormatSrc, short nFormatDest, bool bShowProgress, long hParent);
        long ColorConvolution(long dib, bool undo, bool psychovisual, short filter, short size, string fileName, ref short filterBuf, ref short error, short iShowProgress, long hParent);
        long DitherFS4(long hDib, short nBitCount);
        long DitherJJN(long hDib, short nBitCount);
        long DitherSmooth(long hDib, short nBitCount);
        long DitherSharp(long hDib, short nBitCount);
        long ColorHueSaturation(long hDib, short hue, short saturation, short intensity, short min, short max, short iShowProgress, long hParent);
        long ColorCMYKLevels(long hDib, short cyan, short magenta, short yellow, short black, short iShowProgress, long hParent);
        long Desaturate(long hDib, short iShowProgress, long hParent);
        long ReplaceColor(long hDib, short red, short green, short blue, short intRed, short intGreen, short intBlue, short hue, short saturation, short intensity, short iShowProgress, long hParent);
        long DitherStucki(long hDib, short nBitCount);
        long DitherBurkes(long hDib, short nBitCount);
        long DitherSierra(long hDib, short nBitCount);
        long DitherSA(long hDib, short nBitCount);
        long GammaCorrection(long hDib, short red, short green, short blue, short iShowProgress, long hParent);
        long ColorBrightnessContrast(long dib, short brightness, short contrast, bool bShowDialog);
        long DitherOrdered(long hDib, short nMatrix);
        string GetBiImageVersion();
        short SplitColorChannels(long hDib, ref long hDibRed, ref long hDibGreen, ref long hDibBlue, ref long hDibBlack, short iFormat);
        void AboutBox();
        int GetLastColorConvertError();

        void RGBtoYUV(short r, short g, short b, ref short y, ref short u, ref short v);
        void RGBtoCMY(short r, short g, short b, ref short c, ref short m, ref short y);
        void RGBtoCMYK(short r, short g, short b, ref short c, ref short m, ref short y, ref short k);
        void RGBtoYIQ(short r, short g, short b, ref short y, ref short i, ref short q);
        void RGBtoHSV(short r, short g, short b, ref short h, ref short s, ref short v);
        void RGBtoHSI(short r, short g, short b, ref short h, ref short s, ref short i);
        void RGBtoXYZ(short r, short g, short b, ref short x, ref short y, ref short z);
        void RGBtoLAB(short r, short g, short b, ref short _l, ref short _a, ref short _b);
        void YUVtoRGB(short y, short u, short v, ref short r, ref short g, ref short b);
        void YUVtoCMY(short y, short u, short v, ref short _c, ref short _m, ref short _y);
        void YUVtoCMYK(short y, short u, short v, ref short _c, ref short _m, ref short _y, ref short _k);
        void YUVtoYIQ(short y, short u, short v, ref short _y, ref short _i, ref short _q);
        void YUVtoHSV(short y, short u, short v, ref short _h, ref short _s, ref short _v);
        void YUVtoHSI(short y, short u, short v, ref short h, ref short s, ref short i);
        void YUVtoXYZ(short y, short u, short v, ref short _x, ref short _y, ref short _z);
        void YUVtoLAB(short y, short u, short v, ref short l, ref short a, ref short b);
        void CMYtoRGB(short c, short m, short y, ref short r, ref short g, ref short b);
        void CMYtoYUV(short c, short m, short y, ref short _y, ref short _u, ref short _v);
        void CMYtoCMYK(short c, short m, short y, ref short _c, ref short _m, ref short _y, ref short _k);
        void CMYtoYIQ(short c, short m, short y, ref short _y, ref short _i, ref short _q);
        void CMYtoHSV(short c, short m, short y, ref short h, ref short s, ref short v);
        void CMYtoHSI(short c, short m, short y, ref short h, ref short s, ref short i);
        void CMYtoXYZ(short c, short m, short y, ref short _x, ref short _y, ref short _z);
        void CMYtoLAB(short c, short m, short y, ref short l, ref short a, ref short b);
        void CMYKtoRGB(short c, short m, short y, short k, ref short r, ref short g, ref short b);
        void CMYKtoYUV(short c, short m, short y, short k, ref short _y, ref short _u, ref short _v);
        void CMYKtoCMY(short c, short m, short y, short k, ref short _c, ref short _m, ref short _y);
        void CMYKtoYIQ(short c, short m, short y, short k, ref short _y, ref short _i, ref short _q);
        void CMYKtoHSV(short c, short m, short y, short k, ref short h, ref short s, ref short v);
        void CMYKtoHSI(short c, short m, short y, short k, ref short h, ref short s, ref short i);
        void CMYKtoXYZ(short c, short m, short y, short k, ref short _x, ref short _y, ref short _z);
        void CMYKtoLAB(short c, short m, short y, short k, ref short l, ref short a, ref short b);
        void YIQtoRGB(short y, short i, short q, ref short r, ref short g, ref short b);
        void YIQtoYUV(short y, short i, short q, ref short _y, ref short _u, ref short _v);
        void YIQtoCMY(short y, short i, short q, ref short _c, ref short _m, ref short _y);
        void YIQtoCMYK(short y, short i, short q, ref short _c, ref short _m, ref short _y, ref short _k);
        void YIQtoHSV(short y, short i, short q, ref short h, ref short s, ref short v);
        void YIQtoHSI(short y, short i, short q, ref short _h, ref short _s, ref short _i);
        void YIQtoXYZ(short y, short i, short q, ref short _x, ref short _y, ref short _z);
        void YIQtoLAB(short y, short i, short q, ref short l, ref short a, ref short b);
        void HSVtoRGB(short h, short s, short v, ref short r, ref short g, ref short b);
        void HSVtoYUV(short h, short s, short v, ref short _y, ref short _u, ref short _v);
        void HSVtoCMY(short h, short s, short v, ref short c, ref short m, ref short y);
        void HSVtoCMYK(short h, short s, short v, ref short c, ref short m, ref short y, ref short k);
        void HSVtoYIQ(short h, short s, short v, ref short y, ref short i, ref short q);
        void HSVtoHSI(short h, short s, short v, ref short _h, ref short _s, ref short _i);
        void HSVtoXYZ(short h, short s, short v, ref short x, ref short y, ref short z);
        void HSVtoLAB(short h, short s, short v, ref short l, ref short a, ref short b);
        void HSItoRGB(short h, short s, short i, ref short r, ref short g, ref short b);
        void HSItoYUV(short h, short s, short i, ref short y, ref short u, ref short v);
        void HSItoCMY(short h, short s, short i, ref short c, ref short m, ref short y);
        void HSItoCMYK(short h, short s, short i, ref short c, ref short m, ref short y, ref short k);
        void HSItoYIQ(short h, short s, short i, ref short _y, ref short _i, ref short _q);
        void HSItoHSV(short h, short s, short i, ref short _h, ref short _s, ref short _v);
        void HSItoXYZ(short h, short s, short i, ref short x, ref short y, ref short z);
        void HSItoLAB(short h, short s, short i, ref short l, ref short a, ref short b);
        void XYZtoRGB(short x, short y, short z, ref short r, ref short g, ref short b);
        void XYZtoYUV(short x, short y, short z, ref short _y, ref short _u, ref short _v);
        void XYZtoCMY(short x, short y, short z, ref short _c, ref short _m, ref short _y);
        void XYZtoCMYK(short x, short y, short z, ref short _c, ref short _m, ref short _y, ref short _k);
        void XYZtoYIQ(short x, short y, short z, ref short _y, ref short _i, ref short _q);
        void XYZtoHSV(short x, short y, short z, ref short h, ref short s, ref short v);
        void XYZtoHSI(short x, short y, short z, ref short h, ref short s, ref short i);
        void XYZtoLAB(short x, short y, short z, ref short l, ref short a, ref short b);
        void LABtoRGB(short l, short a, short b, ref short _r, ref short _g, ref short _b);
        void LABtoYUV(short l, short a, short b, ref short y, ref short u, ref short v);
        void LABtoCMY(short l, short a, short b, ref short c, ref short m, ref short y);
        void LABtoCMYK(short l, short a, short b, ref short c, ref short m, ref short y, ref short k);
        void LABtoYIQ(short l, short a, short b, ref short y, ref short i, ref short q);
        void LABtoHSV(short l, short a, short b, ref short h, ref short s, ref short v);
        void LABtoHSI(short l, short a, short b, ref short h, ref short s, ref short i);
        void LABtoXYZ(short l, short a, short b, ref short x, ref short y, ref short z);
    }
}
