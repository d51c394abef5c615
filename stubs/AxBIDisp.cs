// Stand-in for the imaging SDK's display control (AxBIDISPLib.AxBIDisp and the BIDISPLib enums):
// a WinForms control that paints a DIB of the shared table, loads a page of a file by FileName and
// ImageNumber, and scales, aligns, zooms, magnifies, inverts and draws rulers as its properties say.
namespace BIDISPLib
{
    public enum enumScaleMode
    {
        DISPSCALE_NORMAL = 0,
        DISPSCALE_FITIN_WINDOW = 1,
        DISPSCALE_FITIN_WIDTH = 2,
        DISPSCALE_DPI = 3,
    }

    public enum enumAlignment
    {
        DISPALIGN_TOP_LEFT = 0,
        DISPALIGN_CENTER = 1,
    }

    public enum enum2State
    {
        STATE_OFF = 0,
        STATE_ON = 1,
    }

    public enum enumRulers
    {
        DISPRULER_NONE = 0,
        DISPRULER_BOTH = 3,
    }

    public enum enumMousePointer
    {
        MOUSEPTR_NORMAL = 0,
        MOUSEPTR_ZOOM_IN = 1,
        MOUSEPTR_MAGNIFY = 2,
    }

    /// <summary>TIFF compression codes; 206 is the CCITT Group 3 fax code that fax TIFFs use.</summary>
    public enum enumCompressionModes
    {
        COMPTYP_PANASONIC_KXFT12 = 206,
    }
}

