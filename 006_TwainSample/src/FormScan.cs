/*
 * Collects scan settings in a modal dialog. FormScan_Load copies values from m_params into the
 * controls. The color-depth radio buttons and the format combo box stay in step through
 * FillFileFormats and cbFileFormat_SelectedIndexChanged. BTNOK_Click checks the input and writes
 * it into m_params before closing with DialogResult.OK. The constructor's bScanToFile flag decides
 * whether the output file and file format groups are shown and whether OK reads them. The combo
 * handler writes iFileFormat as soon as a format is selected, so m_params changes while the dialog
 * is open, even if it is then cancelled.
 */
using System;
using System.IO;
using System.Drawing;
using System.ComponentModel;
using System.Collections.Generic;
using System.Windows.Forms;

namespace TwainSample
{
    /// <summary>
    /// Dialog to get scan parameters from user
    /// </summary>
    public class FormScan : System.Windows.Forms.Form
    {
        /// <summary>
        /// Read-only, so its text comes only from m_params.szFile, the Browse dialog or the
        /// extension rewrite in cbFileFormat_SelectedIndexChanged.
        /// </summary>
        private System.Windows.Forms.TextBox EDTFILE;
        private System.Windows.Forms.Button BTNBROWSE;
        private System.Windows.Forms.GroupBox gbScanArea;
        private System.Windows.Forms.PictureBox pictureBox1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label MEASUREMENT;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox EDTLEFT;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Button BTNOK;
        private System.Windows.Forms.Button BTNCANCEL;
        /// <summary>
        /// When checked, BTNOK_Click skips the test that right exceeds left and bottom exceeds top.
        /// </summary>
        private System.Windows.Forms.CheckBox CHKUI;
        private System.Windows.Forms.TextBox EDTBOTTOM;
        private System.Windows.Forms.TextBox EDTRIGHT;
        private System.Windows.Forms.TextBox EDTTOP;
        private System.Windows.Forms.GroupBox gbOutputFile;
        private System.Windows.Forms.GroupBox gbDocumentSource;
        private System.Windows.Forms.RadioButton rdADF;
        private System.Windows.Forms.RadioButton rdFlatbed;
        private System.Windows.Forms.GroupBox gbFileFormat;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.RadioButton rdColor;
        private System.Windows.Forms.RadioButton rdGray;
        private System.Windows.Forms.RadioButton rdBW;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.ComboBox cbFileFormat;

        /// <summary>
        /// required Designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Set once in the constructor; false hides the file groups and makes BTNOK_Click leave
        /// szFile, iPixelType and iFileFormat as they were.
        /// </summary>
        private bool m_bScanToFile;

