// Stand-in for the imaging SDK's thumbnail dialog component (ProgId BITHUMBNAIL.BiThumbnailCtrl.1):
// each InitThumbnail makes a thumbnail window whose settings the Set... calls keep, and
// DisplayThumbnailDlg shows the image files of its directory as thumbnails in a modal dialog.
namespace BITHUMBNAIL
{
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.IO;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;
    using ImagingSdkStubs;

    [ProgId("BITHUMBNAIL.BiThumbnailCtrl.1")]
    public class BiThumbnailCtrl
    {
        private class Window
        {
            public string Directory = Environment.CurrentDirectory;
            public bool Multiple;
            public Point Position;
            public Size Size = new Size(500, 500);
            public Size ImageSize = new Size(100, 100);
            public string Caption = "Thumbnails";
            public List<string> Selected = new List<string>();
        }

        private static readonly Dictionary<int, Window> windows = new Dictionary<int, Window>();
        private static int next = 1;

        public int InitThumbnail(int parent, int left, int top, int enablePopupMenus)
        {
            windows[next] = new Window { Position = new Point(left, top) };
            return next++;
        }

        public void SetCurrDirectory(int index, string directory)
        {
            windows[index].Directory = directory;
        }

        /// <summary>0 is single selection; any other mode lets several files be chosen.</summary>
        public void SetSelectionMode(int index, int mode)
        {
            windows[index].Multiple = mode != 0;
        }

        /// <summary>Only files are offered, whatever the option.</summary>
        public void SetSelectionOptions(int index, int options)
        {
        }

        /// <summary>Files are listed in the order the directory gives them, whatever the order asked for.</summary>
        public void SetSortBy(int index, int sortBy)
        {
        }

        public void SetWindowPosition(int index, int left, int top)
        {
            windows[index].Position = new Point(left, top);
        }

        public void SetWindowSize(int index, int width, int height)
        {
            windows[index].Size = new Size(width, height);
        }

        /// <summary>The dialog has no popup menu to enable.</summary>
        public void SetEnablePopupMenu(int index, bool enable)
        {
        }

        public void SetImageSize(int index, int width, int height)
        {
            windows[index].ImageSize = new Size(Math.Min(width, 256), Math.Min(height, 256));
        }

        public void SetCaptionText(int index, string caption)
        {
            windows[index].Caption = caption;
        }

        /// <summary>Shows the modal dialog; 1 on OK, 0 on Cancel.</summary>
        public int DisplayThumbnailDlg(int index)
        {
            Window w = windows[index];
            using (var form = new Form())
            using (var images = new ImageList { ImageSize = w.ImageSize, ColorDepth = ColorDepth.Depth24Bit })
            {
                form.Text = w.Caption;
                form.StartPosition = FormStartPosition.Manual;
                form.Location = w.Position;
                form.Size = w.Size;
                var list = new ListView { Dock = DockStyle.Fill, LargeImageList = images, MultiSelect = w.Multiple, HideSelection = false };
                var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Right };
                var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Dock = DockStyle.Right };
                var buttons = new Panel { Dock = DockStyle.Bottom, Height = 30 };
                buttons.Controls.Add(ok);
                buttons.Controls.Add(cancel);
                form.Controls.Add(list);
                form.Controls.Add(buttons);
                form.AcceptButton = ok;
                form.CancelButton = cancel;
                foreach (string file in Directory.GetFiles(w.Directory))
                {
                    Bitmap bmp = ImageIO.Load(file, 0);
                    if (bmp == null)
                    {
                        continue;
                    }
                    images.Images.Add(Thumbnail(bmp, w.ImageSize));
                    bmp.Dispose();
                    list.Items.Add(new ListViewItem(Path.GetFileName(file), images.Images.Count - 1) { Tag = file });
                }
                DialogResult result = form.ShowDialog();
                w.Selected.Clear();
                foreach (ListViewItem item in list.SelectedItems)
                {
                    w.Selected.Add((string)item.Tag);
                }
                return result == DialogResult.OK ? 1 : 0;
            }
        }

        /// <summary>The image scaled to fit the size, keeping its aspect, centred on white.</summary>
        internal static Bitmap Thumbnail(Bitmap bmp, Size size)
        {
            var thumb = new Bitmap(size.Width, size.Height);
            double scale = Math.Min((double)size.Width / bmp.Width, (double)size.Height / bmp.Height);
            int tw = Math.Max(1, (int)(bmp.Width * scale)), th = Math.Max(1, (int)(bmp.Height * scale));
            using (var g = Graphics.FromImage(thumb))
            {
                g.Clear(Color.White);
                g.DrawImage(bmp, (size.Width - tw) / 2, (size.Height - th) / 2, tw, th);
            }
            return thumb;
        }

        public int GetNumOfSelectedItems(int index)
        {
            return windows[index].Selected.Count;
        }

        public string GetSelectedItem(int index, int item)
        {
            return windows[index].Selected[item];
        }

        public void DeleteThumbnail(int index)
        {
            windows.Remove(index);
        }
    }
}
