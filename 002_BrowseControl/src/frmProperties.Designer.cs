namespace BrowseControl {
    using System;
    
    
    partial class frmProperties {
        private System.ComponentModel.IContainer components;
        private global::System.Windows.Forms.Button btnClose;
        private global::System.Windows.Forms.Button btnCancel;
        private global::System.Windows.Forms.Button btnApply;
        private global::System.Windows.Forms.GroupBox systemProperties;
        private global::System.Windows.Forms.Label lblConnectionStatus;
        private global::System.Windows.Forms.Label lblIP;
        private global::System.Windows.Forms.Label lblGroupname;
        private global::System.Windows.Forms.Label lblSys;
        private global::System.Windows.Forms.Label lblAlias;
        private global::System.Windows.Forms.Label lblInternetStatus;
        private global::System.Windows.Forms.GroupBox groupProperties;
        private global::System.Windows.Forms.TextBox txtGroup;
        private global::System.Windows.Forms.Label lblChildsystem;
        private global::System.Windows.Forms.Label lblGroup;
        private global::System.Windows.Forms.TextBox txtChildNo;
        private global::System.Windows.Forms.TextBox txtInternet;
        private global::System.Windows.Forms.TextBox txtConnection;
        private global::System.Windows.Forms.TextBox txtIPAddress;
        private global::System.Windows.Forms.TextBox txtGroupVal;
        private global::System.Windows.Forms.TextBox txtSystem;
        private global::System.Windows.Forms.PictureBox PBprop;
        private global::System.Windows.Forms.Label lblProperties;
        private global::System.Windows.Forms.ToolTip toolComputerNames;
        private global::System.Windows.Forms.ToolTip toolIPaddress;
        private global::System.Windows.Forms.TextBox txtAlias;
        
        protected override void Dispose(bool disposing) {
            if ((disposing && (this.components != null))) {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }
        
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmProperties));
            this.btnClose = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnApply = new System.Windows.Forms.Button();
            this.systemProperties = new System.Windows.Forms.GroupBox();
            this.txtAlias = new System.Windows.Forms.TextBox();
            this.txtInternet = new System.Windows.Forms.TextBox();
            this.txtConnection = new System.Windows.Forms.TextBox();
            this.txtIPAddress = new System.Windows.Forms.TextBox();
            this.txtGroupVal = new System.Windows.Forms.TextBox();
            this.txtSystem = new System.Windows.Forms.TextBox();
            this.lblInternetStatus = new System.Windows.Forms.Label();
            this.lblConnectionStatus = new System.Windows.Forms.Label();
            this.lblIP = new System.Windows.Forms.Label();
            this.lblGroupname = new System.Windows.Forms.Label();
            this.lblSys = new System.Windows.Forms.Label();
            this.lblAlias = new System.Windows.Forms.Label();
            this.groupProperties = new System.Windows.Forms.GroupBox();
            this.txtChildNo = new System.Windows.Forms.TextBox();
            this.txtGroup = new System.Windows.Forms.TextBox();
            this.lblChildsystem = new System.Windows.Forms.Label();
            this.lblGroup = new System.Windows.Forms.Label();
            this.PBprop = new System.Windows.Forms.PictureBox();
            this.lblProperties = new System.Windows.Forms.Label();
            this.toolComputerNames = new System.Windows.Forms.ToolTip(this.components);
            this.toolIPaddress = new System.Windows.Forms.ToolTip(this.components);
            this.systemProperties.SuspendLayout();
            this.groupProperties.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PBprop)).BeginInit();
            this.SuspendLayout();
            // 
            // btnClose
            // 
            this.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnClose.Location = new System.Drawing.Point(51, 280);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 20);
            this.btnClose.TabIndex = 10;
            this.btnClose.Text = "&OK";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnCancel.Location = new System.Drawing.Point(131, 280);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 20);
            this.btnCancel.TabIndex = 11;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnApply
            // 
            this.btnApply.Enabled = false;
            this.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnApply.Location = new System.Drawing.Point(211, 280);
            this.btnApply.Name = "btnApply";
            this.btnApply.Size = new System.Drawing.Size(75, 20);
            this.btnApply.TabIndex = 12;
            this.btnApply.Text = "&Apply";
            this.btnApply.UseVisualStyleBackColor = true;
            this.btnApply.Click += new System.EventHandler(this.btnApply_Click);
            // 
            // systemProperties
            // 
            this.systemProperties.Controls.Add(this.txtAlias);
            this.systemProperties.Controls.Add(this.txtInternet);
            this.systemProperties.Controls.Add(this.txtConnection);
            this.systemProperties.Controls.Add(this.txtIPAddress);
            this.systemProperties.Controls.Add(this.txtGroupVal);
            this.systemProperties.Controls.Add(this.txtSystem);
            this.systemProperties.Controls.Add(this.lblInternetStatus);
            this.systemProperties.Controls.Add(this.lblConnectionStatus);
            this.systemProperties.Controls.Add(this.lblIP);
            this.systemProperties.Controls.Add(this.lblGroupname);
            this.systemProperties.Controls.Add(this.lblSys);
            this.systemProperties.Controls.Add(this.lblAlias);
            this.systemProperties.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.systemProperties.Location = new System.Drawing.Point(8, 40);
            this.systemProperties.Name = "systemProperties";
            this.systemProperties.Size = new System.Drawing.Size(276, 232);
            this.systemProperties.TabIndex = 0;
            this.systemProperties.TabStop = false;
            this.systemProperties.Text = "Computer Properties";
            // 
            // txtAlias
            // 
            this.txtAlias.BackColor = System.Drawing.SystemColors.Control;
            this.txtAlias.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtAlias.ForeColor = System.Drawing.Color.Brown;
            this.txtAlias.Location = new System.Drawing.Point(112, 24);
            this.txtAlias.MaxLength = 30;
            this.txtAlias.Name = "txtAlias";
            this.txtAlias.ReadOnly = true;
            this.txtAlias.Size = new System.Drawing.Size(144, 13);
            this.txtAlias.TabIndex = 1;
            this.txtAlias.TabStop = false;
            this.txtAlias.TextChanged += new System.EventHandler(this.txtAlias_TextChanged);
            this.txtAlias.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtAlias_KeyPress);
            this.txtAlias.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtAlias_KeyDown);
            // 
            // txtInternet
            // 
            this.txtInternet.BackColor = System.Drawing.SystemColors.Control;
            this.txtInternet.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtInternet.ForeColor = System.Drawing.Color.Brown;
            this.txtInternet.Location = new System.Drawing.Point(112, 180);
            this.txtInternet.MaxLength = 30;
            this.txtInternet.Name = "txtInternet";
            this.txtInternet.ReadOnly = true;
            this.txtInternet.Size = new System.Drawing.Size(144, 13);
            this.txtInternet.TabIndex = 6;
            this.txtInternet.TabStop = false;
            // 
            // txtConnection
            // 
            this.txtConnection.BackColor = System.Drawing.SystemColors.Control;
            this.txtConnection.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtConnection.ForeColor = System.Drawing.Color.Brown;
            this.txtConnection.Location = new System.Drawing.Point(112, 149);
            this.txtConnection.MaxLength = 30;
            this.txtConnection.Name = "txtConnection";
            this.txtConnection.ReadOnly = true;
            this.txtConnection.Size = new System.Drawing.Size(144, 13);
            this.txtConnection.TabIndex = 5;
            this.txtConnection.TabStop = false;
            // 
            // txtIPAddress
            // 
            this.txtIPAddress.BackColor = System.Drawing.SystemColors.Control;
            this.txtIPAddress.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtIPAddress.ForeColor = System.Drawing.Color.Brown;
            this.txtIPAddress.Location = new System.Drawing.Point(112, 118);
            this.txtIPAddress.MaxLength = 30;
            this.txtIPAddress.Name = "txtIPAddress";
            this.txtIPAddress.ReadOnly = true;
            this.txtIPAddress.Size = new System.Drawing.Size(144, 13);
            this.txtIPAddress.TabIndex = 4;
            this.txtIPAddress.TabStop = false;
            // 
            // txtGroupVal
            // 
            this.txtGroupVal.BackColor = System.Drawing.SystemColors.Control;
            this.txtGroupVal.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtGroupVal.ForeColor = System.Drawing.Color.Brown;
            this.txtGroupVal.Location = new System.Drawing.Point(112, 87);
            this.txtGroupVal.MaxLength = 30;
            this.txtGroupVal.Name = "txtGroupVal";
            this.txtGroupVal.ReadOnly = true;
            this.txtGroupVal.Size = new System.Drawing.Size(144, 13);
            this.txtGroupVal.TabIndex = 3;
            this.txtGroupVal.TabStop = false;
            // 
            // txtSystem
            // 
            this.txtSystem.BackColor = System.Drawing.SystemColors.Control;
            this.txtSystem.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtSystem.ForeColor = System.Drawing.Color.Brown;
            this.txtSystem.Location = new System.Drawing.Point(112, 56);
            this.txtSystem.MaxLength = 30;
            this.txtSystem.Name = "txtSystem";
            this.txtSystem.ReadOnly = true;
            this.txtSystem.Size = new System.Drawing.Size(144, 13);
            this.txtSystem.TabIndex = 2;
            this.txtSystem.TabStop = false;
            this.txtSystem.MouseHover += new System.EventHandler(this.txtSystem_MouseHover);
            // 
            // lblInternetStatus
            // 
            this.lblInternetStatus.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblInternetStatus.ForeColor = System.Drawing.Color.Black;
            this.lblInternetStatus.Location = new System.Drawing.Point(8, 180);
            this.lblInternetStatus.Name = "lblInternetStatus";
            this.lblInternetStatus.Size = new System.Drawing.Size(100, 23);
            this.lblInternetStatus.TabIndex = 6;
            this.lblInternetStatus.Text = "Internet status";
            // 
            // lblConnectionStatus
            // 
            this.lblConnectionStatus.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblConnectionStatus.ForeColor = System.Drawing.Color.Black;
            this.lblConnectionStatus.Location = new System.Drawing.Point(8, 149);
            this.lblConnectionStatus.Name = "lblConnectionStatus";
            this.lblConnectionStatus.Size = new System.Drawing.Size(104, 23);
            this.lblConnectionStatus.TabIndex = 5;
            this.lblConnectionStatus.Text = "Connection status";
            // 
            // lblIP
            // 
            this.lblIP.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblIP.ForeColor = System.Drawing.Color.Black;
            this.lblIP.Location = new System.Drawing.Point(8, 118);
            this.lblIP.Name = "lblIP";
            this.lblIP.Size = new System.Drawing.Size(100, 23);
            this.lblIP.TabIndex = 4;
            this.lblIP.Text = "IP Address";
            // 
            // lblGroupname
            // 
            this.lblGroupname.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblGroupname.ForeColor = System.Drawing.Color.Black;
            this.lblGroupname.Location = new System.Drawing.Point(8, 87);
            this.lblGroupname.Name = "lblGroupname";
            this.lblGroupname.Size = new System.Drawing.Size(100, 23);
            this.lblGroupname.TabIndex = 2;
            this.lblGroupname.Text = "Group";
            // 
            // lblSys
            // 
            this.lblSys.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblSys.ForeColor = System.Drawing.Color.Black;
            this.lblSys.Location = new System.Drawing.Point(8, 56);
            this.lblSys.Name = "lblSys";
            this.lblSys.Size = new System.Drawing.Size(72, 23);
            this.lblSys.TabIndex = 1;
            this.lblSys.Text = "Computer";
            // 
            // lblAlias
            // 
            this.lblAlias.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblAlias.ForeColor = System.Drawing.Color.Black;
            this.lblAlias.Location = new System.Drawing.Point(8, 24);
            this.lblAlias.Name = "lblAlias";
            this.lblAlias.Size = new System.Drawing.Size(56, 24);
            this.lblAlias.TabIndex = 0;
            this.lblAlias.Text = "Alias";
            // 
            // groupProperties
            // 
            this.groupProperties.Controls.Add(this.txtChildNo);
            this.groupProperties.Controls.Add(this.txtGroup);
            this.groupProperties.Controls.Add(this.lblChildsystem);
            this.groupProperties.Controls.Add(this.lblGroup);
            this.groupProperties.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.groupProperties.Location = new System.Drawing.Point(8, 42);
            this.groupProperties.Name = "groupProperties";
            this.groupProperties.Size = new System.Drawing.Size(276, 232);
            this.groupProperties.TabIndex = 7;
            this.groupProperties.TabStop = false;
            this.groupProperties.Text = "Group  Properties";
            // 
            // txtChildNo
            // 
            this.txtChildNo.BackColor = System.Drawing.SystemColors.Control;
            this.txtChildNo.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtChildNo.ForeColor = System.Drawing.Color.Brown;
            this.txtChildNo.Location = new System.Drawing.Point(88, 64);
            this.txtChildNo.MaxLength = 30;
            this.txtChildNo.Name = "txtChildNo";
            this.txtChildNo.ReadOnly = true;
            this.txtChildNo.Size = new System.Drawing.Size(144, 13);
            this.txtChildNo.TabIndex = 9;
            this.txtChildNo.TabStop = false;
            // 
            // txtGroup
            // 
            this.txtGroup.ForeColor = System.Drawing.Color.Blue;
            this.txtGroup.Location = new System.Drawing.Point(88, 32);
            this.txtGroup.MaxLength = 30;
            this.txtGroup.Name = "txtGroup";
            this.txtGroup.Size = new System.Drawing.Size(150, 20);
            this.txtGroup.TabIndex = 8;
            this.txtGroup.TextChanged += new System.EventHandler(this.txtGroup_TextChanged);
            this.txtGroup.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtGroup_KeyPress);
            this.txtGroup.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtGroup_KeyDown);
            // 
            // lblChildsystem
            // 
            this.lblChildsystem.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblChildsystem.Location = new System.Drawing.Point(16, 64);
            this.lblChildsystem.Name = "lblChildsystem";
            this.lblChildsystem.Size = new System.Drawing.Size(64, 23);
            this.lblChildsystem.TabIndex = 1;
            this.lblChildsystem.Text = "Child Count";
            // 
            // lblGroup
            // 
            this.lblGroup.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblGroup.Location = new System.Drawing.Point(16, 32);
            this.lblGroup.Name = "lblGroup";
            this.lblGroup.Size = new System.Drawing.Size(56, 16);
            this.lblGroup.TabIndex = 0;
            this.lblGroup.Text = "Group";
            // 
            // PBprop
            // 
            this.PBprop.Image = global::BrowseControl.Properties.Resources.properties32;
            this.PBprop.Location = new System.Drawing.Point(6, 7);
            this.PBprop.Name = "PBprop";
            this.PBprop.Size = new System.Drawing.Size(32, 32);
            this.PBprop.TabIndex = 5;
            this.PBprop.TabStop = false;
            // 
            // lblProperties
            // 
            this.lblProperties.Location = new System.Drawing.Point(44, 17);
            this.lblProperties.Name = "lblProperties";
            this.lblProperties.Size = new System.Drawing.Size(202, 20);
            this.lblProperties.TabIndex = 11;
            this.lblProperties.Text = "Properties of the Group/Computer.";
            // 
            // frmProperties
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.ClientSize = new System.Drawing.Size(291, 306);
            this.Controls.Add(this.groupProperties);
            this.Controls.Add(this.systemProperties);
            this.Controls.Add(this.lblProperties);
            this.Controls.Add(this.PBprop);
            this.Controls.Add(this.btnApply);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnClose);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmProperties";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Properties";
            this.Load += new System.EventHandler(this.frmProperties_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmProperties_FormClosing);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmProperties_FormClosed);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmProperties_KeyDown);
            this.systemProperties.ResumeLayout(false);
            this.systemProperties.PerformLayout();
            this.groupProperties.ResumeLayout(false);
            this.groupProperties.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PBprop)).EndInit();
            this.ResumeLayout(false);

        }
    }
}
