using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using BITWAINLib;

namespace TwainSample
{
	/// <summary>
	/// Main window: a button for each scanning command. It keeps the scan settings, hands them to
	/// the dialogs and scans with what they return.
	/// </summary>
	public class FormMain : System.Windows.Forms.Form
	{
		/// <summary>
		/// The scan settings the dialogs show and change. A struct: each dialog works on its own
		/// copy, and only OK's copy is taken back.
		/// </summary>
		public struct DialogParams
		{
			public bool bFeederSupported, bFeederEnabled, bDuplexSupported, bDuplexEnabled;
			public bool bBWSupported, bGrayscaleSupported, bColorSupported;
			public Dictionary<int, string> dictBWFormats, dictGrayscaleFormats, dictColorFormats;
			public int iPixelType, iFileFormat, iCompression, iNumOfPages;
			public float rLeft, rTop, rRight, rBottom;
			public string szFile, szMeasurement;
			public bool bUI, bMultiPage;
		}

		/// <summary>A file format (or TIFF compression) code with the name a combo box shows.</summary>
		public class FileFormat
		{
			private readonly string name;

			public FileFormat(int format, string name)
			{
				Format = format;
				this.name = name;
			}

			public int Format { get; private set; }

			public override string ToString()
			{
				return name;
			}
		}

		/// <summary>Name and extension of each file format the source writes.</summary>
		private static readonly Dictionary<int, string[]> formats = new Dictionary<int, string[]>
		{
			{ (int)TWFF.TIFF, new[] { "TIFF", "tif" } },
			{ (int)TWFF.BMP, new[] { "Windows Bitmap", "bmp" } },
			{ (int)TWFF.JFIF, new[] { "JPEG", "jpg" } },
			{ (int)TWFF.PNG, new[] { "PNG", "png" } },
		};

		public static string GetFilterText(int format)
		{
			string ext = GetFileExtension(format);
			return formats[format][0] + " (*." + ext + ")|*." + ext + "|All Files (*.*)|*.*";
		}

		public static string GetFileExtension(int format)
		{
			return formats[format][1];
		}

		private static Dictionary<int, string> Formats(params TWFF[] codes)
		{
			var dict = new Dictionary<int, string>();
			foreach (TWFF code in codes)
			{
				dict.Add((int)code, formats[(int)code][0]);
			}
			return dict;
		}

		private AxBITWAINLib.AxBiTwain BiTwain;
		private System.Windows.Forms.Button btnSelectSource;
		private System.Windows.Forms.Button btnScan;
		private System.Windows.Forms.Button btnScanToFile;
		private System.Windows.Forms.Button btnHWBatch;
		private System.Windows.Forms.Button btnSWBatch;
		private System.Windows.Forms.Button btnExit;

		private DialogParams m_params;

		/// <summary>The DIB of the last page acquired (the source raises Done before Action returns).</summary>
		private long m_hDib;

		public FormMain()
		{
			InitializeComponent();

			// What the stand-in source offers: a flatbed in inches with a duplex feeder, black and
			// white, gray and colour, and the file formats it writes for each.
			m_params.bFeederSupported = true;
			m_params.bDuplexSupported = true;
			m_params.bBWSupported = true;
			m_params.bGrayscaleSupported = true;
			m_params.bColorSupported = true;
			m_params.dictBWFormats = Formats(TWFF.TIFF, TWFF.BMP, TWFF.PNG);
			m_params.dictGrayscaleFormats = Formats(TWFF.TIFF, TWFF.BMP, TWFF.JFIF, TWFF.PNG);
			m_params.dictColorFormats = m_params.dictGrayscaleFormats;
			m_params.iFileFormat = (int)TWFF.TIFF;
			m_params.iCompression = 203;
			m_params.rRight = 8.5f;
			m_params.rBottom = 11;
			m_params.szFile = "";
			m_params.szMeasurement = "Inch";
			m_params.bMultiPage = true;
		}

