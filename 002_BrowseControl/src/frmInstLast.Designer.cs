namespace BrowseControl
{
    partial class frmInstLast
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmInstLast));
            this.grpHeader = new System.Windows.Forms.GroupBox();
            this.lblDescription = new System.Windows.Forms.Label();
            this.lblHeader = new System.Windows.Forms.Label();
            this.pgbarInstall = new System.Windows.Forms.ProgressBar();
            this.lvwLog = new System.Windows.Forms.ListView();
            this.clnComputers = new System.Windows.Forms.ColumnHeader();
            this.clnStatus = new System.Windows.Forms.ColumnHeader();
            this.ilscomputer = new System.Windows.Forms.ImageList(this.components);
            this.lblLog = new System.Windows.Forms.Label();
            this.grpFooter = new System.Windows.Forms.GroupBox();
            this.btnBack = new System.Windows.Forms.Button();
            this.btnStop = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.lblProcess = new System.Windows.Forms.Label();
            this.lnkFaq = new System.Windows.Forms.LinkLabel();
            this.grpHeader.SuspendLayout();
            this.grpFooter.SuspendLayout();
            this.SuspendLayout();
            // 
            // grpHeader
            // 
            this.grpHeader.BackColor = System.Drawing.Color.White;
            this.grpHeader.Controls.Add(this.lblDescription);
            this.grpHeader.Controls.Add(this.lblHeader);
            this.grpHeader.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.grpHeader.Location = new System.Drawing.Point(-5, -6);
            this.grpHeader.Name = "grpHeader";
            this.grpHeader.Size = new System.Drawing.Size(642, 56);
            this.grpHeader.TabIndex = 21;
            this.grpHeader.TabStop = false;
            // 
            // lblDescription
            // 
            this.lblDescription.Location = new System.Drawing.Point(38, 36);
            this.lblDescription.Name = "lblDescription";
            this.lblDescription.Size = new System.Drawing.Size(411, 16);
            this.lblDescription.TabIndex = 34;
            // 
            // lblHeader
            // 
            this.lblHeader.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblHeader.ForeColor = System.Drawing.Color.DarkGoldenrod;
            this.lblHeader.Location = new System.Drawing.Point(13, 21);
            this.lblHeader.Name = "lblHeader";
            this.lblHeader.Size = new System.Drawing.Size(122, 16);
            this.lblHeader.TabIndex = 12;
            this.lblHeader.Text = "Installation Progress";
            // 
            // pgbarInstall
            // 
            this.pgbarInstall.Location = new System.Drawing.Point(7, 73);
            this.pgbarInstall.Name = "pgbarInstall";
            this.pgbarInstall.Size = new System.Drawing.Size(619, 21);
            this.pgbarInstall.TabIndex = 1;
            // 
            // lvwLog
            // 
            this.lvwLog.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.clnComputers,
            this.clnStatus});
            this.lvwLog.FullRowSelect = true;
            this.lvwLog.Location = new System.Drawing.Point(7, 128);
            this.lvwLog.Name = "lvwLog";
            this.lvwLog.ShowItemToolTips = true;
            this.lvwLog.Size = new System.Drawing.Size(619, 231);
            this.lvwLog.SmallImageList = this.ilscomputer;
            this.lvwLog.TabIndex = 2;
            this.lvwLog.UseCompatibleStateImageBehavior = false;
            this.lvwLog.View = System.Windows.Forms.View.Details;
            // 
            // clnComputers
            // 
            this.clnComputers.Text = "Computers";
            this.clnComputers.Width = 229;
            // 
            // clnStatus
            // 
            this.clnStatus.Text = "Status message";
            this.clnStatus.Width = 387;
            // 
            // ilscomputer
            // 
            this.ilscomputer.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ilscomputer.ImageStream")));
            this.ilscomputer.TransparentColor = System.Drawing.Color.Transparent;
            this.ilscomputer.Images.SetKeyName(0, "computer16.png");
            // 
            // lblLog
            // 
            this.lblLog.AutoSize = true;
            this.lblLog.Location = new System.Drawing.Point(4, 108);
            this.lblLog.Name = "lblLog";
            this.lblLog.Size = new System.Drawing.Size(90, 13);
            this.lblLog.TabIndex = 34;
            this.lblLog.Text = "Installation Status";
            // 
            // grpFooter
            // 
            this.grpFooter.Controls.Add(this.btnBack);
            this.grpFooter.Controls.Add(this.btnStop);
            this.grpFooter.Controls.Add(this.btnCancel);
            this.grpFooter.Location = new System.Drawing.Point(-19, 359);
            this.grpFooter.Name = "grpFooter";
            this.grpFooter.Size = new System.Drawing.Size(656, 49);
            this.grpFooter.TabIndex = 35;
            this.grpFooter.TabStop = false;
            // 
            // btnBack
            // 
            this.btnBack.Location = new System.Drawing.Point(412, 14);
            this.btnBack.Name = "btnBack";
            this.btnBack.Size = new System.Drawing.Size(75, 21);
            this.btnBack.TabIndex = 39;
            this.btnBack.Text = "< &Back";
            this.btnBack.UseVisualStyleBackColor = true;
            this.btnBack.Click += new System.EventHandler(this.btnBack_Click);
            // 
            // btnStop
            // 
            this.btnStop.Location = new System.Drawing.Point(491, 14);
            this.btnStop.Name = "btnStop";
            this.btnStop.Size = new System.Drawing.Size(75, 21);
            this.btnStop.TabIndex = 37;
            this.btnStop.Text = "&Stop";
            this.btnStop.UseVisualStyleBackColor = true;
            this.btnStop.Click += new System.EventHandler(this.btnStop_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(570, 14);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 21);
            this.btnCancel.TabIndex = 38;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // lblProcess
            // 
            this.lblProcess.AutoSize = true;
            this.lblProcess.ForeColor = System.Drawing.Color.Firebrick;
            this.lblProcess.Location = new System.Drawing.Point(4, 55);
            this.lblProcess.Name = "lblProcess";
            this.lblProcess.Size = new System.Drawing.Size(74, 13);
            this.lblProcess.TabIndex = 37;
            this.lblProcess.Text = "Processing.....";
            // 
            // lnkFaq
            // 
            this.lnkFaq.AutoSize = true;
            this.lnkFaq.Location = new System.Drawing.Point(596, 108);
            this.lnkFaq.Name = "lnkFaq";
            this.lnkFaq.Size = new System.Drawing.Size(33, 13);
            this.lnkFaq.TabIndex = 38;
            this.lnkFaq.TabStop = true;
            this.lnkFaq.Text = "FAQs";
            this.lnkFaq.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkFaq_LinkClicked);
            // 
            // frmInstLast
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(629, 399);
            this.ControlBox = false;
            this.Controls.Add(this.lnkFaq);
            this.Controls.Add(this.lblProcess);
            this.Controls.Add(this.grpFooter);
            this.Controls.Add(this.lblLog);
            this.Controls.Add(this.lvwLog);
            this.Controls.Add(this.pgbarInstall);
            this.Controls.Add(this.grpHeader);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmInstLast";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Remote Client Install ";
            this.Load += new System.EventHandler(this.frmInstLast_Load);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmInstLast_FormClosed);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmInstLast_KeyDown);
            this.grpHeader.ResumeLayout(false);
            this.grpFooter.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
        internal System.Windows.Forms.GroupBox grpHeader;
        internal System.Windows.Forms.Label lblDescription;
        internal System.Windows.Forms.Label lblHeader;
        internal System.Windows.Forms.ProgressBar pgbarInstall;
        internal System.Windows.Forms.ListView lvwLog;
        internal System.Windows.Forms.ColumnHeader clnComputers;
        internal System.Windows.Forms.ColumnHeader clnStatus;
        internal System.Windows.Forms.Label lblLog;
        internal System.Windows.Forms.GroupBox grpFooter;
        private System.Windows.Forms.ImageList ilscomputer;
        private System.Windows.Forms.Label lblProcess;
        private System.Windows.Forms.LinkLabel lnkFaq;
        internal System.Windows.Forms.Button btnBack;
        internal System.Windows.Forms.Button btnStop;
        internal System.Windows.Forms.Button btnCancel;
    }
}
