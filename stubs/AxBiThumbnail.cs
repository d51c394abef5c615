// Stand-in for the thumbnail browser control as forms place it (AxBiThumbnailLib.AxBiThumbnail, the
// AxHost wrapper of the SDK's thumbnail control): a plain WinForms Control, as Mono's AxHost cannot
// host ActiveX. Each InitThumbnailBrowser makes a browser whose settings the SetBrowser... calls
// keep; BrowseInDirectory reads the files of a folder into previews, raising an event for each.
namespace AxBiThumbnailLib
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.IO;
    using System.Windows.Forms;
    using ImagingSdkStubs;

    public class _DBiThumbnailEvents_ThumbnailLoadingEventEvent
    {
        public int thumbnailBrowserHandler;

        public _DBiThumbnailEvents_ThumbnailLoadingEventEvent(int thumbnailBrowserHandler)
        {
            this.thumbnailBrowserHandler = thumbnailBrowserHandler;
        }
    }

    public class _DBiThumbnailEvents_ThumbnailFinishBrowsingEventEvent
    {
        public int thumbBrowserHandler;

        public _DBiThumbnailEvents_ThumbnailFinishBrowsingEventEvent(int thumbBrowserHandler)
        {
            this.thumbBrowserHandler = thumbBrowserHandler;
        }
    }

    public class AxBiThumbnail : Control, ISupportInitialize
    {
        private class Browser
        {
            public bool Recursive, Expand, Magnify = true, Aspect = true, Finished, Skipped;
            public Size ImageSize = new Size(100, 100);
            public int Border, LineWidth;
            public Color Back = Color.White, Line = Color.Black;
            public int EventType = 1;
            public long Bitmap;
        }

        private readonly Dictionary<int, Browser> browsers = new Dictionary<int, Browser>();
        private int next = 1;

        public event EventHandler<_DBiThumbnailEvents_ThumbnailLoadingEventEvent> ThumbnailLoadingEvent;

        public event EventHandler<_DBiThumbnailEvents_ThumbnailFinishBrowsingEventEvent> ThumbnailFinishBrowsingEvent;

        /// <summary>The control's saved state: accepted and ignored.</summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public AxHost.State OcxState { get; set; }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }

        /// <summary>A new browser for the window; its handler names it in every later call.</summary>
        public int InitThumbnailBrowser(long hwnd)
        {
            browsers[next] = new Browser();
            return next++;
        }

        public void SetBrowserRecursiveBrowsing(int handler, bool on)
        {
            browsers[handler].Recursive = on;
        }

        public void SetBrowserMultipageExpanding(int handler, bool on)
        {
            browsers[handler].Expand = on;
        }

        /// <summary>The browser reports files only, whatever the option.</summary>
        public void SetBrowserSelectionOptions(int handler, int options)
        {
        }

        /// <summary>Every file gets its event, whatever the size.</summary>
        public void SetBrowserMaxSize(int handler, int size)
        {
        }

        /// <summary>Previews are scaled by bicubic interpolation, whatever the method.</summary>
        public void SetBrowserScalingMethod(int handler, int method)
        {
        }

        public void SetBrowserImageSize(int handler, int width, int height)
        {
            browsers[handler].ImageSize = new Size(width, height);
        }

        public void SetBrowserEnableMagnification(int handler, bool on)
        {
            browsers[handler].Magnify = on;
        }

        public void SetBrowserAspectFixation(int handler, bool on)
        {
            browsers[handler].Aspect = on;
        }

        public void SetBrowserBorderSize(int handler, int size)
        {
            browsers[handler].Border = size;
        }

        public void SetBrowserBgColor(int handler, int r, int g, int b)
        {
            browsers[handler].Back = Color.FromArgb(r, g, b);
        }

        public void SetBrowserBorderLine(int handler, int width, int r, int g, int b)
        {
            browsers[handler].LineWidth = width;
            browsers[handler].Line = Color.FromArgb(r, g, b);
        }

        /// <summary>
        /// Raises a loading event for each page of each file of the folder (first pages only
        /// unless multipage expanding is on; subfolders too when recursive) until FinishBrowsing,
        /// then the finish event. A file changed or gone since the listing gets a type 4 event
        /// and is read again unless the handler calls SkipFile.
        /// </summary>
        public void BrowseInDirectory(int handler, string path)
        {
            Browser b = browsers[handler];
            b.Finished = false;
            var files = new List<FileInfo>();
            if (Directory.Exists(path))
            {
                foreach (string f in Directory.GetFiles(path, "*", b.Recursive ? SearchOption.AllDirectories : SearchOption.TopDirectoryOnly))
                {
                    files.Add(new FileInfo(f));
                }
                files.Sort((x, y) => string.CompareOrdinal(x.FullName, y.FullName));
            }
            foreach (FileInfo file in files)
            {
                var now = new FileInfo(file.FullName);
                if (!now.Exists || now.Length != file.Length || now.LastWriteTimeUtc != file.LastWriteTimeUtc)
                {
                    b.Skipped = false;
                    Raise(handler, 4, 0);
                    if (b.Finished)
                    {
                        break;
                    }
                    if (b.Skipped)
                    {
                        continue;
                    }
                }
                int pages = ImageIO.PageCount(file.FullName);
                for (int page = 0; page < (b.Expand ? Math.Max(pages, 1) : 1) && !b.Finished; page++)
                {
                    long preview = pages == 0 ? 0 : Preview(b, ImageIO.Load(file.FullName, page));
                    Raise(handler, preview == 0 ? 0 : 3, preview);
                }
                if (b.Finished)
                {
                    break;
                }
            }
            ThumbnailFinishBrowsingEvent?.Invoke(this, new _DBiThumbnailEvents_ThumbnailFinishBrowsingEventEvent(handler));
        }

        private void Raise(int handler, int type, long bitmap)
        {
            Browser b = browsers[handler];
            b.EventType = type;
            b.Bitmap = bitmap;
            ThumbnailLoadingEvent?.Invoke(this, new _DBiThumbnailEvents_ThumbnailLoadingEventEvent(handler));
            b.EventType = 1;
            b.Bitmap = 0;
        }

        /// <summary>
        /// HBITMAP of the image scaled into the browser's image size, keeping its aspect when
        /// fixed; 0 for no image.
        /// </summary>
        private static long Preview(Browser b, Bitmap bmp)
        {
            if (bmp == null)
            {
                return 0;
            }
            double sx = (double)b.ImageSize.Width / bmp.Width, sy = (double)b.ImageSize.Height / bmp.Height;
            if (b.Aspect)
            {
                sx = sy = Math.Min(sx, sy);
            }
            if (!b.Magnify)
            {
                sx = Math.Min(sx, 1);
                sy = Math.Min(sy, 1);
            }
            using (bmp)
            using (var preview = new Bitmap(Math.Max(1, (int)(bmp.Width * sx)), Math.Max(1, (int)(bmp.Height * sy))))
            {
                using (Graphics g = Graphics.FromImage(preview))
                {
                    g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic;
                    g.DrawImage(bmp, 0, 0, preview.Width, preview.Height);
                }
                return preview.GetHbitmap().ToInt64();
            }
        }

        /// <summary>0 error, 1 nothing, 3 a preview is ready, 4 the file changed or vanished.</summary>
        public int GetEventType(int handler)
        {
            return browsers[handler].EventType;
        }

        /// <summary>The HBITMAP of the current event's preview; 0 outside an image event.</summary>
        public long GetEventBitmapHandler(int handler)
        {
            return browsers[handler].Bitmap;
        }

        public void FinishBrowsing(int handler)
        {
            browsers[handler].Finished = true;
        }

        /// <summary>The file of the current type 4 event is dropped instead of read again.</summary>
        public void SkipFile(int handler)
        {
            browsers[handler].Skipped = true;
        }

        /// <summary>
        /// Draws the bitmap centred in a cell of the image size plus the border, filled with the
        /// background colour and framed by the border line, with its top left corner at x, y.
        /// </summary>
        public void DisplayThumbnail(int handler, long hwnd, int x, int y, long hbitmap)
        {
            Browser b = browsers[handler];
            var cell = new Rectangle(x, y, b.ImageSize.Width + 2 * b.Border, b.ImageSize.Height + 2 * b.Border);
            using (Bitmap bmp = Image.FromHbitmap(new IntPtr(hbitmap)))
            using (Graphics g = Graphics.FromHwnd(new IntPtr(hwnd)))
            using (var back = new SolidBrush(b.Back))
            using (var pen = new Pen(b.Line))
            {
                g.FillRectangle(back, cell);
                g.DrawImage(bmp, x + (cell.Width - bmp.Width) / 2, y + (cell.Height - bmp.Height) / 2, bmp.Width, bmp.Height);
                for (int i = 0; i < b.LineWidth; i++)
                {
                    g.DrawRectangle(pen, x + i, y + i, cell.Width - 1 - 2 * i, cell.Height - 1 - 2 * i);
                }
            }
        }

        public void DeleteThumbnailBrowser(int handler)
        {
            browsers.Remove(handler);
        }
    }
}
