// Stand-in for the imaging SDK's readers of the formats System.Drawing and LibTiff.NET don't serve.
namespace ImagingSdkStubs
{
    using System.Drawing;

    public static class Codecs
    {
        /// <summary>Pages in a file of one of these formats, or -1 when it is none of them.</summary>
        public static int PageCount(string path)
        {
            return -1;
        }

        /// <summary>Page n of a file of one of these formats, or null.</summary>
        public static Bitmap Load(string path, int page)
        {
            return null;
        }
    }
}
