namespace BrowseControl
{
	public partial class frmShtSch : System.Windows.Forms.Form
	{
		//Form overrides dispose to clean up the component list.
		[System.Diagnostics.DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		//Required by the Windows Form Designer
		private System.ComponentModel.IContainer components;
		internal System.Windows.Forms.Button btnApply;
		internal System.Windows.Forms.Button btnCancel;
		internal System.Windows.Forms.PictureBox picScheduler;

		internal System.Windows.Forms.Button btnOK;
		internal System.Windows.Forms.Button btnEnable;
		internal System.Windows.Forms.GroupBox grpSchedules;
		internal System.Windows.Forms.Button btnClear;
		internal System.Windows.Forms.Button btnDelete;
		internal System.Windows.Forms.Button btnAdd;
		internal System.Windows.Forms.ListView lvwSchedule;
		internal System.Windows.Forms.ColumnHeader clnSchedule;
		internal System.Windows.Forms.ColumnHeader clnType;
		internal System.Windows.Forms.ColumnHeader clnTime;
		internal System.Windows.Forms.ColumnHeader clnDays;
		internal System.Windows.Forms.GroupBox grpSchedule;
		internal System.Windows.Forms.TextBox txtGroupName;
		internal System.Windows.Forms.Label lblGroup;
		internal System.Windows.Forms.Label lblHeader;
        private System.Windows.Forms.ContextMenuStrip cMnuList;
        private System.Windows.Forms.ToolStripMenuItem mnuRemove;
        private System.Windows.Forms.LinkLabel lnkHelp;
        private System.Windows.Forms.Panel PanelAdd;
        internal System.Windows.Forms.GroupBox GBdaily;
        internal System.Windows.Forms.GroupBox GBweekly;
        internal System.Windows.Forms.CheckBox chkSun;
        internal System.Windows.Forms.CheckBox chkSat;
        internal System.Windows.Forms.CheckBox chkFri;
        internal System.Windows.Forms.CheckBox chkThu;
        internal System.Windows.Forms.CheckBox chkWed;
        internal System.Windows.Forms.CheckBox chkTue;
        internal System.Windows.Forms.CheckBox chkMon;
        internal System.Windows.Forms.Label lblInfo;
        internal System.Windows.Forms.GroupBox grpAdd;
        internal System.Windows.Forms.Label lblSchedule;
        internal System.Windows.Forms.Button btnAddSchedule;
        internal System.Windows.Forms.DateTimePicker dtpTime;
        internal System.Windows.Forms.Label lblTime;
        internal System.Windows.Forms.ComboBox cmbType;
        internal System.Windows.Forms.Label lblType;
        internal System.Windows.Forms.ComboBox cmbSchedule;

		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmShtSch));
            this.btnApply = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnEnable = new System.Windows.Forms.Button();
            this.grpSchedules = new System.Windows.Forms.GroupBox();
            this.btnClear = new System.Windows.Forms.Button();
            this.btnDelete = new System.Windows.Forms.Button();
            this.btnAdd = new System.Windows.Forms.Button();
            this.lvwSchedule = new System.Windows.Forms.ListView();
            this.clnSchedule = new System.Windows.Forms.ColumnHeader();
            this.clnType = new System.Windows.Forms.ColumnHeader();
            this.clnTime = new System.Windows.Forms.ColumnHeader();
            this.clnDays = new System.Windows.Forms.ColumnHeader();
            this.grpSchedule = new System.Windows.Forms.GroupBox();
            this.txtGroupName = new System.Windows.Forms.TextBox();
            this.lblGroup = new System.Windows.Forms.Label();
            this.lblHeader = new System.Windows.Forms.Label();
            this.picScheduler = new System.Windows.Forms.PictureBox();
            this.cMnuList = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.mnuRemove = new System.Windows.Forms.ToolStripMenuItem();
            this.lnkHelp = new System.Windows.Forms.LinkLabel();
            this.PanelAdd = new System.Windows.Forms.Panel();
            this.grpAdd = new System.Windows.Forms.GroupBox();
            this.lblSchedule = new System.Windows.Forms.Label();
            this.btnAddSchedule = new System.Windows.Forms.Button();
            this.dtpTime = new System.Windows.Forms.DateTimePicker();
            this.lblTime = new System.Windows.Forms.Label();
            this.cmbType = new System.Windows.Forms.ComboBox();
            this.lblType = new System.Windows.Forms.Label();
            this.cmbSchedule = new System.Windows.Forms.ComboBox();
            this.GBdaily = new System.Windows.Forms.GroupBox();
            this.lblInfo = new System.Windows.Forms.Label();
            this.GBweekly = new System.Windows.Forms.GroupBox();
            this.chkSun = new System.Windows.Forms.CheckBox();
            this.chkSat = new System.Windows.Forms.CheckBox();
            this.chkFri = new System.Windows.Forms.CheckBox();
            this.chkThu = new System.Windows.Forms.CheckBox();
            this.chkWed = new System.Windows.Forms.CheckBox();
            this.chkTue = new System.Windows.Forms.CheckBox();
            this.chkMon = new System.Windows.Forms.CheckBox();
            this.grpSchedules.SuspendLayout();
            this.grpSchedule.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picScheduler)).BeginInit();
            this.cMnuList.SuspendLayout();
            this.PanelAdd.SuspendLayout();
            this.grpAdd.SuspendLayout();
            this.GBdaily.SuspendLayout();
            this.GBweekly.SuspendLayout();
            this.SuspendLayout();
            //
            //btnApply
            //
            this.btnApply.Enabled = false;
            this.btnApply.Location = new System.Drawing.Point(545, 365);
            this.btnApply.Name = "btnApply";
            this.btnApply.Size = new System.Drawing.Size(75, 21);
            this.btnApply.TabIndex = 22;
            this.btnApply.Text = "&Apply";
            this.btnApply.UseVisualStyleBackColor = true;
            this.btnApply.Click += new System.EventHandler(this.btnApply_Click);
            //
            //btnCancel
            //
            this.btnCancel.Location = new System.Drawing.Point(466, 365);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 21);
            this.btnCancel.TabIndex = 21;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            //
            //btnOK
            //
            this.btnOK.Location = new System.Drawing.Point(387, 365);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 21);
            this.btnOK.TabIndex = 20;
            this.btnOK.Text = "&OK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            //
            //btnEnable
            //
            this.btnEnable.Location = new System.Drawing.Point(260, 365);
            this.btnEnable.Name = "btnEnable";
            this.btnEnable.Size = new System.Drawing.Size(123, 21);
            this.btnEnable.TabIndex = 19;
            this.btnEnable.Text = "&EnableScheduler";
            this.btnEnable.UseVisualStyleBackColor = true;
            this.btnEnable.Click += new System.EventHandler(this.btnEnable_Click);
            //
            //grpSchedules
            //
            this.grpSchedules.Controls.Add(this.btnClear);
            this.grpSchedules.Controls.Add(this.btnDelete);
            this.grpSchedules.Controls.Add(this.btnAdd);
            this.grpSchedules.Controls.Add(this.lvwSchedule);
            this.grpSchedules.Location = new System.Drawing.Point(7, 71);
            this.grpSchedules.Name = "grpSchedules";
            this.grpSchedules.Size = new System.Drawing.Size(612, 170);
            this.grpSchedules.TabIndex = 0;
            this.grpSchedules.TabStop = false;
            //
            //btnClear
            //
            this.btnClear.Location = new System.Drawing.Point(530, 143);
            this.btnClear.Name = "btnClear";
            this.btnClear.Size = new System.Drawing.Size(75, 21);
            this.btnClear.TabIndex = 3;
            this.btnClear.Text = "&Clear";
            this.btnClear.UseVisualStyleBackColor = true;
            this.btnClear.Click += new System.EventHandler(this.btnClear_Click);
            //
            //btnDelete
            //
            this.btnDelete.Location = new System.Drawing.Point(451, 143);
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.Size = new System.Drawing.Size(75, 21);
            this.btnDelete.TabIndex = 2;
            this.btnDelete.Text = "&Remove";
            this.btnDelete.UseVisualStyleBackColor = true;
            this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
            //
            //btnAdd
            //
            this.btnAdd.Location = new System.Drawing.Point(372, 143);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(75, 21);
            this.btnAdd.TabIndex = 1;
            this.btnAdd.Text = "&Add";
            this.btnAdd.UseVisualStyleBackColor = true;
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            //
            //lvwSchedule
            //
            this.lvwSchedule.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.clnSchedule,
            this.clnType,
            this.clnTime,
            this.clnDays});
            this.lvwSchedule.FullRowSelect = true;
            this.lvwSchedule.GridLines = true;
            this.lvwSchedule.Location = new System.Drawing.Point(8, 14);
            this.lvwSchedule.Name = "lvwSchedule";
            this.lvwSchedule.Size = new System.Drawing.Size(596, 122);
            this.lvwSchedule.TabIndex = 0;
            this.lvwSchedule.UseCompatibleStateImageBehavior = false;
            this.lvwSchedule.View = System.Windows.Forms.View.Details;
            this.lvwSchedule.MouseUp += new System.Windows.Forms.MouseEventHandler(this.lvwSchedules_MouseUp);
            this.lvwSchedule.KeyUp += new System.Windows.Forms.KeyEventHandler(this.lvwSchedules_KeyUp);
            this.lvwSchedule.KeyDown += new System.Windows.Forms.KeyEventHandler(this.lvwSchedules_KeyDown);
            this.lvwSchedule.Click += new System.EventHandler(this.lvwSchedules_Click);
            //
            //clnSchedule
            //
            this.clnSchedule.Text = "Schedule";
            this.clnSchedule.Width = 87;
            //
            //clnType
            //
            this.clnType.Text = "Type";
            this.clnType.Width = 96;
            //
            //clnTime
            //
            this.clnTime.Text = "Time";
            this.clnTime.Width = 92;
            //
            //clnDays
            //
            this.clnDays.Text = "Days of Week";
            this.clnDays.Width = 316;
            //
            //grpSchedule
            //
            this.grpSchedule.Controls.Add(this.txtGroupName);
            this.grpSchedule.Controls.Add(this.lblGroup);
            this.grpSchedule.Location = new System.Drawing.Point(7, 41);
            this.grpSchedule.Name = "grpSchedule";
            this.grpSchedule.Size = new System.Drawing.Size(612, 30);
            this.grpSchedule.TabIndex = 23;
            this.grpSchedule.TabStop = false;
            //
            //txtGroupName
            //
            this.txtGroupName.BackColor = System.Drawing.SystemColors.Control;
            this.txtGroupName.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtGroupName.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtGroupName.ForeColor = System.Drawing.Color.Firebrick;
            this.txtGroupName.Location = new System.Drawing.Point(139, 12);
            this.txtGroupName.Name = "txtGroupName";
            this.txtGroupName.ReadOnly = true;
            this.txtGroupName.Size = new System.Drawing.Size(366, 13);
            this.txtGroupName.TabIndex = 24;
            //
            //lblGroup
            //
            this.lblGroup.AutoSize = true;
            this.lblGroup.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblGroup.ForeColor = System.Drawing.Color.DarkGoldenrod;
            this.lblGroup.Location = new System.Drawing.Point(6, 11);
            this.lblGroup.Name = "lblGroup";
            this.lblGroup.Size = new System.Drawing.Size(127, 13);
            this.lblGroup.TabIndex = 0;
            this.lblGroup.Text = "Schedules for Group:";
            //
            //lblHeader
            //
            this.lblHeader.AutoSize = true;
            this.lblHeader.Location = new System.Drawing.Point(44, 17);
            this.lblHeader.Name = "lblHeader";
            this.lblHeader.Size = new System.Drawing.Size(312, 13);
            this.lblHeader.TabIndex = 11;
            this.lblHeader.Text = "Daily and Weekly Schedules for Shutting/Booting the Computers";
            //
            //picScheduler
            //
            this.picScheduler.Image = (System.Drawing.Image)resources.GetObject("picScheduler.Image");
            this.picScheduler.Location = new System.Drawing.Point(7, 7);
            this.picScheduler.Name = "picScheduler";
            this.picScheduler.Size = new System.Drawing.Size(32, 32);
            this.picScheduler.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.picScheduler.TabIndex = 19;
            this.picScheduler.TabStop = false;
            //
            //cMnuList
            //
            this.cMnuList.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuRemove});
            this.cMnuList.Name = "cMnuList";
            this.cMnuList.Size = new System.Drawing.Size(118, 26);
            //
            //mnuRemove
            //
            this.mnuRemove.Name = "mnuRemove";
            this.mnuRemove.Size = new System.Drawing.Size(117, 22);
            this.mnuRemove.Text = "Remove";
            this.mnuRemove.Click += new System.EventHandler(this.mnuRemove_Click);
            //
            //lnkHelp
            //
            this.lnkHelp.Location = new System.Drawing.Point(4, 369);
            this.lnkHelp.Name = "lnkHelp";
            this.lnkHelp.Size = new System.Drawing.Size(32, 16);
            this.lnkHelp.TabIndex = 18;
            this.lnkHelp.TabStop = true;
            this.lnkHelp.Text = "Help";
            this.lnkHelp.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkHelp_LinkClicked);
            //
            //PanelAdd
            //
            this.PanelAdd.Controls.Add(this.GBweekly);
            this.PanelAdd.Controls.Add(this.grpAdd);
            this.PanelAdd.Controls.Add(this.GBdaily);
            this.PanelAdd.Location = new System.Drawing.Point(-6, 241);
            this.PanelAdd.Name = "PanelAdd";
            this.PanelAdd.Size = new System.Drawing.Size(669, 123);
            this.PanelAdd.TabIndex = 3;
            //
            //grpAdd
            //
            this.grpAdd.Controls.Add(this.lblSchedule);
            this.grpAdd.Controls.Add(this.btnAddSchedule);
            this.grpAdd.Controls.Add(this.dtpTime);
            this.grpAdd.Controls.Add(this.lblTime);
            this.grpAdd.Controls.Add(this.cmbType);
            this.grpAdd.Controls.Add(this.lblType);
            this.grpAdd.Controls.Add(this.cmbSchedule);
            this.grpAdd.Location = new System.Drawing.Point(13, 1);
            this.grpAdd.Name = "grpAdd";
            this.grpAdd.Size = new System.Drawing.Size(612, 41);
            this.grpAdd.TabIndex = 4;
            this.grpAdd.TabStop = false;
            this.grpAdd.Text = "Add Schedule";
            //
            //lblSchedule
            //
            this.lblSchedule.AutoSize = true;
            this.lblSchedule.Location = new System.Drawing.Point(6, 17);
            this.lblSchedule.Name = "lblSchedule";
            this.lblSchedule.Size = new System.Drawing.Size(52, 13);
            this.lblSchedule.TabIndex = 4;
            this.lblSchedule.Text = "Schedule";
            //
            //btnAddSchedule
            //
            this.btnAddSchedule.Location = new System.Drawing.Point(494, 13);
            this.btnAddSchedule.Name = "btnAddSchedule";
            this.btnAddSchedule.Size = new System.Drawing.Size(112, 21);
            this.btnAddSchedule.TabIndex = 8;
            this.btnAddSchedule.Text = "Add &Schedule";
            this.btnAddSchedule.UseVisualStyleBackColor = true;
            this.btnAddSchedule.Click += new System.EventHandler(this.btnAddSchedule_Click);
            //
            //dtpTime
            //
            this.dtpTime.CustomFormat = "";
            this.dtpTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.dtpTime.Location = new System.Drawing.Point(386, 13);
            this.dtpTime.Name = "dtpTime";
            this.dtpTime.ShowUpDown = true;
            this.dtpTime.Size = new System.Drawing.Size(87, 20);
            this.dtpTime.TabIndex = 7;
            this.dtpTime.Value = new System.DateTime(2007, 6, 19, 0, 0, 0, 0);
            //
            //lblTime
            //
            this.lblTime.AutoSize = true;
            this.lblTime.Location = new System.Drawing.Point(351, 17);
            this.lblTime.Name = "lblTime";
            this.lblTime.Size = new System.Drawing.Size(30, 13);
            this.lblTime.TabIndex = 6;
            this.lblTime.Text = "Time";
            //
            //cmbType
            //
            this.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbType.FormattingEnabled = true;
            this.cmbType.Items.AddRange(new object[] {
            "Shutdown",
            "Boot"});
            this.cmbType.Location = new System.Drawing.Point(218, 13);
            this.cmbType.Name = "cmbType";
            this.cmbType.Size = new System.Drawing.Size(108, 21);
            this.cmbType.TabIndex = 6;
            this.cmbType.SelectedIndexChanged += new System.EventHandler(this.cmbType_SelectedIndexChanged);
            //
            //lblType
            //
            this.lblType.AutoSize = true;
            this.lblType.Location = new System.Drawing.Point(184, 17);
            this.lblType.Name = "lblType";
            this.lblType.Size = new System.Drawing.Size(31, 13);
            this.lblType.TabIndex = 5;
            this.lblType.Text = "Type";
            //
            //cmbSchedule
            //
            this.cmbSchedule.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbSchedule.FormattingEnabled = true;
            this.cmbSchedule.Items.AddRange(new object[] {
            "Daily",
            "Weekly"});
            this.cmbSchedule.Location = new System.Drawing.Point(61, 13);
            this.cmbSchedule.Name = "cmbSchedule";
            this.cmbSchedule.Size = new System.Drawing.Size(102, 21);
            this.cmbSchedule.TabIndex = 5;
            this.cmbSchedule.SelectedIndexChanged += new System.EventHandler(this.cmbSchedule_SelectedIndexChanged);
            //
            //GBdaily
            //
            this.GBdaily.Controls.Add(this.lblInfo);
            this.GBdaily.Location = new System.Drawing.Point(13, 42);
            this.GBdaily.Name = "GBdaily";
            this.GBdaily.Size = new System.Drawing.Size(612, 75);
            this.GBdaily.TabIndex = 17;
            this.GBdaily.TabStop = false;
            this.GBdaily.Text = "Daily";
            //
            //lblInfo
            //
            this.lblInfo.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblInfo.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblInfo.Location = new System.Drawing.Point(26, 23);
            this.lblInfo.Name = "lblInfo";
            this.lblInfo.Size = new System.Drawing.Size(559, 37);
            this.lblInfo.TabIndex = 0;
            this.lblInfo.Text = "For Daily schedule please select Schedule, Type, Time and press the button \'Add S" +
                "chedule\'. For Weekly schedule select the weekdays also.";
            //
            //GBweekly
            //
            this.GBweekly.Controls.Add(this.chkSun);
            this.GBweekly.Controls.Add(this.chkSat);
            this.GBweekly.Controls.Add(this.chkFri);
            this.GBweekly.Controls.Add(this.chkThu);
            this.GBweekly.Controls.Add(this.chkWed);
            this.GBweekly.Controls.Add(this.chkTue);
            this.GBweekly.Controls.Add(this.chkMon);
            this.GBweekly.Location = new System.Drawing.Point(13, 42);
            this.GBweekly.Name = "GBweekly";
            this.GBweekly.Size = new System.Drawing.Size(612, 75);
            this.GBweekly.TabIndex = 9;
            this.GBweekly.TabStop = false;
            this.GBweekly.Text = "Select Week Days";
            //
            //chkSun
            //
            this.chkSun.AccessibleRole = System.Windows.Forms.AccessibleRole.None;
            this.chkSun.AutoSize = true;
            this.chkSun.Location = new System.Drawing.Point(535, 33);
            this.chkSun.Name = "chkSun";
            this.chkSun.Size = new System.Drawing.Size(62, 17);
            this.chkSun.TabIndex = 16;
            this.chkSun.Text = "Sunday";
            this.chkSun.UseVisualStyleBackColor = true;
            //
            //chkSat
            //
            this.chkSat.AutoSize = true;
            this.chkSat.Location = new System.Drawing.Point(448, 33);
            this.chkSat.Name = "chkSat";
            this.chkSat.Size = new System.Drawing.Size(68, 17);
            this.chkSat.TabIndex = 15;
            this.chkSat.Text = "Saturday";
            this.chkSat.UseVisualStyleBackColor = true;
            //
            //chkFri
            //
            this.chkFri.AutoSize = true;
            this.chkFri.Location = new System.Drawing.Point(375, 33);
            this.chkFri.Name = "chkFri";
            this.chkFri.Size = new System.Drawing.Size(54, 17);
            this.chkFri.TabIndex = 14;
            this.chkFri.Text = "Friday";
            this.chkFri.UseVisualStyleBackColor = true;
            //
            //chkThu
            //
            this.chkThu.AutoSize = true;
            this.chkThu.Location = new System.Drawing.Point(286, 33);
            this.chkThu.Name = "chkThu";
            this.chkThu.Size = new System.Drawing.Size(70, 17);
            this.chkThu.TabIndex = 13;
            this.chkThu.Text = "Thursday";
            this.chkThu.UseVisualStyleBackColor = true;
            //
            //chkWed
            //
            this.chkWed.AutoSize = true;
            this.chkWed.Location = new System.Drawing.Point(184, 33);
            this.chkWed.Name = "chkWed";
            this.chkWed.Size = new System.Drawing.Size(83, 17);
            this.chkWed.TabIndex = 12;
            this.chkWed.Text = "Wednesday";
            this.chkWed.UseVisualStyleBackColor = true;
            //
            //chkTue
            //
            this.chkTue.AutoSize = true;
            this.chkTue.Location = new System.Drawing.Point(98, 33);
            this.chkTue.Name = "chkTue";
            this.chkTue.Size = new System.Drawing.Size(67, 17);
            this.chkTue.TabIndex = 11;
            this.chkTue.Text = "Tuesday";
            this.chkTue.UseVisualStyleBackColor = true;
            //
            //chkMon
            //
            this.chkMon.AutoSize = true;
            this.chkMon.Location = new System.Drawing.Point(15, 33);
            this.chkMon.Name = "chkMon";
            this.chkMon.Size = new System.Drawing.Size(64, 17);
            this.chkMon.TabIndex = 10;
            this.chkMon.Text = "Monday";
            this.chkMon.UseVisualStyleBackColor = true;
            //
            //frmShtSch
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(624, 390);
            this.Controls.Add(this.lnkHelp);
            this.Controls.Add(this.btnApply);
            this.Controls.Add(this.PanelAdd);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.picScheduler);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnEnable);
            this.Controls.Add(this.grpSchedules);
            this.Controls.Add(this.grpSchedule);
            this.Controls.Add(this.lblHeader);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmShtSch";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Shutdown Scheduler";
            this.Load += new System.EventHandler(this.frmShtSch_Load);
            this.Activated += new System.EventHandler(this.frmShtSch_Activated);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmShtSch_FormClosed);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmShtSch_FormClosing);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmShtSch_KeyDown);
            this.grpSchedules.ResumeLayout(false);
            this.grpSchedule.ResumeLayout(false);
            this.grpSchedule.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picScheduler)).EndInit();
            this.cMnuList.ResumeLayout(false);
            this.PanelAdd.ResumeLayout(false);
            this.grpAdd.ResumeLayout(false);
            this.grpAdd.PerformLayout();
            this.GBdaily.ResumeLayout(false);
            this.GBweekly.ResumeLayout(false);
            this.GBweekly.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

		}
	}
}
