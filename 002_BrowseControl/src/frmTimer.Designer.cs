namespace BrowseControl
{
    partial class frmTimer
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmTimer));
            this.GroupBoxLabel = new System.Windows.Forms.GroupBox();
            this.txtSystemName = new System.Windows.Forms.TextBox();
            this.txtGroupName = new System.Windows.Forms.TextBox();
            this.lblSys = new System.Windows.Forms.Label();
            this.lblGroupVal = new System.Windows.Forms.Label();
            this.GBTimer = new System.Windows.Forms.GroupBox();
            this.lblFormat = new System.Windows.Forms.Label();
            this.DTPTimer = new System.Windows.Forms.DateTimePicker();
            this.lblTimer = new System.Windows.Forms.Label();
            this.rboOFF = new System.Windows.Forms.RadioButton();
            this.rboON = new System.Windows.Forms.RadioButton();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnApply = new System.Windows.Forms.Button();
            this.lblTimer2 = new System.Windows.Forms.Label();
            this.PBTimer = new System.Windows.Forms.PictureBox();
            this.GroupBoxLabel.SuspendLayout();
            this.GBTimer.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PBTimer)).BeginInit();
            this.SuspendLayout();
            // 
            // GroupBoxLabel
            // 
            this.GroupBoxLabel.Controls.Add(this.txtSystemName);
            this.GroupBoxLabel.Controls.Add(this.txtGroupName);
            this.GroupBoxLabel.Controls.Add(this.lblSys);
            this.GroupBoxLabel.Controls.Add(this.lblGroupVal);
            this.GroupBoxLabel.Location = new System.Drawing.Point(7, 39);
            this.GroupBoxLabel.Name = "GroupBoxLabel";
            this.GroupBoxLabel.Size = new System.Drawing.Size(336, 28);
            this.GroupBoxLabel.TabIndex = 8;
            this.GroupBoxLabel.TabStop = false;
            // 
            // txtSystemName
            // 
            this.txtSystemName.BackColor = System.Drawing.SystemColors.Control;
            this.txtSystemName.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtSystemName.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtSystemName.ForeColor = System.Drawing.Color.Firebrick;
            this.txtSystemName.Location = new System.Drawing.Point(227, 10);
            this.txtSystemName.MaxLength = 30;
            this.txtSystemName.Name = "txtSystemName";
            this.txtSystemName.ReadOnly = true;
            this.txtSystemName.Size = new System.Drawing.Size(103, 13);
            this.txtSystemName.TabIndex = 10;
            this.txtSystemName.TabStop = false;
            this.txtSystemName.Visible = false;
            // 
            // txtGroupName
            // 
            this.txtGroupName.BackColor = System.Drawing.SystemColors.Control;
            this.txtGroupName.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtGroupName.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtGroupName.ForeColor = System.Drawing.Color.Firebrick;
            this.txtGroupName.Location = new System.Drawing.Point(52, 10);
            this.txtGroupName.MaxLength = 30;
            this.txtGroupName.Name = "txtGroupName";
            this.txtGroupName.ReadOnly = true;
            this.txtGroupName.Size = new System.Drawing.Size(100, 13);
            this.txtGroupName.TabIndex = 9;
            this.txtGroupName.TabStop = false;
            // 
            // lblSys
            // 
            this.lblSys.AutoSize = true;
            this.lblSys.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblSys.ForeColor = System.Drawing.Color.DarkGoldenrod;
            this.lblSys.Location = new System.Drawing.Point(177, 10);
            this.lblSys.Name = "lblSys";
            this.lblSys.Size = new System.Drawing.Size(51, 13);
            this.lblSys.TabIndex = 16;
            this.lblSys.Text = "System:";
            this.lblSys.Visible = false;
            // 
            // lblGroupVal
            // 
            this.lblGroupVal.AutoSize = true;
            this.lblGroupVal.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblGroupVal.ForeColor = System.Drawing.Color.DarkGoldenrod;
            this.lblGroupVal.Location = new System.Drawing.Point(7, 10);
            this.lblGroupVal.Name = "lblGroupVal";
            this.lblGroupVal.Size = new System.Drawing.Size(45, 13);
            this.lblGroupVal.TabIndex = 15;
            this.lblGroupVal.Text = "Group:";
            // 
            // GBTimer
            // 
            this.GBTimer.Controls.Add(this.lblFormat);
            this.GBTimer.Controls.Add(this.DTPTimer);
            this.GBTimer.Controls.Add(this.lblTimer);
            this.GBTimer.Controls.Add(this.rboOFF);
            this.GBTimer.Controls.Add(this.rboON);
            this.GBTimer.Location = new System.Drawing.Point(7, 68);
            this.GBTimer.Name = "GBTimer";
            this.GBTimer.Size = new System.Drawing.Size(336, 93);
            this.GBTimer.TabIndex = 1;
            this.GBTimer.TabStop = false;
            this.GBTimer.Text = "Timer";
            // 
            // lblFormat
            // 
            this.lblFormat.AutoSize = true;
            this.lblFormat.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblFormat.Location = new System.Drawing.Point(284, 45);
            this.lblFormat.Name = "lblFormat";
            this.lblFormat.Size = new System.Drawing.Size(44, 13);
            this.lblFormat.TabIndex = 13;
            this.lblFormat.Text = "(hh:mm)";
            // 
            // DTPTimer
            // 
            this.DTPTimer.CustomFormat = "HH:mm";
            this.DTPTimer.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.DTPTimer.Location = new System.Drawing.Point(204, 41);
            this.DTPTimer.Name = "DTPTimer";
            this.DTPTimer.ShowUpDown = true;
            this.DTPTimer.Size = new System.Drawing.Size(74, 20);
            this.DTPTimer.TabIndex = 4;
            this.DTPTimer.ValueChanged += new System.EventHandler(this.DTPTimer_ValueChanged);
            // 
            // lblTimer
            // 
            this.lblTimer.AutoSize = true;
            this.lblTimer.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblTimer.Location = new System.Drawing.Point(139, 45);
            this.lblTimer.Name = "lblTimer";
            this.lblTimer.Size = new System.Drawing.Size(68, 13);
            this.lblTimer.TabIndex = 11;
            this.lblTimer.Text = "Timer period:";
            // 
            // rboOFF
            // 
            this.rboOFF.AutoSize = true;
            this.rboOFF.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.rboOFF.Location = new System.Drawing.Point(28, 55);
            this.rboOFF.Name = "rboOFF";
            this.rboOFF.Size = new System.Drawing.Size(76, 18);
            this.rboOFF.TabIndex = 3;
            this.rboOFF.Text = "OFF timer";
            this.rboOFF.UseVisualStyleBackColor = true;
            this.rboOFF.CheckedChanged += new System.EventHandler(this.rboOFF_CheckedChanged);
            // 
            // rboON
            // 
            this.rboON.AutoSize = true;
            this.rboON.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.rboON.Location = new System.Drawing.Point(28, 32);
            this.rboON.Name = "rboON";
            this.rboON.Size = new System.Drawing.Size(72, 18);
            this.rboON.TabIndex = 2;
            this.rboON.Text = "ON timer";
            this.rboON.UseVisualStyleBackColor = true;
            this.rboON.CheckedChanged += new System.EventHandler(this.rboON_CheckedChanged);
            // 
            // btnOK
            // 
            this.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnOK.Location = new System.Drawing.Point(112, 167);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 20);
            this.btnOK.TabIndex = 5;
            this.btnOK.Text = "&OK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnCancel.Location = new System.Drawing.Point(191, 167);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 20);
            this.btnCancel.TabIndex = 6;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnApply
            // 
            this.btnApply.Enabled = false;
            this.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnApply.Location = new System.Drawing.Point(270, 167);
            this.btnApply.Name = "btnApply";
            this.btnApply.Size = new System.Drawing.Size(75, 20);
            this.btnApply.TabIndex = 7;
            this.btnApply.Text = "&Apply";
            this.btnApply.UseVisualStyleBackColor = true;
            this.btnApply.Click += new System.EventHandler(this.btnApply_Click);
            // 
            // lblTimer2
            // 
            this.lblTimer2.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblTimer2.Location = new System.Drawing.Point(64, 14);
            this.lblTimer2.Name = "lblTimer2";
            this.lblTimer2.Size = new System.Drawing.Size(192, 22);
            this.lblTimer2.TabIndex = 42;
            this.lblTimer2.Text = "Timer for internet ON/OFF.";
            // 
            // PBTimer
            // 
            this.PBTimer.Image = global::BrowseControl.Properties.Resources.timer32;
            this.PBTimer.Location = new System.Drawing.Point(9, 8);
            this.PBTimer.Name = "PBTimer";
            this.PBTimer.Size = new System.Drawing.Size(33, 32);
            this.PBTimer.TabIndex = 43;
            this.PBTimer.TabStop = false;
            // 
            // frmTimer
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.ClientSize = new System.Drawing.Size(348, 191);
            this.Controls.Add(this.PBTimer);
            this.Controls.Add(this.lblTimer2);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnApply);
            this.Controls.Add(this.GBTimer);
            this.Controls.Add(this.GroupBoxLabel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmTimer";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Timer";
            this.Load += new System.EventHandler(this.frmTimer_Load);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmTimer_FormClosed);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmTimer_FormClosing);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmTimer_KeyDown);
            this.GroupBoxLabel.ResumeLayout(false);
            this.GroupBoxLabel.PerformLayout();
            this.GBTimer.ResumeLayout(false);
            this.GBTimer.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PBTimer)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.GroupBox GroupBoxLabel;
        private System.Windows.Forms.GroupBox GBTimer;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnApply;
        private System.Windows.Forms.Label lblTimer;
        private System.Windows.Forms.RadioButton rboOFF;
        private System.Windows.Forms.RadioButton rboON;
        private System.Windows.Forms.Label lblFormat;
        private System.Windows.Forms.DateTimePicker DTPTimer;
        internal System.Windows.Forms.Label lblTimer2;
        private System.Windows.Forms.PictureBox PBTimer;
        public System.Windows.Forms.TextBox txtSystemName;
        public System.Windows.Forms.TextBox txtGroupName;
        public System.Windows.Forms.Label lblSys;
        private System.Windows.Forms.Label lblGroupVal;
    }
}
