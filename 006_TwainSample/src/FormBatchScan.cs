/*
 * Collects batch scan settings in a fixed modal dialog, fills its controls from a
 * FormMain.DialogParams object and writes the edited values back into that same public m_params
 * field. The constructor's mode flag decides the captions, hides the multipage option in hardware
 * mode, chooses where the format list comes from, and chooses which params field receives the
 * chosen format. On load the controls are filled and FillFileFormats builds the list, and any
 * change of colour depth rebuilds it. In hardware mode each format choice is stored at once and
 * the file extension is rewritten. OK validates the edit boxes in order and closes only when all
 * pass.
 */
namespace TwainSample {
using System;
using System.Drawing;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;



/// <summary>
/// This dialog allows the user to define the scanning options.  It is used
/// for both hardware batch scanning and software batch scanning.
/// </summary>
public class FormBatchScan : System.Windows.Forms.Form {

   // Create Design Time UI Controls
   private System.Windows.Forms.Button BTNBROWSE;
   private System.Windows.Forms.TextBox EDTFILE;
   private System.Windows.Forms.Label label1;

   private System.Windows.Forms.Button BTNCANCEL;
   private System.Windows.Forms.GroupBox groupBox1;
   private System.Windows.Forms.Label label6;
   private System.Windows.Forms.Label label5;
   private System.Windows.Forms.Label label4;
   private System.Windows.Forms.TextBox EDTLEFT;
   private System.Windows.Forms.Label label3;
   private System.Windows.Forms.Label MEASUREMENT;
   private System.Windows.Forms.Label label2;
   private System.Windows.Forms.PictureBox pictureBox1;
   private System.Windows.Forms.Button BTNOK;
   private System.Windows.Forms.Label label7;
   private System.Windows.Forms.TextBox EDTNUMIMGS;
   private System.Windows.Forms.Label lbFormat;
   private System.Windows.Forms.ComboBox cbFileFormat;
   private System.Windows.Forms.CheckBox CHKUI;
   private System.Windows.Forms.TextBox EDTBOTTOM;
   private System.Windows.Forms.TextBox EDTRIGHT;
   private System.Windows.Forms.TextBox EDTTOP;
   private System.Windows.Forms.GroupBox gr;
   private System.Windows.Forms.CheckBox chkMultiPage;
   private System.Windows.Forms.GroupBox groupBox2;
   private System.Windows.Forms.CheckBox chkDuplex;
   private System.Windows.Forms.RadioButton rdColor;
   private System.Windows.Forms.RadioButton rdGray;
   private System.Windows.Forms.RadioButton rdBW;
   private System.Windows.Forms.Label label9;
   
   /// <summary>
   /// Required designer variable.
   /// </summary>
   private System.ComponentModel.Container components = null;

   /// <summary>
   /// Set once in the constructor; selects fixed TIFF compression lists (false) or the device's
   /// format dictionaries from m_params (true), and selects whether the format goes to iCompression
   /// or iFileFormat.
   /// </summary>
   bool m_bHWBatchScan;
   /// <summary>
   /// Serves as both input and output. In hardware mode, cbFileFormat_SelectedIndexChanged writes
   /// iFileFormat here before OK, so that value changes even if the dialog is then cancelled.
   /// </summary>
   public FormMain.DialogParams m_params;

   /// <summary>
   /// Declare the constructor of dialog for the batch scanning
   /// </summary>
   public FormBatchScan(bool bHWBatchScan, FormMain.DialogParams dparams) {
      //
      // Required for Windows Form Designer support
      //
      m_bHWBatchScan = bHWBatchScan;
      m_params = dparams;

      // Creates the controls, so the mode-specific tweaks below have to come after it.
      InitializeComponent();

      if(m_bHWBatchScan) {
         this.Text = "Hardware Batch Scan";
         lbFormat.Text = "File Format:";
         chkMultiPage.Visible = false;
         cbFileFormat.Left = 100;
      }
      else {
         this.Text = "Software Batch Scan";   
         // Software mode always writes TIFF, which matches the TIFF-only filter in
         // BTNBROWSE_Click.
         label1.Text = "The Output TIFF File Path and Name:";
      }
   }

