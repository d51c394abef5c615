// Stand-in for the imaging SDK's TWAIN scanning control (AxBITWAINLib.AxBiTwain) and the scanner
// behind it: a plain stand-in device. Acquiring makes a generated page (white, with a frame and its
// page number) of the asked area, pixel type and resolution, puts it in the DIB table and raises
// Done, or writes it to FileAcquire when that is set.
namespace AxBITWAINLib
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;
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

        /// <summary>0: the TWAIN layer is ready.</summary>
        public int ScanInit()
        {
            return 0;
        }

        /// <summary>1 selects the source, 2 acquires a page, 3 resets the source.</summary>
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
            }
        }

        private static void SelectSource()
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
                form.ShowDialog();
            }
        }

        private void Acquire()
        {
            Bitmap page = Page(8.5f, 11f, 100);
            if (string.IsNullOrEmpty(FileAcquire))
            {
                if (Done != null)
                {
                    Done(this, new _DBiTwainEvents_DoneEvent(DibTable.Add(page)));
                }
                return;
            }
            if (!BIDIB.BIDIBCtrl.Save(FileAcquire, page, System.Drawing.Imaging.ImageFormat.Bmp) && TwError != null)
            {
                TwError(this, new _DBiTwainEvents_TwErrorEvent("Cannot write " + FileAcquire));
            }
        }

        /// <summary>A generated 24-bit page of that size in inches: white, framed, numbered.</summary>
        private Bitmap Page(float width, float height, int dpi)
        {
            pages++;
            var bmp = new Bitmap((int)(width * dpi), (int)(height * dpi));
            bmp.SetResolution(dpi, dpi);
            using (Graphics g = Graphics.FromImage(bmp))
            using (var font = new Font(FontFamily.GenericSansSerif, Math.Max(8, bmp.Height / 10), GraphicsUnit.Pixel))
            {
                g.Clear(Color.White);
                g.DrawRectangle(new Pen(Color.Black, Math.Max(1, dpi / 20)), dpi / 4, dpi / 4, bmp.Width - dpi / 2, bmp.Height - dpi / 2);
                g.DrawString(pages.ToString(), font, Brushes.Black, dpi / 2, dpi / 2);
            }
            return DibTable.To24(bmp);
        }
    }
}
