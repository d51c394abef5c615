// Stand-in for the imaging SDK's TWAIN scanning control (AxBITWAINLib.AxBiTwain) and the scanner
// behind it: a plain stand-in device, a flatbed of 8.5 x 11 inches with a duplex feeder. Acquiring
// makes a generated page (white, with a frame and its page number) of the asked area (in inches)
// and pixel type at 100 dpi, puts it in the DIB table and raises Done before Action returns, or
// writes it to FileAcquire in FileFormat when that is set. ShowUI shows nothing: the stand-in has
// no interface of its own, so with it set the whole bed is scanned (the area is the interface's).
namespace BITWAINLib
{
    /// <summary>TWAIN's file format numbers (TWFF_*) of the formats the stand-in source writes.</summary>
    public enum TWFF
    {
        TIFF = 0,
        BMP = 2,
        JFIF = 4,
        PNG = 7,
    }
}

namespace AxBITWAINLib
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Drawing.Imaging;
    using System.Windows.Forms;
    using BITWAINLib;
    using ImagingSdkStubs;

    public class _DBiTwainEvents_DoneEvent
    {
        public long hDibOutput;

        public _DBiTwainEvents_DoneEvent(long hDibOutput)
        {
            this.hDibOutput = hDibOutput;
        }
    }

    public class _DBiTwainEvents_TwErrorEvent
    {
        public string errorStr;

        public _DBiTwainEvents_TwErrorEvent(string errorStr)
        {
            this.errorStr = errorStr;
        }
    }

    public delegate void _DBiTwainEvents_DoneEventHandler(object sender, _DBiTwainEvents_DoneEvent e);

    public delegate void _DBiTwainEvents_TwErrorEventHandler(object sender, _DBiTwainEvents_TwErrorEvent e);

    public class AxBiTwain : Control, ISupportInitialize
    {
        /// <summary>The one source this stand-in offers.</summary>
        public const string SourceName = "Stand-in Scanner";

        private const int Dpi = 100;
        private static readonly RectangleF Bed = new RectangleF(0, 0, 8.5f, 11);

        private int pages;

        public AxBiTwain()
        {
            Visible = false;
        }

        public event _DBiTwainEvents_DoneEventHandler Done;

        public event _DBiTwainEvents_TwErrorEventHandler TwError;

        /// <summary>The ActiveX state the designer hands in; nothing here needs it.</summary>
        public AxHost.State OcxState { get; set; }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }

        /// <summary>When set, an acquired page is written to this file instead of raising Done.</summary>
        public string FileAcquire { get; set; }

        /// <summary>0 black and white, 1 gray, 2 colour (TWAIN's TWPT numbers).</summary>
        public int PixelType { get; set; } = 2;

        /// <summary>The area to scan in inches; the part on the bed is scanned.</summary>
        public RectangleF ScanArea { get; set; } = Bed;

        public bool ShowUI { get; set; }

        /// <summary>Pages come from the feeder; with duplex they are fronts and backs in turn.</summary>
        public bool FeederEnabled { get; set; }

        public bool DuplexEnabled { get; set; }

        /// <summary>The TWFF format of the file FileAcquire names.</summary>
        public int FileFormat { get; set; } = (int)TWFF.BMP;

        /// <summary>0: the TWAIN layer is ready.</summary>
        public int ScanInit()
        {
            return 0;
        }

        /// <summary>1 selects the source, 2 acquires a page, 3 resets the source (pages count from 1 again).</summary>
        public int Action
        {
            get { return 0; }
            set
            {
                if (value == 1)
                {
                    SelectSource();
                }
                else if (value == 2)
                {
                    Acquire();
                }
                else if (value == 3)
                {
                    pages = 0;
                }
            }
        }

        private void SelectSource()
        {
            using (var form = new Form { Text = "Select Source", FormBorderStyle = FormBorderStyle.FixedDialog, ClientSize = new Size(260, 130), StartPosition = FormStartPosition.CenterParent })
            {
                var list = new ListBox { Location = new Point(10, 10), Size = new Size(240, 80) };
                list.Items.Add(SourceName);
                list.SelectedIndex = 0;
                var ok = new Button { Text = "Select", DialogResult = DialogResult.OK, Location = new Point(94, 98) };
                var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(175, 98) };
                form.Controls.AddRange(new Control[] { list, ok, cancel });
                form.AcceptButton = ok;
                form.CancelButton = cancel;
                form.ShowDialog(FindForm());
            }
        }

        private void Acquire()
        {
            Bitmap page = Page();
            if (string.IsNullOrEmpty(FileAcquire))
            {
                if (Done != null)
                {
                    Done(this, new _DBiTwainEvents_DoneEvent(DibTable.Add(page)));
                }
                return;
            }
            bool written;
            switch ((TWFF)FileFormat)
            {
                case TWFF.TIFF:
                    written = TiffIO.WriteAll(FileAcquire, new[] { page }, new[] { 203 });
                    break;
                case TWFF.BMP:
                    written = BIDIB.BIDIBCtrl.Save(FileAcquire, page, ImageFormat.Bmp);
                    break;
                case TWFF.JFIF:
                    written = BIDIB.BIDIBCtrl.Save(FileAcquire, DibTable.To24(page), ImageFormat.Jpeg);
                    break;
                case TWFF.PNG:
                    written = BIDIB.BIDIBCtrl.Save(FileAcquire, page, ImageFormat.Png);
                    break;
                default:
                    written = false;
                    break;
            }
            if (!written && TwError != null)
            {
                TwError(this, new _DBiTwainEvents_TwErrorEvent("Cannot write " + FileAcquire));
            }
        }

        /// <summary>A generated page of the scan area in the pixel type: white, framed, numbered.</summary>
        private Bitmap Page()
        {
            RectangleF area = RectangleF.Intersect(ScanArea, Bed);
            if (ShowUI || area.Width <= 0 || area.Height <= 0)
            {
                area = Bed;
            }
            pages++;
            string side = !FeederEnabled ? "flatbed" : !DuplexEnabled ? "feeder" : pages % 2 == 1 ? "front" : "back";
            var bmp = new Bitmap(Math.Max(1, (int)(area.Width * Dpi)), Math.Max(1, (int)(area.Height * Dpi)));
            bmp.SetResolution(Dpi, Dpi);
            using (Graphics g = Graphics.FromImage(bmp))
            using (var font = new Font(FontFamily.GenericSansSerif, Math.Max(8, bmp.Height / 10), GraphicsUnit.Pixel))
            {
                g.Clear(Color.White);
                g.DrawRectangle(new Pen(Color.Black, Dpi / 20), Dpi / 4, Dpi / 4, bmp.Width - Dpi / 2, bmp.Height - Dpi / 2);
                g.DrawString(pages + "\n" + side, font, Brushes.Black, Dpi / 2, Dpi / 2);
            }
            if (PixelType == 0)
            {
                return ImageOps.ToMono(bmp);
            }
            if (PixelType == 2)
            {
                return DibTable.To24(bmp);
            }
            byte[] bgr = DibTable.GetBgr(bmp);
            var gray = new byte[bmp.Width * bmp.Height];
            for (int i = 0; i < gray.Length; i++)
            {
                gray[i] = (byte)((bgr[i * 3] * 114 + bgr[i * 3 + 1] * 587 + bgr[i * 3 + 2] * 299) / 1000);
            }
            return DibTable.FromIndexes(gray, bmp.Width, bmp.Height, 8, null, Dpi, Dpi);
        }
    }
}
