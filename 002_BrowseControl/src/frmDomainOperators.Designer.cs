namespace BrowseControl
{
    partial class frmDomainOperators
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmDomainOperators));
            this.ilsUser = new System.Windows.Forms.ImageList(this.components);
            this.lblADUsers = new System.Windows.Forms.Label();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnAdd = new System.Windows.Forms.Button();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.chkSelectAll = new System.Windows.Forms.CheckBox();
            this.lvwUsers = new System.Windows.Forms.ListView();
            this.chUsers = new System.Windows.Forms.ColumnHeader();
            this.lblCopying = new System.Windows.Forms.Label();
            this.GBDomain = new System.Windows.Forms.GroupBox();
            this.label2 = new System.Windows.Forms.Label();
            this.lblUsername = new System.Windows.Forms.Label();
            this.txtPassword = new System.Windows.Forms.TextBox();
            this.txtUserName = new System.Windows.Forms.TextBox();
            this.btnImport = new System.Windows.Forms.Button();
            this.lblDomain = new System.Windows.Forms.Label();
            this.txtDomain = new System.Windows.Forms.TextBox();
            this.grpOpType = new System.Windows.Forms.GroupBox();
            this.rbUser = new System.Windows.Forms.RadioButton();
            this.rbAdmin = new System.Windows.Forms.RadioButton();
            this.PBtitle = new System.Windows.Forms.PictureBox();
            this.lnkHelp = new System.Windows.Forms.LinkLabel();
            this.groupBox1.SuspendLayout();
            this.GBDomain.SuspendLayout();
            this.grpOpType.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PBtitle)).BeginInit();
            this.SuspendLayout();
            // 
            // ilsUser
            // 
            this.ilsUser.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ilsUser.ImageStream")));
            this.ilsUser.TransparentColor = System.Drawing.Color.Transparent;
            this.ilsUser.Images.SetKeyName(0, "usersmall16_22.png");
            // 
            // lblADUsers
            // 
            this.lblADUsers.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblADUsers.Location = new System.Drawing.Point(54, 20);
            this.lblADUsers.Name = "lblADUsers";
            this.lblADUsers.Size = new System.Drawing.Size(328, 24);
            this.lblADUsers.TabIndex = 38;
            this.lblADUsers.Text = "Select the Active Directory Users to be imported to the Operator List";
            // 
            // btnCancel
            // 
            this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnCancel.Location = new System.Drawing.Point(427, 435);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 20);
            this.btnCancel.TabIndex = 11;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnAdd
            // 
            this.btnAdd.Enabled = false;
            this.btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnAdd.Location = new System.Drawing.Point(301, 435);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(120, 20);
            this.btnAdd.TabIndex = 10;
            this.btnAdd.Text = "&Add to Operators";
            this.btnAdd.UseVisualStyleBackColor = true;
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.chkSelectAll);
            this.groupBox1.Controls.Add(this.lvwUsers);
            this.groupBox1.Location = new System.Drawing.Point(7, 123);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(495, 260);
            this.groupBox1.TabIndex = 6;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Import Operators";
            // 
            // chkSelectAll
            // 
            this.chkSelectAll.AutoSize = true;
            this.chkSelectAll.Enabled = false;
            this.chkSelectAll.Location = new System.Drawing.Point(9, 240);
            this.chkSelectAll.Name = "chkSelectAll";
            this.chkSelectAll.Size = new System.Drawing.Size(100, 17);
            this.chkSelectAll.TabIndex = 9;
            this.chkSelectAll.Text = "Select All Users";
            this.chkSelectAll.UseVisualStyleBackColor = true;
            this.chkSelectAll.KeyUp += new System.Windows.Forms.KeyEventHandler(this.chkSelectAll_KeyUp);
            this.chkSelectAll.CheckedChanged += new System.EventHandler(this.chkSelectAll_CheckedChanged);
            this.chkSelectAll.MouseUp += new System.Windows.Forms.MouseEventHandler(this.chkSelectAll_MouseUp);
            // 
            // lvwUsers
            // 
            this.lvwUsers.CheckBoxes = true;
            this.lvwUsers.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.chUsers});
            this.lvwUsers.Enabled = false;
            this.lvwUsers.Location = new System.Drawing.Point(9, 16);
            this.lvwUsers.Name = "lvwUsers";
            this.lvwUsers.Size = new System.Drawing.Size(477, 218);
            this.lvwUsers.SmallImageList = this.ilsUser;
            this.lvwUsers.TabIndex = 7;
            this.lvwUsers.UseCompatibleStateImageBehavior = false;
            this.lvwUsers.View = System.Windows.Forms.View.Details;
            this.lvwUsers.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.lvwUsers_ItemCheck);
            // 
            // chUsers
            // 
            this.chUsers.Text = "Active Directory Users";
            this.chUsers.Width = 472;
            // 
            // lblCopying
            // 
            this.lblCopying.BackColor = System.Drawing.SystemColors.Window;
            this.lblCopying.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.lblCopying.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblCopying.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblCopying.ForeColor = System.Drawing.Color.Firebrick;
            this.lblCopying.Location = new System.Drawing.Point(135, 233);
            this.lblCopying.Name = "lblCopying";
            this.lblCopying.Size = new System.Drawing.Size(236, 40);
            this.lblCopying.TabIndex = 8;
            this.lblCopying.Text = "                                               Importing Users..... Please wait";
            this.lblCopying.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
            this.lblCopying.Visible = false;
            // 
            // GBDomain
            // 
            this.GBDomain.Controls.Add(this.label2);
            this.GBDomain.Controls.Add(this.lblUsername);
            this.GBDomain.Controls.Add(this.txtPassword);
            this.GBDomain.Controls.Add(this.txtUserName);
            this.GBDomain.Controls.Add(this.btnImport);
            this.GBDomain.Controls.Add(this.lblDomain);
            this.GBDomain.Controls.Add(this.txtDomain);
            this.GBDomain.Location = new System.Drawing.Point(8, 42);
            this.GBDomain.Name = "GBDomain";
            this.GBDomain.Size = new System.Drawing.Size(494, 80);
            this.GBDomain.TabIndex = 1;
            this.GBDomain.TabStop = false;
            this.GBDomain.Text = "Domain Details";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(219, 51);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(56, 13);
            this.label2.TabIndex = 66;
            this.label2.Text = "Password:";
            // 
            // lblUsername
            // 
            this.lblUsername.AutoSize = true;
            this.lblUsername.Location = new System.Drawing.Point(9, 51);
            this.lblUsername.Name = "lblUsername";
            this.lblUsername.Size = new System.Drawing.Size(63, 13);
            this.lblUsername.TabIndex = 65;
            this.lblUsername.Text = "User Name:";
            // 
            // txtPassword
            // 
            this.txtPassword.Location = new System.Drawing.Point(279, 47);
            this.txtPassword.MaxLength = 50;
            this.txtPassword.Name = "txtPassword";
            this.txtPassword.PasswordChar = '*';
            this.txtPassword.Size = new System.Drawing.Size(100, 20);
            this.txtPassword.TabIndex = 4;
            this.txtPassword.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.keypressed);
            // 
            // txtUserName
            // 
            this.txtUserName.Location = new System.Drawing.Point(90, 47);
            this.txtUserName.MaxLength = 50;
            this.txtUserName.Name = "txtUserName";
            this.txtUserName.Size = new System.Drawing.Size(125, 20);
            this.txtUserName.TabIndex = 3;
            this.txtUserName.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.keypressed);
            // 
            // btnImport
            // 
            this.btnImport.Location = new System.Drawing.Point(385, 46);
            this.btnImport.Name = "btnImport";
            this.btnImport.Size = new System.Drawing.Size(101, 21);
            this.btnImport.TabIndex = 5;
            this.btnImport.Text = "Import Users";
            this.btnImport.UseVisualStyleBackColor = true;
            this.btnImport.Click += new System.EventHandler(this.btnImport_Click);
            // 
            // lblDomain
            // 
            this.lblDomain.AutoSize = true;
            this.lblDomain.Location = new System.Drawing.Point(9, 22);
            this.lblDomain.Name = "lblDomain";
            this.lblDomain.Size = new System.Drawing.Size(77, 13);
            this.lblDomain.TabIndex = 58;
            this.lblDomain.Text = "Domain Name:";
            // 
            // txtDomain
            // 
            this.txtDomain.Location = new System.Drawing.Point(90, 19);
            this.txtDomain.MaxLength = 255;
            this.txtDomain.Name = "txtDomain";
            this.txtDomain.Size = new System.Drawing.Size(182, 20);
            this.txtDomain.TabIndex = 2;
            this.txtDomain.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.keypressed);
            // 
            // grpOpType
            // 
            this.grpOpType.Controls.Add(this.rbUser);
            this.grpOpType.Controls.Add(this.rbAdmin);
            this.grpOpType.Enabled = false;
            this.grpOpType.Location = new System.Drawing.Point(7, 384);
            this.grpOpType.Name = "grpOpType";
            this.grpOpType.Size = new System.Drawing.Size(495, 44);
            this.grpOpType.TabIndex = 40;
            this.grpOpType.TabStop = false;
            this.grpOpType.Text = "Add Role";
            // 
            // rbUser
            // 
            this.rbUser.AutoSize = true;
            this.rbUser.Checked = true;
            this.rbUser.Location = new System.Drawing.Point(128, 17);
            this.rbUser.Name = "rbUser";
            this.rbUser.Size = new System.Drawing.Size(47, 17);
            this.rbUser.TabIndex = 43;
            this.rbUser.TabStop = true;
            this.rbUser.Text = "User";
            this.rbUser.UseVisualStyleBackColor = true;
            // 
            // rbAdmin
            // 
            this.rbAdmin.AutoSize = true;
            this.rbAdmin.Location = new System.Drawing.Point(9, 17);
            this.rbAdmin.Name = "rbAdmin";
            this.rbAdmin.Size = new System.Drawing.Size(85, 17);
            this.rbAdmin.TabIndex = 42;
            this.rbAdmin.TabStop = true;
            this.rbAdmin.Text = "Administrator";
            this.rbAdmin.UseVisualStyleBackColor = true;
            // 
            // PBtitle
            // 
            this.PBtitle.Image = global::BrowseControl.Properties.Resources.user3;
            this.PBtitle.Location = new System.Drawing.Point(9, 8);
            this.PBtitle.Name = "PBtitle";
            this.PBtitle.Size = new System.Drawing.Size(39, 36);
            this.PBtitle.TabIndex = 39;
            this.PBtitle.TabStop = false;
            // 
            // lnkHelp
            // 
            this.lnkHelp.AutoSize = true;
            this.lnkHelp.Location = new System.Drawing.Point(5, 440);
            this.lnkHelp.Name = "lnkHelp";
            this.lnkHelp.Size = new System.Drawing.Size(29, 13);
            this.lnkHelp.TabIndex = 41;
            this.lnkHelp.TabStop = true;
            this.lnkHelp.Text = "Help";
            this.lnkHelp.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkHelp_LinkClicked);
            // 
            // frmDomainOperators
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(507, 458);
            this.Controls.Add(this.lnkHelp);
            this.Controls.Add(this.grpOpType);
            this.Controls.Add(this.GBDomain);
            this.Controls.Add(this.lblCopying);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnAdd);
            this.Controls.Add(this.PBtitle);
            this.Controls.Add(this.lblADUsers);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmDomainOperators";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Import Operators";
            this.Load += new System.EventHandler(this.frmDomainOperators_Load);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmDomainOperators_FormClosed);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmDomainOperators_KeyDown);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.GBDomain.ResumeLayout(false);
            this.GBDomain.PerformLayout();
            this.grpOpType.ResumeLayout(false);
            this.grpOpType.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PBtitle)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        internal System.Windows.Forms.Label lblADUsers;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnAdd;
        private System.Windows.Forms.ImageList ilsUser;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.ListView lvwUsers;
        private System.Windows.Forms.ColumnHeader chUsers;
        private System.Windows.Forms.Label lblCopying;
        private System.Windows.Forms.GroupBox GBDomain;
        private System.Windows.Forms.TextBox txtDomain;
        private System.Windows.Forms.Label lblDomain;
        private System.Windows.Forms.Button btnImport;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label lblUsername;
        private System.Windows.Forms.TextBox txtPassword;
        private System.Windows.Forms.TextBox txtUserName;
        private System.Windows.Forms.CheckBox chkSelectAll;
        private System.Windows.Forms.GroupBox grpOpType;
        private System.Windows.Forms.RadioButton rbUser;
        private System.Windows.Forms.RadioButton rbAdmin;
        private System.Windows.Forms.PictureBox PBtitle;
        private System.Windows.Forms.LinkLabel lnkHelp;
    }
}