        /// <summary>
        /// Holds the values the dialog starts from and receives its results; several handlers write
        /// into it before OK is pressed.
        /// </summary>
        public FormMain.DialogParams m_params;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="bScanToFile"></param>
        /// <param name="dparams"></param>
        public FormScan(bool bScanToFile, FormMain.DialogParams dparams)
        {
            m_bScanToFile = bScanToFile;
            m_params = dparams;

            // The controls must exist before the code below changes their visibility and position.
            InitializeComponent();

            // Without file output, both file groups are hidden, the scan area moves up to 62 (the
            // output group's top) and the form shrinks to 320 pixels high.
            if (!m_bScanToFile)
            {
                gbOutputFile.Visible = false;
                gbFileFormat.Visible = false;
                gbScanArea.Top = 62;
                this.Height = 320;
            }
        }
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormScan));
            this.EDTFILE = new System.Windows.Forms.TextBox();
            this.BTNBROWSE = new System.Windows.Forms.Button();
            this.gbScanArea = new System.Windows.Forms.GroupBox();
            this.EDTBOTTOM = new System.Windows.Forms.TextBox();
            this.label6 = new System.Windows.Forms.Label();
            this.EDTRIGHT = new System.Windows.Forms.TextBox();
            this.label5 = new System.Windows.Forms.Label();
            this.EDTTOP = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.EDTLEFT = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.MEASUREMENT = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.BTNOK = new System.Windows.Forms.Button();
            this.BTNCANCEL = new System.Windows.Forms.Button();
            this.CHKUI = new System.Windows.Forms.CheckBox();
            this.gbOutputFile = new System.Windows.Forms.GroupBox();
            this.gbDocumentSource = new System.Windows.Forms.GroupBox();
            this.rdADF = new System.Windows.Forms.RadioButton();
            this.rdFlatbed = new System.Windows.Forms.RadioButton();
            this.gbFileFormat = new System.Windows.Forms.GroupBox();
            this.cbFileFormat = new System.Windows.Forms.ComboBox();
            this.label7 = new System.Windows.Forms.Label();
            this.rdColor = new System.Windows.Forms.RadioButton();
            this.rdGray = new System.Windows.Forms.RadioButton();
            this.rdBW = new System.Windows.Forms.RadioButton();
            this.label1 = new System.Windows.Forms.Label();
            this.gbScanArea.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.gbOutputFile.SuspendLayout();
            this.gbDocumentSource.SuspendLayout();
            this.gbFileFormat.SuspendLayout();
            this.SuspendLayout();
            // 
            // EDTFILE
            // 
            this.EDTFILE.Location = new System.Drawing.Point(6, 19);
            this.EDTFILE.MaxLength = 255;
            this.EDTFILE.Name = "EDTFILE";
            this.EDTFILE.ReadOnly = true;
            this.EDTFILE.Size = new System.Drawing.Size(264, 20);
            this.EDTFILE.TabIndex = 1;
            // 
            // BTNBROWSE
            // 
            this.BTNBROWSE.Location = new System.Drawing.Point(276, 17);
            this.BTNBROWSE.Name = "BTNBROWSE";
            this.BTNBROWSE.Size = new System.Drawing.Size(75, 23);
            this.BTNBROWSE.TabIndex = 2;
            this.BTNBROWSE.Text = "Browse...";
            this.BTNBROWSE.Click += new System.EventHandler(this.BTNBROWSE_Click);
            // 
            // gbScanArea
            // 
            this.gbScanArea.Controls.Add(this.EDTBOTTOM);
            this.gbScanArea.Controls.Add(this.label6);
            this.gbScanArea.Controls.Add(this.EDTRIGHT);
            this.gbScanArea.Controls.Add(this.label5);
            this.gbScanArea.Controls.Add(this.EDTTOP);
            this.gbScanArea.Controls.Add(this.label4);
            this.gbScanArea.Controls.Add(this.EDTLEFT);
            this.gbScanArea.Controls.Add(this.label3);
            this.gbScanArea.Controls.Add(this.MEASUREMENT);
            this.gbScanArea.Controls.Add(this.label2);
            this.gbScanArea.Controls.Add(this.pictureBox1);
            this.gbScanArea.Location = new System.Drawing.Point(8, 118);
            this.gbScanArea.Name = "gbScanArea";
            this.gbScanArea.Size = new System.Drawing.Size(357, 176);
            this.gbScanArea.TabIndex = 3;
            this.gbScanArea.TabStop = false;
            this.gbScanArea.Text = "Scan Area";
            // 
            // EDTBOTTOM
            // 
            this.EDTBOTTOM.Location = new System.Drawing.Point(288, 120);
            this.EDTBOTTOM.MaxLength = 7;
            this.EDTBOTTOM.Name = "EDTBOTTOM";
            this.EDTBOTTOM.Size = new System.Drawing.Size(40, 20);
            this.EDTBOTTOM.TabIndex = 10;
            // 
            // label6
            // 
            this.label6.Location = new System.Drawing.Point(240, 122);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(40, 16);
            this.label6.TabIndex = 9;
            this.label6.Text = "Bottom:";
            // 
            // EDTRIGHT
            // 
            this.EDTRIGHT.Location = new System.Drawing.Point(184, 120);
            this.EDTRIGHT.MaxLength = 7;
            this.EDTRIGHT.Name = "EDTRIGHT";
            this.EDTRIGHT.Size = new System.Drawing.Size(40, 20);
            this.EDTRIGHT.TabIndex = 8;
            // 
            // label5
            // 
            this.label5.Location = new System.Drawing.Point(152, 122);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(32, 16);
            this.label5.TabIndex = 7;
            this.label5.Text = "Right:";
            // 
            // EDTTOP
            // 
            this.EDTTOP.Location = new System.Drawing.Point(288, 72);
            this.EDTTOP.MaxLength = 7;
            this.EDTTOP.Name = "EDTTOP";
            this.EDTTOP.Size = new System.Drawing.Size(40, 20);
            this.EDTTOP.TabIndex = 6;
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(256, 74);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(32, 16);
            this.label4.TabIndex = 5;
            this.label4.Text = "Top:";
            // 
            // EDTLEFT
            // 
            this.EDTLEFT.Location = new System.Drawing.Point(184, 72);
            this.EDTLEFT.MaxLength = 7;
            this.EDTLEFT.Name = "EDTLEFT";
            this.EDTLEFT.Size = new System.Drawing.Size(40, 20);
            this.EDTLEFT.TabIndex = 4;
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(152, 74);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(32, 16);
            this.label3.TabIndex = 3;
            this.label3.Text = "Left:";
            // 
            // MEASUREMENT
            // 
            this.MEASUREMENT.Location = new System.Drawing.Point(232, 32);
            this.MEASUREMENT.Name = "MEASUREMENT";
            this.MEASUREMENT.Size = new System.Drawing.Size(104, 16);
            this.MEASUREMENT.TabIndex = 2;
            this.MEASUREMENT.Text = "Inch";
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(152, 32);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(80, 16);
            this.label2.TabIndex = 1;
            this.label2.Text = "Measurement:";
            // 
            // pictureBox1
            // 
            this.pictureBox1.Image = ((System.Drawing.Image)(resources.GetObject("pictureBox1.Image")));
            this.pictureBox1.Location = new System.Drawing.Point(16, 24);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(128, 144);
            this.pictureBox1.TabIndex = 0;
            this.pictureBox1.TabStop = false;
            // 
            // BTNOK
            // 
            this.BTNOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.BTNOK.Location = new System.Drawing.Point(290, 390);
            this.BTNOK.Name = "BTNOK";
            this.BTNOK.Size = new System.Drawing.Size(75, 23);
            this.BTNOK.TabIndex = 4;
            this.BTNOK.Text = "&OK";
            this.BTNOK.Click += new System.EventHandler(this.BTNOK_Click);
            // 
            // BTNCANCEL
            // 
            this.BTNCANCEL.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.BTNCANCEL.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.BTNCANCEL.Location = new System.Drawing.Point(209, 390);
            this.BTNCANCEL.Name = "BTNCANCEL";
            this.BTNCANCEL.Size = new System.Drawing.Size(75, 23);
            this.BTNCANCEL.TabIndex = 5;
            this.BTNCANCEL.Text = "&Cancel";
            // 
            // CHKUI
            // 
            this.CHKUI.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.CHKUI.AutoSize = true;
            this.CHKUI.Location = new System.Drawing.Point(11, 392);
            this.CHKUI.Name = "CHKUI";
            this.CHKUI.Size = new System.Drawing.Size(191, 17);
            this.CHKUI.TabIndex = 6;
            this.CHKUI.Text = "&Display the Scanner User Interface";
            // 
            // gbOutputFile
            // 
            this.gbOutputFile.Controls.Add(this.EDTFILE);
            this.gbOutputFile.Controls.Add(this.BTNBROWSE);
            this.gbOutputFile.Location = new System.Drawing.Point(8, 62);
            this.gbOutputFile.Name = "gbOutputFile";
            this.gbOutputFile.Size = new System.Drawing.Size(357, 52);
            this.gbOutputFile.TabIndex = 7;
            this.gbOutputFile.TabStop = false;
            this.gbOutputFile.Text = "Output File Path and Name";
            // 
            // gbDocumentSource
            // 
            this.gbDocumentSource.Controls.Add(this.rdADF);
            this.gbDocumentSource.Controls.Add(this.rdFlatbed);
            this.gbDocumentSource.Location = new System.Drawing.Point(8, 9);
            this.gbDocumentSource.Name = "gbDocumentSource";
            this.gbDocumentSource.Size = new System.Drawing.Size(357, 49);
            this.gbDocumentSource.TabIndex = 8;
            this.gbDocumentSource.TabStop = false;
            this.gbDocumentSource.Text = "Document Source";
            // 
            // rdADF
            // 
            this.rdADF.AutoSize = true;
            this.rdADF.Location = new System.Drawing.Point(120, 19);
            this.rdADF.Name = "rdADF";
            this.rdADF.Size = new System.Drawing.Size(160, 17);
            this.rdADF.TabIndex = 1;
            this.rdADF.TabStop = true;
            this.rdADF.Text = "Automatic Document Feeder";
            this.rdADF.UseVisualStyleBackColor = true;
            // 
            // rdFlatbed
            // 
            this.rdFlatbed.AutoSize = true;
            this.rdFlatbed.Location = new System.Drawing.Point(26, 19);
            this.rdFlatbed.Name = "rdFlatbed";
            this.rdFlatbed.Size = new System.Drawing.Size(60, 17);
            this.rdFlatbed.TabIndex = 0;
            this.rdFlatbed.TabStop = true;
            this.rdFlatbed.Text = "Flatbed";
            this.rdFlatbed.UseVisualStyleBackColor = true;
            // 
            // gbFileFormat
            // 
            this.gbFileFormat.Controls.Add(this.cbFileFormat);
            this.gbFileFormat.Controls.Add(this.label7);
            this.gbFileFormat.Controls.Add(this.rdColor);
            this.gbFileFormat.Controls.Add(this.rdGray);
            this.gbFileFormat.Controls.Add(this.rdBW);
            this.gbFileFormat.Controls.Add(this.label1);
            this.gbFileFormat.Location = new System.Drawing.Point(11, 300);
            this.gbFileFormat.Name = "gbFileFormat";
            this.gbFileFormat.Size = new System.Drawing.Size(354, 80);
            this.gbFileFormat.TabIndex = 9;
            this.gbFileFormat.TabStop = false;
            this.gbFileFormat.Text = "File Format Settings";
            // 
            // cbFileFormat
            // 
            this.cbFileFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbFileFormat.FormattingEnabled = true;
            this.cbFileFormat.Location = new System.Drawing.Point(82, 48);
            this.cbFileFormat.Name = "cbFileFormat";
            this.cbFileFormat.Size = new System.Drawing.Size(169, 21);
            this.cbFileFormat.TabIndex = 5;
            this.cbFileFormat.SelectedIndexChanged += new System.EventHandler(this.cbFileFormat_SelectedIndexChanged);
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(10, 51);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(61, 13);
            this.label7.TabIndex = 4;
            this.label7.Text = "File Format:";
            // 
            // rdColor
            // 
            this.rdColor.AutoSize = true;
            this.rdColor.Location = new System.Drawing.Point(266, 23);
            this.rdColor.Name = "rdColor";
            this.rdColor.Size = new System.Drawing.Size(49, 17);
            this.rdColor.TabIndex = 3;
            this.rdColor.TabStop = true;
            this.rdColor.Text = "Color";
            this.rdColor.UseVisualStyleBackColor = true;
            this.rdColor.CheckedChanged += new System.EventHandler(this.rdColor_CheckedChanged);
            // 
            // rdGray
            // 
            this.rdGray.AutoSize = true;
            this.rdGray.Location = new System.Drawing.Point(185, 23);
            this.rdGray.Name = "rdGray";
            this.rdGray.Size = new System.Drawing.Size(72, 17);
            this.rdGray.TabIndex = 2;
            this.rdGray.TabStop = true;
            this.rdGray.Text = "Grayscale";
            this.rdGray.UseVisualStyleBackColor = true;
            this.rdGray.CheckedChanged += new System.EventHandler(this.rdGray_CheckedChanged);
            // 
            // rdBW
            // 
            this.rdBW.AutoSize = true;
            this.rdBW.Location = new System.Drawing.Point(82, 23);
            this.rdBW.Name = "rdBW";
            this.rdBW.Size = new System.Drawing.Size(92, 17);
            this.rdBW.TabIndex = 1;
            this.rdBW.TabStop = true;
            this.rdBW.Text = "Black && White";
            this.rdBW.UseVisualStyleBackColor = true;
            this.rdBW.CheckedChanged += new System.EventHandler(this.rdBW_CheckedChanged);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(10, 25);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(66, 13);
            this.label1.TabIndex = 0;
            this.label1.Text = "Color Depth:";
            // 
            // FormScan
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(377, 421);
            this.Controls.Add(this.gbFileFormat);
            this.Controls.Add(this.gbDocumentSource);
            this.Controls.Add(this.gbOutputFile);
            this.Controls.Add(this.CHKUI);
            this.Controls.Add(this.BTNCANCEL);
            this.Controls.Add(this.BTNOK);
            this.Controls.Add(this.gbScanArea);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormScan";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Scan Options";
            this.Load += new System.EventHandler(this.FormScan_Load);
            this.gbScanArea.ResumeLayout(false);
            this.gbScanArea.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.gbOutputFile.ResumeLayout(false);
            this.gbOutputFile.PerformLayout();
            this.gbDocumentSource.ResumeLayout(false);
            this.gbDocumentSource.PerformLayout();
            this.gbFileFormat.ResumeLayout(false);
            this.gbFileFormat.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        /// <summary>
        /// Fills the file format combo box with the correct formats for the color depth selected.
        /// </summary>
        private void FillFileFormats()
        {
            // Clearing first means only the checked depth's formats are listed; if that depth is
            // unsupported or no button is checked, the list stays empty and nothing is selected.
            cbFileFormat.Items.Clear();

            if (rdBW.Checked && m_params.bBWSupported)
            {
                foreach (KeyValuePair<Int32, string> pair in m_params.dictBWFormats)
                {
                    int iIndex = cbFileFormat.Items.Add(new FormMain.FileFormat(pair.Key, pair.Value));

                    // Setting SelectedIndex raises SelectedIndexChanged, which stores the same
                    // format again and rewrites the extension in EDTFILE. If no key matches
                    // iFileFormat, the first format is selected below.
                    if (pair.Key == m_params.iFileFormat)
                    {
                        cbFileFormat.SelectedIndex = iIndex;
                    }
                }
            }

            // The depth buttons share gbFileFormat and so exclude each other, so at most one of
            // these three blocks adds items.
            if (rdGray.Checked && m_params.bGrayscaleSupported)
            {
                foreach (KeyValuePair<Int32, string> pair in m_params.dictGrayscaleFormats)
                {
                    int iIndex = cbFileFormat.Items.Add(new FormMain.FileFormat(pair.Key, pair.Value));

                    if (pair.Key == m_params.iFileFormat)
                    {
                        cbFileFormat.SelectedIndex = iIndex;
                    }
                }
            }

            if (rdColor.Checked && m_params.bColorSupported)
            {
                foreach (KeyValuePair<Int32, string> pair in m_params.dictColorFormats)
                {
                    int iIndex = cbFileFormat.Items.Add(new FormMain.FileFormat(pair.Key, pair.Value));

                    if (pair.Key == m_params.iFileFormat)
                    {
                        cbFileFormat.SelectedIndex = iIndex;
                    }
                }
            }

            // A format the checked depth lacks gives way to the first one it offers.
            if (cbFileFormat.SelectedIndex < 0 && cbFileFormat.Items.Count > 0)
            {
                // This raises SelectedIndexChanged, which overwrites m_params.iFileFormat with the
                // first format and renames EDTFILE. After a switch from color to black and white,
                // for example, a color-only format is replaced, so switching back to color does
                // not restore it.
                cbFileFormat.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// Initialize the dialog
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void FormScan_Load(object sender, System.EventArgs e)
        {
            // Convert.ToString uses the current culture, as does the Convert.ToSingle parse in
            // BTNOK_Click.
            EDTLEFT.Text = Convert.ToString(m_params.rLeft);
            EDTTOP.Text = Convert.ToString(m_params.rTop);
            EDTRIGHT.Text = Convert.ToString(m_params.rRight);
            EDTBOTTOM.Text = Convert.ToString(m_params.rBottom);
            EDTFILE.Text = m_params.szFile;
            MEASUREMENT.Text = m_params.szMeasurement;

            //Select feeder document source option and make sure feeder option is enabled only if source supports it
            rdFlatbed.Checked = !m_params.bFeederEnabled;
            rdADF.Checked = m_params.bFeederEnabled;
            // Both buttons are disabled together when the source has no feeder, which fixes the
            // choice made just above.
            rdFlatbed.Enabled = m_params.bFeederSupported;
            rdADF.Enabled = m_params.bFeederSupported;

            //Select color depth (0 = black & white, 1 = grayscale, 2 = color)
            rdBW.Checked = (m_params.iPixelType == 0);
            // Each assignment that changes a Checked value raises CheckedChanged, so
            // FillFileFormats may already run here.
            rdGray.Checked = (m_params.iPixelType == 1);
            rdColor.Checked = (m_params.iPixelType == 2);

            // Rebuilds the list once all three buttons hold their final state, reselecting the
            // format that matches iFileFormat.
            FillFileFormats();
        }

        /// <summary>
        /// Verify the information and return to the user
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void BTNOK_Click(object sender, System.EventArgs e)
        {
            // Stored before any check, so these keep their new values even if a later check
            // returns early.
            m_params.bUI = CHKUI.Checked;
            m_params.bFeederEnabled = rdADF.Checked;

            if (m_bScanToFile)
            {
                // The path is required only while Browse is enabled; because EDTFILE is read-only,
                // an empty path can only be filled through Browse.
                if (BTNBROWSE.Enabled && EDTFILE.Text.Length == 0)
                {
                    MessageBox.Show("You must enter a file path and name to scan.", "TWAIN Sample", MessageBoxButtons.OK);
                    EDTFILE.Focus();
                    return;
                }

                m_params.szFile = EDTFILE.Text;

                // If no depth button is checked, iPixelType keeps its previous value.
                if (rdBW.Checked)
                {
                    m_params.iPixelType = 0;
                }
                else if (rdGray.Checked)
                {
                    m_params.iPixelType = 1;
                }
                else if (rdColor.Checked)
                {
                    m_params.iPixelType = 2;
                }

                // SelectedItem is null when the checked depth offers no formats, which leaves
                // iFileFormat unchanged.
                if (cbFileFormat.SelectedItem != null)
                {
                    m_params.iFileFormat = ((FormMain.FileFormat)cbFileFormat.SelectedItem).Format;
                }
            }

            try
            {
                // Convert.ToSingle throws on empty or non-numeric text; that and a negative value
                // both land in the catch, so each failure shows the same message. The field is
                // assigned before the sign test, so a rejected negative value remains in m_params.
                m_params.rLeft = Convert.ToSingle(EDTLEFT.Text);
                if (m_params.rLeft < 0)
                {
                    // Thrown only to reach the catch below; its type is never inspected.
                    throw new System.ArgumentNullException();
                }
            }
            catch (Exception)
            {
                MessageBox.Show("The Left coordinate edit box must contain a numeric value.", "TWAIN Sample", MessageBoxButtons.OK);
                EDTLEFT.Focus();
                return;
            }

            try
            {
                m_params.rRight = Convert.ToSingle(EDTRIGHT.Text);
                if (m_params.rRight < 0)
                {
                    throw new System.ArgumentNullException();
                }
            }
            catch (Exception)
            {
                MessageBox.Show("The Right coordinate edit box must contain a numeric value.", "TWAIN Sample", MessageBoxButtons.OK);
                EDTRIGHT.Focus();
                return;
            }

            try
            {
                m_params.rTop = Convert.ToSingle(EDTTOP.Text);
                if (m_params.rTop < 0)
                {
                    throw new System.ArgumentNullException();
                }
            }
            catch (Exception)
            {
                MessageBox.Show("The Top coordinate edit box must contain a numeric value.", "TWAIN Sample", MessageBoxButtons.OK);
                EDTTOP.Focus();
                return;
            }

            try
            {
                m_params.rBottom = Convert.ToSingle(EDTBOTTOM.Text);
                if (m_params.rBottom < 0)
                {
                    throw new System.ArgumentNullException();
                }
            }
            catch (Exception)
            {
                MessageBox.Show("The Bottom coordinate edit box must contain a numeric value.", "TWAIN Sample", MessageBoxButtons.OK);
                EDTBOTTOM.Focus();
                return;
            }

            if (!m_params.bUI)
            {
                // Applies only when the scanner UI is off; equal edges also fail, e.g. Left 2 and
                // Right 2.
                if ((m_params.rRight <= m_params.rLeft)
                        || (m_params.rBottom <= m_params.rTop))
                {
                    MessageBox.Show("Left Value must be less than right value.\nTop value must be less than bottom value.", "TWAIN Sample", MessageBoxButtons.OK);
                    EDTLEFT.Focus();
                    return;
                }
            }
            // Only this path yields OK; Cancel gets its result from BTNCANCEL's DialogResult
            // property, not from a handler.
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void BTNBROWSE_Click(object sender, System.EventArgs e)
        {
            //Show the file selection dialog
            using SaveFileDialog scanSaver = new SaveFileDialog();
            scanSaver.Title = "Specify the Output File";
            // The filter and default extension follow the format currently selected, since the
            // combo handler keeps iFileFormat up to date.
            scanSaver.Filter = FormMain.GetFilterText(m_params.iFileFormat);
            scanSaver.DefaultExt = FormMain.GetFileExtension(m_params.iFileFormat);
            // The dialog refuses a folder that does not exist.
            scanSaver.CheckPathExists = true;
            
            // Cancelling the file dialog leaves EDTFILE unchanged.
            if (scanSaver.ShowDialog() == DialogResult.OK)
            {
                EDTFILE.Text = scanSaver.FileName;
                
            }

        }

        /// <summary>
        /// The black and white option was selected
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void rdBW_CheckedChanged(object sender, EventArgs e)
        {
            // Fires for the button being checked and for the one being unchecked, so one depth
            // change rebuilds the list twice.
            FillFileFormats();
        }

        /// <summary>
        /// The grayscale option was selected
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void rdGray_CheckedChanged(object sender, EventArgs e)
        {
            FillFileFormats();
        }

        /// <summary>
        /// The color option was selected
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void rdColor_CheckedChanged(object sender, EventArgs e)
        {
            FillFileFormats();
        }

        private void cbFileFormat_SelectedIndexChanged(object sender, EventArgs e)
        {
            // SelectedItem is null when nothing is selected, for example after the list is
            // cleared; nothing is written then.
            if (cbFileFormat.SelectedItem != null)
            {
                //Get index by matching returned format
                m_params.iFileFormat = ((FormMain.FileFormat)cbFileFormat.SelectedItem).Format;

                //Build new filename
                if (EDTFILE.Text.Length > 0)
                {
                    // Keeps the folder and base name and swaps the extension; if GetFileExtension
                    // returns tif, for example, C:\scans\page.bmp becomes C:\scans\page.tif. An
                    // empty path is left for Browse to fill.
                    EDTFILE.Text = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(EDTFILE.Text),
                        System.IO.Path.GetFileNameWithoutExtension(EDTFILE.Text) + "." +
                        FormMain.GetFileExtension(m_params.iFileFormat));
                }
            }
        }

    }
}
