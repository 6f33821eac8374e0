namespace BrowseControl
{
    partial class frmGetClients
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

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmGetClients));
            this.lblTitle = new System.Windows.Forms.Label();
            this.GBGet = new System.Windows.Forms.GroupBox();
            this.btnOk = new System.Windows.Forms.Button();
            this.gbClients = new System.Windows.Forms.GroupBox();
            this.chkAll = new System.Windows.Forms.CheckBox();
            this.lblCancel = new System.Windows.Forms.Label();
            this.picLoading = new System.Windows.Forms.PictureBox();
            this.btnImport = new System.Windows.Forms.Button();
            this.btnAdd = new System.Windows.Forms.Button();
            this.btnSearch = new System.Windows.Forms.Button();
            this.txtComputername = new System.Windows.Forms.TextBox();
            this.lvwComputers = new System.Windows.Forms.ListView();
            this.clnName = new System.Windows.Forms.ColumnHeader();
            this.clnIPAddress = new System.Windows.Forms.ColumnHeader();
            this.clnDomain = new System.Windows.Forms.ColumnHeader();
            this.ilscomputer = new System.Windows.Forms.ImageList(this.components);
            this.lblcompTitle = new System.Windows.Forms.Label();
            this.btnCancel = new System.Windows.Forms.Button();
            this.chkForce = new System.Windows.Forms.CheckBox();
            this.gbRedirect = new System.Windows.Forms.GroupBox();
            this.rbSpecific = new System.Windows.Forms.RadioButton();
            this.rbAll = new System.Windows.Forms.RadioButton();
            this.GBserver = new System.Windows.Forms.GroupBox();
            this.txtClientPassword = new System.Windows.Forms.TextBox();
            this.txtServer = new System.Windows.Forms.TextBox();
            this.lblClientPwd = new System.Windows.Forms.Label();
            this.lblServer = new System.Windows.Forms.Label();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.OFD = new System.Windows.Forms.OpenFileDialog();
            this.GBGet.SuspendLayout();
            this.gbClients.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picLoading)).BeginInit();
            this.gbRedirect.SuspendLayout();
            this.GBserver.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.SuspendLayout();
            // 
            // lblTitle
            // 
            this.lblTitle.AutoSize = true;
            this.lblTitle.Location = new System.Drawing.Point(39, 21);
            this.lblTitle.Name = "lblTitle";
            this.lblTitle.Size = new System.Drawing.Size(253, 13);
            this.lblTitle.TabIndex = 1;
            this.lblTitle.Text = "Redirect BrowseControl Clients to the current server.";
            // 
            // GBGet
            // 
            this.GBGet.Controls.Add(this.btnOk);
            this.GBGet.Controls.Add(this.gbClients);
            this.GBGet.Controls.Add(this.btnCancel);
            this.GBGet.Controls.Add(this.chkForce);
            this.GBGet.Controls.Add(this.gbRedirect);
            this.GBGet.Controls.Add(this.GBserver);
            this.GBGet.Location = new System.Drawing.Point(7, 41);
            this.GBGet.Name = "GBGet";
            this.GBGet.Size = new System.Drawing.Size(512, 395);
            this.GBGet.TabIndex = 1;
            this.GBGet.TabStop = false;
            // 
            // btnOk
            // 
            this.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnOk.Location = new System.Drawing.Point(351, 368);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(75, 20);
            this.btnOk.TabIndex = 14;
            this.btnOk.Text = "&OK";
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // gbClients
            // 
            this.gbClients.Controls.Add(this.chkAll);
            this.gbClients.Controls.Add(this.lblCancel);
            this.gbClients.Controls.Add(this.picLoading);
            this.gbClients.Controls.Add(this.btnImport);
            this.gbClients.Controls.Add(this.btnAdd);
            this.gbClients.Controls.Add(this.btnSearch);
            this.gbClients.Controls.Add(this.txtComputername);
            this.gbClients.Controls.Add(this.lvwComputers);
            this.gbClients.Controls.Add(this.lblcompTitle);
            this.gbClients.Location = new System.Drawing.Point(7, 142);
            this.gbClients.Name = "gbClients";
            this.gbClients.Size = new System.Drawing.Size(497, 220);
            this.gbClients.TabIndex = 8;
            this.gbClients.TabStop = false;
            this.gbClients.Enter += new System.EventHandler(this.gbClients_Enter);
            // 
            // chkAll
            // 
            this.chkAll.AutoSize = true;
            this.chkAll.Enabled = false;
            this.chkAll.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkAll.Location = new System.Drawing.Point(8, 198);
            this.chkAll.Name = "chkAll";
            this.chkAll.Size = new System.Drawing.Size(121, 17);
            this.chkAll.TabIndex = 28;
            this.chkAll.Text = "Select all computers";
            this.chkAll.UseVisualStyleBackColor = true;
            this.chkAll.KeyUp += new System.Windows.Forms.KeyEventHandler(this.chkAll_KeyUp);
            this.chkAll.CheckedChanged += new System.EventHandler(this.chkAll_CheckedChanged);
            this.chkAll.MouseUp += new System.Windows.Forms.MouseEventHandler(this.chkAll_MouseUp);
            // 
            // lblCancel
            // 
            this.lblCancel.BackColor = System.Drawing.SystemColors.Window;
            this.lblCancel.Cursor = System.Windows.Forms.Cursors.Hand;
            this.lblCancel.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblCancel.ForeColor = System.Drawing.Color.MidnightBlue;
            this.lblCancel.Location = new System.Drawing.Point(270, 123);
            this.lblCancel.Name = "lblCancel";
            this.lblCancel.Size = new System.Drawing.Size(58, 18);
            this.lblCancel.TabIndex = 26;
            this.lblCancel.Text = "Cancel";
            this.lblCancel.Visible = false;
            this.lblCancel.Click += new System.EventHandler(this.lblCancel_Click);
            // 
            // picLoading
            // 
            this.picLoading.Image = global::BrowseControl.Properties.Resources.wait;
            this.picLoading.Location = new System.Drawing.Point(168, 123);
            this.picLoading.Name = "picLoading";
            this.picLoading.Size = new System.Drawing.Size(96, 20);
            this.picLoading.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.picLoading.TabIndex = 27;
            this.picLoading.TabStop = false;
            this.picLoading.Visible = false;
            // 
            // btnImport
            // 
            this.btnImport.Location = new System.Drawing.Point(337, 31);
            this.btnImport.Name = "btnImport";
            this.btnImport.Size = new System.Drawing.Size(75, 21);
            this.btnImport.TabIndex = 21;
            this.btnImport.Text = "Import";
            this.btnImport.UseVisualStyleBackColor = true;
            this.btnImport.Click += new System.EventHandler(this.btnImport_Click);
            // 
            // btnAdd
            // 
            this.btnAdd.Location = new System.Drawing.Point(132, 31);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(94, 21);
            this.btnAdd.TabIndex = 20;
            this.btnAdd.Text = "Add Computer";
            this.btnAdd.UseVisualStyleBackColor = true;
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // btnSearch
            // 
            this.btnSearch.Location = new System.Drawing.Point(416, 31);
            this.btnSearch.Name = "btnSearch";
            this.btnSearch.Size = new System.Drawing.Size(75, 21);
            this.btnSearch.TabIndex = 22;
            this.btnSearch.Text = "Search";
            this.btnSearch.UseVisualStyleBackColor = true;
            this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
            // 
            // txtComputername
            // 
            this.txtComputername.Location = new System.Drawing.Point(8, 31);
            this.txtComputername.MaxLength = 30;
            this.txtComputername.Name = "txtComputername";
            this.txtComputername.Size = new System.Drawing.Size(119, 20);
            this.txtComputername.TabIndex = 19;
            this.txtComputername.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtComputername_KeyPress);
            // 
            // lvwComputers
            // 
            this.lvwComputers.CheckBoxes = true;
            this.lvwComputers.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.clnName,
            this.clnIPAddress,
            this.clnDomain});
            this.lvwComputers.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.lvwComputers.Location = new System.Drawing.Point(8, 57);
            this.lvwComputers.Name = "lvwComputers";
            this.lvwComputers.Size = new System.Drawing.Size(482, 137);
            this.lvwComputers.SmallImageList = this.ilscomputer;
            this.lvwComputers.TabIndex = 18;
            this.lvwComputers.UseCompatibleStateImageBehavior = false;
            this.lvwComputers.View = System.Windows.Forms.View.Details;
            this.lvwComputers.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.lvwComputers_ItemCheck);
            // 
            // clnName
            // 
            this.clnName.Text = "Computers";
            this.clnName.Width = 196;
            // 
            // clnIPAddress
            // 
            this.clnIPAddress.Text = "IP Address";
            this.clnIPAddress.Width = 113;
            // 
            // clnDomain
            // 
            this.clnDomain.Text = "Domain/Workgroup";
            this.clnDomain.Width = 168;
            // 
            // ilscomputer
            // 
            this.ilscomputer.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ilscomputer.ImageStream")));
            this.ilscomputer.TransparentColor = System.Drawing.Color.Transparent;
            this.ilscomputer.Images.SetKeyName(0, "computer16.png");
            // 
            // lblcompTitle
            // 
            this.lblcompTitle.AutoSize = true;
            this.lblcompTitle.Location = new System.Drawing.Point(5, 12);
            this.lblcompTitle.Name = "lblcompTitle";
            this.lblcompTitle.Size = new System.Drawing.Size(212, 13);
            this.lblcompTitle.TabIndex = 16;
            this.lblcompTitle.Text = "Enter the client computer IPAddress/Name:";
            // 
            // btnCancel
            // 
            this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnCancel.Location = new System.Drawing.Point(430, 368);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 20);
            this.btnCancel.TabIndex = 15;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // chkForce
            // 
            this.chkForce.AutoSize = true;
            this.chkForce.Location = new System.Drawing.Point(7, 369);
            this.chkForce.Name = "chkForce";
            this.chkForce.Size = new System.Drawing.Size(156, 17);
            this.chkForce.TabIndex = 13;
            this.chkForce.Text = "Redirect connected clients ";
            this.chkForce.UseVisualStyleBackColor = true;
            // 
            // gbRedirect
            // 
            this.gbRedirect.Controls.Add(this.rbSpecific);
            this.gbRedirect.Controls.Add(this.rbAll);
            this.gbRedirect.Location = new System.Drawing.Point(7, 75);
            this.gbRedirect.Name = "gbRedirect";
            this.gbRedirect.Size = new System.Drawing.Size(497, 66);
            this.gbRedirect.TabIndex = 5;
            this.gbRedirect.TabStop = false;
            // 
            // rbSpecific
            // 
            this.rbSpecific.AutoSize = true;
            this.rbSpecific.Location = new System.Drawing.Point(9, 39);
            this.rbSpecific.Name = "rbSpecific";
            this.rbSpecific.Size = new System.Drawing.Size(211, 17);
            this.rbSpecific.TabIndex = 7;
            this.rbSpecific.Text = "Redirect Specific BrowseControl Clients";
            this.rbSpecific.UseVisualStyleBackColor = true;
            this.rbSpecific.CheckedChanged += new System.EventHandler(this.rbSpecific_CheckedChanged);
            // 
            // rbAll
            // 
            this.rbAll.AutoSize = true;
            this.rbAll.Location = new System.Drawing.Point(9, 14);
            this.rbAll.Name = "rbAll";
            this.rbAll.Size = new System.Drawing.Size(184, 17);
            this.rbAll.TabIndex = 6;
            this.rbAll.Text = "Redirect All BrowseControl Clients";
            this.rbAll.UseVisualStyleBackColor = true;
            this.rbAll.CheckedChanged += new System.EventHandler(this.rbAll_CheckedChanged);
            // 
            // GBserver
            // 
            this.GBserver.Controls.Add(this.txtClientPassword);
            this.GBserver.Controls.Add(this.txtServer);
            this.GBserver.Controls.Add(this.lblClientPwd);
            this.GBserver.Controls.Add(this.lblServer);
            this.GBserver.Location = new System.Drawing.Point(7, 8);
            this.GBserver.Name = "GBserver";
            this.GBserver.Size = new System.Drawing.Size(497, 66);
            this.GBserver.TabIndex = 2;
            this.GBserver.TabStop = false;
            // 
            // txtClientPassword
            // 
            this.txtClientPassword.Location = new System.Drawing.Point(102, 39);
            this.txtClientPassword.MaxLength = 15;
            this.txtClientPassword.Name = "txtClientPassword";
            this.txtClientPassword.PasswordChar = '*';
            this.txtClientPassword.Size = new System.Drawing.Size(165, 20);
            this.txtClientPassword.TabIndex = 4;
            // 
            // txtServer
            // 
            this.txtServer.Location = new System.Drawing.Point(102, 13);
            this.txtServer.MaxLength = 255;
            this.txtServer.Name = "txtServer";
            this.txtServer.ReadOnly = true;
            this.txtServer.Size = new System.Drawing.Size(165, 20);
            this.txtServer.TabIndex = 3;
            // 
            // lblClientPwd
            // 
            this.lblClientPwd.AutoSize = true;
            this.lblClientPwd.Location = new System.Drawing.Point(6, 41);
            this.lblClientPwd.Name = "lblClientPwd";
            this.lblClientPwd.Size = new System.Drawing.Size(85, 13);
            this.lblClientPwd.TabIndex = 1;
            this.lblClientPwd.Text = "Client Password:";
            // 
            // lblServer
            // 
            this.lblServer.AutoSize = true;
            this.lblServer.Location = new System.Drawing.Point(6, 16);
            this.lblServer.Name = "lblServer";
            this.lblServer.Size = new System.Drawing.Size(72, 13);
            this.lblServer.TabIndex = 0;
            this.lblServer.Text = "Server Name:";
            // 
            // pictureBox1
            // 
            this.pictureBox1.Image = global::BrowseControl.Properties.Resources.redirectClients32;
            this.pictureBox1.Location = new System.Drawing.Point(4, 9);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(35, 36);
            this.pictureBox1.TabIndex = 0;
            this.pictureBox1.TabStop = false;
            // 
            // frmGetClients
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(522, 441);
            this.Controls.Add(this.GBGet);
            this.Controls.Add(this.lblTitle);
            this.Controls.Add(this.pictureBox1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmGetClients";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Redirect Clients";
            this.Load += new System.EventHandler(this.frmGetClients_Load);
            this.Activated += new System.EventHandler(this.frmGetClients_Activated);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmGetClients_FormClosed);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmGetClients_KeyDown);
            this.GBGet.ResumeLayout(false);
            this.GBGet.PerformLayout();
            this.gbClients.ResumeLayout(false);
            this.gbClients.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picLoading)).EndInit();
            this.gbRedirect.ResumeLayout(false);
            this.gbRedirect.PerformLayout();
            this.GBserver.ResumeLayout(false);
            this.GBserver.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.PictureBox pictureBox1;
        private System.Windows.Forms.Label lblTitle;
        private System.Windows.Forms.GroupBox GBGet;
        private System.Windows.Forms.GroupBox gbRedirect;
        private System.Windows.Forms.GroupBox GBserver;
        private System.Windows.Forms.TextBox txtServer;
        private System.Windows.Forms.Label lblClientPwd;
        private System.Windows.Forms.Label lblServer;
        private System.Windows.Forms.Button btnOk;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.TextBox txtClientPassword;
        private System.Windows.Forms.RadioButton rbSpecific;
        private System.Windows.Forms.RadioButton rbAll;
        private System.Windows.Forms.CheckBox chkForce;
        private System.Windows.Forms.GroupBox gbClients;
        internal System.Windows.Forms.ListView lvwComputers;
        internal System.Windows.Forms.ColumnHeader clnName;
        internal System.Windows.Forms.ColumnHeader clnIPAddress;
        internal System.Windows.Forms.ColumnHeader clnDomain;
        private System.Windows.Forms.Button btnImport;
        private System.Windows.Forms.Button btnAdd;
        internal System.Windows.Forms.Button btnSearch;
        internal System.Windows.Forms.TextBox txtComputername;
        internal System.Windows.Forms.Label lblCancel;
        internal System.Windows.Forms.PictureBox picLoading;
        private System.Windows.Forms.ImageList ilscomputer;
        private System.Windows.Forms.OpenFileDialog OFD;
        internal System.Windows.Forms.CheckBox chkAll;
        private System.Windows.Forms.Label lblcompTitle;
    }
}
