using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace TwainSample
{
	/// <summary>
	/// Dialog to display acquired image(s)
	/// </summary>
	public class FormShowImage : System.Windows.Forms.Form
	{
		public AxBIDISPLib.AxBIDisp BiDisp;

		private System.ComponentModel.Container components = null;
		
		public FormShowImage()
		{
			InitializeComponent();
		}

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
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
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormShowImage));
            this.BiDisp = new AxBIDISPLib.AxBIDisp();
            ((System.ComponentModel.ISupportInitialize)(this.BiDisp)).BeginInit();
            this.SuspendLayout();
            // 
            // BiDisp
            // 
            this.BiDisp.Location = new System.Drawing.Point(0, 0);
            this.BiDisp.Name = "BiDisp";
            this.BiDisp.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("BiDisp.OcxState")));
            this.BiDisp.Size = new System.Drawing.Size(176, 88);
            this.BiDisp.TabIndex = 0;
            // 
            // FormShowImage
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(488, 549);
            this.Controls.Add(this.BiDisp);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormShowImage";
            this.ShowInTaskbar = false;
            this.Text = "Scanned Image";
            this.Resize += new System.EventHandler(this.FormShowImage_Resize);
            this.Closing += new System.ComponentModel.CancelEventHandler(this.FormShowImage_Closing);
            this.Load += new System.EventHandler(this.FormShowImage_Load);
            ((System.ComponentModel.ISupportInitialize)(this.BiDisp)).EndInit();
            this.ResumeLayout(false);

        }
		#endregion

		/// <summary>
		/// Resize our image display window
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void FormShowImage_Resize(object sender, System.EventArgs e)
		{
			// The control is not docked, so each resize stretches it over the whole client area.
			Rectangle r = ClientRectangle;
			BiDisp.Height = r.Height;
			BiDisp.Width = r.Width;

		}

		/// <summary>
		/// Detach the image from the display control when the window closes
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void FormShowImage_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// Closing fires before the form's controls are disposed, so the control still exists
			// here.
			BiDisp.hDib = 0;
		}

		/// <summary>
		/// Set display window size
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void FormShowImage_Load(object sender, System.EventArgs e)
		{
			// Sizes the control to the client area, 488 by 549, instead of its designed 176 by 88,
			// before the form is first shown.
			this.FormShowImage_Resize(sender, e);

		}
	}
}
