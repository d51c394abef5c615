// Stand-in for the imaging SDK's print component (ProgId BIPRINT.BIPrintCtrl.1) and the printer
// behind it, a device: PrepareToPrintEx opens a print job on the named printer (else the pDev-th
// installed printer counted from 1, else the default one), PrintDIBPage adds a DIB as a page, and
// EndPrint prints the pages through System.Drawing.Printing, each scaled to fit the page.
namespace BIPRINT
{
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Drawing.Printing;
    using System.Runtime.InteropServices;
    using ImagingSdkStubs;

    [ProgId("BIPRINT.BIPrintCtrl.1")]
    public class BIPrintCtrl
    {
        private PrintDocument job;
        private readonly List<Bitmap> pages = new List<Bitmap>();

        /// <summary>
        /// The window, page count and option flags of the SDK call are accepted; the stand-in always
        /// prints every page it is given, fitted to the printable area.
        /// </summary>
        public bool PrepareToPrintEx(int pDev, string printerName, long hWnd, string docName, short numOfPages, short copies,
            bool option1, bool option2, bool option3, bool option4, bool option5, bool option6, bool option7, bool option8, bool option9)
        {
            job = new PrintDocument { DocumentName = docName };
            if (!string.IsNullOrEmpty(printerName))
            {
                job.PrinterSettings.PrinterName = printerName;
            }
            else if (pDev > 0 && pDev <= PrinterSettings.InstalledPrinters.Count)
            {
                job.PrinterSettings.PrinterName = PrinterSettings.InstalledPrinters[pDev - 1];
            }
            job.PrinterSettings.Copies = Math.Max((short)1, copies);
            pages.Clear();
            return job.PrinterSettings.IsValid;
        }

        /// <summary>Adds the DIB as the next page; the page number and position flags are accepted.</summary>
        public bool PrintDIBPage(long hDib, int pageNumber, int count, int x, int y)
        {
            Bitmap bmp = DibTable.Get(hDib);
            if (job == null || bmp == null)
            {
                return false;
            }
            pages.Add(bmp);
            return true;
        }

        public bool EndPrint()
        {
            if (job == null || pages.Count == 0)
            {
                return false;
            }
            int next = 0;
            job.PrintPage += (sender, e) =>
            {
                Bitmap bmp = pages[next++];
                Rectangle area = e.MarginBounds;
                float scale = Math.Min((float)area.Width / bmp.Width, (float)area.Height / bmp.Height);
                e.Graphics.DrawImage(bmp, area.X, area.Y, bmp.Width * scale, bmp.Height * scale);
                e.HasMorePages = next < pages.Count;
            };
            job.Print();
            job = null;
            return true;
        }
    }
}
