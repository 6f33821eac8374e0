/*
 * A message box with a check box under the message. getMsgShow shows it modally and hands back
 * both the answer (Yes or OK) and the state of the check box; the uninstall command uses it to ask
 * whether the clients should reboot afterwards.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using BrowseControl.comn;

namespace BrowseControl
{
    /// <summary>
    /// By default the buttons are Yes and No; AcceptButton and CancelButton make Enter answer Yes
    /// and Esc answer No.
    /// </summary>
    public class frmMsgChk : System.Windows.Forms.Form
    {
        private System.Windows.Forms.PictureBox picIcon;
        private System.Windows.Forms.Label lblMessage;
        private System.Windows.Forms.CheckBox chkOption;
        private System.Windows.Forms.Button btnYes;
        private System.Windows.Forms.Button btnNo;
        private System.ComponentModel.IContainer components = null;

        public frmMsgChk()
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
        private void InitializeComponent()
        {
            this.picIcon = new System.Windows.Forms.PictureBox();
            this.lblMessage = new System.Windows.Forms.Label();
            this.chkOption = new System.Windows.Forms.CheckBox();
            this.btnYes = new System.Windows.Forms.Button();
            this.btnNo = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.picIcon)).BeginInit();
            this.SuspendLayout();
            // 
            // picIcon
            // 
            this.picIcon.Location = new System.Drawing.Point(12, 12);
            this.picIcon.Name = "picIcon";
            this.picIcon.Size = new System.Drawing.Size(32, 32);
            this.picIcon.TabIndex = 0;
            this.picIcon.TabStop = false;
            // 
            // lblMessage
            // 
            this.lblMessage.Location = new System.Drawing.Point(56, 12);
            this.lblMessage.Name = "lblMessage";
            this.lblMessage.Size = new System.Drawing.Size(320, 40);
            this.lblMessage.TabIndex = 1;
            // 
            // chkOption
            // 
            this.chkOption.Location = new System.Drawing.Point(56, 56);
            this.chkOption.Name = "chkOption";
            this.chkOption.Size = new System.Drawing.Size(320, 32);
            this.chkOption.TabIndex = 2;
            // 
            // btnYes
            // 
            this.btnYes.DialogResult = System.Windows.Forms.DialogResult.Yes;
            this.btnYes.Location = new System.Drawing.Point(120, 96);
            this.btnYes.Name = "btnYes";
            this.btnYes.Size = new System.Drawing.Size(75, 23);
            this.btnYes.TabIndex = 3;
            this.btnYes.Text = "&Yes";
            // 
            // btnNo
            // 
            this.btnNo.DialogResult = System.Windows.Forms.DialogResult.No;
            this.btnNo.Location = new System.Drawing.Point(204, 96);
            this.btnNo.Name = "btnNo";
            this.btnNo.Size = new System.Drawing.Size(75, 23);
            this.btnNo.TabIndex = 4;
            this.btnNo.Text = "&No";
            // 
            // frmMsgChk
            // 
            this.AcceptButton = this.btnYes;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnNo;
            this.ClientSize = new System.Drawing.Size(392, 131);
            this.Controls.Add(this.picIcon);
            this.Controls.Add(this.lblMessage);
            this.Controls.Add(this.chkOption);
            this.Controls.Add(this.btnYes);
            this.Controls.Add(this.btnNo);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmMsgChk";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "BrowseControl";
            ((System.ComponentModel.ISupportInitialize)(this.picIcon)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion

        /// <summary>
        /// Shows strMessage with a check box captioned strCheck. YesNo buttons show Yes/No, any
        /// other choice OK/Cancel. blnSure is true when the user answers Yes or OK; blnChecked
        /// takes the check box state.
        /// </summary>
        public void getMsgShow(string strMessage, string strCheck, MessageBoxButtons buttons, MessageBoxIcon icon, ref bool blnSure, ref bool blnChecked)
        {
            this.Text = config.g_cSTRMSGTITLE;
            lblMessage.Text = strMessage;
            chkOption.Text = strCheck;
            // blnChecked works both ways: the caller's value sets the check box's starting state.
            chkOption.Checked = blnChecked;
            // YesNoCancel keeps Yes/No, and no third button exists. Any other choice, such as
            // OKCancel, relabels the buttons to OK/Cancel with matching results, so blnSure is
            // still worked out correctly.
            if (buttons != MessageBoxButtons.YesNo && buttons != MessageBoxButtons.YesNoCancel)
            {
                btnYes.Text = "OK";
                btnYes.DialogResult = DialogResult.OK;
                btnNo.Text = "Cancel";
                btnNo.DialogResult = DialogResult.Cancel;
            }
            // Exclamation, Hand, Stop and Asterisk share values with the listed members and so
            // match too; None leaves the picture empty.
            switch (icon)
            {
                case MessageBoxIcon.Question: picIcon.Image = SystemIcons.Question.ToBitmap(); break;
                case MessageBoxIcon.Warning: picIcon.Image = SystemIcons.Warning.ToBitmap(); break;
                case MessageBoxIcon.Error: picIcon.Image = SystemIcons.Error.ToBitmap(); break;
                case MessageBoxIcon.Information: picIcon.Image = SystemIcons.Information.ToBitmap(); break;
            }
            // Closing the window from its title bar returns Cancel, which makes blnSure false.
            DialogResult result = this.ShowDialog();
            blnSure = (result == DialogResult.Yes || result == DialogResult.OK);
            // The check box state is returned whatever the answer was.
            blnChecked = chkOption.Checked;
        }
    }
}