   /// <summary>
   /// Clean up any resources being used.
   /// </summary>
   protected override void Dispose( bool disposing )
   {
      if( disposing ) {
         if (components != null) {
            components.Dispose();
         }
      }
      base.Dispose( disposing );
   }

#region Windows Form Designer generated code

   /// <summary>
   /// Required method for Designer support - do not modify
   /// the contents of this method with the code editor.
   /// </summary>
   private void InitializeComponent() {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormBatchScan));
      this.BTNBROWSE = new System.Windows.Forms.Button();
      this.EDTFILE = new System.Windows.Forms.TextBox();
      this.label1 = new System.Windows.Forms.Label();
      this.BTNCANCEL = new System.Windows.Forms.Button();
      this.groupBox1 = new System.Windows.Forms.GroupBox();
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
      this.gr = new System.Windows.Forms.GroupBox();
      this.chkDuplex = new System.Windows.Forms.CheckBox();
      this.EDTNUMIMGS = new System.Windows.Forms.TextBox();
      this.label7 = new System.Windows.Forms.Label();
      this.CHKUI = new System.Windows.Forms.CheckBox();
      this.chkMultiPage = new System.Windows.Forms.CheckBox();
      this.cbFileFormat = new System.Windows.Forms.ComboBox();
      this.lbFormat = new System.Windows.Forms.Label();
      this.groupBox2 = new System.Windows.Forms.GroupBox();
      this.rdColor = new System.Windows.Forms.RadioButton();
      this.rdGray = new System.Windows.Forms.RadioButton();
      this.rdBW = new System.Windows.Forms.RadioButton();
      this.label9 = new System.Windows.Forms.Label();
      this.groupBox1.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
      this.gr.SuspendLayout();
      this.groupBox2.SuspendLayout();
      this.SuspendLayout();
      // 
      // BTNBROWSE
      // 
      this.BTNBROWSE.Location = new System.Drawing.Point(292, 25);
      this.BTNBROWSE.Name = "BTNBROWSE";
      this.BTNBROWSE.Size = new System.Drawing.Size(75, 23);
      this.BTNBROWSE.TabIndex = 9;
      this.BTNBROWSE.Text = "Browse...";
      this.BTNBROWSE.Click += new System.EventHandler(this.BTNBROWSE_Click);
      // 
      // EDTFILE
      // 
      this.EDTFILE.Location = new System.Drawing.Point(8, 27);
      this.EDTFILE.MaxLength = 255;
      this.EDTFILE.Name = "EDTFILE";
      this.EDTFILE.ReadOnly = true;
      this.EDTFILE.Size = new System.Drawing.Size(272, 20);
      this.EDTFILE.TabIndex = 8;
      // 
      // label1
      // 
      this.label1.AutoSize = true;
      this.label1.Location = new System.Drawing.Point(8, 8);
      this.label1.Name = "label1";
      this.label1.Size = new System.Drawing.Size(160, 13);
      this.label1.TabIndex = 7;
      this.label1.Text = "The Output File Path and Name:";
      // 
      // BTNCANCEL
      // 
      this.BTNCANCEL.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left));
      this.BTNCANCEL.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.BTNCANCEL.Location = new System.Drawing.Point(213, 433);
      this.BTNCANCEL.Name = "BTNCANCEL";
      this.BTNCANCEL.Size = new System.Drawing.Size(75, 23);
      this.BTNCANCEL.TabIndex = 12;
      this.BTNCANCEL.Text = "&Cancel";
      // 
      // groupBox1
      // 
      this.groupBox1.Controls.Add(this.EDTBOTTOM);
      this.groupBox1.Controls.Add(this.label6);
      this.groupBox1.Controls.Add(this.EDTRIGHT);
      this.groupBox1.Controls.Add(this.label5);
      this.groupBox1.Controls.Add(this.EDTTOP);
      this.groupBox1.Controls.Add(this.label4);
      this.groupBox1.Controls.Add(this.EDTLEFT);
      this.groupBox1.Controls.Add(this.label3);
      this.groupBox1.Controls.Add(this.MEASUREMENT);
      this.groupBox1.Controls.Add(this.label2);
      this.groupBox1.Controls.Add(this.pictureBox1);
      this.groupBox1.Location = new System.Drawing.Point(8, 55);
      this.groupBox1.Name = "groupBox1";
      this.groupBox1.Size = new System.Drawing.Size(359, 176);
      this.groupBox1.TabIndex = 10;
      this.groupBox1.TabStop = false;
      this.groupBox1.Text = "Scan Area";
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
      this.BTNOK.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left));
      this.BTNOK.Location = new System.Drawing.Point(294, 433);
      this.BTNOK.Name = "BTNOK";
      this.BTNOK.Size = new System.Drawing.Size(75, 23);
      this.BTNOK.TabIndex = 11;
      this.BTNOK.Text = "&OK";
      this.BTNOK.Click += new System.EventHandler(this.BTNOK_Click);
      // 
      // gr
      // 
      this.gr.Controls.Add(this.chkDuplex);
      this.gr.Controls.Add(this.EDTNUMIMGS);
      this.gr.Controls.Add(this.label7);
      this.gr.Location = new System.Drawing.Point(8, 239);
      this.gr.Name = "gr";
      this.gr.Size = new System.Drawing.Size(359, 74);
      this.gr.TabIndex = 14;
      this.gr.TabStop = false;
      this.gr.Text = "Batch Scanning Options";
      // 
      // chkDuplex
      // 
      this.chkDuplex.AutoSize = true;
      this.chkDuplex.Location = new System.Drawing.Point(16, 48);
      this.chkDuplex.Name = "chkDuplex";
      this.chkDuplex.Size = new System.Drawing.Size(192, 17);
      this.chkDuplex.TabIndex = 2;
      this.chkDuplex.Text = "Scan both sides (Duplex Scanning)";
      this.chkDuplex.UseVisualStyleBackColor = true;
      // 
      // EDTNUMIMGS
      // 
      this.EDTNUMIMGS.Location = new System.Drawing.Point(160, 22);
      this.EDTNUMIMGS.MaxLength = 4;
      this.EDTNUMIMGS.Name = "EDTNUMIMGS";
      this.EDTNUMIMGS.Size = new System.Drawing.Size(40, 20);
      this.EDTNUMIMGS.TabIndex = 1;
      this.EDTNUMIMGS.Text = "0";
      // 
      // label7
      // 
      this.label7.Location = new System.Drawing.Point(16, 24);
      this.label7.Name = "label7";
      this.label7.Size = new System.Drawing.Size(144, 16);
      this.label7.TabIndex = 0;
      this.label7.Text = "&Number of Images to Scan:";
      // 
      // CHKUI
      // 
      this.CHKUI.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left));
      this.CHKUI.AutoSize = true;
      this.CHKUI.Location = new System.Drawing.Point(13, 436);
      this.CHKUI.Name = "CHKUI";
      this.CHKUI.Size = new System.Drawing.Size(191, 17);
      this.CHKUI.TabIndex = 14;
      this.CHKUI.Text = "&Display the Scanner User Interface";
      // 
      // chkMultiPage
      // 
      this.chkMultiPage.Checked = true;
      this.chkMultiPage.CheckState = System.Windows.Forms.CheckState.Checked;
      this.chkMultiPage.Location = new System.Drawing.Point(9, 77);
      this.chkMultiPage.Name = "chkMultiPage";
      this.chkMultiPage.Size = new System.Drawing.Size(168, 20);
      this.chkMultiPage.TabIndex = 4;
      this.chkMultiPage.Text = "&Scan to Multipage TIFF File";
      // 
      // cbFileFormat
      // 
      this.cbFileFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.cbFileFormat.Location = new System.Drawing.Point(155, 48);
      this.cbFileFormat.Name = "cbFileFormat";
      this.cbFileFormat.Size = new System.Drawing.Size(173, 21);
      this.cbFileFormat.TabIndex = 3;
      this.cbFileFormat.SelectedIndexChanged += new System.EventHandler(this.cbFileFormat_SelectedIndexChanged);
      // 
      // lbFormat
      // 
      this.lbFormat.Location = new System.Drawing.Point(6, 51);
      this.lbFormat.Name = "lbFormat";
      this.lbFormat.Size = new System.Drawing.Size(144, 16);
      this.lbFormat.TabIndex = 2;
      this.lbFormat.Text = "TIFF &Image Compression:";
      // 
      // groupBox2
      // 
      this.groupBox2.Controls.Add(this.rdColor);
      this.groupBox2.Controls.Add(this.rdGray);
      this.groupBox2.Controls.Add(this.rdBW);
      this.groupBox2.Controls.Add(this.label9);
      this.groupBox2.Controls.Add(this.chkMultiPage);
      this.groupBox2.Controls.Add(this.cbFileFormat);
      this.groupBox2.Controls.Add(this.lbFormat);
      this.groupBox2.Location = new System.Drawing.Point(8, 319);
      this.groupBox2.Name = "groupBox2";
      this.groupBox2.Size = new System.Drawing.Size(359, 103);
      this.groupBox2.TabIndex = 15;
      this.groupBox2.TabStop = false;
      this.groupBox2.Text = "File Format Settings";
      // 
      // rdColor
      // 
      this.rdColor.AutoSize = true;
      this.rdColor.Location = new System.Drawing.Point(267, 23);
      this.rdColor.Name = "rdColor";
      this.rdColor.Size = new System.Drawing.Size(49, 17);
      this.rdColor.TabIndex = 8;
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
      this.rdGray.TabIndex = 7;
      this.rdGray.TabStop = true;
      this.rdGray.Text = "Grayscale";
      this.rdGray.UseVisualStyleBackColor = true;
      this.rdGray.CheckedChanged += new System.EventHandler(this.rdGray_CheckedChanged);
      // 
      // rdBW
      // 
      this.rdBW.AutoSize = true;
      this.rdBW.Location = new System.Drawing.Point(85, 23);
      this.rdBW.Name = "rdBW";
      this.rdBW.Size = new System.Drawing.Size(92, 17);
      this.rdBW.TabIndex = 6;
      this.rdBW.TabStop = true;
      this.rdBW.Text = "Black && White";
      this.rdBW.UseVisualStyleBackColor = true;
      this.rdBW.CheckedChanged += new System.EventHandler(this.rdBW_CheckedChanged);
      // 
      // label9
      // 
      this.label9.AutoSize = true;
      this.label9.Location = new System.Drawing.Point(6, 25);
      this.label9.Name = "label9";
      this.label9.Size = new System.Drawing.Size(66, 13);
      this.label9.TabIndex = 5;
      this.label9.Text = "Color Depth:";
      // 
      // FormBatchScan
      // 
      this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
      this.ClientSize = new System.Drawing.Size(379, 468);
      this.Controls.Add(this.groupBox2);
      this.Controls.Add(this.CHKUI);
      this.Controls.Add(this.gr);
      this.Controls.Add(this.BTNBROWSE);
      this.Controls.Add(this.EDTFILE);
      this.Controls.Add(this.label1);
      this.Controls.Add(this.BTNCANCEL);
      this.Controls.Add(this.groupBox1);
      this.Controls.Add(this.BTNOK);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "FormBatchScan";
      this.ShowInTaskbar = false;
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
      this.Text = "Batch Scan Options";
      this.Load += new System.EventHandler(this.FormBatchScan_Load);
      this.groupBox1.ResumeLayout(false);
      this.groupBox1.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
      this.gr.ResumeLayout(false);
      this.gr.PerformLayout();
      this.groupBox2.ResumeLayout(false);
      this.groupBox2.PerformLayout();
      this.ResumeLayout(false);
      this.PerformLayout();

   }