		[STAThread]
		static void Main()
		{
			Application.Run(new FormMain());
		}

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.BiTwain = new AxBITWAINLib.AxBiTwain();
			this.btnSelectSource = new System.Windows.Forms.Button();
			this.btnScan = new System.Windows.Forms.Button();
			this.btnScanToFile = new System.Windows.Forms.Button();
			this.btnHWBatch = new System.Windows.Forms.Button();
			this.btnSWBatch = new System.Windows.Forms.Button();
			this.btnExit = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)(this.BiTwain)).BeginInit();
			this.SuspendLayout();
			Button[] buttons = { btnSelectSource, btnScan, btnScanToFile, btnHWBatch, btnSWBatch, btnExit };
			string[] texts = { "Select Source...", "Scan...", "Scan to File...", "Hardware Batch Scan...", "Software Batch Scan...", "Exit" };
			for (int i = 0; i < buttons.Length; i++)
			{
				buttons[i].Location = new System.Drawing.Point(12, 12 + i * 32);
				buttons[i].Size = new System.Drawing.Size(200, 26);
				buttons[i].TabIndex = i;
				buttons[i].Text = texts[i];
			}
			this.btnSelectSource.Click += new System.EventHandler(this.btnSelectSource_Click);
			this.btnScan.Click += new System.EventHandler(this.btnScan_Click);
			this.btnScanToFile.Click += new System.EventHandler(this.btnScanToFile_Click);
			this.btnHWBatch.Click += new System.EventHandler(this.btnHWBatch_Click);
			this.btnSWBatch.Click += new System.EventHandler(this.btnSWBatch_Click);
			this.btnExit.Click += new System.EventHandler(this.btnExit_Click);
			this.BiTwain.Name = "BiTwain";
			this.BiTwain.Done += new AxBITWAINLib._DBiTwainEvents_DoneEventHandler(this.BiTwain_Done);
			this.BiTwain.TwError += new AxBITWAINLib._DBiTwainEvents_TwErrorEventHandler(this.BiTwain_TwError);
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(224, 204);
			this.Controls.AddRange(buttons);
			this.Controls.Add(this.BiTwain);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.MaximizeBox = false;
			this.Name = "FormMain";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "TWAIN Sample";
			this.Load += new System.EventHandler(this.FormMain_Load);
			((System.ComponentModel.ISupportInitialize)(this.BiTwain)).EndInit();
			this.ResumeLayout(false);
		}
		#endregion

		private void FormMain_Load(object sender, System.EventArgs e)
		{
			if (BiTwain.ScanInit() != 0)
			{
				MessageBox.Show("Error initializing TWAIN.", "TWAIN Sample", MessageBoxButtons.OK, MessageBoxIcon.Error);
				Close();
			}
		}

		private void btnSelectSource_Click(object sender, System.EventArgs e)
		{
			BiTwain.Action = 1;
		}

		private void btnScan_Click(object sender, System.EventArgs e)
		{
			FormScan dialog = new FormScan(false, m_params);
			if (dialog.ShowDialog(this) == DialogResult.OK)
			{
				m_params = dialog.m_params;
				if (Acquire(null, m_params.bFeederEnabled) != 0)
				{
					FormShowImage show = new FormShowImage();
					show.BiDisp.hDib = m_hDib;
					show.Show(this);
				}
			}
		}

		private void btnScanToFile_Click(object sender, System.EventArgs e)
		{
			FormScan dialog = new FormScan(true, m_params);
			if (dialog.ShowDialog(this) == DialogResult.OK)
			{
				m_params = dialog.m_params;
				Acquire(m_params.szFile, m_params.bFeederEnabled);
			}
		}

		/// <summary>The feeder gives iNumOfPages pages, which the source writes one file a page.</summary>
		private void btnHWBatch_Click(object sender, System.EventArgs e)
		{
			FormBatchScan dialog = new FormBatchScan(true, m_params);
			if (dialog.ShowDialog(this) == DialogResult.OK)
			{
				m_params = dialog.m_params;
				BiTwain.Action = 3;
				for (int i = 1; i <= m_params.iNumOfPages; i++)
				{
					Acquire(PageFile(m_params.szFile, i), true);
				}
			}
		}

		/// <summary>
		/// The feeder gives iNumOfPages pages to memory, which go into TIFF in iCompression: all in
		/// szFile when bMultiPage is set, else one file a page.
		/// </summary>
		private void btnSWBatch_Click(object sender, System.EventArgs e)
		{
			FormBatchScan dialog = new FormBatchScan(false, m_params);
			if (dialog.ShowDialog(this) == DialogResult.OK)
			{
				m_params = dialog.m_params;
				BITIFF.BITiffCtrl tiff = new BITIFF.BITiffCtrl();
				BiTwain.Action = 3;
				for (int i = 1; i <= m_params.iNumOfPages; i++)
				{
					string file = m_params.bMultiPage ? m_params.szFile : PageFile(m_params.szFile, i);
					Acquire(null, true);
					if (!tiff.SaveDIBInTiffFormat(file, m_hDib, m_params.iCompression, m_params.bMultiPage && i > 1))
					{
						MessageBox.Show("Cannot write " + file, "TWAIN Sample", MessageBoxButtons.OK, MessageBoxIcon.Error);
						return;
					}
				}
			}
		}

		private void btnExit_Click(object sender, System.EventArgs e)
		{
			Close();
		}

		/// <summary>
		/// Hands the settings to the source and scans one page, from the feeder or the flatbed: to
		/// file (in iFileFormat) when one is named, else to memory. Returns the page's DIB, or 0 for
		/// a page written to file or failed.
		/// </summary>
		private long Acquire(string file, bool feeder)
		{
			BiTwain.PixelType = m_params.iPixelType;
			BiTwain.ScanArea = RectangleF.FromLTRB(m_params.rLeft, m_params.rTop, m_params.rRight, m_params.rBottom);
			BiTwain.ShowUI = m_params.bUI;
			BiTwain.FeederEnabled = feeder;
			BiTwain.DuplexEnabled = feeder && m_params.bDuplexEnabled;
			BiTwain.FileFormat = m_params.iFileFormat;
			BiTwain.FileAcquire = file;
			m_hDib = 0;
			BiTwain.Action = 2;
			return m_hDib;
		}

		/// <summary>The file of page n of a batch: "scan.tif" gives "scan1.tif", "scan2.tif"...</summary>
		private static string PageFile(string file, int n)
		{
			return Path.Combine(Path.GetDirectoryName(file), Path.GetFileNameWithoutExtension(file) + n + Path.GetExtension(file));
		}

		private void BiTwain_Done(object sender, AxBITWAINLib._DBiTwainEvents_DoneEvent e)
		{
			m_hDib = e.hDibOutput;
		}

		private void BiTwain_TwError(object sender, AxBITWAINLib._DBiTwainEvents_TwErrorEvent e)
		{
			MessageBox.Show(e.errorStr, "TWAIN Sample", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
		}
	}
}
