namespace BrowseControl
{
    partial class frmInstFirst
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
            this.components = new System.ComponentModel.Container();
            this.grpHeader = new System.Windows.Forms.GroupBox();
            this.lblHeader = new System.Windows.Forms.Label();
            this.grpMiddle = new System.Windows.Forms.GroupBox();
            this.btnBrowse = new System.Windows.Forms.Button();
            this.txtPath = new System.Windows.Forms.TextBox();
            this.lblPath = new System.Windows.Forms.Label();
            this.lblMin = new System.Windows.Forms.Label();
            this.lblReboot = new System.Windows.Forms.Label();
            this.nudMin = new System.Windows.Forms.NumericUpDown();
            this.chkReboot = new System.Windows.Forms.CheckBox();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnNext = new System.Windows.Forms.Button();
            this.OFD = new System.Windows.Forms.OpenFileDialog();
            this.rbFresh = new System.Windows.Forms.RadioButton();
            this.grpInstall = new System.Windows.Forms.GroupBox();
            this.lblAdmin = new System.Windows.Forms.Label();
            this.lblDefault = new System.Windows.Forms.Label();
            this.lblChange = new System.Windows.Forms.Label();
            this.chkPassword = new System.Windows.Forms.CheckBox();
            this.lblServer = new System.Windows.Forms.Label();
            this.lblConfirm = new System.Windows.Forms.Label();
            this.txtConfirmPassword = new System.Windows.Forms.TextBox();
            this.lblPassword = new System.Windows.Forms.Label();
            this.txtPassword = new System.Windows.Forms.TextBox();
            this.txtServer = new System.Windows.Forms.TextBox();
            this.gbBR = new System.Windows.Forms.GroupBox();
            this.grpUpgrade = new System.Windows.Forms.GroupBox();
            this.lblUpgradeDesc = new System.Windows.Forms.Label();
            this.rbUpgrade = new System.Windows.Forms.RadioButton();
            this.toolUpgrade = new System.Windows.Forms.ToolTip(this.components);
            this.grpHeader.SuspendLayout();
            this.grpMiddle.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudMin)).BeginInit();
            this.grpInstall.SuspendLayout();
            this.gbBR.SuspendLayout();
            this.grpUpgrade.SuspendLayout();
            this.SuspendLayout();
            // 
            // grpHeader
            // 
            this.grpHeader.BackColor = System.Drawing.Color.White;
            this.grpHeader.Controls.Add(this.lblHeader);
            this.grpHeader.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.grpHeader.Location = new System.Drawing.Point(-5, -6);
            this.grpHeader.Name = "grpHeader";
            this.grpHeader.Size = new System.Drawing.Size(646, 56);
            this.grpHeader.TabIndex = 13;
            this.grpHeader.TabStop = false;
            // 
            // lblHeader
            // 
            this.lblHeader.AutoSize = true;
            this.lblHeader.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblHeader.ForeColor = System.Drawing.Color.DarkGoldenrod;
            this.lblHeader.Location = new System.Drawing.Point(13, 21);
            this.lblHeader.Name = "lblHeader";
            this.lblHeader.Size = new System.Drawing.Size(100, 15);
            this.lblHeader.TabIndex = 0;
            this.lblHeader.Text = "Install settings";
            // 
            // grpMiddle
            // 
            this.grpMiddle.Controls.Add(this.btnBrowse);
            this.grpMiddle.Controls.Add(this.txtPath);
            this.grpMiddle.Controls.Add(this.lblPath);
            this.grpMiddle.Location = new System.Drawing.Point(-10, 31);
            this.grpMiddle.Name = "grpMiddle";
            this.grpMiddle.Size = new System.Drawing.Size(651, 60);
            this.grpMiddle.TabIndex = 1;
            this.grpMiddle.TabStop = false;
            // 
            // btnBrowse
            // 
            this.btnBrowse.Location = new System.Drawing.Point(553, 27);
            this.btnBrowse.Name = "btnBrowse";
            this.btnBrowse.Size = new System.Drawing.Size(75, 21);
            this.btnBrowse.TabIndex = 22;
            this.btnBrowse.Text = "&Browse";
            this.btnBrowse.UseVisualStyleBackColor = true;
            this.btnBrowse.Click += new System.EventHandler(this.btnBrowse_Click);
            // 
            // txtPath
            // 
            this.txtPath.Location = new System.Drawing.Point(188, 28);
            this.txtPath.Name = "txtPath";
            this.txtPath.Size = new System.Drawing.Size(359, 20);
            this.txtPath.TabIndex = 1;
            this.txtPath.TextChanged += new System.EventHandler(this.txtPath_TextChanged);
            // 
            // lblPath
            // 
            this.lblPath.AutoSize = true;
            this.lblPath.Location = new System.Drawing.Point(18, 31);
            this.lblPath.Name = "lblPath";
            this.lblPath.Size = new System.Drawing.Size(167, 13);
            this.lblPath.TabIndex = 23;
            this.lblPath.Text = "Enter the path of the Client msi file";
            // 
            // lblMin
            // 
            this.lblMin.AutoSize = true;
            this.lblMin.Location = new System.Drawing.Point(148, 126);
            this.lblMin.Name = "lblMin";
            this.lblMin.Size = new System.Drawing.Size(43, 13);
            this.lblMin.TabIndex = 26;
            this.lblMin.Text = "minutes";
            // 
            // lblReboot
            // 
            this.lblReboot.AutoSize = true;
            this.lblReboot.Location = new System.Drawing.Point(28, 125);
            this.lblReboot.Name = "lblReboot";
            this.lblReboot.Size = new System.Drawing.Size(75, 13);
            this.lblReboot.TabIndex = 25;
            this.lblReboot.Text = "Reboot Delay:";
            // 
            // nudMin
            // 
            this.nudMin.BackColor = System.Drawing.SystemColors.Window;
            this.nudMin.Location = new System.Drawing.Point(105, 122);
            this.nudMin.Maximum = new decimal(new int[] {
            5,
            0,
            0,
            0});
            this.nudMin.Name = "nudMin";
            this.nudMin.Size = new System.Drawing.Size(41, 20);
            this.nudMin.TabIndex = 3;
            this.nudMin.KeyUp += new System.Windows.Forms.KeyEventHandler(this.nudMin_KeyUp);
            // 
            // chkReboot
            // 
            this.chkReboot.AutoSize = true;
            this.chkReboot.Checked = true;
            this.chkReboot.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkReboot.Location = new System.Drawing.Point(12, 99);
            this.chkReboot.Name = "chkReboot";
            this.chkReboot.Size = new System.Drawing.Size(205, 17);
            this.chkReboot.TabIndex = 2;
            this.chkReboot.Text = "Reboot client systems after installation";
            this.chkReboot.UseVisualStyleBackColor = true;
            this.chkReboot.CheckedChanged += new System.EventHandler(this.chkReboot_CheckedChanged);
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(550, 374);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 21);
            this.btnCancel.TabIndex = 12;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnNext
            // 
            this.btnNext.Enabled = false;
            this.btnNext.Location = new System.Drawing.Point(471, 374);
            this.btnNext.Name = "btnNext";
            this.btnNext.Size = new System.Drawing.Size(75, 21);
            this.btnNext.TabIndex = 11;
            this.btnNext.Text = "&Next >";
            this.btnNext.UseVisualStyleBackColor = true;
            this.btnNext.Click += new System.EventHandler(this.btnNext_Click);
            // 
            // rbFresh
            // 
            this.rbFresh.AutoSize = true;
            this.rbFresh.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbFresh.ForeColor = System.Drawing.Color.Black;
            this.rbFresh.Location = new System.Drawing.Point(11, 16);
            this.rbFresh.Name = "rbFresh";
            this.rbFresh.Size = new System.Drawing.Size(104, 19);
            this.rbFresh.TabIndex = 5;
            this.rbFresh.Text = "Fresh Install";
            this.rbFresh.UseVisualStyleBackColor = true;
            this.rbFresh.CheckedChanged += new System.EventHandler(this.rbFresh_CheckedChanged);
            // 
            // grpInstall
            // 
            this.grpInstall.Controls.Add(this.lblAdmin);
            this.grpInstall.Controls.Add(this.lblDefault);
            this.grpInstall.Controls.Add(this.lblChange);
            this.grpInstall.Controls.Add(this.chkPassword);
            this.grpInstall.Controls.Add(this.lblServer);
            this.grpInstall.Controls.Add(this.lblConfirm);
            this.grpInstall.Controls.Add(this.txtConfirmPassword);
            this.grpInstall.Controls.Add(this.lblPassword);
            this.grpInstall.Controls.Add(this.txtPassword);
            this.grpInstall.Controls.Add(this.txtServer);
            this.grpInstall.Controls.Add(this.rbFresh);
            this.grpInstall.Location = new System.Drawing.Point(13, 8);
            this.grpInstall.Name = "grpInstall";
            this.grpInstall.Size = new System.Drawing.Size(305, 211);
            this.grpInstall.TabIndex = 5;
            this.grpInstall.TabStop = false;
            // 
            // lblAdmin
            // 
            this.lblAdmin.AutoSize = true;
            this.lblAdmin.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblAdmin.Location = new System.Drawing.Point(165, 120);
            this.lblAdmin.Name = "lblAdmin";
            this.lblAdmin.Size = new System.Drawing.Size(53, 13);
            this.lblAdmin.TabIndex = 32;
            this.lblAdmin.Text = "\"Admin\"";
            // 
            // lblDefault
            // 
            this.lblDefault.AutoSize = true;
            this.lblDefault.Location = new System.Drawing.Point(8, 120);
            this.lblDefault.Name = "lblDefault";
            this.lblDefault.Size = new System.Drawing.Size(161, 13);
            this.lblDefault.TabIndex = 31;
            this.lblDefault.Text = "By default the client password is ";
            // 
            // lblChange
            // 
            this.lblChange.AutoSize = true;
            this.lblChange.Location = new System.Drawing.Point(89, 100);
            this.lblChange.Name = "lblChange";
            this.lblChange.Size = new System.Drawing.Size(211, 13);
            this.lblChange.TabIndex = 30;
            this.lblChange.Text = "Change the BrowseControl Client Password";
            // 
            // chkPassword
            // 
            this.chkPassword.AutoSize = true;
            this.chkPassword.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkPassword.Location = new System.Drawing.Point(10, 98);
            this.chkPassword.Name = "chkPassword";
            this.chkPassword.Size = new System.Drawing.Size(85, 17);
            this.chkPassword.TabIndex = 29;
            this.chkPassword.Text = "(Optional):";
            this.chkPassword.UseVisualStyleBackColor = true;
            this.chkPassword.CheckedChanged += new System.EventHandler(this.chkPassword_CheckedChanged);
            this.chkPassword.EnabledChanged += new System.EventHandler(this.chkPassword_EnabledChanged);
            // 
            // lblServer
            // 
            this.lblServer.AutoSize = true;
            this.lblServer.Location = new System.Drawing.Point(8, 44);
            this.lblServer.Name = "lblServer";
            this.lblServer.Size = new System.Drawing.Size(257, 13);
            this.lblServer.TabIndex = 19;
            this.lblServer.Text = "BrowseControl Server (IP address or Computer name)";
            // 
            // lblConfirm
            // 
            this.lblConfirm.AutoSize = true;
            this.lblConfirm.Location = new System.Drawing.Point(7, 184);
            this.lblConfirm.Name = "lblConfirm";
            this.lblConfirm.Size = new System.Drawing.Size(91, 13);
            this.lblConfirm.TabIndex = 13;
            this.lblConfirm.Text = "Confirm Password";
            // 
            // txtConfirmPassword
            // 
            this.txtConfirmPassword.Enabled = false;
            this.txtConfirmPassword.Location = new System.Drawing.Point(118, 181);
            this.txtConfirmPassword.MaxLength = 15;
            this.txtConfirmPassword.Name = "txtConfirmPassword";
            this.txtConfirmPassword.PasswordChar = '*';
            this.txtConfirmPassword.Size = new System.Drawing.Size(142, 20);
            this.txtConfirmPassword.TabIndex = 18;
            this.txtConfirmPassword.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtConfirmPassword_KeyPress);
            // 
            // lblPassword
            // 
            this.lblPassword.AutoSize = true;
            this.lblPassword.Location = new System.Drawing.Point(7, 155);
            this.lblPassword.Name = "lblPassword";
            this.lblPassword.Size = new System.Drawing.Size(78, 13);
            this.lblPassword.TabIndex = 12;
            this.lblPassword.Text = "New Password";
            // 
            // txtPassword
            // 
            this.txtPassword.Enabled = false;
            this.txtPassword.Location = new System.Drawing.Point(118, 152);
            this.txtPassword.MaxLength = 15;
            this.txtPassword.Name = "txtPassword";
            this.txtPassword.PasswordChar = '*';
            this.txtPassword.Size = new System.Drawing.Size(142, 20);
            this.txtPassword.TabIndex = 16;
            this.txtPassword.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtPassword_KeyPress);
            // 
            // txtServer
            // 
            this.txtServer.Location = new System.Drawing.Point(10, 64);
            this.txtServer.MaxLength = 255;
            this.txtServer.Name = "txtServer";
            this.txtServer.Size = new System.Drawing.Size(250, 20);
            this.txtServer.TabIndex = 14;
            this.txtServer.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtServer_KeyPress);
            // 
            // gbBR
            // 
            this.gbBR.Controls.Add(this.grpUpgrade);
            this.gbBR.Controls.Add(this.grpInstall);
            this.gbBR.Location = new System.Drawing.Point(-5, 142);
            this.gbBR.Name = "gbBR";
            this.gbBR.Size = new System.Drawing.Size(647, 226);
            this.gbBR.TabIndex = 8;
            this.gbBR.TabStop = false;
            // 
            // grpUpgrade
            // 
            this.grpUpgrade.Controls.Add(this.lblUpgradeDesc);
            this.grpUpgrade.Controls.Add(this.rbUpgrade);
            this.grpUpgrade.Location = new System.Drawing.Point(324, 8);
            this.grpUpgrade.Name = "grpUpgrade";
            this.grpUpgrade.Size = new System.Drawing.Size(305, 211);
            this.grpUpgrade.TabIndex = 40;
            this.grpUpgrade.TabStop = false;
            // 
            // lblUpgradeDesc
            // 
            this.lblUpgradeDesc.AutoSize = true;
            this.lblUpgradeDesc.Location = new System.Drawing.Point(32, 44);
            this.lblUpgradeDesc.Name = "lblUpgradeDesc";
            this.lblUpgradeDesc.Size = new System.Drawing.Size(199, 39);
            this.lblUpgradeDesc.TabIndex = 40;
            this.lblUpgradeDesc.Text = "Please ensure that a previous version of \r\nBrowseControl Client is already installed\r\non the destination computers.";
            // 
            // rbUpgrade
            // 
            this.rbUpgrade.AutoSize = true;
            this.rbUpgrade.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rbUpgrade.ForeColor = System.Drawing.Color.Black;
            this.rbUpgrade.Location = new System.Drawing.Point(10, 15);
            this.rbUpgrade.Name = "rbUpgrade";
            this.rbUpgrade.Size = new System.Drawing.Size(80, 19);
            this.rbUpgrade.TabIndex = 39;
            this.rbUpgrade.TabStop = true;
            this.rbUpgrade.Text = "Upgrade";
            this.toolUpgrade.SetToolTip(this.rbUpgrade, "Please ensure that a previous version of BrowseControl Client\r\n is already installed on destination computers.");
            this.rbUpgrade.UseVisualStyleBackColor = true;
            this.rbUpgrade.CheckedChanged += new System.EventHandler(this.rbUpgrade_CheckedChanged);
            // 
            // toolUpgrade
            // 
            this.toolUpgrade.AutomaticDelay = 100;
            this.toolUpgrade.AutoPopDelay = 3000;
            this.toolUpgrade.InitialDelay = 100;
            this.toolUpgrade.IsBalloon = true;
            this.toolUpgrade.ReshowDelay = 20;
            this.toolUpgrade.ToolTipTitle = "BrowseControl Client Upgrade ";
            // 
            // frmInstFirst
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(629, 399);
            this.ControlBox = false;
            this.Controls.Add(this.grpHeader);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnNext);
            this.Controls.Add(this.gbBR);
            this.Controls.Add(this.lblMin);
            this.Controls.Add(this.lblReboot);
            this.Controls.Add(this.nudMin);
            this.Controls.Add(this.chkReboot);
            this.Controls.Add(this.grpMiddle);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmInstFirst";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Remote Client Install";
            this.Load += new System.EventHandler(this.frmInstFirst_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmInstFirst_KeyDown);
            this.grpHeader.ResumeLayout(false);
            this.grpHeader.PerformLayout();
            this.grpMiddle.ResumeLayout(false);
            this.grpMiddle.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudMin)).EndInit();
            this.grpInstall.ResumeLayout(false);
            this.grpInstall.PerformLayout();
            this.gbBR.ResumeLayout(false);
            this.grpUpgrade.ResumeLayout(false);
            this.grpUpgrade.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        internal System.Windows.Forms.GroupBox grpHeader;
        internal System.Windows.Forms.Label lblHeader;
        internal System.Windows.Forms.GroupBox grpMiddle;
        internal System.Windows.Forms.Label lblMin;
        internal System.Windows.Forms.Label lblReboot;
        internal System.Windows.Forms.NumericUpDown nudMin;
        internal System.Windows.Forms.CheckBox chkReboot;
        internal System.Windows.Forms.Button btnCancel;
        internal System.Windows.Forms.Button btnNext;
        private System.Windows.Forms.OpenFileDialog OFD;
        internal System.Windows.Forms.Button btnBrowse;
        internal System.Windows.Forms.TextBox txtPath;
        internal System.Windows.Forms.Label lblPath;
        private System.Windows.Forms.RadioButton rbFresh;
        private System.Windows.Forms.GroupBox grpInstall;
        internal System.Windows.Forms.GroupBox gbBR;
        private System.Windows.Forms.GroupBox grpUpgrade;
        private System.Windows.Forms.RadioButton rbUpgrade;
        private System.Windows.Forms.ToolTip toolUpgrade;
        internal System.Windows.Forms.Label lblConfirm;
        internal System.Windows.Forms.TextBox txtConfirmPassword;
        internal System.Windows.Forms.Label lblPassword;
        internal System.Windows.Forms.TextBox txtPassword;
        internal System.Windows.Forms.TextBox txtServer;
        internal System.Windows.Forms.Label lblServer;
        private System.Windows.Forms.CheckBox chkPassword;
        internal System.Windows.Forms.Label lblChange;
        private System.Windows.Forms.Label lblAdmin;
        private System.Windows.Forms.Label lblDefault;
        private System.Windows.Forms.Label lblUpgradeDesc;
    }
}
