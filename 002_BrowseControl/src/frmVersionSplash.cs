/*
 * Shows a borderless splash image centred on screen with no taskbar entry, and closes when the
 * image is clicked. Every way the form closes leaves the shared reference comn.config.g_frmVesrion
 * set to null.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using FirebirdSql.Data.FirebirdClient; 
using System.Net.NetworkInformation;
using BrowseControl.comn;


namespace BrowseControl
{
	public class frmVersionSplash : System.Windows.Forms.Form
	{
		private System.Windows.Forms.PictureBox pbSplash;
		private System.ComponentModel.IContainer components;

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
					components.Dispose();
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
			this.pbSplash = new System.Windows.Forms.PictureBox();
			((System.ComponentModel.ISupportInitialize)(this.pbSplash)).BeginInit();
			this.SuspendLayout();
			// 
			// pbSplash
			// 
			this.pbSplash.Image = global::BrowseControl.Properties.Resources.splash33;
			this.pbSplash.Location = new System.Drawing.Point(0, 0);
			this.pbSplash.Name = "pbSplash";
			this.pbSplash.Size = new System.Drawing.Size(419, 252);
			this.pbSplash.TabIndex = 0;
			this.pbSplash.TabStop = false;
			this.pbSplash.Click += new System.EventHandler(this.pbSplash_Click);
			// 
			// frmVersionSplash
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(419, 252);
			this.Controls.Add(this.pbSplash);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
			this.Name = "frmVersionSplash";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "frmVersionSplash";
			this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmVersionSplash_FormClosed);
			((System.ComponentModel.ISupportInitialize)(this.pbSplash)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		public frmVersionSplash()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

        private void pbSplash_Click(object sender, EventArgs e)
        {
            this.Close();
            // Also cleared in FormClosed, so the reference ends up null whichever path closes the
            // form.
            comn.config.g_frmVesrion = null;
        }

        private void frmVersionSplash_FormClosed(object sender, FormClosedEventArgs e)
        {
            comn.config.g_frmVesrion = null;
        }
	}
}