namespace AxBIDISPLib
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Drawing.Imaging;
    using System.Windows.Forms;
    using BIDISPLib;
    using ImagingSdkStubs;

    public class AxBIDisp : ScrollableControl, ISupportInitialize
    {
        private const int RulerSize = 20;
        private string fileName = "";
        private short imageNumber;
        private long dib;
        private float zoom = 1;
        private Point? glass;
        private enumScaleMode scaleMode;
        private enumAlignment alignment;
        private enumRulers rulers;
        private bool invert;

        public AxBIDisp()
        {
            DoubleBuffered = true;
            BackColor = Color.White;
        }

        public event EventHandler DblClick;

        /// <summary>The ActiveX state the designer hands in; nothing here needs it.</summary>
        public AxHost.State OcxState { get; set; }

        /// <summary>
        /// Both init calls do nothing in this stub, unlike a control wrapped through AxHost, whose
        /// EndInit completes creating the ActiveX control once the designer has assigned its
        /// properties.
        /// </summary>
        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }

        /// <summary>The file shown; setting it loads its first page.</summary>
        public string FileName
        {
            get { return fileName; }
            set
            {
                fileName = value ?? "";
                imageNumber = 0;
                ShowPage(0);
            }
        }

        /// <summary>The page shown (0-based); a page the file doesn't hold leaves the shown page.</summary>
        public short ImageNumber
        {
            get { return imageNumber; }
            set
            {
                if (ShowPage(value))
                {
                    imageNumber = value;
                }
            }
        }

        private bool ShowPage(int page)
        {
            Bitmap bmp = ImageIO.Load(fileName, page);
            if (bmp == null)
            {
                return false;
            }
            hDib = DibTable.Add(bmp);
            return true;
        }

        private Bitmap Image
        {
            get { return DibTable.Get(dib); }
        }

        /// <summary>The DIB shown; setting one shows it, 0 clears the control.</summary>
        public long hDib
        {
            get { return Image == null ? 0 : dib; }
            set
            {
                dib = value;
                zoom = 1;
                UpdateControl(0, 0, 0, 0);
            }
        }

        /// <summary>The shown DIB when it has 32 bits a pixel, else 0.</summary>
        public long hDib32
        {
            get { return ColorDepth == 32 ? hDib : 0; }
        }

        public int ImageWidth
        {
            get { return Image == null ? 0 : Image.Width; }
        }

        public int ImageHeight
        {
            get { return Image == null ? 0 : Image.Height; }
        }

        public short ColorDepth
        {
            get { return (short)(Image == null ? 0 : DibTable.Depth(Image)); }
        }

        public enumScaleMode ScaleMode
        {
            get { return scaleMode; }
            set { scaleMode = value; UpdateControl(0, 0, 0, 0); }
        }

        public enumAlignment Alignment
        {
            get { return alignment; }
            set { alignment = value; UpdateControl(0, 0, 0, 0); }
        }

        /// <summary>In zoom mode a click zooms in and a right click zooms out.</summary>
        public enum2State Zoom { get; set; }

        /// <summary>In magnify mode a magnifying glass follows the pointer.</summary>
        public enum2State Magnify { get; set; }

        public enumRulers Rulers
        {
            get { return rulers; }
            set { rulers = value; UpdateControl(0, 0, 0, 0); }
        }

        /// <summary>Shows the image with inverted colours; the DIB itself stays as it is.</summary>
        public bool Invert
        {
            get { return invert; }
            set { invert = value; Invalidate(); }
        }

        public enumMousePointer MousePointer
        {
            get { return Cursor == Cursors.Cross ? enumMousePointer.MOUSEPTR_ZOOM_IN : Cursor == Cursors.Hand ? enumMousePointer.MOUSEPTR_MAGNIFY : enumMousePointer.MOUSEPTR_NORMAL; }
            set { Cursor = value == enumMousePointer.MOUSEPTR_ZOOM_IN ? Cursors.Cross : value == enumMousePointer.MOUSEPTR_MAGNIFY ? Cursors.Hand : Cursors.Default; }
        }

        /// <summary>Kept for the callers; the stand-in offers no drag selection.</summary>
        public bool SelectImageArea { get; set; }

        /// <summary>Kept for the callers; the stand-in offers no cutting.</summary>
        public bool Cut { get; set; }

        public long hWnd
        {
            get { return Handle.ToInt64(); }
        }

        private Graphics dcGraphics;

        public long GetDC()
        {
            dcGraphics = CreateGraphics();
            return dcGraphics.GetHdc().ToInt64();
        }

        public void ReleaseDC(long hdc)
        {
            dcGraphics.ReleaseHdc(new IntPtr(hdc));
            dcGraphics.Dispose();
        }

        /// <summary>Lays the image out again and repaints it.</summary>
        public void UpdateControl(int left, int top, int right, int bottom)
        {
            Size size = Shown();
            AutoScrollMinSize = scaleMode == enumScaleMode.DISPSCALE_FITIN_WINDOW ? Size.Empty : size + new Size(RulerMargin(), RulerMargin());
            Invalidate();
        }

        private int RulerMargin()
        {
            return rulers == enumRulers.DISPRULER_NONE ? 0 : RulerSize;
        }

        /// <summary>Size of the image on screen in the current scale mode and zoom.</summary>
        private Size Shown()
        {
            Bitmap img = Image;
            if (img == null)
            {
                return Size.Empty;
            }
            float w = Math.Max(1, ClientSize.Width - RulerMargin()), h = Math.Max(1, ClientSize.Height - RulerMargin());
            float scale;
            switch (scaleMode)
            {
                case enumScaleMode.DISPSCALE_FITIN_WINDOW:
                    scale = Math.Min(w / img.Width, h / img.Height);
                    break;
                case enumScaleMode.DISPSCALE_FITIN_WIDTH:
                    scale = (w - SystemInformation.VerticalScrollBarWidth) / img.Width;
                    break;
                case enumScaleMode.DISPSCALE_DPI:
                    using (Graphics g = CreateGraphics())
                    {
                        return new Size((int)(img.Width * g.DpiX / img.HorizontalResolution * zoom), (int)(img.Height * g.DpiY / img.VerticalResolution * zoom));
                    }
                default:
                    scale = 1;
                    break;
            }
            return new Size(Math.Max(1, (int)(img.Width * scale * zoom)), Math.Max(1, (int)(img.Height * scale * zoom)));
        }

        private Rectangle ImageRect()
        {
            Size size = Shown();
            int x = RulerMargin(), y = RulerMargin();
            if (alignment == enumAlignment.DISPALIGN_CENTER)
            {
                x += Math.Max(0, (ClientSize.Width - RulerMargin() - size.Width) / 2);
                y += Math.Max(0, (ClientSize.Height - RulerMargin() - size.Height) / 2);
            }
            return new Rectangle(new Point(x + AutoScrollPosition.X, y + AutoScrollPosition.Y), size);
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            UpdateControl(0, 0, 0, 0);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Bitmap img = Image;
            if (img == null)
            {
                return;
            }
            Rectangle r = ImageRect();
            var attributes = new ImageAttributes();
            if (invert)
            {
                attributes.SetColorMatrix(new ColorMatrix(new[]
                {
                    new float[] { -1, 0, 0, 0, 0 }, new float[] { 0, -1, 0, 0, 0 }, new float[] { 0, 0, -1, 0, 0 },
                    new float[] { 0, 0, 0, 1, 0 }, new float[] { 1, 1, 1, 0, 1 },
                }));
            }
            e.Graphics.DrawImage(img, r, 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, attributes);
            if (rulers != enumRulers.DISPRULER_NONE)
            {
                DrawRulers(e.Graphics, r, img);
            }
            if (glass.HasValue && Magnify == enum2State.STATE_ON && r.Contains(glass.Value))
            {
                // A circle of 2x the shown scale, centred on the pointer.
                const int radius = 60;
                Point p = glass.Value;
                float sx = (float)img.Width / r.Width, sy = (float)img.Height / r.Height;
                var src = new RectangleF((p.X - r.X) * sx - radius / 2f * sx, (p.Y - r.Y) * sy - radius / 2f * sy, radius * sx, radius * sy);
                var dst = new Rectangle(p.X - radius, p.Y - radius, radius * 2, radius * 2);
                using (var clip = new System.Drawing.Drawing2D.GraphicsPath())
                {
                    clip.AddEllipse(dst);
                    e.Graphics.SetClip(clip);
                    e.Graphics.FillEllipse(Brushes.White, dst);
                    e.Graphics.DrawImage(img, dst, src.X, src.Y, src.Width, src.Height, GraphicsUnit.Pixel, attributes);
                    e.Graphics.ResetClip();
                    e.Graphics.DrawEllipse(Pens.Black, dst);
                }
            }
        }

        /// <summary>Rulers along the top and left edges, a tick every 10 image pixels.</summary>
        private void DrawRulers(Graphics g, Rectangle r, Bitmap img)
        {
            g.FillRectangle(SystemBrushes.Control, 0, 0, ClientSize.Width, RulerSize);
            g.FillRectangle(SystemBrushes.Control, 0, 0, RulerSize, ClientSize.Height);
            float sx = (float)r.Width / img.Width, sy = (float)r.Height / img.Height;
            for (int i = 0; i <= Math.Max(img.Width, img.Height); i += 10)
            {
                int len = i % 100 == 0 ? RulerSize : i % 50 == 0 ? RulerSize / 2 : RulerSize / 4;
                if (i <= img.Width)
                {
                    int x = r.X + (int)(i * sx);
                    g.DrawLine(Pens.Black, x, RulerSize - len, x, RulerSize);
                }
                if (i <= img.Height)
                {
                    int y = r.Y + (int)(i * sy);
                    g.DrawLine(Pens.Black, RulerSize - len, y, RulerSize, y);
                }
            }
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            Focus();
            if (Zoom == enum2State.STATE_ON)
            {
                SetZoom(e.Button == MouseButtons.Right ? zoom / 2 : zoom * 2);
            }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (Magnify == enum2State.STATE_ON)
            {
                glass = e.Location;
                Invalidate();
            }
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
            glass = null;
            Invalidate();
        }

        protected override void OnDoubleClick(EventArgs e)
        {
            base.OnDoubleClick(e);
            if (DblClick != null)
            {
                DblClick(this, e);
            }
        }

        protected override bool IsInputKey(Keys keyData)
        {
            return keyData == Keys.Add || keyData == Keys.Subtract || base.IsInputKey(keyData);
        }

        /// <summary>The keypad + and - keys zoom in and out.</summary>
        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.KeyCode == Keys.Add)
            {
                SetZoom(zoom * 1.25f);
            }
            else if (e.KeyCode == Keys.Subtract)
            {
                SetZoom(zoom / 1.25f);
            }
        }

        private void SetZoom(float value)
        {
            zoom = Math.Max(1 / 16f, Math.Min(16, value));
            UpdateControl(0, 0, 0, 0);
        }
    }
}
