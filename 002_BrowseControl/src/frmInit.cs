/*
 * A borderless 10 by 10 pixel form that is kept out of the taskbar and does nothing when it loads,
 * so showing it puts nothing usable on screen.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Net.Sockets;
using BrowseControl.comn;
using BrowseControl.cls;

namespace BrowseControl
{
    public class frmInit : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components;

        #region - Constructor -
        public frmInit()
        {
            InitializeComponent();
        }
        #endregion
        #region - Dispose -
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
        #endregion
        #region - Initialize Component -
        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // frmInit
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(10, 10);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Name = "frmInit";
            this.ShowInTaskbar = false;
            this.Text = "frmInit";
            this.Load += new System.EventHandler(this.frmInit_Load);
            this.ResumeLayout(false);

        }
        #endregion
        #region - frmInit_Load -
        /// <summary>
        /// No start-up work is done here; the handler is only wired to the Load event by
        /// InitializeComponent.
        /// </summary>
        private void frmInit_Load(object sender, System.EventArgs e)
        {
            //-- nothing required as of now...!
        }
        #endregion
    }
}
