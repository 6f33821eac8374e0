using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace BrowseControl
{
    partial class frmClient
    {
        // Form overrides Dispose to clean up the component list
        protected override void Dispose(bool disposing)
        {
            if (disposing && this.components != null)
            {
                this.components.Dispose();
            }

            base.Dispose(disposing);
        }

        private System.ComponentModel.IContainer components;

        private GroupBox GroupBoxLabel;
        private GroupBox gpChange;
        private GroupBox gpOptions;
        private Button btnApply;
        private Label lblSchedule;
        private Button btnOk;
        private Button btnCancel;
        private TextBox txtConfirm;
        private TextBox txtNewPassword;
        private Label lblConfirm;
        private Label lblPassword;
        private CheckBox chkShowinTray;
        private CheckBox chkRun;
        public TextBox txtGroupName;
        internal Label lblClientSettings;
        private PictureBox pictureBox1;
        internal Label lblMessage;
        private CheckBox chkProtect;
        private GroupBox groupBox1;
        private CheckBox chkApp;
        private RadioButton rbFull;
        private RadioButton rbApply;
        private CheckBox chkInternet;

        // NOTE: The following procedure is required by the Windows Form Designer.
        // It can be modified using the Form editor.  Do not modify it using the code editor.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(frmClient));
            this.GroupBoxLabel = new System.Windows.Forms.GroupBox();
            this.txtGroupName = new System.Windows.Forms.TextBox();
            this.lblSchedule = new System.Windows.Forms.Label();
            this.gpChange = new System.Windows.Forms.GroupBox();
            this.lblMessage = new System.Windows.Forms.Label();
            this.txtConfirm = new System.Windows.Forms.TextBox();
            this.txtNewPassword = new System.Windows.Forms.TextBox();
            this.lblConfirm = new System.Windows.Forms.Label();
            this.lblPassword = new System.Windows.Forms.Label();
            this.gpOptions = new System.Windows.Forms.GroupBox();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.rbFull = new System.Windows.Forms.RadioButton();
            this.rbApply = new System.Windows.Forms.RadioButton();
            this.chkApp = new System.Windows.Forms.CheckBox();
            this.chkProtect = new System.Windows.Forms.CheckBox();
            this.chkShowinTray = new System.Windows.Forms.CheckBox();
            this.chkRun = new System.Windows.Forms.CheckBox();
            this.btnApply = new System.Windows.Forms.Button();
            this.btnOk = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.lblClientSettings = new System.Windows.Forms.Label();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.chkInternet = new System.Windows.Forms.CheckBox();
            this.GroupBoxLabel.SuspendLayout();
            this.gpChange.SuspendLayout();
            this.gpOptions.SuspendLayout();
            this.groupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.SuspendLayout();
            // 
            // GroupBoxLabel
            // 
            this.GroupBoxLabel.Controls.Add(this.txtGroupName);
            this.GroupBoxLabel.Controls.Add(this.lblSchedule);
            this.GroupBoxLabel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.GroupBoxLabel.Location = new System.Drawing.Point(5, 39);
            this.GroupBoxLabel.Name = "GroupBoxLabel";
            this.GroupBoxLabel.Size = new System.Drawing.Size(385, 30);
            this.GroupBoxLabel.TabIndex = 0;
            this.GroupBoxLabel.TabStop = false;
            // 
            // txtGroupName
            // 
            this.txtGroupName.BackColor = System.Drawing.SystemColors.Control;
            this.txtGroupName.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtGroupName.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtGroupName.ForeColor = System.Drawing.Color.Firebrick;
            this.txtGroupName.Location = new System.Drawing.Point(153, 12);
            this.txtGroupName.MaxLength = 30;
            this.txtGroupName.Name = "txtGroupName";
            this.txtGroupName.ReadOnly = true;
            this.txtGroupName.Size = new System.Drawing.Size(133, 13);
            this.txtGroupName.TabIndex = 1;
            this.txtGroupName.TabStop = false;
            // 
            // lblSchedule
            // 
            this.lblSchedule.AutoSize = true;
            this.lblSchedule.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblSchedule.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblSchedule.ForeColor = System.Drawing.Color.DarkGoldenrod;
            this.lblSchedule.Location = new System.Drawing.Point(5, 11);
            this.lblSchedule.Name = "lblSchedule";
            this.lblSchedule.Size = new System.Drawing.Size(150, 13);
            this.lblSchedule.TabIndex = 0;
            this.lblSchedule.Text = "Client Settings for Group:";
            // 
            // gpChange
            // 
            this.gpChange.Controls.Add(this.lblMessage);
            this.gpChange.Controls.Add(this.txtConfirm);
            this.gpChange.Controls.Add(this.txtNewPassword);
            this.gpChange.Controls.Add(this.lblConfirm);
            this.gpChange.Controls.Add(this.lblPassword);
            this.gpChange.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.gpChange.Location = new System.Drawing.Point(6, 71);
            this.gpChange.Name = "gpChange";
            this.gpChange.Size = new System.Drawing.Size(384, 110);
            this.gpChange.TabIndex = 2;
            this.gpChange.TabStop = false;
            this.gpChange.Text = "Change Password";
            // 
            // lblMessage
            // 
            this.lblMessage.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblMessage.ForeColor = System.Drawing.Color.Red;
            this.lblMessage.Location = new System.Drawing.Point(84, 88);
            this.lblMessage.Name = "lblMessage";
            this.lblMessage.Size = new System.Drawing.Size(217, 16);
            this.lblMessage.TabIndex = 10;
            this.lblMessage.Text = "Password has been changed successfully!";
            this.lblMessage.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            this.lblMessage.Visible = false;
            // 
            // txtConfirm
            // 
            this.txtConfirm.Location = new System.Drawing.Point(122, 56);
            this.txtConfirm.MaxLength = 15;
            this.txtConfirm.Name = "txtConfirm";
            this.txtConfirm.PasswordChar = '*';
            this.txtConfirm.Size = new System.Drawing.Size(171, 20);
            this.txtConfirm.TabIndex = 4;
            this.txtConfirm.TextChanged += new System.EventHandler(this.txtConfirm_TextChanged);
            this.txtConfirm.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtConfirm_KeyDown);
            this.txtConfirm.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtConfirm_KeyPress);
            // 
            // txtNewPassword
            // 
            this.txtNewPassword.Location = new System.Drawing.Point(122, 26);
            this.txtNewPassword.MaxLength = 15;
            this.txtNewPassword.Name = "txtNewPassword";
            this.txtNewPassword.PasswordChar = '*';
            this.txtNewPassword.Size = new System.Drawing.Size(171, 20);
            this.txtNewPassword.TabIndex = 3;
            this.txtNewPassword.TextChanged += new System.EventHandler(this.txtNewPassword_TextChanged);
            this.txtNewPassword.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtNewPassword_KeyDown);
            this.txtNewPassword.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtNewPassword_KeyPress);
            // 
            // lblConfirm
            // 
            this.lblConfirm.AutoSize = true;
            this.lblConfirm.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblConfirm.Location = new System.Drawing.Point(18, 59);
            this.lblConfirm.Name = "lblConfirm";
            this.lblConfirm.Size = new System.Drawing.Size(91, 13);
            this.lblConfirm.TabIndex = 7;
            this.lblConfirm.Text = "Confirm Password";
            // 
            // lblPassword
            // 
            this.lblPassword.AutoSize = true;
            this.lblPassword.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblPassword.Location = new System.Drawing.Point(19, 29);
            this.lblPassword.Name = "lblPassword";
            this.lblPassword.Size = new System.Drawing.Size(78, 13);
            this.lblPassword.TabIndex = 6;
            this.lblPassword.Text = "New Password";
            // 
            // gpOptions
            // 
            this.gpOptions.Controls.Add(this.groupBox1);
            this.gpOptions.Controls.Add(this.chkProtect);
            this.gpOptions.Controls.Add(this.chkShowinTray);
            this.gpOptions.Controls.Add(this.chkRun);
            this.gpOptions.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.gpOptions.Location = new System.Drawing.Point(7, 184);
            this.gpOptions.Name = "gpOptions";
            this.gpOptions.Size = new System.Drawing.Size(383, 264);
            this.gpOptions.TabIndex = 5;
            this.gpOptions.TabStop = false;
            this.gpOptions.Text = "Options";
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.chkInternet);
            this.groupBox1.Controls.Add(this.rbFull);
            this.groupBox1.Controls.Add(this.rbApply);
            this.groupBox1.Controls.Add(this.chkApp);
            this.groupBox1.Location = new System.Drawing.Point(18, 123);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(348, 124);
            this.groupBox1.TabIndex = 11;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "When the BrowseControl Server is unavailable";
            // 
            // rbFull
            // 
            this.rbFull.AutoSize = true;
            this.rbFull.Location = new System.Drawing.Point(49, 47);
            this.rbFull.Name = "rbFull";
            this.rbFull.Size = new System.Drawing.Size(141, 17);
            this.rbFull.TabIndex = 14;
            this.rbFull.TabStop = true;
            this.rbFull.Text = "Allow full internet access";
            this.rbFull.UseVisualStyleBackColor = true;
            this.rbFull.CheckedChanged += new System.EventHandler(this.rbFull_CheckedChanged);
            // 
            // rbApply
            // 
            this.rbApply.AutoSize = true;
            this.rbApply.Location = new System.Drawing.Point(49, 70);
            this.rbApply.Name = "rbApply";
            this.rbApply.Size = new System.Drawing.Size(238, 17);
            this.rbApply.TabIndex = 12;
            this.rbApply.TabStop = true;
            this.rbApply.Text = "Apply the existing allowed list and blocked list";
            this.rbApply.UseVisualStyleBackColor = true;
            this.rbApply.CheckedChanged += new System.EventHandler(this.rbApply_CheckedChanged);
            // 
            // chkApp
            // 
            this.chkApp.AutoSize = true;
            this.chkApp.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.chkApp.Location = new System.Drawing.Point(14, 97);
            this.chkApp.Name = "chkApp";
            this.chkApp.Size = new System.Drawing.Size(129, 18);
            this.chkApp.TabIndex = 11;
            this.chkApp.Text = " Enable AppBlocker ";
            this.chkApp.UseVisualStyleBackColor = true;
            this.chkApp.CheckedChanged += new System.EventHandler(this.chkApp_CheckedChanged);
            // 
            // chkProtect
            // 
            this.chkProtect.AutoSize = true;
            this.chkProtect.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.chkProtect.Location = new System.Drawing.Point(19, 84);
            this.chkProtect.Name = "chkProtect";
            this.chkProtect.Size = new System.Drawing.Size(230, 18);
            this.chkProtect.TabIndex = 10;
            this.chkProtect.Text = "Block admin users from stopping the client";
            this.chkProtect.UseVisualStyleBackColor = true;
            this.chkProtect.CheckedChanged += new System.EventHandler(this.chkProtect_CheckedChanged);
            // 
            // chkShowinTray
            // 
            this.chkShowinTray.AutoSize = true;
            this.chkShowinTray.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.chkShowinTray.Location = new System.Drawing.Point(19, 57);
            this.chkShowinTray.Name = "chkShowinTray";
            this.chkShowinTray.Size = new System.Drawing.Size(125, 18);
            this.chkShowinTray.TabIndex = 7;
            this.chkShowinTray.Text = "Show in system tray";
            this.chkShowinTray.UseVisualStyleBackColor = true;
            this.chkShowinTray.CheckedChanged += new System.EventHandler(this.chkShowinTray_CheckedChanged);
            // 
            // chkRun
            // 
            this.chkRun.AutoSize = true;
            this.chkRun.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.chkRun.Location = new System.Drawing.Point(19, 30);
            this.chkRun.Name = "chkRun";
            this.chkRun.Size = new System.Drawing.Size(143, 18);
            this.chkRun.TabIndex = 6;
            this.chkRun.Text = "Run at windows startup";
            this.chkRun.UseVisualStyleBackColor = true;
            this.chkRun.CheckedChanged += new System.EventHandler(this.chkRun_CheckedChanged);
            // 
            // btnApply
            // 
            this.btnApply.Enabled = false;
            this.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnApply.Location = new System.Drawing.Point(316, 454);
            this.btnApply.Name = "btnApply";
            this.btnApply.Size = new System.Drawing.Size(75, 20);
            this.btnApply.TabIndex = 12;
            this.btnApply.Text = "&Apply";
            this.btnApply.UseVisualStyleBackColor = true;
            this.btnApply.Click += new System.EventHandler(this.btnApply_Click);
            // 
            // btnOk
            // 
            this.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnOk.Location = new System.Drawing.Point(158, 454);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(75, 20);
            this.btnOk.TabIndex = 10;
            this.btnOk.Text = "&OK";
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnCancel.Location = new System.Drawing.Point(237, 454);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 20);
            this.btnCancel.TabIndex = 11;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // lblClientSettings
            // 
            this.lblClientSettings.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblClientSettings.Location = new System.Drawing.Point(53, 12);
            this.lblClientSettings.Name = "lblClientSettings";
            this.lblClientSettings.Size = new System.Drawing.Size(272, 24);
            this.lblClientSettings.TabIndex = 36;
            this.lblClientSettings.Text = "Client password/settings can be changed from here.";
            // 
            // pictureBox1
            // 
            this.pictureBox1.Image = global::BrowseControl.Properties.Resources.clientSettings32;
            this.pictureBox1.Location = new System.Drawing.Point(8, 5);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(39, 36);
            this.pictureBox1.TabIndex = 37;
            this.pictureBox1.TabStop = false;
            // 
            // chkInternet
            // 
            this.chkInternet.AutoSize = true;
            this.chkInternet.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.chkInternet.Location = new System.Drawing.Point(14, 22);
            this.chkInternet.Name = "chkInternet";
            this.chkInternet.Size = new System.Drawing.Size(147, 18);
            this.chkInternet.TabIndex = 15;
            this.chkInternet.Text = " Enable Internet access ";
            this.chkInternet.UseVisualStyleBackColor = true;
            this.chkInternet.CheckedChanged += new System.EventHandler(this.chkInternet_CheckedChanged);
            // 
            // frmClient
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.ClientSize = new System.Drawing.Size(395, 477);
            this.Controls.Add(this.pictureBox1);
            this.Controls.Add(this.lblClientSettings);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOk);
            this.Controls.Add(this.btnApply);
            this.Controls.Add(this.gpChange);
            this.Controls.Add(this.GroupBoxLabel);
            this.Controls.Add(this.gpOptions);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmClient";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Client Settings";
            this.Load += new System.EventHandler(this.frmClient_Load);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmClient_FormClosed);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmClient_FormClosing);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmClient_KeyDown);
            this.GroupBoxLabel.ResumeLayout(false);
            this.GroupBoxLabel.PerformLayout();
            this.gpChange.ResumeLayout(false);
            this.gpChange.PerformLayout();
            this.gpOptions.ResumeLayout(false);
            this.gpOptions.PerformLayout();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.ResumeLayout(false);

        }
    }
}
