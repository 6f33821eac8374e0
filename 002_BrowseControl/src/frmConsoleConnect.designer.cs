namespace BrowseControl
{
    partial class frmConsoleConnect
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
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
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmConsoleConnect));
            this.GBconnection = new System.Windows.Forms.GroupBox();
            this.PbLogin = new System.Windows.Forms.PictureBox();
            this.txtConsolePort = new System.Windows.Forms.TextBox();
            this.lblConnection = new System.Windows.Forms.Label();
            this.txtServer = new System.Windows.Forms.TextBox();
            this.lblServer = new System.Windows.Forms.Label();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.lblWait = new System.Windows.Forms.Label();
            this.GBconnection.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PbLogin)).BeginInit();
            this.SuspendLayout();
            // 
            // GBconnection
            // 
            this.GBconnection.Controls.Add(this.PbLogin);
            this.GBconnection.Controls.Add(this.txtConsolePort);
            this.GBconnection.Controls.Add(this.lblConnection);
            this.GBconnection.Controls.Add(this.txtServer);
            this.GBconnection.Controls.Add(this.lblServer);
            this.GBconnection.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.GBconnection.Location = new System.Drawing.Point(6, 1);
            this.GBconnection.Name = "GBconnection";
            this.GBconnection.Size = new System.Drawing.Size(339, 112);
            this.GBconnection.TabIndex = 1;
            this.GBconnection.TabStop = false;
            this.GBconnection.Text = "Connection";
            // 
            // PbLogin
            // 
            this.PbLogin.Image = global::BrowseControl.Properties.Resources.BcServer;
            this.PbLogin.Location = new System.Drawing.Point(17, 35);
            this.PbLogin.Name = "PbLogin";
            this.PbLogin.Size = new System.Drawing.Size(52, 53);
            this.PbLogin.TabIndex = 6;
            this.PbLogin.TabStop = false;
            // 
            // txtConsolePort
            // 
            this.txtConsolePort.Location = new System.Drawing.Point(153, 65);
            this.txtConsolePort.MaxLength = 5;
            this.txtConsolePort.Name = "txtConsolePort";
            this.txtConsolePort.Size = new System.Drawing.Size(168, 20);
            this.txtConsolePort.TabIndex = 3;
            this.txtConsolePort.TextChanged += new System.EventHandler(this.txtConsolePort_TextChanged);
            this.txtConsolePort.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtConsolePort_KeyDown);
            this.txtConsolePort.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtConsolePort_KeyPress);
            this.txtConsolePort.Enter += new System.EventHandler(this.txtConsolePort_Enter);
            // 
            // lblConnection
            // 
            this.lblConnection.AutoSize = true;
            this.lblConnection.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblConnection.Location = new System.Drawing.Point(80, 71);
            this.lblConnection.Name = "lblConnection";
            this.lblConnection.Size = new System.Drawing.Size(67, 13);
            this.lblConnection.TabIndex = 5;
            this.lblConnection.Text = "Console Port";
            // 
            // txtServer
            // 
            this.txtServer.Location = new System.Drawing.Point(153, 28);
            this.txtServer.MaxLength = 255;
            this.txtServer.Name = "txtServer";
            this.txtServer.Size = new System.Drawing.Size(168, 20);
            this.txtServer.TabIndex = 2;
            this.txtServer.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtServer_KeyDown);
            this.txtServer.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtServer_KeyPress);
            this.txtServer.Enter += new System.EventHandler(this.txtServer_Enter);
            // 
            // lblServer
            // 
            this.lblServer.AutoSize = true;
            this.lblServer.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblServer.Location = new System.Drawing.Point(80, 33);
            this.lblServer.Name = "lblServer";
            this.lblServer.Size = new System.Drawing.Size(38, 13);
            this.lblServer.TabIndex = 2;
            this.lblServer.Text = "Server";
            // 
            // btnOK
            // 
            this.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnOK.Location = new System.Drawing.Point(192, 119);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 20);
            this.btnOK.TabIndex = 4;
            this.btnOK.Text = "&OK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnCancel.Location = new System.Drawing.Point(271, 119);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 20);
            this.btnCancel.TabIndex = 5;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // lblWait
            // 
            this.lblWait.AutoSize = true;
            this.lblWait.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblWait.ForeColor = System.Drawing.Color.Red;
            this.lblWait.Location = new System.Drawing.Point(8, 125);
            this.lblWait.Name = "lblWait";
            this.lblWait.Size = new System.Drawing.Size(70, 13);
            this.lblWait.TabIndex = 9;
            this.lblWait.Text = "Please wait...";
            this.lblWait.Visible = false;
            // 
            // frmConsoleConnect
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.ClientSize = new System.Drawing.Size(349, 143);
            this.Controls.Add(this.lblWait);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.GBconnection);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmConsoleConnect";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "BrowseControl Server Connection";
            this.Load += new System.EventHandler(this.frmConsoleConnect_Load);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmConsoleConnect_FormClosed);
            this.GBconnection.ResumeLayout(false);
            this.GBconnection.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PbLogin)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.GroupBox GBconnection;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.TextBox txtConsolePort;
        private System.Windows.Forms.Label lblConnection;
        private System.Windows.Forms.TextBox txtServer;
        private System.Windows.Forms.Label lblServer;
        private System.Windows.Forms.Label lblWait;
        private System.Windows.Forms.PictureBox PbLogin;
    }
}
