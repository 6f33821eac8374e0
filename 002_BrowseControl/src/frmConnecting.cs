/*
 * Lays out a fixed tool-window splash with a computer image, a server image, a row of seven
 * progress images between them and an orange "Connecting" label. The form has no logic of its own:
 * the Load handler is empty, so nothing here changes the window after layout.
 */
#region

using System;
using System.Windows.Forms;
using BrowseControl.Properties;

#endregion

namespace BrowseControl
{
    public class frmConnecting : Form
    {
        private System.ComponentModel.IContainer components;
        #region Designer generated code

        /// <summary>
        ///     Clean up any resources being used.
        /// </summary>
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

        /// <summary>
        /// The seven pbStatus boxes sit 32 pixels apart, from x 55 to x 247, at y 28. Each is
        /// auto-sized to its image.
        /// </summary>
        private void InitializeComponent()
        {
            this.pictureBox1 =
                new System.Windows.Forms.PictureBox();
            this.pictureBox2 =
                new System.Windows.Forms.PictureBox();
            this.pbStatus1 =
                new System.Windows.Forms.PictureBox();
            this.pbStatus2 =
                new System.Windows.Forms.PictureBox();
            this.pbStatus3 =
                new System.Windows.Forms.PictureBox();
            this.pbStatus4 =
                new System.Windows.Forms.PictureBox();
            this.pbStatus5 =
                new System.Windows.Forms.PictureBox();
            this.pbStatus6 =
                new System.Windows.Forms.PictureBox();
            this.pbStatus7 =
                new System.Windows.Forms.PictureBox();
            this.lblConnecting =
                new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1
                )).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox2
                )).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbStatus1
                )).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbStatus2
                )).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbStatus3
                )).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbStatus4
                )).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbStatus5
                )).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbStatus6
                )).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbStatus7
                )).BeginInit();
            this.SuspendLayout();
            //
            //pictureBox1
            //
            this.pictureBox1.Image = (System.Drawing.Image)(Resources.computer48);
            this.pictureBox1.Location =
                new System.Drawing.Point(12, 12);
            this.pictureBox1.Name =
                "pictureBox1";
            this.pictureBox1.Size =
                new System.Drawing.Size(49, 51);
            this.pictureBox1.TabIndex =
                0;
            this.pictureBox1.TabStop =
                false;
            //
            //pictureBox2
            //
            this.pictureBox2.Image = (System.Drawing.Image)(Resources.compserver48);
            this.pictureBox2.Location =
                new System.Drawing.Point(270, 17);
            this.pictureBox2.Name =
                "pictureBox2";
            this.pictureBox2.Size =
                new System.Drawing.Size(56, 51);
            this.pictureBox2.TabIndex =
                1;
            this.pictureBox2.TabStop =
                false;
            //
            //pbStatus1
            //
            this.pbStatus1.Image = (System.Drawing.Image)(Resources.AquaProgressBar2);
            this.pbStatus1.Location =
                new System.Drawing.Point(55, 28);
            this.pbStatus1.Name =
                "pbStatus1";
            this.pbStatus1.Size =
                new System.Drawing.Size(32, 16);
            this.pbStatus1.SizeMode =
                System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pbStatus1.TabIndex =
                14;
            this.pbStatus1.TabStop =
                false;
            //
            //pbStatus2
            //
            this.pbStatus2.Image = (System.Drawing.Image)(Resources.AquaProgressBar2);
            this.pbStatus2.Location =
                new System.Drawing.Point(87, 28);
            this.pbStatus2.Name =
                "pbStatus2";
            this.pbStatus2.Size =
                new System.Drawing.Size(32, 16);
            this.pbStatus2.SizeMode =
                System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pbStatus2.TabIndex =
                15;
            this.pbStatus2.TabStop =
                false;
            //
            //pbStatus3
            //
            this.pbStatus3.Image = (System.Drawing.Image)(Resources.AquaProgressBar2);
            this.pbStatus3.Location =
                new System.Drawing.Point(119, 28);
            this.pbStatus3.Name =
                "pbStatus3";
            this.pbStatus3.Size =
                new System.Drawing.Size(32, 16);
            this.pbStatus3.SizeMode =
                System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pbStatus3.TabIndex =
                16;
            this.pbStatus3.TabStop =
                false;
            //
            //pbStatus4
            //
            this.pbStatus4.Image = (System.Drawing.Image)(Resources.AquaProgressBar2);
            this.pbStatus4.Location =
                new System.Drawing.Point(151, 28);
            this.pbStatus4.Name =
                "pbStatus4";
            this.pbStatus4.Size =
                new System.Drawing.Size(32, 16);
            this.pbStatus4.SizeMode =
                System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pbStatus4.TabIndex =
                17;
            this.pbStatus4.TabStop =
                false;
            //
            //pbStatus5
            //
            this.pbStatus5.Image = (System.Drawing.Image)(Resources.AquaProgressBar2);
            this.pbStatus5.Location =
                new System.Drawing.Point(183, 28);
            this.pbStatus5.Name =
                "pbStatus5";
            this.pbStatus5.Size =
                new System.Drawing.Size(32, 16);
            this.pbStatus5.SizeMode =
                System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pbStatus5.TabIndex =
                18;
            this.pbStatus5.TabStop =
                false;
            //
            //pbStatus6
            //
            this.pbStatus6.Image = (System.Drawing.Image)(Resources.AquaProgressBar2);
            this.pbStatus6.Location =
                new System.Drawing.Point(215, 28);
            this.pbStatus6.Name =
                "pbStatus6";
            this.pbStatus6.Size =
                new System.Drawing.Size(32, 16);
            this.pbStatus6.SizeMode =
                System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pbStatus6.TabIndex =
                19;
            this.pbStatus6.TabStop =
                false;
            //
            //pbStatus7
            //
            this.pbStatus7.Image = (System.Drawing.Image)(Resources.AquaProgressBar2);
            this.pbStatus7.Location =
                new System.Drawing.Point(247, 28);
            this.pbStatus7.Name =
                "pbStatus7";
            this.pbStatus7.Size =
                new System.Drawing.Size(32, 16);
            this.pbStatus7.SizeMode =
                System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pbStatus7.TabIndex =
                20;
            this.pbStatus7.TabStop =
                false;
            //
            //lblConnecting
            //
            this.lblConnecting.AutoSize =
                true;
            this.lblConnecting.ForeColor = System.Drawing.Color.OrangeRed;
            this.lblConnecting.Location =
                new System.Drawing.Point(67, 55);
            this.lblConnecting.Name =
                "lblConnecting";
            this.lblConnecting.Size =
                new System.Drawing.Size(193, 13);
            this.lblConnecting.TabIndex =
                21;
            this.lblConnecting.Text =
                "Connecting to BrowseControl Server.....";
            //
            //frmConnecting
            //
            this.AutoScaleMode =
                System.Windows.Forms.AutoScaleMode.Inherit;
            this.ClientSize =
                new System.Drawing.Size(327, 82);
            this.ControlBox =
                false;
            this.Controls.Add(this.lblConnecting);
            this.Controls.Add(this.pictureBox2);
            this.Controls.Add(this.pbStatus7);
            this.Controls.Add(this.pbStatus6);
            this.Controls.Add(this.pbStatus5);
            this.Controls.Add(this.pbStatus4);
            this.Controls.Add(this.pbStatus3);
            this.Controls.Add(this.pbStatus2);
            this.Controls.Add(this.pbStatus1);
            this.Controls.Add(this.pictureBox1);
            this.FormBorderStyle =
                System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.MaximizeBox =
                false;
            this.MinimizeBox =
                false;
            this.Name =
                "frmConnecting";
            this.ShowInTaskbar =
                false;
            this.StartPosition =
                System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text =
                "BrowseControl";
            this.Load +=
                new System.EventHandler(frmConnecting_Load);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1
                )).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox2
                )).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbStatus1
                )).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbStatus2
                )).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbStatus3
                )).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbStatus4
                )).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbStatus5
                )).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbStatus6
                )).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbStatus7
                )).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        private System.Windows.Forms.PictureBox pictureBox1;
        private System.Windows.Forms.PictureBox pictureBox2;
        private System.Windows.Forms.PictureBox pbStatus6;
        private System.Windows.Forms.PictureBox pbStatus5;
        private System.Windows.Forms.PictureBox pbStatus4;
        private System.Windows.Forms.PictureBox pbStatus3;
        private System.Windows.Forms.PictureBox pbStatus2;
        private System.Windows.Forms.PictureBox pbStatus1;
        private System.Windows.Forms.PictureBox pbStatus7;

        private System.Windows.Forms.Label lblConnecting;
        #endregion
        #region Constructor, Destructor and New Procedures

        /// <summary>
        /// InitializeComponent creates every control field, so it must run before any of them is
        /// touched.
        /// </summary>
        public frmConnecting()
        {
            InitializeComponent();
        }
        #endregion

        #region Form Events

        private void frmConnecting_Load(object sender, EventArgs e)
        {
        }
        #endregion
    }
}
