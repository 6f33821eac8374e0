/*
 * Modeless find box of the console: it looks for a computer (a user in user mode) by name in the
 * console tree through frmBrowseControl.TreeNodeFind, which selects the first match. getFind keeps
 * at most one open in config.g_frmFind, so the form clears that field when it closes.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using BrowseControl.comn;

namespace BrowseControl
{
    public class frmFind : System.Windows.Forms.Form
    {
        private System.Windows.Forms.Label lblName;
        private System.Windows.Forms.TextBox txtName;
        private System.Windows.Forms.Button btnFind;
        private System.Windows.Forms.Button btnClose;
        /// <summary>
        /// Stays null unless designer components that need disposal are added, which is why Dispose
        /// checks it first.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        public frmFind()
        {
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Enter runs btnFind through AcceptButton and Escape runs btnClose through CancelButton;
        /// with StartPosition Manual the box opens at whatever Location is set, not centred.
        /// </summary>
        private void InitializeComponent()
        {
            this.lblName = new System.Windows.Forms.Label();
            this.txtName = new System.Windows.Forms.TextBox();
            this.btnFind = new System.Windows.Forms.Button();
            this.btnClose = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lblName
            // 
            this.lblName.AutoSize = true;
            this.lblName.Location = new System.Drawing.Point(8, 15);
            this.lblName.Name = "lblName";
            this.lblName.TabIndex = 0;
            this.lblName.Text = "Fi&nd what:";
            // 
            // txtName
            // 
            this.txtName.Location = new System.Drawing.Point(72, 12);
            this.txtName.MaxLength = 50;
            this.txtName.Name = "txtName";
            this.txtName.Size = new System.Drawing.Size(200, 20);
            this.txtName.TabIndex = 1;
            // 
            // btnFind
            // 
            this.btnFind.Location = new System.Drawing.Point(284, 10);
            this.btnFind.Name = "btnFind";
            this.btnFind.Size = new System.Drawing.Size(75, 23);
            this.btnFind.TabIndex = 2;
            this.btnFind.Text = "&Find";
            this.btnFind.Click += new System.EventHandler(this.btnFind_Click);
            // 
            // btnClose
            // 
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Location = new System.Drawing.Point(284, 39);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 23);
            this.btnClose.TabIndex = 3;
            this.btnClose.Text = "&Close";
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // frmFind
            // 
            this.AcceptButton = this.btnFind;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.ClientSize = new System.Drawing.Size(367, 70);
            this.Controls.Add(this.lblName);
            this.Controls.Add(this.txtName);
            this.Controls.Add(this.btnFind);
            this.Controls.Add(this.btnClose);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmFind";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "Find";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmFind_FormClosed);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion

        /// <summary>
        /// TreeNodeFind selects the first computer node whose text matches, ignoring case, and
        /// returns false when there is none.
        /// </summary>
        private void btnFind_Click(object sender, EventArgs e)
        {
            try
            {
                // blnFind changes only through the ref argument, so no console form, an empty tree
                // or no match all lead to the not-found message.
                bool blnFind = false;
                if (config.g_frmBC != null && config.g_frmBC.tvwBC.Nodes.Count > 0)
                {
                    // The search starts from the first root node, and the text is trimmed first,
                    // so "  abc " looks for "abc".
                    frmBrowseControl.TreeNodeFind(config.g_frmBC.tvwBC.Nodes[0], txtName.Text.Trim(), ref blnFind);
                }
                if (!blnFind)
                {
                    MessageBox.Show("Cannot find \"" + txtName.Text.Trim() + "\"...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch (Exception ex)
            {
                // The HRESULT, message and stack trace go to the log before the dialog, so the
                // error is still recorded after the user dismisses it.
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            // Close is called explicitly because a button's DialogResult closes only a modal form,
            // and this box is shown modeless.
            this.Close();
        }

        private void frmFind_FormClosed(object sender, FormClosedEventArgs e)
        {
            // The next getFind call then builds a new box instead of returning this closed one.
            config.g_frmFind = null;
        }
    }
}
