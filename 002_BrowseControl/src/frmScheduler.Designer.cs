using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace BrowseControl
{
	partial class frmScheduler {
		/// <summary>
		///  Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;
		
		/// <summary>
		///  Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing) {
			if (disposing && components != null) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}
		// NOTE: The following procedure is required by the Windows Form Designer
		// It can be modified using the Windows Form Designer.  
		// Do not modify it using the code editor.
		
		System.Windows.Forms.GroupBox GroupBoxLabel;
		System.Windows.Forms.Label lblSchedule;
		System.Windows.Forms.GroupBox gpList;
		System.Windows.Forms.Button btnOK;
		System.Windows.Forms.Button btnCancel;
		System.Windows.Forms.Button btnApply;
		System.Windows.Forms.Button btnSchedule;
		System.Windows.Forms.Button btnClear;
		System.Windows.Forms.Button btnAdd;
		System.Windows.Forms.Button btnDelete;
		System.Windows.Forms.ListView lvwSchedule;
		System.Windows.Forms.ColumnHeader chSchedule;
		System.Windows.Forms.ColumnHeader chStartTime;
		System.Windows.Forms.ColumnHeader chStopTime;
		System.Windows.Forms.ColumnHeader CDDM;
		System.Windows.Forms.ColumnHeader chStatus;
		System.Windows.Forms.LinkLabel lnkHelp;
		System.Windows.Forms.ContextMenuStrip cMnuList;
		System.Windows.Forms.ToolStripMenuItem mnuRemove;
		System.Windows.Forms.GroupBox GBAdd;
		System.Windows.Forms.DateTimePicker DTPStop;
		System.Windows.Forms.Label lblStopTime;
		System.Windows.Forms.DateTimePicker DTPStart;
		System.Windows.Forms.Label lblStartTime;
		System.Windows.Forms.Panel PanelAdd;
		public System.Windows.Forms.TextBox txtGroupName;
		public System.Windows.Forms.PictureBox PBAppScheduler;
		public System.Windows.Forms.PictureBox PBScheduler;
		public System.Windows.Forms.Label lblScheduler;
		private System.Windows.Forms.Label lblSchTime;
		private System.Windows.Forms.Panel pnlType;
		private System.Windows.Forms.Label lblType;
		private System.Windows.Forms.RadioButton rbCustomAllowed;
		private System.Windows.Forms.RadioButton rbON;
		private System.Windows.Forms.Panel pnlAddSch;
		private System.Windows.Forms.GroupBox GBMonthly;
		private System.Windows.Forms.CheckBox chkDec;
		private System.Windows.Forms.CheckBox chkNov;
		private System.Windows.Forms.CheckBox chkOct;
		private System.Windows.Forms.CheckBox chkSep;
		private System.Windows.Forms.CheckBox chkAug;
		private System.Windows.Forms.CheckBox chkJul;
		private System.Windows.Forms.CheckBox chkJun;
		private System.Windows.Forms.CheckBox chkMay;
		private System.Windows.Forms.CheckBox chkApr;
		private System.Windows.Forms.CheckBox chkMar;
		private System.Windows.Forms.CheckBox chkFeb;
		private System.Windows.Forms.CheckBox chkJan;
		private System.Windows.Forms.Label lblFreq;
		private System.Windows.Forms.GroupBox GBdaily;
		private System.Windows.Forms.Label lblDaily;
		private GroupBox GBweekly;
		private CheckBox chkSun;
		private CheckBox chkSat;
		private CheckBox chkFri;
		private CheckBox chkThu;
		private CheckBox chkWed;
		private CheckBox chkTue;
		private CheckBox chkMon;
        private System.Windows.Forms.Button btnAddSchedule;
        private System.Windows.Forms.ComboBox cmbSchedule;
        private System.Windows.Forms.Button btnEdit;

		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		[System.Diagnostics.DebuggerStepThrough()]private void InitializeComponent() {
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmScheduler));
			this.GroupBoxLabel = new System.Windows.Forms.GroupBox();
			this.txtGroupName = new System.Windows.Forms.TextBox();
			this.lblSchedule = new System.Windows.Forms.Label();
			this.gpList = new System.Windows.Forms.GroupBox();
			this.lvwSchedule = new System.Windows.Forms.ListView();
			this.chSchedule = new System.Windows.Forms.ColumnHeader();
			this.chStartTime = new System.Windows.Forms.ColumnHeader();
			this.chStopTime = new System.Windows.Forms.ColumnHeader();
			this.CDDM = new System.Windows.Forms.ColumnHeader();
			this.chStatus = new System.Windows.Forms.ColumnHeader();
			this.btnEdit = new System.Windows.Forms.Button();
			this.btnDelete = new System.Windows.Forms.Button();
			this.btnAdd = new System.Windows.Forms.Button();
			this.btnOK = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnApply = new System.Windows.Forms.Button();
			this.btnSchedule = new System.Windows.Forms.Button();
			this.btnClear = new System.Windows.Forms.Button();
			this.lblScheduler = new System.Windows.Forms.Label();
			this.lnkHelp = new System.Windows.Forms.LinkLabel();
			this.cMnuList = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.mnuRemove = new System.Windows.Forms.ToolStripMenuItem();
			this.GBAdd = new System.Windows.Forms.GroupBox();
			this.pnlAddSch = new System.Windows.Forms.Panel();
			this.GBMonthly = new System.Windows.Forms.GroupBox();
			this.chkDec = new System.Windows.Forms.CheckBox();
			this.chkNov = new System.Windows.Forms.CheckBox();
			this.chkOct = new System.Windows.Forms.CheckBox();
			this.chkSep = new System.Windows.Forms.CheckBox();
			this.chkAug = new System.Windows.Forms.CheckBox();
			this.chkJul = new System.Windows.Forms.CheckBox();
			this.chkJun = new System.Windows.Forms.CheckBox();
			this.chkMay = new System.Windows.Forms.CheckBox();
			this.chkApr = new System.Windows.Forms.CheckBox();
			this.chkMar = new System.Windows.Forms.CheckBox();
			this.chkFeb = new System.Windows.Forms.CheckBox();
			this.chkJan = new System.Windows.Forms.CheckBox();
			this.GBweekly = new System.Windows.Forms.GroupBox();
			this.chkSun = new System.Windows.Forms.CheckBox();
			this.chkSat = new System.Windows.Forms.CheckBox();
			this.chkFri = new System.Windows.Forms.CheckBox();
			this.chkThu = new System.Windows.Forms.CheckBox();
			this.chkWed = new System.Windows.Forms.CheckBox();
			this.chkTue = new System.Windows.Forms.CheckBox();
			this.chkMon = new System.Windows.Forms.CheckBox();
			this.GBdaily = new System.Windows.Forms.GroupBox();
			this.lblDaily = new System.Windows.Forms.Label();
			this.lblFreq = new System.Windows.Forms.Label();
			this.btnAddSchedule = new System.Windows.Forms.Button();
			this.cmbSchedule = new System.Windows.Forms.ComboBox();
			this.pnlType = new System.Windows.Forms.Panel();
			this.lblType = new System.Windows.Forms.Label();
			this.rbCustomAllowed = new System.Windows.Forms.RadioButton();
			this.rbON = new System.Windows.Forms.RadioButton();
			this.lblSchTime = new System.Windows.Forms.Label();
			this.DTPStop = new System.Windows.Forms.DateTimePicker();
			this.lblStopTime = new System.Windows.Forms.Label();
			this.DTPStart = new System.Windows.Forms.DateTimePicker();
			this.lblStartTime = new System.Windows.Forms.Label();
			this.PanelAdd = new System.Windows.Forms.Panel();
			this.PBScheduler = new System.Windows.Forms.PictureBox();
			this.PBAppScheduler = new System.Windows.Forms.PictureBox();
			this.GroupBoxLabel.SuspendLayout();
			this.gpList.SuspendLayout();
			this.cMnuList.SuspendLayout();
			this.GBAdd.SuspendLayout();
			this.pnlAddSch.SuspendLayout();
			this.GBMonthly.SuspendLayout();
			this.GBweekly.SuspendLayout();
			this.GBdaily.SuspendLayout();
			this.pnlType.SuspendLayout();
			this.PanelAdd.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.PBScheduler)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.PBAppScheduler)).BeginInit();
			this.SuspendLayout();
			// 
			// GroupBoxLabel
			// 
			this.GroupBoxLabel.Controls.Add(this.txtGroupName);
			this.GroupBoxLabel.Controls.Add(this.lblSchedule);
			this.GroupBoxLabel.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.GroupBoxLabel.Location = new System.Drawing.Point(8, 40);
			this.GroupBoxLabel.Name = "GroupBoxLabel";
			this.GroupBoxLabel.Size = new System.Drawing.Size(707, 32);
			this.GroupBoxLabel.TabIndex = 37;
			this.GroupBoxLabel.TabStop = false;
			// 
			// txtGroupName
			// 
			this.txtGroupName.BackColor = System.Drawing.SystemColors.Control;
			this.txtGroupName.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.txtGroupName.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.txtGroupName.ForeColor = System.Drawing.Color.Brown;
			this.txtGroupName.Location = new System.Drawing.Point(126, 12);
			this.txtGroupName.Name = "txtGroupName";
			this.txtGroupName.Size = new System.Drawing.Size(367, 13);
			this.txtGroupName.TabIndex = 38;
			this.txtGroupName.Text = "Hi";
			// 
			// lblSchedule
			// 
			this.lblSchedule.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.lblSchedule.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lblSchedule.ForeColor = System.Drawing.Color.DarkGoldenrod;
			this.lblSchedule.Location = new System.Drawing.Point(8, 12);
			this.lblSchedule.Name = "lblSchedule";
			this.lblSchedule.Size = new System.Drawing.Size(120, 16);
			this.lblSchedule.TabIndex = 38;
			this.lblSchedule.Text = "Schedule for Group:";
			// 
			// gpList
			// 
			this.gpList.Controls.Add(this.lvwSchedule);
			this.gpList.Controls.Add(this.btnEdit);
			this.gpList.Controls.Add(this.btnDelete);
			this.gpList.Controls.Add(this.btnAdd);
			this.gpList.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.gpList.Location = new System.Drawing.Point(8, 72);
			this.gpList.Name = "gpList";
			this.gpList.Size = new System.Drawing.Size(706, 160);
			this.gpList.TabIndex = 1;
			this.gpList.TabStop = false;
			// 
			// lvwSchedule
			// 
			this.lvwSchedule.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.chSchedule,
            this.chStartTime,
            this.chStopTime,
            this.CDDM,
            this.chStatus});
			this.lvwSchedule.FullRowSelect = true;
			this.lvwSchedule.GridLines = true;
			this.lvwSchedule.HideSelection = false;
			this.lvwSchedule.Location = new System.Drawing.Point(7, 13);
			this.lvwSchedule.Name = "lvwSchedule";
			this.lvwSchedule.Size = new System.Drawing.Size(691, 112);
			this.lvwSchedule.TabIndex = 1;
			this.lvwSchedule.UseCompatibleStateImageBehavior = false;
			this.lvwSchedule.View = System.Windows.Forms.View.Details;
		    this.lvwSchedule.ItemMouseHover += new System.Windows.Forms.ListViewItemMouseHoverEventHandler(this.lvwSchedule_ItemMouseHover);
		    this.lvwSchedule.SelectedIndexChanged += new System.EventHandler(this.lvwSchedule_SelectedIndexChanged);
            this.lvwSchedule.MouseUp += new System.Windows.Forms.MouseEventHandler(this.lvwSchedule_MouseUp);
		    this.lvwSchedule.MouseMove += new System.Windows.Forms.MouseEventHandler(this.lvwSchedule_MouseMove);
            this.lvwSchedule.KeyUp += new System.Windows.Forms.KeyEventHandler(this.lvwSchedule_KeyUp);
		    this.lvwSchedule.KeyDown += new System.Windows.Forms.KeyEventHandler(this.lvwSchedule_KeyDown);
		    this.lvwSchedule.MouseHover += new System.EventHandler(this.lvwSchedule_MouseHover);
		    this.lvwSchedule.Click += new System.EventHandler(this.lvwSchedule_Click);
			// 
			// chSchedule
			// 
			this.chSchedule.Text = "Schedule";
			this.chSchedule.Width = 100;
			// 
			// chStartTime
			// 
			this.chStartTime.Text = "Start Time";
			this.chStartTime.Width = 100;
			// 
			// chStopTime
			// 
			this.chStopTime.Text = "Stop Time";
			this.chStopTime.Width = 100;
			// 
			// CDDM
			// 
			this.CDDM.Text = "Days/Months";
			this.CDDM.Width = 262;
			// 
			// chStatus
			// 
			this.chStatus.Text = "Schedule Type";
			this.chStatus.Width = 125;
			// 
			// btnEdit
			// 
			this.btnEdit.Enabled = false;
			this.btnEdit.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnEdit.Location = new System.Drawing.Point(548, 131);
			this.btnEdit.Name = "btnEdit";
			this.btnEdit.Size = new System.Drawing.Size(75, 21);
			this.btnEdit.TabIndex = 4;
			this.btnEdit.Text = "&Edit";
			this.btnEdit.UseVisualStyleBackColor = true;
			this.btnEdit.Click += new System.EventHandler(this.btnEdit_Click);
			// 
			// btnDelete
			// 
			this.btnDelete.Enabled = false;
			this.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnDelete.Location = new System.Drawing.Point(627, 131);
			this.btnDelete.Name = "btnDelete";
			this.btnDelete.Size = new System.Drawing.Size(72, 21);
			this.btnDelete.TabIndex = 3;
			this.btnDelete.Text = "&Remove";
			this.btnDelete.UseVisualStyleBackColor = true;
			this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
			// 
			// btnAdd
			// 
			this.btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnAdd.Location = new System.Drawing.Point(469, 131);
			this.btnAdd.Name = "btnAdd";
			this.btnAdd.Size = new System.Drawing.Size(75, 21);
			this.btnAdd.TabIndex = 2;
			this.btnAdd.Text = "&Add";
			this.btnAdd.UseVisualStyleBackColor = true;
			this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
			// 
			// btnOK
			// 
			this.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnOK.Location = new System.Drawing.Point(433, 479);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(75, 21);
			this.btnOK.TabIndex = 33;
			this.btnOK.Text = "&OK";
			this.btnOK.UseVisualStyleBackColor = true;
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			// 
			// btnCancel
			// 
			this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnCancel.Location = new System.Drawing.Point(512, 479);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(75, 21);
			this.btnCancel.TabIndex = 34;
			this.btnCancel.Text = "&Cancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// btnApply
			// 
			this.btnApply.Enabled = false;
			this.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnApply.Location = new System.Drawing.Point(591, 479);
			this.btnApply.Name = "btnApply";
			this.btnApply.Size = new System.Drawing.Size(124, 21);
			this.btnApply.TabIndex = 35;
			this.btnApply.Text = "A&pply To Clients";
			this.btnApply.UseVisualStyleBackColor = true;
			this.btnApply.Click += new System.EventHandler(this.btnApply_Click);
			// 
			// btnSchedule
			// 
			this.btnSchedule.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnSchedule.Location = new System.Drawing.Point(238, 479);
			this.btnSchedule.Name = "btnSchedule";
			this.btnSchedule.Size = new System.Drawing.Size(112, 21);
			this.btnSchedule.TabIndex = 31;
			this.btnSchedule.Text = "Disable Sched&uler";
			this.btnSchedule.UseVisualStyleBackColor = true;
			this.btnSchedule.Click += new System.EventHandler(this.btnSchedule_Click);
			// 
			// btnClear
			// 
			this.btnClear.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnClear.Location = new System.Drawing.Point(354, 479);
			this.btnClear.Name = "btnClear";
			this.btnClear.Size = new System.Drawing.Size(75, 21);
			this.btnClear.TabIndex = 32;
			this.btnClear.Text = "Cl&ear";
			this.btnClear.UseVisualStyleBackColor = true;
			this.btnClear.Click += new System.EventHandler(this.btnClear_Click);
			// 
			// lblScheduler
			// 
			this.lblScheduler.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.lblScheduler.ForeColor = System.Drawing.Color.Black;
			this.lblScheduler.Location = new System.Drawing.Point(48, 17);
			this.lblScheduler.Name = "lblScheduler";
			this.lblScheduler.Size = new System.Drawing.Size(520, 16);
			this.lblScheduler.TabIndex = 42;
			this.lblScheduler.Text = "Daily, Weekly and  Monthly Schedules";
			// 
			// lnkHelp
			// 
			this.lnkHelp.Location = new System.Drawing.Point(4, 483);
			this.lnkHelp.Name = "lnkHelp";
			this.lnkHelp.Size = new System.Drawing.Size(32, 16);
			this.lnkHelp.TabIndex = 36;
			this.lnkHelp.TabStop = true;
			this.lnkHelp.Text = "Help";
			this.lnkHelp.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkHelp_LinkClicked);
			// 
			// cMnuList
			// 
			this.cMnuList.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuRemove});
			this.cMnuList.Name = "cMnuList";
			this.cMnuList.Size = new System.Drawing.Size(118, 26);
			// 
			// mnuRemove
			// 
			this.mnuRemove.Name = "mnuRemove";
			this.mnuRemove.Size = new System.Drawing.Size(117, 22);
			this.mnuRemove.Text = "Remove";
			this.mnuRemove.Click += new System.EventHandler(this.mnuRemove_Click);
			// 
			// GBAdd
			// 
			this.GBAdd.Controls.Add(this.pnlAddSch);
			this.GBAdd.Controls.Add(this.pnlType);
			this.GBAdd.Controls.Add(this.lblSchTime);
			this.GBAdd.Controls.Add(this.DTPStop);
			this.GBAdd.Controls.Add(this.lblStopTime);
			this.GBAdd.Controls.Add(this.DTPStart);
			this.GBAdd.Controls.Add(this.lblStartTime);
			this.GBAdd.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.GBAdd.Location = new System.Drawing.Point(8, 1);
			this.GBAdd.Name = "GBAdd";
			this.GBAdd.Size = new System.Drawing.Size(707, 235);
			this.GBAdd.TabIndex = 4;
			this.GBAdd.TabStop = false;
			this.GBAdd.Text = "Add Schedule";
			// 
			// pnlAddSch
			// 
			this.pnlAddSch.Controls.Add(this.GBweekly);
			this.pnlAddSch.Controls.Add(this.GBMonthly);
			this.pnlAddSch.Controls.Add(this.GBdaily);
			this.pnlAddSch.Controls.Add(this.lblFreq);
			this.pnlAddSch.Controls.Add(this.btnAddSchedule);
			this.pnlAddSch.Controls.Add(this.cmbSchedule);
			this.pnlAddSch.Location = new System.Drawing.Point(6, 79);
			this.pnlAddSch.Name = "pnlAddSch";
			this.pnlAddSch.Size = new System.Drawing.Size(696, 150);
			this.pnlAddSch.TabIndex = 41;
			// 
			// GBMonthly
			// 
			this.GBMonthly.Controls.Add(this.chkDec);
			this.GBMonthly.Controls.Add(this.chkNov);
			this.GBMonthly.Controls.Add(this.chkOct);
			this.GBMonthly.Controls.Add(this.chkSep);
			this.GBMonthly.Controls.Add(this.chkAug);
			this.GBMonthly.Controls.Add(this.chkJul);
			this.GBMonthly.Controls.Add(this.chkJun);
			this.GBMonthly.Controls.Add(this.chkMay);
			this.GBMonthly.Controls.Add(this.chkApr);
			this.GBMonthly.Controls.Add(this.chkMar);
			this.GBMonthly.Controls.Add(this.chkFeb);
			this.GBMonthly.Controls.Add(this.chkJan);
			this.GBMonthly.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.GBMonthly.Location = new System.Drawing.Point(3, 32);
			this.GBMonthly.Name = "GBMonthly";
			this.GBMonthly.Size = new System.Drawing.Size(686, 88);
			this.GBMonthly.TabIndex = 45;
			this.GBMonthly.TabStop = false;
			this.GBMonthly.Text = "Monthly";
			// 
			// chkDec
			// 
			this.chkDec.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.chkDec.Location = new System.Drawing.Point(579, 55);
			this.chkDec.Name = "chkDec";
			this.chkDec.Size = new System.Drawing.Size(80, 16);
			this.chkDec.TabIndex = 21;
			this.chkDec.Text = "December";
			this.chkDec.UseVisualStyleBackColor = true;
			// 
			// chkNov
			// 
			this.chkNov.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.chkNov.Location = new System.Drawing.Point(579, 24);
			this.chkNov.Name = "chkNov";
			this.chkNov.Size = new System.Drawing.Size(80, 16);
			this.chkNov.TabIndex = 20;
			this.chkNov.Text = "November";
			this.chkNov.UseVisualStyleBackColor = true;
			// 
			// chkOct
			// 
			this.chkOct.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.chkOct.Location = new System.Drawing.Point(450, 55);
			this.chkOct.Name = "chkOct";
			this.chkOct.Size = new System.Drawing.Size(80, 16);
			this.chkOct.TabIndex = 19;
			this.chkOct.Text = "October";
			this.chkOct.UseVisualStyleBackColor = true;
			// 
			// chkSep
			// 
			this.chkSep.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.chkSep.Location = new System.Drawing.Point(450, 24);
			this.chkSep.Name = "chkSep";
			this.chkSep.Size = new System.Drawing.Size(80, 16);
			this.chkSep.TabIndex = 18;
			this.chkSep.Text = "September";
			this.chkSep.UseVisualStyleBackColor = true;
			// 
			// chkAug
			// 
			this.chkAug.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.chkAug.Location = new System.Drawing.Point(334, 55);
			this.chkAug.Name = "chkAug";
			this.chkAug.Size = new System.Drawing.Size(80, 16);
			this.chkAug.TabIndex = 17;
			this.chkAug.Text = "August";
			this.chkAug.UseVisualStyleBackColor = true;
			// 
			// chkJul
			// 
			this.chkJul.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.chkJul.Location = new System.Drawing.Point(334, 24);
			this.chkJul.Name = "chkJul";
			this.chkJul.Size = new System.Drawing.Size(80, 16);
			this.chkJul.TabIndex = 16;
			this.chkJul.Text = "July";
			this.chkJul.UseVisualStyleBackColor = true;
			// 
			// chkJun
			// 
			this.chkJun.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.chkJun.Location = new System.Drawing.Point(226, 55);
			this.chkJun.Name = "chkJun";
			this.chkJun.Size = new System.Drawing.Size(80, 16);
			this.chkJun.TabIndex = 15;
			this.chkJun.Text = "June";
			this.chkJun.UseVisualStyleBackColor = true;
			// 
			// chkMay
			// 
			this.chkMay.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.chkMay.Location = new System.Drawing.Point(226, 24);
			this.chkMay.Name = "chkMay";
			this.chkMay.Size = new System.Drawing.Size(80, 16);
			this.chkMay.TabIndex = 14;
			this.chkMay.Text = "May";
			this.chkMay.UseVisualStyleBackColor = true;
			// 
			// chkApr
			// 
			this.chkApr.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.chkApr.Location = new System.Drawing.Point(118, 55);
			this.chkApr.Name = "chkApr";
			this.chkApr.Size = new System.Drawing.Size(80, 16);
			this.chkApr.TabIndex = 13;
			this.chkApr.Text = "April";
			this.chkApr.UseVisualStyleBackColor = true;
			// 
			// chkMar
			// 
			this.chkMar.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.chkMar.Location = new System.Drawing.Point(118, 24);
			this.chkMar.Name = "chkMar";
			this.chkMar.Size = new System.Drawing.Size(80, 16);
			this.chkMar.TabIndex = 12;
			this.chkMar.Text = "March";
			this.chkMar.UseVisualStyleBackColor = true;
			// 
			// chkFeb
			// 
			this.chkFeb.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.chkFeb.Location = new System.Drawing.Point(16, 55);
			this.chkFeb.Name = "chkFeb";
			this.chkFeb.Size = new System.Drawing.Size(80, 16);
			this.chkFeb.TabIndex = 11;
			this.chkFeb.Text = "February";
			this.chkFeb.UseVisualStyleBackColor = true;
			// 
			// chkJan
			// 
			this.chkJan.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.chkJan.Location = new System.Drawing.Point(16, 24);
			this.chkJan.Name = "chkJan";
			this.chkJan.Size = new System.Drawing.Size(80, 16);
			this.chkJan.TabIndex = 10;
			this.chkJan.Text = "January";
			this.chkJan.UseVisualStyleBackColor = true;
			// 
			// GBweekly
			// 
			this.GBweekly.Controls.Add(this.chkSun);
			this.GBweekly.Controls.Add(this.chkSat);
			this.GBweekly.Controls.Add(this.chkFri);
			this.GBweekly.Controls.Add(this.chkThu);
			this.GBweekly.Controls.Add(this.chkWed);
			this.GBweekly.Controls.Add(this.chkTue);
			this.GBweekly.Controls.Add(this.chkMon);
			this.GBweekly.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.GBweekly.Location = new System.Drawing.Point(3, 32);
			this.GBweekly.Name = "GBweekly";
			this.GBweekly.Size = new System.Drawing.Size(686, 88);
			this.GBweekly.TabIndex = 43;
			this.GBweekly.TabStop = false;
			this.GBweekly.Text = "Weekly";
			// 
			// chkSun
			// 
			this.chkSun.AutoSize = true;
			this.chkSun.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.chkSun.Location = new System.Drawing.Point(610, 36);
			this.chkSun.Name = "chkSun";
			this.chkSun.Size = new System.Drawing.Size(68, 18);
			this.chkSun.TabIndex = 29;
			this.chkSun.Text = "Sunday";
			this.chkSun.UseVisualStyleBackColor = true;
			// 
			// chkSat
			// 
			this.chkSat.AutoSize = true;
			this.chkSat.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.chkSat.Location = new System.Drawing.Point(512, 36);
			this.chkSat.Name = "chkSat";
			this.chkSat.Size = new System.Drawing.Size(74, 18);
			this.chkSat.TabIndex = 28;
			this.chkSat.Text = "Saturday";
			this.chkSat.UseVisualStyleBackColor = true;
			// 
			// chkFri
			// 
			this.chkFri.AutoSize = true;
			this.chkFri.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.chkFri.Location = new System.Drawing.Point(428, 36);
			this.chkFri.Name = "chkFri";
			this.chkFri.Size = new System.Drawing.Size(60, 18);
			this.chkFri.TabIndex = 27;
			this.chkFri.Text = "Friday";
			this.chkFri.UseVisualStyleBackColor = true;
			// 
			// chkThu
			// 
			this.chkThu.AutoSize = true;
			this.chkThu.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.chkThu.Location = new System.Drawing.Point(328, 36);
			this.chkThu.Name = "chkThu";
			this.chkThu.Size = new System.Drawing.Size(76, 18);
			this.chkThu.TabIndex = 26;
			this.chkThu.Text = "Thursday";
			this.chkThu.UseVisualStyleBackColor = true;
			// 
			// chkWed
			// 
			this.chkWed.AutoSize = true;
			this.chkWed.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.chkWed.Location = new System.Drawing.Point(215, 36);
			this.chkWed.Name = "chkWed";
			this.chkWed.Size = new System.Drawing.Size(89, 18);
			this.chkWed.TabIndex = 25;
			this.chkWed.Text = "Wednesday";
			this.chkWed.UseVisualStyleBackColor = true;
			// 
			// chkTue
			// 
			this.chkTue.AutoSize = true;
			this.chkTue.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.chkTue.Location = new System.Drawing.Point(118, 36);
			this.chkTue.Name = "chkTue";
			this.chkTue.Size = new System.Drawing.Size(73, 18);
			this.chkTue.TabIndex = 24;
			this.chkTue.Text = "Tuesday";
			this.chkTue.UseVisualStyleBackColor = true;
			// 
			// chkMon
			// 
			this.chkMon.AutoSize = true;
			this.chkMon.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.chkMon.Location = new System.Drawing.Point(24, 36);
			this.chkMon.Name = "chkMon";
			this.chkMon.Size = new System.Drawing.Size(70, 18);
			this.chkMon.TabIndex = 23;
			this.chkMon.Text = "Monday";
			this.chkMon.UseVisualStyleBackColor = true;
			// 
			// GBdaily
			// 
			this.GBdaily.Controls.Add(this.lblDaily);
			this.GBdaily.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.GBdaily.Location = new System.Drawing.Point(3, 32);
			this.GBdaily.Name = "GBdaily";
			this.GBdaily.Size = new System.Drawing.Size(690, 88);
			this.GBdaily.TabIndex = 42;
			this.GBdaily.TabStop = false;
			this.GBdaily.Text = "Daily";
			// 
			// lblDaily
			// 
			this.lblDaily.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.lblDaily.Location = new System.Drawing.Point(74, 41);
			this.lblDaily.Name = "lblDaily";
			this.lblDaily.Size = new System.Drawing.Size(543, 20);
			this.lblDaily.TabIndex = 12;
			this.lblDaily.Text = "For daily schedule please select start and stop time. For weekly and monthly sche" +
    "dules select days or months also.";
			// 
			// lblFreq
			// 
			this.lblFreq.AutoSize = true;
			this.lblFreq.Location = new System.Drawing.Point(2, 7);
			this.lblFreq.Name = "lblFreq";
			this.lblFreq.Size = new System.Drawing.Size(105, 13);
			this.lblFreq.TabIndex = 44;
			this.lblFreq.Text = "Schedule Frequency";
			// 
			// btnAddSchedule
			// 
			this.btnAddSchedule.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnAddSchedule.Location = new System.Drawing.Point(552, 127);
			this.btnAddSchedule.Name = "btnAddSchedule";
			this.btnAddSchedule.Size = new System.Drawing.Size(141, 21);
			this.btnAddSchedule.TabIndex = 41;
			this.btnAddSchedule.Text = "Add &Schedule";
			this.btnAddSchedule.UseVisualStyleBackColor = true;
			this.btnAddSchedule.Click += new System.EventHandler(this.btnAddSchedule_Click);
			// 
			// cmbSchedule
			// 
			this.cmbSchedule.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbSchedule.FormattingEnabled = true;
			this.cmbSchedule.Items.AddRange(new object[] {
            "Daily",
            "Weekly",
            "Monthly"});
			this.cmbSchedule.Location = new System.Drawing.Point(134, 5);
			this.cmbSchedule.Name = "cmbSchedule";
			this.cmbSchedule.Size = new System.Drawing.Size(148, 21);
			this.cmbSchedule.TabIndex = 40;
			this.cmbSchedule.Tag = "4";
			this.cmbSchedule.SelectedIndexChanged += new System.EventHandler(this.cmbSchedule_SelectedIndexChanged);
			// 
			// pnlType
			// 
			this.pnlType.Controls.Add(this.lblType);
			this.pnlType.Controls.Add(this.rbCustomAllowed);
			this.pnlType.Controls.Add(this.rbON);
			this.pnlType.Location = new System.Drawing.Point(8, 43);
			this.pnlType.Name = "pnlType";
			this.pnlType.Size = new System.Drawing.Size(687, 34);
			this.pnlType.TabIndex = 40;
			// 
			// lblType
			// 
			this.lblType.AutoSize = true;
			this.lblType.Location = new System.Drawing.Point(0, 11);
			this.lblType.Name = "lblType";
			this.lblType.Size = new System.Drawing.Size(79, 13);
			this.lblType.TabIndex = 40;
			this.lblType.Text = "Schedule Type";
			// 
			// rbCustomAllowed
			// 
			this.rbCustomAllowed.AutoSize = true;
			this.rbCustomAllowed.Location = new System.Drawing.Point(311, 9);
			this.rbCustomAllowed.Name = "rbCustomAllowed";
			this.rbCustomAllowed.Size = new System.Drawing.Size(138, 17);
			this.rbCustomAllowed.TabIndex = 39;
			this.rbCustomAllowed.Text = "Custom Allowed List ON";
			this.rbCustomAllowed.UseVisualStyleBackColor = true;
			// 
			// rbON
			// 
			this.rbON.AutoSize = true;
			this.rbON.Checked = true;
			this.rbON.Location = new System.Drawing.Point(130, 9);
			this.rbON.Name = "rbON";
			this.rbON.Size = new System.Drawing.Size(80, 17);
			this.rbON.TabIndex = 38;
			this.rbON.TabStop = true;
			this.rbON.Text = "Internet ON";
			this.rbON.UseVisualStyleBackColor = true;
			// 
			// lblSchTime
			// 
			this.lblSchTime.AutoSize = true;
			this.lblSchTime.Location = new System.Drawing.Point(8, 24);
			this.lblSchTime.Name = "lblSchTime";
			this.lblSchTime.Size = new System.Drawing.Size(78, 13);
			this.lblSchTime.TabIndex = 36;
			this.lblSchTime.Text = "Schedule Time";
			// 
			// DTPStop
			// 
			this.DTPStop.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
			this.DTPStop.Location = new System.Drawing.Point(372, 19);
			this.DTPStop.Name = "DTPStop";
			this.DTPStop.ShowUpDown = true;
			this.DTPStop.Size = new System.Drawing.Size(87, 20);
			this.DTPStop.TabIndex = 7;
			this.DTPStop.Value = new System.DateTime(2005, 3, 10, 17, 46, 0, 0);
			// 
			// lblStopTime
			// 
			this.lblStopTime.AutoSize = true;
			this.lblStopTime.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.lblStopTime.Location = new System.Drawing.Point(319, 22);
			this.lblStopTime.Name = "lblStopTime";
			this.lblStopTime.Size = new System.Drawing.Size(55, 13);
			this.lblStopTime.TabIndex = 8;
			this.lblStopTime.Text = "Stop Time";
			// 
			// DTPStart
			// 
			this.DTPStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
			this.DTPStart.Location = new System.Drawing.Point(192, 19);
			this.DTPStart.Name = "DTPStart";
			this.DTPStart.ShowUpDown = true;
			this.DTPStart.Size = new System.Drawing.Size(87, 20);
			this.DTPStart.TabIndex = 6;
			this.DTPStart.Value = new System.DateTime(2005, 3, 10, 17, 46, 0, 0);
			// 
			// lblStartTime
			// 
			this.lblStartTime.AutoSize = true;
			this.lblStartTime.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.lblStartTime.Location = new System.Drawing.Point(139, 22);
			this.lblStartTime.Name = "lblStartTime";
			this.lblStartTime.Size = new System.Drawing.Size(55, 13);
			this.lblStartTime.TabIndex = 1;
			this.lblStartTime.Tag = "7";
			this.lblStartTime.Text = "Start Time";
			// 
			// PanelAdd
			// 
			this.PanelAdd.Controls.Add(this.GBAdd);
			this.PanelAdd.Location = new System.Drawing.Point(-1, 234);
			this.PanelAdd.Name = "PanelAdd";
			this.PanelAdd.Size = new System.Drawing.Size(724, 239);
			this.PanelAdd.TabIndex = 4;
			this.PanelAdd.Visible = false;
			// 
			// PBScheduler
			// 
			this.PBScheduler.Image = global::BrowseControl.Properties.Resources.scheduler32;
			this.PBScheduler.Location = new System.Drawing.Point(8, 8);
			this.PBScheduler.Name = "PBScheduler";
			this.PBScheduler.Size = new System.Drawing.Size(35, 35);
			this.PBScheduler.TabIndex = 43;
			this.PBScheduler.TabStop = false;
			// 
			// PBAppScheduler
			// 
			this.PBAppScheduler.Image = global::BrowseControl.Properties.Resources.Appsch_New3;
			this.PBAppScheduler.Location = new System.Drawing.Point(8, 8);
			this.PBAppScheduler.Name = "PBAppScheduler";
			this.PBAppScheduler.Size = new System.Drawing.Size(35, 35);
			this.PBAppScheduler.TabIndex = 11;
			this.PBAppScheduler.TabStop = false;
			// 
			// frmScheduler
			// 
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
			this.ClientSize = new System.Drawing.Size(720, 504);
			this.Controls.Add(this.PBScheduler);
			this.Controls.Add(this.lblScheduler);
			this.Controls.Add(this.lnkHelp);
			this.Controls.Add(this.PBAppScheduler);
			this.Controls.Add(this.gpList);
			this.Controls.Add(this.btnClear);
			this.Controls.Add(this.btnSchedule);
			this.Controls.Add(this.GroupBoxLabel);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnApply);
			this.Controls.Add(this.PanelAdd);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.KeyPreview = true;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmScheduler";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Scheduler";
			this.Load += new System.EventHandler(this.frmScheduler_Load);
			this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmScheduler_FormClosed);
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmScheduler_FormClosing);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmScheduler_KeyDown);
            this.GroupBoxLabel.ResumeLayout(false);
			this.GroupBoxLabel.PerformLayout();
			this.gpList.ResumeLayout(false);
			this.cMnuList.ResumeLayout(false);
			this.GBAdd.ResumeLayout(false);
			this.GBAdd.PerformLayout();
			this.pnlAddSch.ResumeLayout(false);
			this.pnlAddSch.PerformLayout();
			this.GBMonthly.ResumeLayout(false);
			this.GBweekly.ResumeLayout(false);
			this.GBweekly.PerformLayout();
			this.GBdaily.ResumeLayout(false);
			this.pnlType.ResumeLayout(false);
			this.pnlType.PerformLayout();
			this.PanelAdd.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.PBScheduler)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.PBAppScheduler)).EndInit();
			this.ResumeLayout(false);

		}

    }
}
