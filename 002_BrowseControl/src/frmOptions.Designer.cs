namespace BrowseControl
{
    partial class frmOptions
    {
        private System.ComponentModel.IContainer components = null;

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmOptions));
            this.btnApply = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.TabSettings = new System.Windows.Forms.TabControl();
            this.tabGeneral = new System.Windows.Forms.TabPage();
            this.GBgeneral = new System.Windows.Forms.GroupBox();
            this.CmbNew = new System.Windows.Forms.ComboBox();
            this.lblNewaddsystem = new System.Windows.Forms.Label();
            this.TabDBconnection = new System.Windows.Forms.TabPage();
            this.GBConnection = new System.Windows.Forms.GroupBox();
            this.txtConsolePort = new System.Windows.Forms.TextBox();
            this.txtDBserver = new System.Windows.Forms.TextBox();
            this.lblPort = new System.Windows.Forms.Label();
            this.lblBCServer = new System.Windows.Forms.Label();
            this.tabPassword = new System.Windows.Forms.TabPage();
            this.GBpassword = new System.Windows.Forms.GroupBox();
            this.lblMessage = new System.Windows.Forms.Label();
            this.txtConfirm = new System.Windows.Forms.TextBox();
            this.txtNewPassword = new System.Windows.Forms.TextBox();
            this.txtOldPassword = new System.Windows.Forms.TextBox();
            this.lblConfim = new System.Windows.Forms.Label();
            this.lblNew = new System.Windows.Forms.Label();
            this.lblOldPass = new System.Windows.Forms.Label();
            this.lblCap = new System.Windows.Forms.Label();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.TabSettings.SuspendLayout();
            this.tabGeneral.SuspendLayout();
            this.GBgeneral.SuspendLayout();
            this.TabDBconnection.SuspendLayout();
            this.GBConnection.SuspendLayout();
            this.tabPassword.SuspendLayout();
            this.GBpassword.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.SuspendLayout();
            // 
            // btnApply
            // 
            this.btnApply.Enabled = false;
            this.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnApply.Location = new System.Drawing.Point(340, 246);
            this.btnApply.Name = "btnApply";
            this.btnApply.Size = new System.Drawing.Size(75, 20);
            this.btnApply.TabIndex = 9;
            this.btnApply.Text = "&Apply";
            this.btnApply.UseVisualStyleBackColor = true;
            this.btnApply.Click += new System.EventHandler(this.btnApply_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnCancel.Location = new System.Drawing.Point(260, 246);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 20);
            this.btnCancel.TabIndex = 8;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnOK
            // 
            this.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnOK.Location = new System.Drawing.Point(180, 246);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 20);
            this.btnOK.TabIndex = 7;
            this.btnOK.Text = "&OK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // TabSettings
            // 
            this.TabSettings.Controls.Add(this.tabGeneral);
            this.TabSettings.Controls.Add(this.TabDBconnection);
            this.TabSettings.Controls.Add(this.tabPassword);
            this.TabSettings.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.TabSettings.Location = new System.Drawing.Point(7, 42);
            this.TabSettings.Name = "TabSettings";
            this.TabSettings.SelectedIndex = 0;
            this.TabSettings.ShowToolTips = true;
            this.TabSettings.Size = new System.Drawing.Size(408, 200);
            this.TabSettings.TabIndex = 0;
            this.TabSettings.SelectedIndexChanged += new System.EventHandler(this.TabSettings_SelectedIndexChanged);
            // 
            // tabGeneral
            // 
            this.tabGeneral.BackColor = System.Drawing.SystemColors.Control;
            this.tabGeneral.Controls.Add(this.GBgeneral);
            this.tabGeneral.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tabGeneral.Location = new System.Drawing.Point(4, 22);
            this.tabGeneral.Name = "tabGeneral";
            this.tabGeneral.Padding = new System.Windows.Forms.Padding(3);
            this.tabGeneral.Size = new System.Drawing.Size(400, 174);
            this.tabGeneral.TabIndex = 0;
            this.tabGeneral.Text = "General";
            // 
            // GBgeneral
            // 
            this.GBgeneral.Controls.Add(this.CmbNew);
            this.GBgeneral.Controls.Add(this.lblNewaddsystem);
            this.GBgeneral.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.GBgeneral.Location = new System.Drawing.Point(6, 4);
            this.GBgeneral.Name = "GBgeneral";
            this.GBgeneral.Size = new System.Drawing.Size(386, 162);
            this.GBgeneral.TabIndex = 0;
            this.GBgeneral.TabStop = false;
            this.GBgeneral.Text = "General";
            // 
            // CmbNew
            // 
            this.CmbNew.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.CmbNew.FormattingEnabled = true;
            this.CmbNew.Location = new System.Drawing.Point(222, 71);
            this.CmbNew.Name = "CmbNew";
            this.CmbNew.Size = new System.Drawing.Size(152, 21);
            this.CmbNew.TabIndex = 1;
            this.CmbNew.SelectedIndexChanged += new System.EventHandler(this.CmbNew_SelectedIndexChanged);
            // 
            // lblNewaddsystem
            // 
            this.lblNewaddsystem.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblNewaddsystem.Location = new System.Drawing.Point(6, 74);
            this.lblNewaddsystem.Name = "lblNewaddsystem";
            this.lblNewaddsystem.Size = new System.Drawing.Size(216, 23);
            this.lblNewaddsystem.TabIndex = 2;
            this.lblNewaddsystem.Text = "Put newly added COMPUTERS to the group";
            // 
            // TabDBconnection
            // 
            this.TabDBconnection.BackColor = System.Drawing.SystemColors.Control;
            this.TabDBconnection.Controls.Add(this.GBConnection);
            this.TabDBconnection.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.TabDBconnection.Location = new System.Drawing.Point(4, 22);
            this.TabDBconnection.Name = "TabDBconnection";
            this.TabDBconnection.Padding = new System.Windows.Forms.Padding(3);
            this.TabDBconnection.Size = new System.Drawing.Size(400, 174);
            this.TabDBconnection.TabIndex = 1;
            this.TabDBconnection.Text = "Connection";
            // 
            // GBConnection
            // 
            this.GBConnection.Controls.Add(this.txtConsolePort);
            this.GBConnection.Controls.Add(this.txtDBserver);
            this.GBConnection.Controls.Add(this.lblPort);
            this.GBConnection.Controls.Add(this.lblBCServer);
            this.GBConnection.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.GBConnection.Location = new System.Drawing.Point(6, 4);
            this.GBConnection.Name = "GBConnection";
            this.GBConnection.Size = new System.Drawing.Size(386, 162);
            this.GBConnection.TabIndex = 4;
            this.GBConnection.TabStop = false;
            this.GBConnection.Text = "Connection";
            // 
            // txtConsolePort
            // 
            this.txtConsolePort.Location = new System.Drawing.Point(168, 92);
            this.txtConsolePort.MaxLength = 5;
            this.txtConsolePort.Name = "txtConsolePort";
            this.txtConsolePort.Size = new System.Drawing.Size(168, 20);
            this.txtConsolePort.TabIndex = 3;
            this.txtConsolePort.TextChanged += new System.EventHandler(this.txtConsolePort_TextChanged);
            this.txtConsolePort.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtConsolePort_KeyDown);
            this.txtConsolePort.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtConsolePort_KeyPress);
            this.txtConsolePort.Enter += new System.EventHandler(this.txtConsolePort_Enter);
            // 
            // txtDBserver
            // 
            this.txtDBserver.Location = new System.Drawing.Point(168, 60);
            this.txtDBserver.MaxLength = 255;
            this.txtDBserver.Name = "txtDBserver";
            this.txtDBserver.Size = new System.Drawing.Size(168, 20);
            this.txtDBserver.TabIndex = 2;
            this.txtDBserver.TextChanged += new System.EventHandler(this.txtDBserver_TextChanged);
            this.txtDBserver.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtDBserver_KeyDown);
            this.txtDBserver.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtDBserver_KeyPress);
            this.txtDBserver.Enter += new System.EventHandler(this.txtDBserver_Enter);
            // 
            // lblPort
            // 
            this.lblPort.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblPort.Location = new System.Drawing.Point(40, 92);
            this.lblPort.Name = "lblPort";
            this.lblPort.Size = new System.Drawing.Size(72, 16);
            this.lblPort.TabIndex = 7;
            this.lblPort.Text = "Console Port";
            // 
            // lblBCServer
            // 
            this.lblBCServer.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblBCServer.Location = new System.Drawing.Point(40, 60);
            this.lblBCServer.Name = "lblBCServer";
            this.lblBCServer.Size = new System.Drawing.Size(128, 23);
            this.lblBCServer.TabIndex = 5;
            this.lblBCServer.Text = "BrowseControl Server";
            // 
            // tabPassword
            // 
            this.tabPassword.BackColor = System.Drawing.SystemColors.Control;
            this.tabPassword.Controls.Add(this.GBpassword);
            this.tabPassword.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tabPassword.Location = new System.Drawing.Point(4, 22);
            this.tabPassword.Name = "tabPassword";
            this.tabPassword.Size = new System.Drawing.Size(400, 174);
            this.tabPassword.TabIndex = 2;
            this.tabPassword.Text = "Password";
            // 
            // GBpassword
            // 
            this.GBpassword.Controls.Add(this.lblMessage);
            this.GBpassword.Controls.Add(this.txtConfirm);
            this.GBpassword.Controls.Add(this.txtNewPassword);
            this.GBpassword.Controls.Add(this.txtOldPassword);
            this.GBpassword.Controls.Add(this.lblConfim);
            this.GBpassword.Controls.Add(this.lblNew);
            this.GBpassword.Controls.Add(this.lblOldPass);
            this.GBpassword.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.GBpassword.Location = new System.Drawing.Point(6, 4);
            this.GBpassword.Name = "GBpassword";
            this.GBpassword.Size = new System.Drawing.Size(386, 162);
            this.GBpassword.TabIndex = 11;
            this.GBpassword.TabStop = false;
            this.GBpassword.Text = "Password";
            // 
            // lblMessage
            // 
            this.lblMessage.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblMessage.ForeColor = System.Drawing.Color.Red;
            this.lblMessage.Location = new System.Drawing.Point(80, 136);
            this.lblMessage.Name = "lblMessage";
            this.lblMessage.Size = new System.Drawing.Size(224, 16);
            this.lblMessage.TabIndex = 18;
            this.lblMessage.Text = "Password has been changed successfully!";
            this.lblMessage.Visible = false;
            // 
            // txtConfirm
            // 
            this.txtConfirm.Location = new System.Drawing.Point(160, 108);
            this.txtConfirm.MaxLength = 15;
            this.txtConfirm.Name = "txtConfirm";
            this.txtConfirm.PasswordChar = '*';
            this.txtConfirm.Size = new System.Drawing.Size(184, 20);
            this.txtConfirm.TabIndex = 6;
            this.txtConfirm.TextChanged += new System.EventHandler(this.txtConfirm_TextChanged);
            this.txtConfirm.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtConfirm_KeyDown);
            this.txtConfirm.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtConfirm_KeyPress);
            this.txtConfirm.Enter += new System.EventHandler(this.txtConfirm_Enter);
            // 
            // txtNewPassword
            // 
            this.txtNewPassword.Location = new System.Drawing.Point(160, 76);
            this.txtNewPassword.MaxLength = 15;
            this.txtNewPassword.Name = "txtNewPassword";
            this.txtNewPassword.PasswordChar = '*';
            this.txtNewPassword.Size = new System.Drawing.Size(184, 20);
            this.txtNewPassword.TabIndex = 5;
            this.txtNewPassword.TextChanged += new System.EventHandler(this.txtNewPassword_TextChanged);
            this.txtNewPassword.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtNewPassword_KeyDown);
            this.txtNewPassword.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtNewPassword_KeyPress);
            this.txtNewPassword.Enter += new System.EventHandler(this.txtNewPassword_Enter);
            // 
            // txtOldPassword
            // 
            this.txtOldPassword.Location = new System.Drawing.Point(160, 44);
            this.txtOldPassword.MaxLength = 15;
            this.txtOldPassword.Name = "txtOldPassword";
            this.txtOldPassword.PasswordChar = '*';
            this.txtOldPassword.Size = new System.Drawing.Size(184, 20);
            this.txtOldPassword.TabIndex = 4;
            this.txtOldPassword.TextChanged += new System.EventHandler(this.txtOldPassword_TextChanged);
            this.txtOldPassword.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtOldPassword_KeyDown);
            this.txtOldPassword.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtOldPassword_KeyPress);
            this.txtOldPassword.Enter += new System.EventHandler(this.txtOldPassword_Enter);
            // 
            // lblConfim
            // 
            this.lblConfim.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblConfim.Location = new System.Drawing.Point(40, 108);
            this.lblConfim.Name = "lblConfim";
            this.lblConfim.Size = new System.Drawing.Size(100, 23);
            this.lblConfim.TabIndex = 16;
            this.lblConfim.Text = "Confirm Password";
            // 
            // lblNew
            // 
            this.lblNew.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblNew.Location = new System.Drawing.Point(40, 76);
            this.lblNew.Name = "lblNew";
            this.lblNew.Size = new System.Drawing.Size(100, 23);
            this.lblNew.TabIndex = 14;
            this.lblNew.Text = "New Password";
            // 
            // lblOldPass
            // 
            this.lblOldPass.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblOldPass.Location = new System.Drawing.Point(40, 44);
            this.lblOldPass.Name = "lblOldPass";
            this.lblOldPass.Size = new System.Drawing.Size(100, 23);
            this.lblOldPass.TabIndex = 0;
            this.lblOldPass.Text = "Old Password";
            // 
            // lblCap
            // 
            this.lblCap.Location = new System.Drawing.Point(56, 14);
            this.lblCap.Name = "lblCap";
            this.lblCap.Size = new System.Drawing.Size(355, 29);
            this.lblCap.TabIndex = 49;
            this.lblCap.Text = "Console options.";
            // 
            // pictureBox1
            // 
            this.pictureBox1.Image = global::BrowseControl.Properties.Resources.options321;
            this.pictureBox1.Location = new System.Drawing.Point(9, 5);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(41, 38);
            this.pictureBox1.TabIndex = 50;
            this.pictureBox1.TabStop = false;
            // 
            // frmOptions
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.ClientSize = new System.Drawing.Size(420, 270);
            this.Controls.Add(this.pictureBox1);
            this.Controls.Add(this.lblCap);
            this.Controls.Add(this.TabSettings);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnApply);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmOptions";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Options";
            this.Load += new System.EventHandler(this.frmOptions_Load);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmOptions_FormClosed);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmOptions_FormClosing);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmOptions_KeyDown);
            this.TabSettings.ResumeLayout(false);
            this.tabGeneral.ResumeLayout(false);
            this.GBgeneral.ResumeLayout(false);
            this.TabDBconnection.ResumeLayout(false);
            this.GBConnection.ResumeLayout(false);
            this.GBConnection.PerformLayout();
            this.tabPassword.ResumeLayout(false);
            this.GBpassword.ResumeLayout(false);
            this.GBpassword.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.Button btnApply;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.TabControl TabSettings;
        private System.Windows.Forms.TabPage tabGeneral;
        private System.Windows.Forms.TabPage TabDBconnection;
        private System.Windows.Forms.TabPage tabPassword;
        private System.Windows.Forms.Label lblCap;
        private System.Windows.Forms.GroupBox GBgeneral;
        private System.Windows.Forms.ComboBox CmbNew;
        private System.Windows.Forms.Label lblNewaddsystem;
        private System.Windows.Forms.GroupBox GBConnection;
        private System.Windows.Forms.Label lblBCServer;
        private System.Windows.Forms.TextBox txtConsolePort;
        private System.Windows.Forms.TextBox txtDBserver;
        private System.Windows.Forms.Label lblPort;
        private System.Windows.Forms.GroupBox GBpassword;
        private System.Windows.Forms.TextBox txtConfirm;
        private System.Windows.Forms.TextBox txtNewPassword;
        private System.Windows.Forms.TextBox txtOldPassword;
        private System.Windows.Forms.Label lblConfim;
        private System.Windows.Forms.Label lblNew;
        private System.Windows.Forms.Label lblOldPass;
        private System.Windows.Forms.Label lblMessage;
        private System.Windows.Forms.PictureBox pictureBox1;
    }
}
