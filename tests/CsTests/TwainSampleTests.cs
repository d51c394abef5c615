/*
 * Drives the sample's main window through its own buttons with the Ui helpers, answering each
 * window a command opens in the order it appears, then checks the page shown or the files written.
 * xUnit builds a new instance per test, so each test has its own empty folder and its own
 * FormMain.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using BitMiracle.LibTiff.Classic;
using ImagingSdkStubs;
using TwainSample;
using Xunit;
using static CsTests.Ui;

namespace CsTests
{
    /// <summary>006: FormMain's commands, through its own buttons and the dialogs' own OK.</summary>
    public class TwainSampleTests : IDisposable
    {
        /// <summary>
        /// The GUID makes the folder unique, so a test can count every file in it as its own.
        /// </summary>
        private readonly string dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "twain_" + Guid.NewGuid().ToString("N"))).FullName;
        private readonly FormMain main = new FormMain();

        public TwainSampleTests()
        {
            main.Show();
            // DoEvents processes the messages queued by Show, so the window is up before a button
            // is clicked.
            Application.DoEvents();
        }

        public void Dispose()
        {
            main.Dispose();
        }

        private void Command(string button, params Func<Form, bool>[] steps)
        {
            // The click opens the command's modal dialog; while it runs, Drive's timer applies the
            // steps in order.
            Drive(FindButton(main, button).PerformClick, steps);
        }

        private static void Set(Form f, string box, string text)
        {
            Field<TextBox>(f, box).Text = text;
        }

        private static void Choose(Form f, string depth, string format)
        {
            Field<RadioButton>(f, depth).Checked = true;
            ComboBox combo = Field<ComboBox>(f, "cbFileFormat");
            // Single throws unless exactly one offered format has that text; the depth is set
            // first because it decides which formats are offered, as the black-and-white case
            // shows.
            combo.SelectedItem = combo.Items.Cast<object>().Single(x => x.ToString() == format);
        }

        private static Bitmap Shown()
        {
            // Single fails unless exactly one image window is open; closing it keeps the next call
            // from finding it again.
            FormShowImage show = Application.OpenForms.OfType<FormShowImage>().Single();
            Bitmap page = DibTable.Get(show.BiDisp.hDib);
            show.Close();
            return page;
        }

        [Fact]
        public void ScanShowsThePageOfTheAskedAreaInAWindow()
        {
            // Left 1 to right 5 and top 2 to bottom 4 span 4 by 2 units, and the expected 400 by
            // 200 pixels means 100 pixels a unit.
            Command("Scan...", Click<FormScan>("OK", f =>
            {
                Set(f, "EDTLEFT", "1");
                Set(f, "EDTRIGHT", "5");
                Set(f, "EDTTOP", "2");
                Set(f, "EDTBOTTOM", "4");
            }));
            Bitmap page = Shown();
            Assert.Equal(new Size(400, 200), page.Size);
            Assert.Equal(1, DibTable.Depth(page));
        }

        [Fact]
        public void ScanToFileWritesTheChosenFormat()
        {
            string file = Path.Combine(dir, "page.jpg");
            // Steps follow the windows: Browse opens a file dialog, ChooseFile answers it, then OK
            // scans.
            Command("Scan to File...",
                Click<FormScan>("Browse...", f => Choose(f, "rdGray", "JPEG")),
                ChooseFile(file),
                Click<FormScan>("OK"));
            // FF D8 is the JPEG start-of-image marker; 850 by 1100 is 8.5 by 11 units at the scale
            // above.
            Assert.Equal(new byte[] { 0xFF, 0xD8 }, File.ReadAllBytes(file).Take(2));
            Assert.Equal(new Size(850, 1100), ImageIO.Load(file, 0).Size);

            // Black and white offers no JPEG: the first format it offers, TIFF, takes its place.
            Command("Scan to File...", Click<FormScan>("OK", f => Field<RadioButton>(f, "rdBW").Checked = true));
            // The second command sets only the depth, so it writes to the path kept from the
            // first, with its extension changed to match TIFF.
            Assert.Equal(1, DibTable.Depth(TiffIO.ReadAll(Path.ChangeExtension(file, "tif")).Single().Image));
        }

        [Fact]
        public void HardwareBatchScanWritesOneFileAPageInTheChosenFormat()
        {
            Command("Hardware Batch Scan...",
                Click<FormBatchScan>("Browse...", f => Choose(f, "rdBW", "Windows Bitmap")),
                ChooseFile(Path.Combine(dir, "sheet.bmp")),
                Click<FormBatchScan>("OK", f => Set(f, "EDTNUMIMGS", "3")));
            // Page numbers, counting from 1, go before the extension of the chosen name.
            Assert.Equal(new[] { "sheet1.bmp", "sheet2.bmp", "sheet3.bmp" }, Directory.GetFiles(dir).Select(Path.GetFileName).OrderBy(x => x));
            byte[][] pages = Directory.GetFiles(dir).OrderBy(x => x).Select(File.ReadAllBytes).ToArray();
            Assert.All(pages, p => Assert.Equal("BM", System.Text.Encoding.ASCII.GetString(p, 0, 2)));
            // BM is the bitmap file signature; the first two pages differ, so each file holds its
            // own scan.
            Assert.NotEqual(pages[0], pages[1]);
        }

        [Fact]
        public void SoftwareBatchScanWritesOneMultiPageTiffInTheChosenCompression()
        {
            string file = Path.Combine(dir, "batch.tif");
            Command("Software Batch Scan...",
                Click<FormBatchScan>("Browse...", f => Choose(f, "rdBW", "CCITT Group 3 2D")),
                ChooseFile(file),
                Click<FormBatchScan>("OK", f => Set(f, "EDTNUMIMGS", "3")));
            Assert.Single(Directory.GetFiles(dir));
            Assert.Equal(new[] { 207, 207, 207 }, TiffIO.ReadAll(file).Select(p => p.Code).ToArray());
            using (Tiff tif = Tiff.Open(file, "r"))
            {
                Assert.Equal(Compression.CCITTFAX3, (Compression)tif.GetField(TiffTag.COMPRESSION)[0].ToInt());
                // The mask tests only the 2D encoding bit of the Group 3 options, whatever other
                // bits are set.
                Assert.Equal(Group3Opt.ENCODING2D, (Group3Opt)tif.GetField(TiffTag.GROUP3OPTIONS)[0].ToInt() & Group3Opt.ENCODING2D);
            }
        }

        [Fact]
        public void SoftwareBatchScanWithoutMultiPageWritesOneTiffAPage()
        {
            Command("Software Batch Scan...",
                Click<FormBatchScan>("Browse...", f =>
                {
                    // With multi-page off, the batch writes batch1.tif and batch2.tif instead of
                    // one file.
                    Field<CheckBox>(f, "chkMultiPage").Checked = false;
                    Choose(f, "rdGray", "LZW Differential");
                }),
                ChooseFile(Path.Combine(dir, "batch.tif")),
                Click<FormBatchScan>("OK", f => Set(f, "EDTNUMIMGS", "2")));
            foreach (string name in new[] { "batch1.tif", "batch2.tif" })
            {
                TiffIO.Page page = TiffIO.ReadAll(Path.Combine(dir, name)).Single();
                Assert.Equal(204, page.Code);
                Assert.Equal(8, DibTable.Depth(page.Image));
                using (Tiff tif = Tiff.Open(Path.Combine(dir, name), "r"))
                {
                    // The differential part shows up as the TIFF horizontal predictor.
                    Assert.Equal(Predictor.HORIZONTAL, (Predictor)tif.GetField(TiffTag.PREDICTOR)[0].ToInt());
                }
            }
        }

        [Fact]
        public void SelectSourceNamesTheStandInSource()
        {
            // Click<Form> matches whatever window is on top; the check on the list's selected item
            // runs before Select is clicked.
            Command("Select Source...", Click<Form>("Select", f => Assert.Equal(AxBITWAINLib.AxBiTwain.SourceName, f.Controls.OfType<ListBox>().Single().SelectedItem)));
        }

        [Fact]
        public void ScanDialogAnswersWrongEntriesAndCancelKeepsTheSettings()
        {
            // Each OK draws the message for its bad entry: no path, a letter for Left, then Left 9
            // not below Right; after each answer the dialog is on top again for the next step.
            Command("Scan to File...",
                Click<FormScan>("OK"),
                Answer("You must enter a file path and name to scan."),
                Click<FormScan>("OK", f =>
                {
                    Set(f, "EDTFILE", Path.Combine(dir, "page.tif"));
                    Set(f, "EDTLEFT", "a");
                }),
                Answer("The Left coordinate edit box must contain a numeric value."),
                Click<FormScan>("OK", f => Set(f, "EDTLEFT", "9")),
                Answer("Left Value must be less than right value."),
                Click<FormScan>("Cancel"));
            // Cancel writes nothing, and the next plain scan still comes out 850 wide, so the
            // cancelled Left of 9 was not kept.
            Assert.Empty(Directory.GetFiles(dir));
            Command("Scan...", Click<FormScan>("OK"));
            Assert.Equal(850, Shown().Width);
        }

        [Fact]
        public void BatchDialogAnswersWrongEntries()
        {
            Command("Hardware Batch Scan...",
                Click<FormBatchScan>("OK"),
                Answer("You must enter a file path and name to scan."),
                Click<FormBatchScan>("OK", f =>
                {
                    Set(f, "EDTFILE", Path.Combine(dir, "page.tif"));
                    Set(f, "EDTLEFT", "a");
                }),
                Answer("The Left coordinate edit box must contain a numeric value."),
                Click<FormBatchScan>("OK", f => Set(f, "EDTLEFT", "9")),
                Answer("Left Value must be less than right value."),
                Click<FormBatchScan>("OK", f =>
                {
                    Set(f, "EDTLEFT", "0");
                    // Once the area is valid again, the batch dialog also checks the image count.
                    Set(f, "EDTNUMIMGS", "x");
                }),
                Answer("You must enter positive integer value to the edit box."),
                Click<FormBatchScan>("Cancel"));
            Assert.Empty(Directory.GetFiles(dir));
        }
    }
}