#endregion      

   // The method is used to fill all pixel type of file formats 
   private void FillFileFormats()
   {
      // Clearing first makes every call a full rebuild; it runs on load and on each colour depth
      // radio change.
      cbFileFormat.Items.Clear();
      if(!m_bHWBatchScan)
      {
         if(rdBW.Checked)
         {
            cbFileFormat.Items.Add(new FormMain.FileFormat(201, "No Compression"));
            cbFileFormat.Items.Add(new FormMain.FileFormat(202, "Pack Bits"));
            cbFileFormat.Items.Add(new FormMain.FileFormat(203, "LZW"));
            cbFileFormat.Items.Add(new FormMain.FileFormat(205, "CCITT G3 1D No EOL"));
            cbFileFormat.Items.Add(new FormMain.FileFormat(206, "CCITT Group 3 1D"));
            cbFileFormat.Items.Add(new FormMain.FileFormat(207, "CCITT Group 3 2D"));
            cbFileFormat.Items.Add(new FormMain.FileFormat(208, "CCITT Group 4"));
            // Index 6 is the seventh entry, CCITT Group 4, the default for black and white.
            cbFileFormat.SelectedIndex = 6;
         }
         else if(rdGray.Checked)
         {
            cbFileFormat.Items.Add(new FormMain.FileFormat(201, "No Compression"));
            cbFileFormat.Items.Add(new FormMain.FileFormat(202, "Pack Bits"));
            cbFileFormat.Items.Add(new FormMain.FileFormat(203, "LZW"));
            cbFileFormat.Items.Add(new FormMain.FileFormat(204, "LZW Differential"));
            // Index 2 is LZW, the grayscale default.
            cbFileFormat.SelectedIndex = 2;
         }
         else if(rdColor.Checked)
         {
            cbFileFormat.Items.Add(new FormMain.FileFormat(201, "No Compression"));
            cbFileFormat.Items.Add(new FormMain.FileFormat(202, "Pack Bits"));
            cbFileFormat.Items.Add(new FormMain.FileFormat(203, "LZW"));
            cbFileFormat.Items.Add(new FormMain.FileFormat(204, "LZW Differential"));
            cbFileFormat.Items.Add(new FormMain.FileFormat(209, "JPEG"));
            // Index 2 is again LZW, with JPEG offered only for colour.
            cbFileFormat.SelectedIndex = 2;
         }         
      }
      else
      {
         // A depth the device does not support gives an empty list here. A stored iFileFormat
         // missing from the dictionary gives way to the first format below.
         if(rdBW.Checked && m_params.bBWSupported)
         {
            foreach (KeyValuePair<int, string> dict in m_params.dictBWFormats)
            {
               // Items.Add returns the new item's position, so the entry matching the stored
               // iFileFormat gets selected as it is added.
               int iIndex = cbFileFormat.Items.Add(new FormMain.FileFormat(dict.Key, dict.Value));
               if(dict.Key == m_params.iFileFormat)
               {
                  cbFileFormat.SelectedIndex = iIndex;
               }
            }
         }
         else if(rdGray.Checked && m_params.bGrayscaleSupported)
         {
            foreach (KeyValuePair<int, string> dict in m_params.dictGrayscaleFormats)
            {
               int iIndex = cbFileFormat.Items.Add(new FormMain.FileFormat(dict.Key, dict.Value));
               if(dict.Key == m_params.iFileFormat)
               {
                  cbFileFormat.SelectedIndex = iIndex;
               }
            }
         }
         else if(rdColor.Checked && m_params.bColorSupported)
         {
            foreach (KeyValuePair<int, string> dict in m_params.dictColorFormats)
            {
               int iIndex = cbFileFormat.Items.Add(new FormMain.FileFormat(dict.Key, dict.Value));
               if(dict.Key == m_params.iFileFormat)
               {
                  cbFileFormat.SelectedIndex = iIndex;
               }
            }
         }
      }
      // Falls back to the first entry when nothing matched; an empty list keeps index -1.
      if (cbFileFormat.SelectedIndex < 0 && cbFileFormat.Items.Count > 0)
      {
         cbFileFormat.SelectedIndex = 0;
      }
      // A disabled, empty list leaves SelectedItem null, so BTNOK_Click then leaves iFileFormat or
      // iCompression unchanged.
      cbFileFormat.Enabled = cbFileFormat.Items.Count > 0;
   }

   //----------------------------------------------------
   //Handle the Form Load Event
   private void FormBatchScan_Load(object sender, System.EventArgs e)
   {
      EDTLEFT.Text = Convert.ToString(m_params.rLeft);
      EDTTOP.Text = Convert.ToString(m_params.rTop);
      EDTRIGHT.Text = Convert.ToString(m_params.rRight);
      EDTBOTTOM.Text = Convert.ToString(m_params.rBottom);
      EDTFILE.Text = m_params.szFile;
      MEASUREMENT.Text = m_params.szMeasurement;
      chkMultiPage.Checked = m_params.bMultiPage;

      chkDuplex.Enabled = m_params.bDuplexSupported;
      chkDuplex.Checked = m_params.bDuplexEnabled;
      
      // Each assignment that changes a radio raises its CheckedChanged event and rebuilds the
      // list. With an iPixelType such as 5, no radio gets checked and no event fires, so the
      // explicit call below still runs and yields an empty, disabled list.
      rdBW.Checked = (m_params.iPixelType == 0);
      rdGray.Checked = (m_params.iPixelType == 1);
      rdColor.Checked = (m_params.iPixelType == 2);

      FillFileFormats();
   }

   //----------------------------------------------------
   //Handle the Click Event of OK button
   private void BTNOK_Click(object sender, System.EventArgs e)
   {
      m_params.bUI = (CHKUI.Checked);

      // The path is required only while Browse is enabled. EDTFILE is read-only, so its text comes
      // from m_params.szFile or the save dialog.
      if(BTNBROWSE.Enabled && EDTFILE.Text.Length == 0) {
         MessageBox.Show("You must enter a file path and name to scan.", "TWAIN Sample",
            MessageBoxButtons.OK);
         EDTFILE.Focus();
         return;
      }
      m_params.szFile = EDTFILE.Text;   // This is where the OK button handler sets the filename.
      // Convert.ToSingle uses the current culture. A negative value is thrown into the same catch,
      // so "-1" and "abc" get the same message. Values parsed before a failing box stay written in
      // m_params.
      try {
         m_params.rLeft = Convert.ToSingle(EDTLEFT.Text);
         if(m_params.rLeft < 0) {
            throw new ArgumentNullException();
         }
      } catch(Exception) {               
         MessageBox.Show("The Left coordinate edit box must contain a numeric value.", "TWAIN Sample",
            MessageBoxButtons.OK);
         EDTLEFT.Focus();
         return;
      }
      try {
         m_params.rRight = Convert.ToSingle(EDTRIGHT.Text);
         if(m_params.rRight < 0) {
            throw new ArgumentNullException();
         }
      } catch(Exception) {               
         MessageBox.Show("The Right coordinate edit box must contain a numeric value.", "TWAIN Sample",
            MessageBoxButtons.OK);
         EDTRIGHT.Focus();
         return;
      }
      try {
         m_params.rTop = Convert.ToSingle(EDTTOP.Text);
         if(m_params.rTop < 0) {
            throw new ArgumentNullException();
         }
      } catch(Exception) {               
         MessageBox.Show("The Top coordinate edit box must contain a numeric value.", "TWAIN Sample",
            MessageBoxButtons.OK);
         EDTTOP.Focus();
         return;
      }
      try {
         m_params.rBottom = Convert.ToSingle(EDTBOTTOM.Text);
         if(m_params.rBottom < 0) {
            throw new ArgumentNullException();
         }
      } catch(Exception) {               
         MessageBox.Show("The Bottom coordinate edit box must contain a numeric value.", "TWAIN Sample",
            MessageBoxButtons.OK);
         EDTBOTTOM.Focus();
         return;
      }
      // The ordering check is skipped when the scanner UI is shown. Otherwise Left 2 with Right 1
      // is rejected, and so is Left 1 with Right 1, because the test is <=.
      if(!m_params.bUI)
      {
         if(m_params.rRight <= m_params.rLeft || m_params.rBottom <= m_params.rTop) {
            MessageBox.Show("Left Value must be less than right value.\nTop value must be less than bottom value.", "TWAIN Sample",
               MessageBoxButtons.OK);
            EDTLEFT.Focus();
            return;
         }
      }
      try {
         // Zero is accepted. MaxLength 4 caps the input at 9999, while "-1" or "1a" show the
         // message.
         m_params.iNumOfPages = Convert.ToInt32(EDTNUMIMGS.Text);
         if(m_params.iNumOfPages < 0) {
            throw new ArgumentNullException();
         }
      } catch(Exception) {
         MessageBox.Show("You must enter positive integer value to the edit box.", "TWAIN Sample",
            MessageBoxButtons.OK);
         EDTNUMIMGS.Focus();
         return;
      }

      // If no radio is checked, the stored iPixelType stays as it was.
      if(rdBW.Checked) {
         m_params.iPixelType = 0; 
      }
      else if(rdGray.Checked) {
         m_params.iPixelType = 1; 
      }
      else if(rdColor.Checked) {
         m_params.iPixelType = 2; 
      }

      // Hardware mode stores the choice as iFileFormat. Software mode stores it as iCompression
      // and also records the multipage option, which is hidden in hardware mode.
      if(m_bHWBatchScan) {
         if(cbFileFormat.SelectedItem != null) {
            m_params.iFileFormat = ((FormMain.FileFormat)cbFileFormat.SelectedItem).Format;
         }
      }
      else {
         m_params.bMultiPage = chkMultiPage.Checked;
         if(cbFileFormat.SelectedItem != null) {
            m_params.iCompression = ((FormMain.FileFormat)cbFileFormat.SelectedItem).Format;
         }
      }

      m_params.bDuplexEnabled = chkDuplex.Checked;
      
      // BTNOK has no designer DialogResult, unlike BTNCANCEL, so the result is set here once
      // validation succeeds.
      DialogResult = DialogResult.OK;
      this.Close();

   }

   //----------------------------------------------------
   //Handle the Click Event of browse button
   private void BTNBROWSE_Click(object sender, System.EventArgs e)
   {
      //
      // We'll use C#'s Save File Dialog to select files
      //

      using SaveFileDialog dlg = new SaveFileDialog();
      dlg.Title = "Specify the Output File";
      if(m_bHWBatchScan) {
         // Filter and extension follow the stored iFileFormat, which the combo's change handler
         // keeps in step with the list.
         dlg.Filter = FormMain.GetFilterText(m_params.iFileFormat);
         dlg.DefaultExt = FormMain.GetFileExtension(m_params.iFileFormat);
      }
      else {
         dlg.Filter = "TIFF File Format (*.TIF)|*.TIF|All Files (*.*)|*.*";
         dlg.DefaultExt = "tif";
      }
      // The chosen folder must exist; the file itself need not.
      dlg.CheckPathExists = true;
      // A cancelled dialog leaves the current path untouched.
      if(dlg.ShowDialog() == DialogResult.OK) {
         EDTFILE.Text = dlg.FileName;
      }
   }

   //----------------------------------------------------
   //Handle the CheckedChanged event of black-white radio button
   private void rdBW_CheckedChanged(object sender, System.EventArgs e)
   {
      // Reads all three radios rather than the sender, so any call rebuilds the list from whatever
      // is checked at that moment, even if one click raises events on two radios.
      FillFileFormats();
   }

   //----------------------------------------------------
   //Handle the CheckedChanged event of gray radio button
   private void rdGray_CheckedChanged(object sender, System.EventArgs e)
   {
     FillFileFormats();
   }
   
   
   //----------------------------------------------------
   //Handle the CheckedChanged event of color radio button
   private void rdColor_CheckedChanged(object sender, System.EventArgs e)
   {
      FillFileFormats();
   }
   
   private void cbFileFormat_SelectedIndexChanged(object sender, EventArgs e)
   {
      // Only hardware mode reacts here; software mode reads the selection only when OK is pressed.
      if (m_bHWBatchScan && cbFileFormat.SelectedItem != null)
      {
         m_params.iFileFormat = ((FormMain.FileFormat)cbFileFormat.SelectedItem).Format;
         if (!string.IsNullOrEmpty(EDTFILE.Text))
         {
            // Keeps the folder and base name and swaps only the extension, so with
            // "C:\scans\page.tif" and an extension of "bmp" the box becomes "C:\scans\page.bmp". A
            // null directory becomes empty, and the result is a bare file name.
            EDTFILE.Text = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(EDTFILE.Text) ?? string.Empty, System.IO.Path.GetFileNameWithoutExtension(EDTFILE.Text) + "." + FormMain.GetFileExtension(m_params.iFileFormat));
         }
      }
   }
}
}
