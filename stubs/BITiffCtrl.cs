// Stand-in for the imaging SDK's TIFF component (ProgId BITIFF.BITiffCtrl.1): counts, loads,
// writes, inserts, deletes and reorders TIFF pages through TiffIO (LibTiff.NET).
namespace BITIFF
{
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.IO;
    using System.Runtime.InteropServices;
    using ImagingSdkStubs;

    [ProgId("BITIFF.BITiffCtrl.1")]
    public partial class BITiffCtrl
    {
        /// <summary>0 none, 1 the file could not be read or written, 2 a bad page index or DIB.</summary>
        private int lastError;

        public int BiTiffGetLastError()
        {
            return lastError;
        }

        private bool Fail(int error)
        {
            lastError = error;
            return false;
        }

        /// <summary>Pages of a TIFF file; 0 for a file that is no TIFF or is missing.</summary>
        public int GetNumberOfImagesInTiffFile(string fileName)
        {
            return TiffIO.PageCount(fileName);
        }

        /// <summary>Page index of a TIFF file as a new DIB, or 0.</summary>
        public long LoadTiffIntoDIB(string fileName, int index, bool showProgress)
        {
            TiffIO.Page page = TiffIO.Read(fileName, index);
            return page == null ? 0 : DibTable.Add(page.Image);
        }

        /// <summary>
        /// Writes the DIB as a TIFF page in the SDK compression (0 picks none); with append the page
        /// goes after the pages the file already holds.
        /// </summary>
        public bool SaveDIBInTiffFormat(string fileName, long hDib, int compression, bool append)
        {
            List<TiffIO.Page> pages = append ? TiffIO.ReadAll(fileName) : new List<TiffIO.Page>();
            return Edit(fileName, pages, hDib, compression, pages.Count, false);
        }

        /// <summary>
        /// Puts the DIB into the file at index (the number of pages ahead of it), or over the page at
        /// index when replace is set. The file is rewritten either way, so the fast (reindex only)
        /// and the slow method give the same pages.
        /// </summary>
        public bool InsertTiffImage(string fileName, long hDib, int compression, bool showProgress, int bitOrder, int index, bool fast, bool replace)
        {
            return Edit(fileName, TiffIO.ReadAll(fileName), hDib, compression, index, replace);
        }

        private bool Edit(string fileName, List<TiffIO.Page> pages, long hDib, int compression, int index, bool replace)
        {
            Bitmap bmp = DibTable.Get(hDib);
            if (bmp == null || index < 0 || index > pages.Count || (replace && index == pages.Count && pages.Count > 0))
            {
                return Fail(2);
            }
            var page = new TiffIO.Page { Image = bmp, Code = compression };
            if (replace && index < pages.Count)
            {
                pages[index] = page;
            }
            else
            {
                pages.Insert(index, page);
            }
            return Write(fileName, pages);
        }

        public bool DeleteTiffImage(string fileName, int index, bool fast)
        {
            List<TiffIO.Page> pages = TiffIO.ReadAll(fileName);
            if (index < 0 || index >= pages.Count)
            {
                return Fail(2);
            }
            pages.RemoveAt(index);
            return Write(fileName, pages);
        }

        /// <summary>Writes the pages back in the order of their directories, dropping unused space.</summary>
        public bool ReorderTiffFile(string fileName)
        {
            List<TiffIO.Page> pages = TiffIO.ReadAll(fileName);
            return pages.Count == 0 ? Fail(1) : Write(fileName, pages);
        }

        private bool Write(string fileName, List<TiffIO.Page> pages)
        {
            var images = new List<Bitmap>();
            var codes = new List<int>();
            foreach (TiffIO.Page p in pages)
            {
                images.Add(p.Image);
                codes.Add(p.Code);
            }
            try
            {
                lastError = 0;
                return TiffIO.WriteAll(fileName, images, codes) || Fail(1);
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
    }
}
