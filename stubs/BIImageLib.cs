// TEMPORARY until the image-processing stand-in lands: the BIIMAGELib enums 002 names.
namespace BIIMAGELib
{
    public enum enumDisplayModes { dmDispNormal = 0 }
    public enum ColorConvertErrors { hscDisplayError = 7 }
    public enum ColorFormats { RGB = 1 }
}
