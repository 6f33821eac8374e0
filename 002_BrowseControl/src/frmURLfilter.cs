/*
 * Keeps a master URL list for the selected category and lets an administrator sort its entries
 * into a group's allowed and blocked lists, or into a schedule's custom allowed list when
 * blnCustom is set before the form loads. Every database change goes through one urlFiltering
 * instance, and the three ListViews only mirror the calls that reported success. Load fills the
 * category combo, then a one-shot timer selects the first category, and that selection's change
 * handler loads all the lists. Move, import and remove handlers share a progress overlay, a cancel
 * flag and a running count. Each successful edit sets a pending flag that Apply, or closing the
 * form, turns into a URL command sent to clients.
 */
using Microsoft.VisualBasic;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace BrowseControl
{
	/// <summary>
	/// Before showing the form, set m_intURLGroup, or set blnCustom with m_intCustomSCHid, and fill
	/// txtGroupName. Once Apply has run, blnChange holds whether any change was pending at that
	/// moment; closing with changes pending sets it too.
	/// </summary>
	public class frmURLfilter : System.Windows.Forms.Form
	{
		/// <summary>
		/// Owns the tooltip, timer, context menu and image list created in InitializeComponent, so
		/// Dispose releases them together.
		/// </summary>
		private System.ComponentModel.IContainer components;
		#region "Windows Form Designer generated code"
		/// <summary>
		/// The designer's component container is released only on explicit disposal. The base form
		/// then releases its controls and window handle.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if ((components != null))
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// The allowed and blocked export handlers share this dialog. Each resets Filter and Title
		/// before showing it.
		/// </summary>
		private System.Windows.Forms.SaveFileDialog SFD;
		private System.Windows.Forms.ToolTip ToolTipURL;
		/// <summary>
		/// The allowed and blocked import handlers share this dialog. Each resets Filter and Title
		/// before showing it.
		/// </summary>
		private System.Windows.Forms.OpenFileDialog OFD;


        /// <summary>
        /// A one-shot timer. Its Tick handler disables it first, so the first category selection
        /// and the list load it triggers run only once per form load.
        /// </summary>
        private System.Windows.Forms.Timer TmrInitial;
        private System.Windows.Forms.ContextMenuStrip cMnuList;
        private System.Windows.Forms.ToolStripMenuItem mnuRemove;
        private System.Windows.Forms.Panel pnlURL;
        private System.Windows.Forms.PictureBox PBURL;
        private System.Windows.Forms.Button btnManage;
        private System.Windows.Forms.Label lblUrl;
        private System.Windows.Forms.ComboBox cmbCategory;
        private System.Windows.Forms.CheckBox chkEnable;
        private System.Windows.Forms.LinkLabel lnkHelp;
        private System.Windows.Forms.Button btnMoveTo;
        private System.Windows.Forms.Button btnCopy;
        private System.Windows.Forms.Button btnOk;
        private System.Windows.Forms.GroupBox GBtitle;
        /// <summary>
        /// Public so code outside the form can set the group name shown in the header. Nothing in
        /// this form writes it.
        /// </summary>
        public System.Windows.Forms.TextBox txtGroupName;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Button btnMoveBack;
        private System.Windows.Forms.TabControl tabURL;
        private System.Windows.Forms.TabPage taburlfilter;
        private System.Windows.Forms.Button btnRemove;
        private System.Windows.Forms.Button btnAdd;
        private System.Windows.Forms.TextBox txtURL;
        private System.Windows.Forms.Label label2;
        /// <summary>
        /// The master list for the selected category. Its items use image 2. Items moved into the
        /// allowed list get image 0, and items moved into the blocked list get image 1.
        /// </summary>
        private System.Windows.Forms.ListView lvwURL;
        private System.Windows.Forms.ColumnHeader CHurl;
        private System.Windows.Forms.TabControl TabBW;
        private System.Windows.Forms.TabPage tabWhite;
        private System.Windows.Forms.Button btnExpWhite;
        private System.Windows.Forms.Button btnImpWhite;
        /// <summary>
        /// The group's allowed list, or the schedule's custom allowed list in custom mode.
        /// </summary>
        private System.Windows.Forms.ListView lvwWhite;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.TabPage tabBlack;
        private System.Windows.Forms.Button btnExpBlack;
        private System.Windows.Forms.Button btnImpBlack;
        /// <summary>
        /// The group's blocked list. Load removes its tab in custom mode, so this list stays unused
        /// there.
        /// </summary>
        private System.Windows.Forms.ListView lvwBlack;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        /// <summary>
        /// Image order matters: handlers create items with index 0 for allowed, 1 for blocked and 2
        /// for master-list entries, matching the key names set in InitializeComponent.
        /// </summary>
        private System.Windows.Forms.ImageList ilsURL;
        private System.Windows.Forms.Button btnApply;
        /// <summary>
        /// An overlay shown while long operations run. It is added to the form, not to pnlURL, so
        /// disabling pnlURL leaves btnCancel clickable. Because it is added before pnlURL, it sits
        /// in front of pnlURL.
        /// </summary>
        internal System.Windows.Forms.Panel PnlLoading;
        internal System.Windows.Forms.GroupBox GBLoading;
        internal System.Windows.Forms.Button btnCancel;
        internal System.Windows.Forms.Label lblLoading;
        /// <summary>
        /// Shows the running count during long operations, refreshed every m_cINTURLLIMIT items.
        /// </summary>
        internal System.Windows.Forms.Label lblURLcount;

        /// <summary>
        /// Builds the layout and wires every handler. KeyPreview is true, so frmURLfilter_KeyDown
        /// sees Escape before the focused control does.
        /// </summary>
        private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmURLfilter));
            this.SFD = new System.Windows.Forms.SaveFileDialog();
            this.ToolTipURL = new System.Windows.Forms.ToolTip(this.components);
            this.OFD = new System.Windows.Forms.OpenFileDialog();
            this.TmrInitial = new System.Windows.Forms.Timer(this.components);
            this.cMnuList = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.mnuRemove = new System.Windows.Forms.ToolStripMenuItem();
            this.pnlURL = new System.Windows.Forms.Panel();
            this.btnApply = new System.Windows.Forms.Button();
            this.PBURL = new System.Windows.Forms.PictureBox();
            this.btnManage = new System.Windows.Forms.Button();
            this.lblUrl = new System.Windows.Forms.Label();
            this.cmbCategory = new System.Windows.Forms.ComboBox();
            this.chkEnable = new System.Windows.Forms.CheckBox();
            this.lnkHelp = new System.Windows.Forms.LinkLabel();
            this.btnCopy = new System.Windows.Forms.Button();
            this.btnOk = new System.Windows.Forms.Button();
            this.GBtitle = new System.Windows.Forms.GroupBox();
            this.txtGroupName = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.tabURL = new System.Windows.Forms.TabControl();
            this.taburlfilter = new System.Windows.Forms.TabPage();
            this.btnRemove = new System.Windows.Forms.Button();
            this.btnAdd = new System.Windows.Forms.Button();
            this.txtURL = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.lvwURL = new System.Windows.Forms.ListView();
            this.CHurl = new System.Windows.Forms.ColumnHeader();
            this.ilsURL = new System.Windows.Forms.ImageList(this.components);
            this.TabBW = new System.Windows.Forms.TabControl();
            this.tabWhite = new System.Windows.Forms.TabPage();
            this.btnExpWhite = new System.Windows.Forms.Button();
            this.btnImpWhite = new System.Windows.Forms.Button();
            this.lvwWhite = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.tabBlack = new System.Windows.Forms.TabPage();
            this.btnExpBlack = new System.Windows.Forms.Button();
            this.btnImpBlack = new System.Windows.Forms.Button();
            this.lvwBlack = new System.Windows.Forms.ListView();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.btnMoveBack = new System.Windows.Forms.Button();
            this.btnMoveTo = new System.Windows.Forms.Button();
            this.PnlLoading = new System.Windows.Forms.Panel();
            this.GBLoading = new System.Windows.Forms.GroupBox();
            this.btnCancel = new System.Windows.Forms.Button();
            this.lblLoading = new System.Windows.Forms.Label();
            this.lblURLcount = new System.Windows.Forms.Label();
            this.cMnuList.SuspendLayout();
            this.pnlURL.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PBURL)).BeginInit();
            this.GBtitle.SuspendLayout();
            this.tabURL.SuspendLayout();
            this.taburlfilter.SuspendLayout();
            this.TabBW.SuspendLayout();
            this.tabWhite.SuspendLayout();
            this.tabBlack.SuspendLayout();
            this.PnlLoading.SuspendLayout();
            this.GBLoading.SuspendLayout();
            this.SuspendLayout();
            // 
            // ToolTipURL
            // 
            this.ToolTipURL.AutoPopDelay = 5000;
            this.ToolTipURL.InitialDelay = 100;
            this.ToolTipURL.ReshowDelay = 100;
            // 
            // TmrInitial
            // 
            this.TmrInitial.Tick += new System.EventHandler(this.TmrInitial_Tick);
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
            // pnlURL
            // 
            this.pnlURL.Controls.Add(this.btnApply);
            this.pnlURL.Controls.Add(this.PBURL);
            this.pnlURL.Controls.Add(this.btnManage);
            this.pnlURL.Controls.Add(this.lblUrl);
            this.pnlURL.Controls.Add(this.cmbCategory);
            this.pnlURL.Controls.Add(this.chkEnable);
            this.pnlURL.Controls.Add(this.lnkHelp);
            this.pnlURL.Controls.Add(this.btnCopy);
            this.pnlURL.Controls.Add(this.btnOk);
            this.pnlURL.Controls.Add(this.GBtitle);
            this.pnlURL.Controls.Add(this.tabURL);
            this.pnlURL.Controls.Add(this.TabBW);
            this.pnlURL.Controls.Add(this.btnMoveBack);
            this.pnlURL.Controls.Add(this.btnMoveTo);
            this.pnlURL.Location = new System.Drawing.Point(-1, -1);
            this.pnlURL.Name = "pnlURL";
            this.pnlURL.Size = new System.Drawing.Size(702, 495);
            this.pnlURL.TabIndex = 35;
            // 
            // btnApply
            // 
            this.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnApply.Location = new System.Drawing.Point(569, 456);
            this.btnApply.Name = "btnApply";
            this.btnApply.Size = new System.Drawing.Size(110, 20);
            this.btnApply.TabIndex = 17;
            this.btnApply.Text = "Apply to Clients";
            this.btnApply.UseVisualStyleBackColor = true;
            this.btnApply.Click += new System.EventHandler(this.btnApply_Click);
            // 
            // PBURL
            // 
            this.PBURL.Image = global::BrowseControl.Properties.Resources.urlFilter32;
            this.PBURL.Location = new System.Drawing.Point(7, 8);
            this.PBURL.Name = "PBURL";
            this.PBURL.Size = new System.Drawing.Size(41, 34);
            this.PBURL.TabIndex = 42;
            this.PBURL.TabStop = false;
            // 
            // btnManage
            // 
            this.btnManage.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnManage.Location = new System.Drawing.Point(199, 79);
            this.btnManage.Name = "btnManage";
            this.btnManage.Size = new System.Drawing.Size(106, 21);
            this.btnManage.TabIndex = 37;
            this.btnManage.TabStop = false;
            this.btnManage.Text = "Manage &Category";
            this.btnManage.UseVisualStyleBackColor = true;
            this.btnManage.Visible = false;
            // 
            // lblUrl
            // 
            this.lblUrl.AutoSize = true;
            this.lblUrl.Location = new System.Drawing.Point(54, 12);
            this.lblUrl.Name = "lblUrl";
            this.lblUrl.Size = new System.Drawing.Size(480, 13);
            this.lblUrl.TabIndex = 44;
            this.lblUrl.Text = "URL Filter allows access to URLs in the Allowed List and denies access to URLs in" +
    " the Blocked List.";
            // 
            // cmbCategory
            // 
            this.cmbCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbCategory.Location = new System.Drawing.Point(76, 78);
            this.cmbCategory.Name = "cmbCategory";
            this.cmbCategory.Size = new System.Drawing.Size(121, 21);
            this.cmbCategory.TabIndex = 36;
            this.cmbCategory.Visible = false;
            this.cmbCategory.SelectedIndexChanged += new System.EventHandler(this.cmbCategory_SelectedIndexChanged);
            // 
            // chkEnable
            // 
            this.chkEnable.CheckAlign = System.Drawing.ContentAlignment.TopRight;
            this.chkEnable.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.chkEnable.Location = new System.Drawing.Point(568, 80);
            this.chkEnable.Name = "chkEnable";
            this.chkEnable.Size = new System.Drawing.Size(109, 18);
            this.chkEnable.TabIndex = 14;
            this.chkEnable.Text = "Enable URL Filter  ";
            this.chkEnable.TextAlign = System.Drawing.ContentAlignment.TopRight;
            this.chkEnable.UseVisualStyleBackColor = true;
            this.chkEnable.Click += new System.EventHandler(this.chkEnable_Click);
            // 
            // lnkHelp
            // 
            this.lnkHelp.AutoSize = true;
            this.lnkHelp.Location = new System.Drawing.Point(5, 463);
            this.lnkHelp.Name = "lnkHelp";
            this.lnkHelp.Size = new System.Drawing.Size(29, 13);
            this.lnkHelp.TabIndex = 5;
            this.lnkHelp.TabStop = true;
            this.lnkHelp.Text = "Help";
            this.lnkHelp.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkHelp_LinkClicked);
            // 
            // btnCopy
            // 
            this.btnCopy.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnCopy.Location = new System.Drawing.Point(366, 456);
            this.btnCopy.Name = "btnCopy";
            this.btnCopy.Size = new System.Drawing.Size(106, 20);
            this.btnCopy.TabIndex = 15;
            this.btnCopy.Text = "&Copy URL Filter";
            this.btnCopy.UseVisualStyleBackColor = true;
            this.btnCopy.Click += new System.EventHandler(this.btnCopy_Click);
            // 
            // btnOk
            // 
            this.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnOk.Location = new System.Drawing.Point(476, 456);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(89, 20);
            this.btnOk.TabIndex = 16;
            this.btnOk.Text = "OK";
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // GBtitle
            // 
            this.GBtitle.Controls.Add(this.txtGroupName);
            this.GBtitle.Controls.Add(this.label1);
            this.GBtitle.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.GBtitle.Location = new System.Drawing.Point(8, 40);
            this.GBtitle.Name = "GBtitle";
            this.GBtitle.Size = new System.Drawing.Size(671, 32);
            this.GBtitle.TabIndex = 33;
            this.GBtitle.TabStop = false;
            // 
            // txtGroupName
            // 
            this.txtGroupName.BackColor = System.Drawing.SystemColors.Control;
            this.txtGroupName.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtGroupName.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtGroupName.ForeColor = System.Drawing.Color.Firebrick;
            this.txtGroupName.Location = new System.Drawing.Point(55, 13);
            this.txtGroupName.MaxLength = 30;
            this.txtGroupName.Name = "txtGroupName";
            this.txtGroupName.Size = new System.Drawing.Size(331, 13);
            this.txtGroupName.TabIndex = 34;
            this.txtGroupName.TabStop = false;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.ForeColor = System.Drawing.Color.DarkGoldenrod;
            this.label1.Location = new System.Drawing.Point(8, 12);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(45, 13);
            this.label1.TabIndex = 11;
            this.label1.Text = "Group:";
            // 
            // tabURL
            // 
            this.tabURL.Controls.Add(this.taburlfilter);
            this.tabURL.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tabURL.Location = new System.Drawing.Point(8, 79);
            this.tabURL.Name = "tabURL";
            this.tabURL.SelectedIndex = 0;
            this.tabURL.Size = new System.Drawing.Size(312, 368);
            this.tabURL.TabIndex = 0;
            // 
            // taburlfilter
            // 
            this.taburlfilter.BackColor = System.Drawing.SystemColors.Control;
            this.taburlfilter.Controls.Add(this.btnRemove);
            this.taburlfilter.Controls.Add(this.btnAdd);
            this.taburlfilter.Controls.Add(this.txtURL);
            this.taburlfilter.Controls.Add(this.label2);
            this.taburlfilter.Controls.Add(this.lvwURL);
            this.taburlfilter.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.taburlfilter.Location = new System.Drawing.Point(4, 22);
            this.taburlfilter.Name = "taburlfilter";
            this.taburlfilter.Padding = new System.Windows.Forms.Padding(3);
            this.taburlfilter.Size = new System.Drawing.Size(304, 342);
            this.taburlfilter.TabIndex = 0;
            this.taburlfilter.Text = "URL List";
            // 
            // btnRemove
            // 
            this.btnRemove.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnRemove.Location = new System.Drawing.Point(237, 315);
            this.btnRemove.Name = "btnRemove";
            this.btnRemove.Size = new System.Drawing.Size(60, 20);
            this.btnRemove.TabIndex = 4;
            this.btnRemove.Text = "&Remove";
            this.btnRemove.UseVisualStyleBackColor = true;
            this.btnRemove.Click += new System.EventHandler(this.btnRemove_Click);
            // 
            // btnAdd
            // 
            this.btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnAdd.Location = new System.Drawing.Point(181, 315);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(52, 20);
            this.btnAdd.TabIndex = 3;
            this.btnAdd.Text = "&Add";
            this.btnAdd.UseVisualStyleBackColor = true;
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // txtURL
            // 
            this.txtURL.Location = new System.Drawing.Point(7, 315);
            this.txtURL.Name = "txtURL";
            this.txtURL.Size = new System.Drawing.Size(168, 20);
            this.txtURL.TabIndex = 2;
            this.txtURL.TextChanged += new System.EventHandler(this.txtURL_TextChanged);
            this.txtURL.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtURL_KeyDown);
            this.txtURL.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtURL_KeyPress);
            this.txtURL.Enter += new System.EventHandler(this.txtURL_Enter);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(4, 299);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(57, 13);
            this.label2.TabIndex = 6;
            this.label2.Text = "Enter URL";
            // 
            // lvwURL
            // 
            this.lvwURL.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.CHurl});
            this.lvwURL.FullRowSelect = true;
            this.lvwURL.GridLines = true;
            this.lvwURL.HideSelection = false;
            this.lvwURL.Location = new System.Drawing.Point(8, 8);
            this.lvwURL.Name = "lvwURL";
            this.lvwURL.Size = new System.Drawing.Size(288, 288);
            this.lvwURL.SmallImageList = this.ilsURL;
            this.lvwURL.TabIndex = 1;
            this.lvwURL.UseCompatibleStateImageBehavior = false;
            this.lvwURL.View = System.Windows.Forms.View.Details;
            this.lvwURL.Click += new System.EventHandler(this.lvwURL_Click);
            this.lvwURL.DoubleClick += new System.EventHandler(this.lvwURL_DoubleClick);
            this.lvwURL.KeyDown += new System.Windows.Forms.KeyEventHandler(this.lvwURL_KeyDown);
            this.lvwURL.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.lvwURL_KeyPress);
            this.lvwURL.MouseMove += new System.Windows.Forms.MouseEventHandler(this.lvwURL_MouseMove);
            this.lvwURL.MouseUp += new System.Windows.Forms.MouseEventHandler(this.lvwURL_MouseUp);
            this.lvwURL.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.lvwURL_ColumnClick);
            // 
            // CHurl
            // 
            this.CHurl.Text = "URL";
            this.CHurl.Width = 283;
            // 
            // ilsURL
            // 
            this.ilsURL.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ilsURL.ImageStream")));
            this.ilsURL.TransparentColor = System.Drawing.Color.Transparent;
            this.ilsURL.Images.SetKeyName(0, "allowedURL16.png");
            this.ilsURL.Images.SetKeyName(1, "blockedURL16.png");
            this.ilsURL.Images.SetKeyName(2, "url16.png");
            // 
            // TabBW
            // 
            this.TabBW.Controls.Add(this.tabWhite);
            this.TabBW.Controls.Add(this.tabBlack);
            this.TabBW.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.TabBW.Location = new System.Drawing.Point(367, 79);
            this.TabBW.Name = "TabBW";
            this.TabBW.SelectedIndex = 0;
            this.TabBW.Size = new System.Drawing.Size(312, 368);
            this.TabBW.TabIndex = 7;
            // 
            // tabWhite
            // 
            this.tabWhite.BackColor = System.Drawing.SystemColors.Control;
            this.tabWhite.Controls.Add(this.btnExpWhite);
            this.tabWhite.Controls.Add(this.btnImpWhite);
            this.tabWhite.Controls.Add(this.lvwWhite);
            this.tabWhite.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tabWhite.Location = new System.Drawing.Point(4, 22);
            this.tabWhite.Name = "tabWhite";
            this.tabWhite.Padding = new System.Windows.Forms.Padding(3);
            this.tabWhite.Size = new System.Drawing.Size(304, 342);
            this.tabWhite.TabIndex = 0;
            this.tabWhite.Text = "Allowed List";
            // 
            // btnExpWhite
            // 
            this.btnExpWhite.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnExpWhite.Location = new System.Drawing.Point(222, 316);
            this.btnExpWhite.Name = "btnExpWhite";
            this.btnExpWhite.Size = new System.Drawing.Size(75, 20);
            this.btnExpWhite.TabIndex = 10;
            this.btnExpWhite.Text = "&Export";
            this.btnExpWhite.UseVisualStyleBackColor = true;
            this.btnExpWhite.Click += new System.EventHandler(this.btnExpWhite_Click);
            // 
            // btnImpWhite
            // 
            this.btnImpWhite.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnImpWhite.Location = new System.Drawing.Point(7, 316);
            this.btnImpWhite.Name = "btnImpWhite";
            this.btnImpWhite.Size = new System.Drawing.Size(75, 20);
            this.btnImpWhite.TabIndex = 9;
            this.btnImpWhite.Text = "&Import";
            this.btnImpWhite.UseVisualStyleBackColor = true;
            this.btnImpWhite.Click += new System.EventHandler(this.btnImpWhite_Click);
            // 
            // lvwWhite
            // 
            this.lvwWhite.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1});
            this.lvwWhite.FullRowSelect = true;
            this.lvwWhite.GridLines = true;
            this.lvwWhite.HideSelection = false;
            this.lvwWhite.Location = new System.Drawing.Point(8, 8);
            this.lvwWhite.Name = "lvwWhite";
            this.lvwWhite.Size = new System.Drawing.Size(288, 288);
            this.lvwWhite.SmallImageList = this.ilsURL;
            this.lvwWhite.TabIndex = 8;
            this.lvwWhite.UseCompatibleStateImageBehavior = false;
            this.lvwWhite.View = System.Windows.Forms.View.Details;
            this.lvwWhite.DoubleClick += new System.EventHandler(this.lvwWhite_DoubleClick);
            this.lvwWhite.KeyDown += new System.Windows.Forms.KeyEventHandler(this.lvwWhite_KeyDown);
            this.lvwWhite.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.lvwWhite_KeyPress);
            this.lvwWhite.MouseMove += new System.Windows.Forms.MouseEventHandler(this.lvwWhite_MouseMove);
            this.lvwWhite.MouseUp += new System.Windows.Forms.MouseEventHandler(this.lvwWhite_MouseUp);
            this.lvwWhite.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.lvwWhite_ColumnClick);
            // 
            // columnHeader1
            // 
            this.columnHeader1.Text = "URL";
            this.columnHeader1.Width = 283;
            // 
            // tabBlack
            // 
            this.tabBlack.BackColor = System.Drawing.SystemColors.Control;
            this.tabBlack.Controls.Add(this.btnExpBlack);
            this.tabBlack.Controls.Add(this.btnImpBlack);
            this.tabBlack.Controls.Add(this.lvwBlack);
            this.tabBlack.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tabBlack.Location = new System.Drawing.Point(4, 22);
            this.tabBlack.Name = "tabBlack";
            this.tabBlack.Size = new System.Drawing.Size(304, 342);
            this.tabBlack.TabIndex = 1;
            this.tabBlack.Text = "Blocked List";
            // 
            // btnExpBlack
            // 
            this.btnExpBlack.BackColor = System.Drawing.SystemColors.Control;
            this.btnExpBlack.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnExpBlack.Location = new System.Drawing.Point(222, 316);
            this.btnExpBlack.Name = "btnExpBlack";
            this.btnExpBlack.Size = new System.Drawing.Size(75, 20);
            this.btnExpBlack.TabIndex = 13;
            this.btnExpBlack.Text = "&Export";
            this.btnExpBlack.UseVisualStyleBackColor = true;
            this.btnExpBlack.Click += new System.EventHandler(this.btnExpBlack_Click);
            // 
            // btnImpBlack
            // 
            this.btnImpBlack.BackColor = System.Drawing.SystemColors.Control;
            this.btnImpBlack.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnImpBlack.Location = new System.Drawing.Point(7, 316);
            this.btnImpBlack.Name = "btnImpBlack";
            this.btnImpBlack.Size = new System.Drawing.Size(75, 20);
            this.btnImpBlack.TabIndex = 12;
            this.btnImpBlack.Text = "&Import";
            this.btnImpBlack.UseVisualStyleBackColor = true;
            this.btnImpBlack.Click += new System.EventHandler(this.btnImpBlack_Click);
            // 
            // lvwBlack
            // 
            this.lvwBlack.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader2});
            this.lvwBlack.FullRowSelect = true;
            this.lvwBlack.GridLines = true;
            this.lvwBlack.HideSelection = false;
            this.lvwBlack.Location = new System.Drawing.Point(8, 8);
            this.lvwBlack.Name = "lvwBlack";
            this.lvwBlack.Size = new System.Drawing.Size(288, 288);
            this.lvwBlack.SmallImageList = this.ilsURL;
            this.lvwBlack.TabIndex = 11;
            this.lvwBlack.UseCompatibleStateImageBehavior = false;
            this.lvwBlack.View = System.Windows.Forms.View.Details;
            this.lvwBlack.DoubleClick += new System.EventHandler(this.lvwBlack_DoubleClick);
            this.lvwBlack.KeyDown += new System.Windows.Forms.KeyEventHandler(this.lvwBlack_KeyDown);
            this.lvwBlack.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.lvwBlack_KeyPress);
            this.lvwBlack.MouseMove += new System.Windows.Forms.MouseEventHandler(this.lvwBlack_MouseMove);
            this.lvwBlack.MouseUp += new System.Windows.Forms.MouseEventHandler(this.lvwBlack_MouseUp);
            this.lvwBlack.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.lvwBlack_ColumnClick);
            // 
            // columnHeader2
            // 
            this.columnHeader2.Text = "URL";
            this.columnHeader2.Width = 283;
            // 
            // btnMoveBack
            // 
            this.btnMoveBack.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnMoveBack.Location = new System.Drawing.Point(326, 251);
            this.btnMoveBack.Name = "btnMoveBack";
            this.btnMoveBack.Size = new System.Drawing.Size(33, 21);
            this.btnMoveBack.TabIndex = 6;
            this.btnMoveBack.Text = "<<";
            this.btnMoveBack.UseVisualStyleBackColor = true;
            this.btnMoveBack.Click += new System.EventHandler(this.btnMoveBack_Click);
            // 
            // btnMoveTo
            // 
            this.btnMoveTo.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnMoveTo.Location = new System.Drawing.Point(326, 226);
            this.btnMoveTo.Name = "btnMoveTo";
            this.btnMoveTo.Size = new System.Drawing.Size(33, 21);
            this.btnMoveTo.TabIndex = 6;
            this.btnMoveTo.Text = ">>";
            this.btnMoveTo.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            this.btnMoveTo.UseVisualStyleBackColor = true;
            this.btnMoveTo.Click += new System.EventHandler(this.btnMoveTo_Click);
            // 
            // PnlLoading
            // 
            this.PnlLoading.BackColor = System.Drawing.Color.Transparent;
            this.PnlLoading.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.PnlLoading.Controls.Add(this.GBLoading);
            this.PnlLoading.Location = new System.Drawing.Point(236, 201);
            this.PnlLoading.Name = "PnlLoading";
            this.PnlLoading.Size = new System.Drawing.Size(214, 102);
            this.PnlLoading.TabIndex = 47;
            this.PnlLoading.Visible = false;
            // 
            // GBLoading
            // 
            this.GBLoading.BackColor = System.Drawing.SystemColors.Control;
            this.GBLoading.Controls.Add(this.btnCancel);
            this.GBLoading.Controls.Add(this.lblLoading);
            this.GBLoading.Controls.Add(this.lblURLcount);
            this.GBLoading.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.GBLoading.Location = new System.Drawing.Point(9, 3);
            this.GBLoading.Name = "GBLoading";
            this.GBLoading.Size = new System.Drawing.Size(195, 88);
            this.GBLoading.TabIndex = 27;
            this.GBLoading.TabStop = false;
            // 
            // btnCancel
            // 
            this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnCancel.Location = new System.Drawing.Point(59, 53);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 20);
            this.btnCancel.TabIndex = 30;
            this.btnCancel.TabStop = false;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // lblLoading
            // 
            this.lblLoading.BackColor = System.Drawing.SystemColors.Control;
            this.lblLoading.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblLoading.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblLoading.ForeColor = System.Drawing.Color.Firebrick;
            this.lblLoading.Location = new System.Drawing.Point(12, 28);
            this.lblLoading.Name = "lblLoading";
            this.lblLoading.Size = new System.Drawing.Size(96, 13);
            this.lblLoading.TabIndex = 28;
            this.lblLoading.Text = "Loading URLs";
            this.lblLoading.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // lblURLcount
            // 
            this.lblURLcount.BackColor = System.Drawing.SystemColors.Control;
            this.lblURLcount.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblURLcount.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblURLcount.ForeColor = System.Drawing.Color.Firebrick;
            this.lblURLcount.Location = new System.Drawing.Point(115, 28);
            this.lblURLcount.Name = "lblURLcount";
            this.lblURLcount.Size = new System.Drawing.Size(72, 13);
            this.lblURLcount.TabIndex = 29;
            // 
            // frmURLfilter
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(682, 479);
            this.Controls.Add(this.PnlLoading);
            this.Controls.Add(this.pnlURL);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmURLfilter";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "URL Filter";
            this.Load += new System.EventHandler(this.frmURLfilter_Load);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmURLfilter_FormClosed);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmURLfilter_FormClosing);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmURLfilter_KeyDown);
            this.cMnuList.ResumeLayout(false);
            this.pnlURL.ResumeLayout(false);
            this.pnlURL.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PBURL)).EndInit();
            this.GBtitle.ResumeLayout(false);
            this.GBtitle.PerformLayout();
            this.tabURL.ResumeLayout(false);
            this.taburlfilter.ResumeLayout(false);
            this.taburlfilter.PerformLayout();
            this.TabBW.ResumeLayout(false);
            this.tabWhite.ResumeLayout(false);
            this.tabBlack.ResumeLayout(false);
            this.PnlLoading.ResumeLayout(false);
            this.GBLoading.ResumeLayout(false);
            this.ResumeLayout(false);

		}
		#endregion
		#region "Declared variables"

		/// <summary>
		/// The single data-access object behind every load, insert, remove and filter-state call.
		/// Long loops also poll its checkInput() to detect cancellation.
		/// </summary>
		BrowseControl.cls.urlFiltering m_objURL = new BrowseControl.cls.urlFiltering();
		/// <summary>
		/// The column width used when a list holds 15 rows or fewer. Handlers switch back to it
		/// when the count drops below 16.
		/// </summary>
		int m_cINTNORMALCOLUMNWIDTH = 283;
		/// <summary>
		/// The width used once a list holds more than 15 rows. Each handler re-checks the counts of
		/// the lists it changed.
		/// </summary>
		int m_cINTADJUSTEDCOLUMNWIDTH = 266;
		/// <summary>
		/// Cleared by the timer tick when no category exists, at which point disableButtons has
		/// locked the editing controls.
		/// </summary>
		public bool m_blnValidCat = true;

		/// <summary>
		/// The per-category cap. MoveToCategroy re-queries the category's count before reassigning
		/// each URL.
		/// </summary>
		int m_cINTURLLIMITINCATEGORY = 10000;
		/// <summary>
		/// The progress label step. For example, with 250 items processed the label shows 100, then
		/// 200, and stays at 200, because only exact multiples update it.
		/// </summary>
		int m_cINTURLLIMIT = 100;
		/// <summary>
		/// Move and remove handlers show the overlay only when the selection is larger than this.
		/// In custom mode, a move of more than this many URLs into the allowed list is refused
		/// outright.
		/// </summary>
		int m_cINTURLMOVELIMIT = 50;
		/// <summary>
		/// The cancel flag: true means keep going. btnCancel sets it false, and loops stop once
		/// checkInput() returns true while it is false. Every long operation sets it back to true
		/// afterwards, so the next one does not start cancelled.
		/// </summary>
		bool m_blnURLload = true;

		/// <summary>
		/// The largest size of the custom allowed list. btnMoveTo_Click and btnImpWhite_Click check
		/// it against lvwWhite's count before each insert.
		/// </summary>
		int intCustomURLcount = 50;

		/// <summary>
		/// The item last under the mouse, shared by all three lists' MouseMove handlers. Tooltip
		/// text is rebuilt only when this changes.
		/// </summary>
		ListViewItem m_myitem = null;
		/// <summary>
		/// The pending-change flag. Moves, imports and filter toggles set it, and Apply clears it.
		/// If it is still set when the form closes, FormClosing sends the URL command.
		/// </summary>
		bool m_blnRemove;

		/// <summary>
		/// One sorter shared by all three lists, so its column and direction carry over from one
		/// list to another.
		/// </summary>
		BrowseControl.cls.ListViewColumnSorter m_lvwColumnSorter;
		/// <summary>
		/// The progress count, reset at the start of each long operation. It is passed by reference
		/// into the urlFiltering loaders, which update it themselves.
		/// </summary>
		int m_intTotalURLcount = 0;

		/// <summary>
		/// Set at the end of Load. Until then chkEnable_Click ignores clicks, and it stays false if
		/// Load threw earlier.
		/// </summary>
		bool blnLoaded = false;

		/// <summary>
		/// Must be set before Load. It switches the data source to schedule m_intCustomSCHid and
		/// hides the blocked list, the enable checkbox and the copy button.
		/// </summary>
		public bool blnCustom = false;
		/// <summary>
		/// Receives the value of m_blnRemove each time Apply runs, before the flag is cleared, and
		/// true when the form closes with changes pending.
		/// </summary>
		public bool blnChange = false;
		/// <summary>
		/// The group id used by every group-mode query and by the command sent to clients.
		/// </summary>
		public int m_intURLGroup = 0;
		/// <summary>
		/// The schedule id used only when blnCustom is true.
		/// </summary>
		public int m_intCustomSCHid = 0;
		#endregion
		#region "Constructor"
		/// <summary>
		/// Only builds the controls. The data is loaded later, by Load and the timer tick.
		/// </summary>
		public frmURLfilter()
		{
			InitializeComponent();
		}
		#endregion

		#region "Form events"
		/// <summary>
		/// Configures the form for group or custom mode, fills the categories, starts the load
		/// timer and applies permissions. Errors are logged and shown, and the form stays open.
		/// </summary>
		private void frmURLfilter_Load(System.Object sender, System.EventArgs e)
		{
			try {
                this.btnApply.Enabled = false;
				m_blnRemove = false;
				if (!blnCustom) {
					// Only group mode reads the stored filter state into chkEnable. Custom mode
					// hides the checkbox instead.
					decideURLfilterStatus();
				} else {
					lblUrl.Text = "URLs in the Custom Allowed List will be accessible during the specified schedule time.";
					// After this removal, TabBW holds only the allowed tab, so the tab-name checks
					// in the move handlers can only see "tabWhite" in custom mode.
					TabBW.TabPages.Remove(tabBlack);
					tabBlack.Hide();

					chkEnable.Visible = false;
					// The chained assignment gives the tab and the window the same caption.
					TabBW.TabPages[0].Text = this.Text = "Custom Allowed List";
                    btnCopy.Visible = false;
                    btnApply.Text = "Apply";
				}
				fillCategory();

				// Applies the same 15-row width rule used everywhere to whatever the lists hold at
				// this point.
				if (lvwURL.Items.Count > 15) {
					lvwURL.Columns[0].Width = m_cINTADJUSTEDCOLUMNWIDTH;
				}
				if (lvwWhite.Items.Count > 15) {
					lvwWhite.Columns[0].Width = m_cINTADJUSTEDCOLUMNWIDTH;
				}
				if (lvwBlack.Items.Count > 15) {
					lvwBlack.Columns[0].Width = m_cINTADJUSTEDCOLUMNWIDTH;
				}
				// Created here, before the timer starts, because LoadCategory and every sort
				// assign it to a list and must not get null.
				m_lvwColumnSorter = new BrowseControl.cls.ListViewColumnSorter();

				// Enabled after fillCategory so the tick can select index 0. The tick then runs
				// from the message loop after Load has returned.
				TmrInitial.Enabled = true;

				if (!blnCustom) {
					// Only role 1 is restricted by per-operation permissions. Code 11 gates Add
					// and the text box, 12 gates Remove, 13 both imports, 14 both exports, 15
					// Manage and 25 Copy.
					if (BrowseControl.comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR) {
						BrowseControl.cls.operations objOperations = new BrowseControl.cls.operations();
						string strOps = objOperations.getUserOperations(BrowseControl.comn.config.g_INTOPERATOR);

						// The permission string is fetched once and passed by reference to every
						// check that follows.
						if (!objOperations.allowedOperation(ref strOps, 11)) {
							btnAdd.Enabled = false;
							txtURL.Enabled = false;
						}
						if (!objOperations.allowedOperation(ref strOps, 12)) {
							btnRemove.Enabled = false;
						}
						if (!objOperations.allowedOperation(ref strOps, 13)) {
							btnImpBlack.Enabled = false;
							btnImpWhite.Enabled = false;
						}
						if (!objOperations.allowedOperation(ref strOps, 14)) {
							btnExpBlack.Enabled = false;
							btnExpWhite.Enabled = false;
						}
						if (!objOperations.allowedOperation(ref strOps, 15)) {
							btnManage.Enabled = false;
						}
						if (!objOperations.allowedOperation(ref strOps, 25)) {
							btnCopy.Enabled = false;
						}
						objOperations = null;
					}
				}

				// Set last, so the checkbox prompt works only once setup has finished. Focus goes
				// to the URL box for immediate typing.
				blnLoaded = true;
				txtURL.Focus();
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}
		/// <summary>
		/// Locks every editing control. The timer tick calls it when there is no category to load
		/// URLs for. Apply, OK and Copy are left as they are.
		/// </summary>
		public void disableButtons()
		{
			txtURL.Enabled = false;
			btnAdd.Enabled = false;
			btnRemove.Enabled = false;
			btnMoveTo.Enabled = false;
			btnMoveBack.Enabled = false;
			btnImpWhite.Enabled = false;
			btnImpBlack.Enabled = false;
			btnExpWhite.Enabled = false;
			btnExpBlack.Enabled = false;
			tabURL.Enabled = false;
			TabBW.Enabled = false;
			cmbCategory.Enabled = false;
			chkEnable.Enabled = false;
		}
		/// <summary>
		/// Reverses disableButtons. For role 1, Add, the text box, Remove, imports and exports
		/// follow the permission string; for other roles they are all enabled. The move buttons,
		/// tabs, category combo and checkbox are always re-enabled. Errors are logged and rethrown.
		/// </summary>
		public void enableButtons()
		{
			cls.operations objOperations = null;
			string strOps = "";
			try {
				// Enabled unconditionally first, then overwritten for role 1 by permission 11.
				txtURL.Enabled = true;
				if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR) {
					objOperations = new cls.operations();
					strOps = objOperations.getUserOperations(comn.config.g_INTOPERATOR);
					btnAdd.Enabled = objOperations.allowedOperation(ref strOps, 11);
					txtURL.Enabled = objOperations.allowedOperation(ref strOps, 11);
					btnRemove.Enabled = objOperations.allowedOperation(ref strOps, 12);

					btnImpWhite.Enabled = objOperations.allowedOperation(ref strOps, 13);
					btnImpBlack.Enabled = objOperations.allowedOperation(ref strOps, 13);
					btnExpWhite.Enabled = objOperations.allowedOperation(ref strOps, 14);
					btnExpBlack.Enabled = objOperations.allowedOperation(ref strOps, 14);
				} else {
					btnAdd.Enabled = true;
					txtURL.Enabled = true;
					btnRemove.Enabled = true;

					btnImpWhite.Enabled = true;
					btnImpBlack.Enabled = true;
					btnExpWhite.Enabled = true;
					btnExpBlack.Enabled = true;
				}
				btnMoveTo.Enabled = true;
				btnMoveBack.Enabled = true;

				tabURL.Enabled = true;
				TabBW.Enabled = true;
				cmbCategory.Enabled = true;
				chkEnable.Enabled = true;
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				throw ex;
			}
		}
		/// <summary>
		/// Adds one ComboItem per row from getCategory(), with CATEGORY_ID as the value and
		/// CATEGORY as the text. Sorting is switched on after filling, so index 0, which the timer
		/// selects, is the alphabetically first category rather than the first row read. Errors are
		/// logged and rethrown.
		/// </summary>
		public void fillCategory()
		{
			FirebirdSql.Data.FirebirdClient.FbDataReader objCategory = null;
			try {
				objCategory = m_objURL.getCategory();
				cmbCategory.Items.Clear();
				while (objCategory.Read()) {
					cmbCategory.Items.Add(new ComboItem(Convert.ToInt32(objCategory["CATEGORY_ID"]), objCategory["CATEGORY"].ToString()));
				}
				cmbCategory.Sorted = true;
				objCategory.Close();
				objCategory = null;
			} catch (Exception ex) {
				if (objCategory != null) {
					objCategory.Close();
				}
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				throw ex;
			}
		}
		/// <summary>
		/// Any nonzero stored state counts as enabled. For example, 0 leaves the box unchecked,
		/// while 1 or 2 checks it. chkEnable_Click writes back only 0 or 1.
		/// </summary>
		private void decideURLfilterStatus()
		{
			int intURLState = 0;
			try {
				intURLState = m_objURL.getURLfilterState(m_intURLGroup);
				if (intURLState == 0) {
					chkEnable.Checked = false;
				} else {
					chkEnable.Checked = true;
				}
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				throw ex;
			}
		}
		/// <summary>
		/// A linear, exact and case-sensitive search of lvwURL by item text, returning null when
		/// nothing matches. The imports lowercase each line before searching, and btnAdd stores
		/// lowercased text, so both sides share the same case.
		/// </summary>
		private ListViewItem UrlListItem(string strUrl)
		{
			try {
				foreach (ListViewItem item in lvwURL.Items) {
					if (item.Text == strUrl) {
						return item;
					}
				}
				return null;
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				throw ex;
			}
		}
		/// <summary>
		/// If edits are still pending, does what Apply does before the form closes: in group mode
		/// it sends the group's URL command (group id, "0", "URL"), and in custom mode it records
		/// the edits in blnChange. This also runs after OK, because OK leaves the flag set. A
		/// failure is shown, but closing goes ahead.
		/// </summary>
		private void frmURLfilter_FormClosing(System.Object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			try {
				if (m_blnRemove) {
					if (!blnCustom)
						comn.func.Send(comn.config.g_sktConsole, cls.dataProcess.getCommandData(this.m_intURLGroup.ToString(), "0", "URL"));
					blnChange = true;
					m_blnRemove = false;
				}
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}
		/// <summary>
		/// The caller must attach m_lvwColumnSorter to the list before calling this. Because the
		/// sorter is shared, clicking column 0 on the allowed list sorts ascending, and clicking
		/// column 0 next on the blocked list sorts descending, since SortColumn is already 0.
		/// </summary>
		private void sortList(object sender, System.Windows.Forms.ColumnClickEventArgs e)
		{
			ListView lvwSender = ((ListView)sender);
			try {
				//Determine whether the column is the same as the last column clicked.
				if (e.Column == m_lvwColumnSorter.SortColumn) {
					//Reverse the current sort direction for this column.
					if (m_lvwColumnSorter.Order == SortOrder.Ascending) {
						m_lvwColumnSorter.Order = SortOrder.Descending;
					} else {
						m_lvwColumnSorter.Order = SortOrder.Ascending;
					}
				} else {
					//Set the column number that is to be sorted; default to ascending.
					m_lvwColumnSorter.SortColumn = e.Column;
					m_lvwColumnSorter.Order = SortOrder.Ascending;
				}
				//Perform the sort with these new sort options.
				lvwSender.Sort();
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}
		#endregion
		#region "Timer"
		/// <summary>
		/// Disables itself first so it never fires twice. Selecting index 0 raises
		/// SelectedIndexChanged, which runs LoadCategory. With no categories it flags the form
		/// invalid and locks the controls.
		/// </summary>
		private void TmrInitial_Tick(System.Object sender, System.EventArgs e)
		{
			try {
				TmrInitial.Enabled = false;
				if (cmbCategory.Items.Count > 0) {
					cmbCategory.SelectedIndex = 0;
				} else {
					m_blnValidCat = false;
					disableButtons();
				}
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}
		#endregion
		#region "Events"
		/// <summary>
		/// Escape closes the form from any control, because KeyPreview routes keys here first.
		/// </summary>
		private void frmURLfilter_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Escape) {
				Close();
			}
		}
		/// <summary>
		/// The context-menu Remove reuses the button handler, confirmation included.
		/// </summary>
		private void mnuRemove_Click(object sender, System.EventArgs e)
		{
			btnRemove_Click(sender, e);
		}
		/// <summary>
		/// Loads the master, blocked and allowed lists for the selected category, or the custom
		/// lists for the schedule. The loaders run synchronously on the UI thread, so the Update
		/// calls force the overlay to paint before the work starts. Errors are shown, not rethrown.
		/// </summary>
		private void LoadCategory()
		{
			try {
				m_intTotalURLcount = 0;
				lblURLcount.Text = "";
				txtURL.Text = "";
				lblLoading.Text = "Loading URLs";
				pnlURL.Enabled = false;
				PnlLoading.Visible = true;
				GBLoading.Update();
				lblURLcount.Update();
				lblLoading.Update();
				btnCancel.Update();

				if (!blnCustom) {
					// Each loader receives the cancel button, cancel flag, count label and counter
					// by reference. The blocked list loads only if the master load returned true,
					// and the allowed list only if the blocked load returned true.
					if (m_objURL.getURLs(ref btnCancel, ref m_blnURLload, ref lblURLcount, ref m_intTotalURLcount, ref lvwURL, m_intURLGroup, (((ComboItem)cmbCategory.SelectedItem).Value))) {
						if (m_objURL.getBlacklist(ref btnCancel, ref m_blnURLload, ref lblURLcount, ref m_intTotalURLcount, ref lvwBlack, m_intURLGroup, (((ComboItem)cmbCategory.SelectedItem).Value))) {
							m_objURL.getWhiteList(ref btnCancel, ref m_blnURLload, ref lblURLcount, ref m_intTotalURLcount, ref lvwWhite, m_intURLGroup, (((ComboItem)cmbCategory.SelectedItem).Value));
						}
					}
				} else {
					// Custom mode reads the master list and the custom allowed list by schedule
					// id, without a category.
					if (m_objURL.getCustomURLlist(ref btnCancel, ref m_blnURLload, ref lblURLcount, ref m_intTotalURLcount, ref lvwURL, m_intCustomSCHid)) {
						m_objURL.getCustomAllowedList(ref btnCancel, ref m_blnURLload, ref lblURLcount, ref m_intTotalURLcount, ref lvwWhite, m_intCustomSCHid);
					}
				}
				// The sorter is attached only for the Sort call and then detached, so later
				// Items.Add calls keep insertion order until the next explicit sort.
				lvwURL.ListViewItemSorter = m_lvwColumnSorter;
				lvwURL.Sort();
				lvwURL.ListViewItemSorter = null;
				lvwWhite.ListViewItemSorter = m_lvwColumnSorter;
				lvwWhite.Sort();
				lvwWhite.ListViewItemSorter = null;
				lvwBlack.ListViewItemSorter = m_lvwColumnSorter;
				lvwBlack.Sort();
				lvwBlack.ListViewItemSorter = null;

				PnlLoading.Visible = false;
				pnlURL.Enabled = true;
				// The cancel flag is reset here whether or not a loader stopped early.
				m_blnURLload = true;
				txtURL.Focus();
			} catch (Exception ex) {
				PnlLoading.Visible = false;
				pnlURL.Enabled = true;
				m_blnURLload = true;
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}
		/// <summary>
		/// Reassigns each selected master URL to the named category through a separate urlFiltering
		/// instance, removing an item only if ChangeUrlCategory returns true. The count is
		/// re-queried per item: with 9,998 URLs already in the category and five selected, two
		/// move, then the third shows the limit and the loop stops. Errors are rethrown.
		/// </summary>
		private void MoveToCategroy(string strCategroyName)
		{
			cls.urlFiltering objURLfilter = null;

			try {
				objURLfilter = new cls.urlFiltering();
				// A null category name does nothing. The finally block still adjusts the width.
				if (strCategroyName != null) {
					foreach (ListViewItem lvwItem in lvwURL.SelectedItems) {
						if (objURLfilter.getCategoryUrlCount(strCategroyName) < m_cINTURLLIMITINCATEGORY) {
							if (objURLfilter.ChangeUrlCategory((lvwItem.Text), strCategroyName)) {
								lvwItem.Remove();
							}
						} else {
							MessageBox.Show("Category can't include more than " + m_cINTURLLIMITINCATEGORY + " Urls...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
							break;
						}
					}
				}
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				throw ex;
			} finally {
				objURLfilter = null;

				if ((lvwURL.Items.Count < 16)) {
					lvwURL.Columns[0].Width = m_cINTNORMALCOLUMNWIDTH;
				}
			}
		}
		private void btnManage_Click(System.Object sender, System.EventArgs e)
		{
		}
		private void frmURLfilter_FormClosed(object sender, FormClosedEventArgs e)
		{

		}
		/// <summary>
		/// Disables Apply but leaves m_blnRemove set, so FormClosing still sends any unapplied
		/// changes.
		/// </summary>
		private void btnOk_Click(System.Object sender, System.EventArgs e)
		{
			btnApply.Enabled = false;
			Close();
		}
		/// <summary>
		/// Opens the copy dialog for this group through comn.func.showCopy.
		/// </summary>
		private void btnCopy_Click(System.Object sender, System.EventArgs e)
		{
			try {
				comn.func.showCopy(Convert.ToInt32(m_intURLGroup));
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}
		private void btnAdd_Click(System.Object sender, System.EventArgs e)
		{
			try {
				if ((txtURL.Text.Trim() == "")) {
					MessageBox.Show("Please type in URL that you want to add to the list...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					txtURL.Focus();
				} else {
					string strURL = null;
					strURL = txtURL.Text.ToLower().Trim();
					if (strURL.IndexOf("'") >= 0) {
						MessageBox.Show("Please enter a valid URL...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
						txtURL.SelectAll();
						txtURL.Focus();
					} else if (strURL.StartsWith("http://")) {
						MessageBox.Show("Invalid URL...! Please enter your URL without 'http://' as this part of the address is not needed.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
						txtURL.SelectAll();
						txtURL.Focus();
					} else if ((strURL.Length > 100)) {
						MessageBox.Show("URL length should be less than 100...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
						txtURL.SelectAll();
						txtURL.Focus();
					} else {
						lvwURL.SelectedItems.Clear();
						string strResult = null;
						// insertURL returning "" means success. Any other string is reported as a
						// duplicate.
						strResult = m_objURL.insertURL(strURL, (((ComboItem)cmbCategory.SelectedItem).Value));
						if ((strResult == "")) {
							// New entries start in the master list with image 2. After the sort
							// they are selected and scrolled into view.
							ListViewItem lvw = new ListViewItem(strURL, 2);
							lvwURL.Items.Add(lvw);
							lvwURL.ListViewItemSorter = m_lvwColumnSorter;
							lvwURL.Sort();
							lvwURL.ListViewItemSorter = null;
							lvw.Selected = true;
							lvw.EnsureVisible();
							if (lvwURL.Items.Count > 15) {
								lvwURL.Columns[0].Width = m_cINTADJUSTEDCOLUMNWIDTH;
							}
							txtURL.Text = "";
							txtURL.Focus();
						} else {
							MessageBox.Show("This URL already exists!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
							// Add stays disabled after a duplicate until the text changes, when
							// txtURL_TextChanged re-enables it if permitted.
							btnAdd.Enabled = false;
							txtURL.SelectAll();
							txtURL.Focus();
						}
					}
				}
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				// These two exception codes are treated as the group having been deleted, and the
				// form closes. Any other error is shown together with its code.
				if ((Marshal.GetHRForException(ex) == -2147467262 | Marshal.GetHRForException(ex) == -2147024809)) {
					MessageBox.Show("The group/computer you are trying to access is removed...! Please refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
					this.Close();
				} else {
					MessageBox.Show(Marshal.GetHRForException(ex) + ": " + ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Stop);
				}
			}
		}
		/// <summary>
		/// Moves the selected items of the visible right-hand list back to the master list. From
		/// the allowed tab, custom mode calls RemoveFromCustomList with the schedule id and group
		/// mode calls RemoveFromList(true, ...). From the blocked tab it calls
		/// RemoveFromList(false, ...). Each success reappears in lvwURL with image 2 and selected.
		/// </summary>
		private void btnMoveBack_Click(System.Object sender, System.EventArgs e)
		{
			string strURL = null;
			ListViewItem lvw = null;
			bool blnServicenotify = false;
			bool blnUpdated = false;
			bool blnMove = false;

			try {
				if (TabBW.SelectedTab.Name == "tabWhite") {
					// The overlay, and with it the Cancel button, appears only when more than
					// m_cINTURLMOVELIMIT items are selected. Smaller moves run without progress or
					// a way to cancel.
					if (lvwWhite.SelectedItems.Count > m_cINTURLMOVELIMIT) {
						blnServicenotify = true;
						m_intTotalURLcount = 0;
						lblURLcount.Text = "";
						lblLoading.Text = "Moving URLs";
						pnlURL.Enabled = false;
						PnlLoading.Show();
						GBLoading.Update();
						lblLoading.Update();
						lblURLcount.Update();
						btnCancel.Update();
					}

					foreach (ListViewItem itmLvwItem in lvwWhite.SelectedItems) {
						strURL = itmLvwItem.Text.Trim();
						if (blnCustom) {
							blnMove = m_objURL.RemoveFromCustomList(strURL, this.m_intCustomSCHid.ToString());
						} else {
							blnMove = m_objURL.RemoveFromList(true, strURL, this.m_intURLGroup.ToString());
						}

						if (blnMove) {
							itmLvwItem.Remove();
							lvw = new ListViewItem(strURL, 2);
							lvwURL.Items.Add(lvw);
							lvw.Selected = true;
							blnUpdated = true;
						}

						if (blnServicenotify) {
							// Counts every item visited, whether or not the removal succeeded.
							m_intTotalURLcount += 1;
							if ((m_intTotalURLcount % m_cINTURLLIMIT) == 0) {
								lblURLcount.Text = m_intTotalURLcount.ToString();
								lblURLcount.Update();
							}
						}
						// Stops only when checkInput() returns true and Cancel has cleared the
						// flag. Items already handled stay moved.
						if ((m_objURL.checkInput() == true && m_blnURLload == false)) {
							break;
						}
					}
					lvwURL.ListViewItemSorter = m_lvwColumnSorter;
					lvwURL.Sort();
					lvwURL.ListViewItemSorter = null;

					if (blnServicenotify) {
						PnlLoading.Hide();
						pnlURL.Enabled = true;
						m_blnURLload = true;
					}
					blnServicenotify = false;
					// Only a successful move marks changes pending and enables Apply.
					if (blnUpdated) {
						m_blnRemove = true;
						btnApply.Enabled = true;
					}
					blnUpdated = false;
				} else if (TabBW.SelectedTab.Name == "tabBlack") {
					if (lvwBlack.SelectedItems.Count > m_cINTURLMOVELIMIT) {
						blnServicenotify = true;
						m_intTotalURLcount = 0;
						lblLoading.Text = "Moving URLs";
						lblURLcount.Text = "";
						pnlURL.Enabled = false;
						PnlLoading.Show();
						GBLoading.Update();
						lblLoading.Update();
						lblURLcount.Update();
						btnCancel.Update();
					}
					foreach (ListViewItem itmLvwItem in lvwBlack.SelectedItems) {
						strURL = itmLvwItem.Text.Trim();

						// No custom branch is needed here, because the blocked tab does not exist
						// in custom mode.
						if (m_objURL.RemoveFromList(false, strURL, this.m_intURLGroup.ToString())) {
							itmLvwItem.Remove();
							lvw = new ListViewItem(strURL, 2);
							lvwURL.Items.Add(lvw);
							lvw.Selected = true;
							blnUpdated = true;
						}

						if (blnServicenotify) {
							m_intTotalURLcount += 1;
							if ((m_intTotalURLcount % m_cINTURLLIMIT) == 0) {
								lblURLcount.Text = m_intTotalURLcount.ToString();
								lblURLcount.Update();
							}
						}
						if ((m_objURL.checkInput() == true && m_blnURLload == false)) {
							break;
						}
						lvwURL.ListViewItemSorter = m_lvwColumnSorter;
						lvwURL.Sort();
						lvwURL.ListViewItemSorter = null;
					}
					if (blnServicenotify) {
						PnlLoading.Hide();
						pnlURL.Enabled = true;
						m_blnURLload = true;
					}
					blnServicenotify = false;
					if (blnUpdated) {
						m_blnRemove = true;
						btnApply.Enabled = true;
					}
					blnUpdated = false;
				}
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				// On error the overlay is hidden and the form re-enabled. Items already moved stay
				// where they are.
				if (blnServicenotify) {
					if (PnlLoading.Visible) {
						PnlLoading.Hide();
					}
					pnlURL.Enabled = true;
					m_blnURLload = true;
					blnServicenotify = false;
				}
				MessageBox.Show(Marshal.GetHRForException(ex) + ": " + ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Stop);
			} finally {
				// Re-applies the width rule to all three lists, whether the move succeeded or
				// failed.
				if ((lvwURL.Items.Count > 15)) {
					lvwURL.Columns[0].Width = m_cINTADJUSTEDCOLUMNWIDTH;
				}
				if ((lvwWhite.Items.Count < 16)) {
					lvwWhite.Columns[0].Width = m_cINTNORMALCOLUMNWIDTH;
				}
				if ((lvwBlack.Items.Count < 16)) {
					lvwBlack.Columns[0].Width = m_cINTNORMALCOLUMNWIDTH;
				}
			}
		}
		/// <summary>
		/// Moves the selected master URLs into the visible right-hand list. Allowed uses
		/// insertWhiteList for the group or insertCustomAllowedList for the schedule, and blocked
		/// uses insertBlackList with the integer group id. An item leaves lvwURL only when its
		/// insert returns true.
		/// </summary>
		private void btnMoveTo_Click(System.Object sender, System.EventArgs e)
		{
			bool blnServicenotify = false;
			bool blnUpdated = false;

			try {
				if ((lvwURL.SelectedItems.Count != 0)) {
					ListViewItem lvw = null;
					string strURL = null;

					// Over m_cINTURLMOVELIMIT selected: custom mode refuses the whole move,
					// because the custom list holds at most intCustomURLcount. Group mode shows
					// the overlay instead.
					if (lvwURL.SelectedItems.Count > m_cINTURLMOVELIMIT) {
						if (blnCustom) {
							MessageBox.Show("Maximum no. of URLs can be added to the Custom Allowed List is " + intCustomURLcount + "...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
							return;
						} else {
							blnServicenotify = true;
						}
						m_intTotalURLcount = 0;
						lblURLcount.Text = "";
						lblLoading.Text = "Moving URLs";
						pnlURL.Enabled = false;
						PnlLoading.Show();
						GBLoading.Update();
						lblLoading.Update();
						lblURLcount.Update();
						btnCancel.Update();
					}
					foreach (ListViewItem itmlvw in lvwURL.SelectedItems) {
						strURL = itmlvw.Text.Trim();

						if ((TabBW.SelectedTab.Name == "tabWhite")) {
							if (blnCustom) {
								// Checked before each insert. With 48 URLs already listed and five
								// selected, two are inserted, then the third hits 50, shows the
								// message and ends the loop.
								if (lvwWhite.Items.Count < intCustomURLcount) {
									blnUpdated = m_objURL.insertCustomAllowedList(strURL, m_intCustomSCHid.ToString());
								} else {
									blnUpdated = false;
									MessageBox.Show("Maximum no. of URLs can be added to the Custom Allowed List is " + intCustomURLcount + "...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
									break;
								}
							} else {
								blnUpdated = m_objURL.insertWhiteList(strURL, this.m_intURLGroup.ToString());
							}

							if ((blnUpdated == true)) {
								itmlvw.Remove();
								lvw = new ListViewItem(strURL, 0);
								lvwWhite.Items.Add(lvw);
								lvw.Selected = true;

								// Here progress counts only successful inserts.
								if (blnServicenotify) {
									m_intTotalURLcount += 1;
									if ((m_intTotalURLcount % m_cINTURLLIMIT) == 0) {
										lblURLcount.Text = m_intTotalURLcount.ToString();
										lblURLcount.Update();
									}
								}
							}
						} else if ((TabBW.SelectedTab.Name == "tabBlack")) {
							blnUpdated = m_objURL.insertBlackList(strURL, this.m_intURLGroup);

							if ((blnUpdated == true)) {
								itmlvw.Remove();
								lvw = new ListViewItem(strURL, 1);
								lvwBlack.Items.Add(lvw);
								lvw.Selected = true;

								if (blnServicenotify) {
									m_intTotalURLcount += 1;
									if ((m_intTotalURLcount % m_cINTURLLIMIT) == 0) {
										lblURLcount.Text = m_intTotalURLcount.ToString();
										lblURLcount.Update();
									}
								}
							}
						}

						// Set only for items whose insert succeeded, so Apply becomes enabled
						// once any item is moved.
						if (blnUpdated) {
							m_blnRemove = true;
						}
						if ((m_objURL.checkInput() == true && m_blnURLload == false)) {
							break;
						}
					}
					if (m_blnRemove) {
						btnApply.Enabled = true;
					}
					// Clears the text box, which may hold a URL copied in by lvwURL_Click.
					txtURL.Clear();

					lvwWhite.ListViewItemSorter = m_lvwColumnSorter;
					lvwWhite.Sort();
					lvwWhite.ListViewItemSorter = null;
					lvwBlack.ListViewItemSorter = m_lvwColumnSorter;
					lvwBlack.Sort();
					lvwBlack.ListViewItemSorter = null;

					if (blnServicenotify) {
						PnlLoading.Hide();
						pnlURL.Enabled = true;
						m_blnURLload = true;
					}

					if ((lvwURL.Items.Count < 16)) {
						lvwURL.Columns[0].Width = m_cINTNORMALCOLUMNWIDTH;
					}
					if ((lvwWhite.Items.Count > 15)) {
						lvwWhite.Columns[0].Width = m_cINTADJUSTEDCOLUMNWIDTH;
					}
					blnServicenotify = false;
				}
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				if (blnServicenotify) {
					if (PnlLoading.Visible) {
						PnlLoading.Hide();
					}
					pnlURL.Enabled = true;
					m_blnURLload = true;
					blnServicenotify = false;
				}
				MessageBox.Show(Marshal.GetHRForException(ex) + ": " + ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Stop);
			}
		}
		/// <summary>
		/// Reads a chosen text file line by line. Each valid line is registered in the master list
		/// under the selected category, then added to the allowed list for the group or the
		/// schedule. The overlay is always shown, so any import can be cancelled.
		/// </summary>
		private void btnImpWhite_Click(System.Object sender, System.EventArgs e)
		{
			bool blnServicenotify = false;
			bool blnUpdated = false;
			bool limitReached = false;
			System.IO.StreamReader objReader = null;
			try {
				OFD.Filter = "Text Files|*.txt";
				OFD.Title = "Select a Text File";
				if (OFD.ShowDialog() == DialogResult.OK) {
					m_intTotalURLcount = 0;
					lblURLcount.Text = "";
					lblLoading.Text = "Importing URLs";
					pnlURL.Enabled = false;
					PnlLoading.Show();
					GBLoading.Update();
					lblLoading.Update();
					lblURLcount.Update();
					btnCancel.Update();
					string strLine = null;
					bool blnInvalid = false;
					objReader = new System.IO.StreamReader(OFD.FileName);
					ListViewItem lvw = null;
					ListViewItem itmURL = null;
					do {
						strLine = objReader.ReadLine();
						if ((strLine != null)) {
							if (strLine.Trim() != "") {
								// Lines over 100 characters are cut to their first 99 instead of
								// being rejected, then lowercased and trimmed like btnAdd input.
								// The cut happens before trimming, so leading spaces count toward
								// the length.
								if ((strLine.Length > 100)) {
									strLine = strLine.Substring(0, 99);
								}
								strLine = strLine.ToLower().Trim();
								if ((strLine.IndexOf("'") >= 0 || strLine.StartsWith("http://"))) {
									blnInvalid = true;
								} else {
									string strResult = null;
									strResult = m_objURL.insertURL(strLine, (((ComboItem)cmbCategory.SelectedItem).Value));
									// Accepts a result of "" or a result equal to the selected
									// category item's text. Any other result counts as invalid.
									if ((strResult == "" || strResult == cmbCategory.SelectedItem.ToString())) {
										if (blnCustom) {
											if (lvwWhite.Items.Count < intCustomURLcount) {
												blnUpdated = m_objURL.insertCustomAllowedList(strLine, m_intCustomSCHid.ToString());
											} else {
												// Reaching the custom limit stops reading the rest
												// of the file, rather than skipping a single line.
												limitReached = true;
												break;
											}
										} else {
											blnUpdated = m_objURL.insertWhiteList(strLine, this.m_intURLGroup.ToString());
										}
										if ((blnUpdated == true)) {
											// If the URL is already shown in the master list, that
											// item is moved and given image 0, so the URL is not
											// listed twice.
											itmURL = UrlListItem(strLine);
											if (itmURL != null) {
												lvwURL.Items.Remove(itmURL);
												itmURL.ImageIndex = 0;
												lvwWhite.Items.Add(itmURL);
												itmURL.Selected = true;
											} else {
												lvw = new ListViewItem(strLine, 0);
												lvwWhite.Items.Add(lvw);
												lvw.Selected = true;
											}

											m_intTotalURLcount += 1;
											if ((m_intTotalURLcount % m_cINTURLLIMIT) == 0) {
												lblURLcount.Text = m_intTotalURLcount.ToString();
												lblURLcount.Update();
											}
											// Here the flag means at least one URL was added. If
											// nothing valid was imported, the form shows no
											// message and marks nothing pending.
											blnServicenotify = true;
										}
									} else {
										blnInvalid = true;
									}
								}
							}
						}
						// The cancel check runs after every line, blank ones included.
						if ((m_objURL.checkInput() == true && m_blnURLload == false)) {
							break;
						}
					} while (strLine != null);

					// Reached when the file ends, Cancel stops the loop or the custom limit is
					// hit.
					objReader.Close();
					objReader = null;
					lvwWhite.ListViewItemSorter = m_lvwColumnSorter;
					lvwWhite.Sort();
					lvwWhite.ListViewItemSorter = null;
					PnlLoading.Hide();
					pnlURL.Enabled = true;
					m_blnURLload = true;

					if ((lvwWhite.Items.Count > 15)) {
						lvwWhite.Columns[0].Width = m_cINTADJUSTEDCOLUMNWIDTH;
					}
					string message = "Successfully imported Allowed List";

					if (blnInvalid) {
						message = message + ", avoiding invalid URLs.";
					} else {
						message = message + ".";
					}

					// With invalid lines and the limit hit, the message reads "Successfully
					// imported Allowed List, avoiding invalid URLs." followed by the limit notice
					// on a new line.
					if (limitReached) {
						message = message + "\nMaximum no. of URLs can be added to the Custom Allowed List is " + intCustomURLcount + "...!";
					}

					if ((blnServicenotify)) {
						this.m_blnRemove = true;
						this.btnApply.Enabled = true;
						MessageBox.Show(message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
					}
				}
			} catch (Exception ex) {
				if (objReader != null) {
					objReader.Close();
				}
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				if (PnlLoading.Visible) {
					PnlLoading.Hide();
				}
				pnlURL.Enabled = true;
				m_blnURLload = true;
				if ((Marshal.GetHRForException(ex) == -2147467262 | Marshal.GetHRForException(ex) == -2147024809)) {
					MessageBox.Show("The group/computer you are trying to access is removed...! Please refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
					this.Close();
				} else {
					MessageBox.Show(Marshal.GetHRForException(ex) + ": " + ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Stop);
				}
			}
		}
		/// <summary>
		/// Writes each allowed item's text on its own line, in the current display order,
		/// overwriting the chosen file.
		/// </summary>
		private void btnExpWhite_Click(System.Object sender, System.EventArgs e)
		{
			try {
				SFD.Filter = "Text Files|*.txt";
				SFD.Title = "Save as a Text File";
				if (SFD.ShowDialog() == DialogResult.OK && SFD.FileName != "") {
					using (System.IO.StreamWriter objWriter = new System.IO.StreamWriter(SFD.FileName)) {
						foreach (ListViewItem itmWhite in lvwWhite.Items) {
							objWriter.WriteLine(itmWhite.Text);
						}
						objWriter.Close();
					}
				}
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}
		/// <summary>
		/// The same pipeline as the allowed import, but it calls insertBlackList and uses image 1.
		/// There is no custom-mode limit, because this tab is absent in custom mode.
		/// </summary>
		private void btnImpBlack_Click(System.Object sender, System.EventArgs e)
		{
			bool blnServicenotify = false;
			System.IO.StreamReader objReader = null;
			bool blnUpdated = false;
			try {
				OFD.Filter = "Text Files|*.txt";
				OFD.Title = "Select a Text File";
				if (OFD.ShowDialog() == DialogResult.OK) {
					m_intTotalURLcount = 0;
					lblURLcount.Text = "";
					lblLoading.Text = "Importing URLs";
					pnlURL.Enabled = false;
					PnlLoading.Show();
					GBLoading.Update();
					lblLoading.Update();
					lblURLcount.Update();
					btnCancel.Update();
					string strLine = null;
					bool blnInvalid = false;
					objReader = new System.IO.StreamReader(OFD.FileName);
					ListViewItem lvw = null;
					ListViewItem itmURL = null;
					do {
						strLine = objReader.ReadLine();
						if ((strLine != null)) {
							if (strLine.Trim() != "") {
								if ((strLine.Length > 100)) {
									strLine = strLine.Substring(0, 99);
								}
								strLine = strLine.ToLower().Trim();
								if ((strLine.IndexOf("'") >= 0 || strLine.StartsWith("http://"))) {
									blnInvalid = true;
								} else {
									string strResult = null;
									strResult = m_objURL.insertURL(strLine, (((ComboItem)cmbCategory.SelectedItem).Value));
									if ((strResult == "" || strResult == cmbCategory.SelectedItem.ToString())) {
										blnUpdated = m_objURL.insertBlackList(strLine, this.m_intURLGroup);
										if ((blnUpdated == true)) {
											itmURL = UrlListItem(strLine);
											if (itmURL != null) {
												lvwURL.Items.Remove(itmURL);
												itmURL.ImageIndex = 1;
												lvwBlack.Items.Add(itmURL);
												itmURL.Selected = true;
											} else {
												lvw = new ListViewItem(strLine, 1);
												lvwBlack.Items.Add(lvw);
												lvw.Selected = true;
											}

											m_intTotalURLcount += 1;
											if ((m_intTotalURLcount % m_cINTURLLIMIT) == 0) {
												lblURLcount.Text = m_intTotalURLcount.ToString();
												lblURLcount.Update();
											}
											blnServicenotify = true;
										}
									} else {
										blnInvalid = true;
									}
								}
							}
						}
						if ((m_objURL.checkInput() == true && m_blnURLload == false)) {
							break;
						}
					} while (strLine != null);

					objReader.Close();
					lvwBlack.ListViewItemSorter = m_lvwColumnSorter;
					lvwBlack.Sort();
					lvwBlack.ListViewItemSorter = null;
					PnlLoading.Hide();
					pnlURL.Enabled = true;
					m_blnURLload = true;

					if ((lvwBlack.Items.Count > 15)) {
						lvwBlack.Columns[0].Width = m_cINTADJUSTEDCOLUMNWIDTH;
					}
					string strMessage = null;
					// When invalid lines were skipped, the message becomes "Successfully imported
					// Blocked list avoiding invalid URLs", with no final period.
					strMessage = "Successfully imported Blocked list";
					if (blnInvalid) {
						strMessage = strMessage + " avoiding invalid URLs";
					}

					if ((blnServicenotify)) {
						this.m_blnRemove = true;
						this.btnApply.Enabled = true;
						MessageBox.Show(strMessage, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
					}
				}
			} catch (Exception ex) {
				if (objReader != null) {
					objReader.Close();
				}
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				if (PnlLoading.Visible) {
					PnlLoading.Hide();
				}
				pnlURL.Enabled = true;
				m_blnURLload = true;
				if ((Marshal.GetHRForException(ex) == -2147467262 | Marshal.GetHRForException(ex) == -2147024809)) {
					MessageBox.Show("The group/computer you are trying to access is removed...! Please refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
					this.Close();
				} else {
					MessageBox.Show(Marshal.GetHRForException(ex) + ": " + ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Stop);
				}
			}
		}
		/// <summary>
		/// Writes each blocked item's text on its own line, in the current display order,
		/// overwriting the chosen file.
		/// </summary>
		private void btnExpBlack_Click(System.Object sender, System.EventArgs e)
		{
			try {
				SFD.Filter = "Text Files|*.txt";
				SFD.Title = "Save as a Text File";
				if (SFD.ShowDialog() == DialogResult.OK && SFD.FileName != "") {
					using (System.IO.StreamWriter objWriter = new System.IO.StreamWriter(SFD.FileName)) {
						foreach (ListViewItem itmblack in lvwBlack.Items) {
							objWriter.WriteLine(itmblack.Text);
						}
						objWriter.Close();
					}
				}
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}
		/// <summary>
		/// Enter adds the URL. Roles other than 0 and -1 must hold permission 11 first, and
		/// e.Handled keeps the text box from processing the key. A typed apostrophe is swallowed,
		/// but pasted text can still carry one, and btnAdd rejects it.
		/// </summary>
		private void txtURL_KeyPress(object sender, KeyPressEventArgs e)
		{
			EventArgs obj = null;
			try {
				if ((e.KeyChar == '\r')) {
					e.Handled = true;
					if (BrowseControl.comn.config.g_INTUSERROLE != (int)cls.operations.USERROLE.ADMINISTRAOR & BrowseControl.comn.config.g_INTUSERROLE != -1) {
						BrowseControl.cls.operations objOperations = new BrowseControl.cls.operations();
						if (!objOperations.allowOperation(BrowseControl.comn.config.g_INTOPERATOR, (int)cls.operations.UserOperation.URLLIST_ADD)) {
							objOperations = null;
							return;
						}
					}
					// Passes null EventArgs. btnAdd_Click never reads its arguments.
					btnAdd_Click(sender, obj);
				} else if ((e.KeyChar.ToString() == "'")) {
					e.Handled = true;
				}
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}
		/// <summary>
		/// Ctrl+A selects every master-list item by setting each Selected flag.
		/// </summary>
		private void lvwURL_KeyDown(object sender, KeyEventArgs e)
		{
			try {
				if ((e.Modifiers == Keys.Control & e.KeyCode == Keys.A)) {
					foreach (ListViewItem itm in lvwURL.Items) {
						itm.Selected = true;
					}
				}
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}
		/// <summary>
		/// Shows the hovered master URL as a tooltip. The position comes from Control.MousePosition
		/// converted to client coordinates. RemoveAll clears the tooltips on all three lists before
		/// the new text is set.
		/// </summary>
		private void lvwURL_MouseMove(System.Object sender, System.Windows.Forms.MouseEventArgs e)
		{
			ListView lvw = ((ListView)sender);
			ListViewItem lvwItem = null;

			try {
				Point objPoint = lvw.PointToClient(new Point(Control.MousePosition.X, Control.MousePosition.Y));
				lvwItem = lvw.GetItemAt(objPoint.X, objPoint.Y);
				if (m_myitem != lvwItem) {
					m_myitem = lvwItem;
					if (m_myitem == null) {
						ToolTipURL.SetToolTip(lvwURL, "");
					} else {
						ToolTipURL.RemoveAll();
						ToolTipURL.AutomaticDelay = 500;
						ToolTipURL.SetToolTip(lvwURL, m_myitem.Text);
					}
				}
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}
		/// <summary>
		/// Ctrl+A selects every item in the allowed list.
		/// </summary>
		private void lvwWhite_KeyDown(object sender, KeyEventArgs e)
		{
			try {
				if ((e.Modifiers == Keys.Control & e.KeyCode == Keys.A)) {
					foreach (ListViewItem itm in lvwWhite.Items) {
						itm.Selected = true;
					}
				}
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}
		/// <summary>
		/// Ctrl+A selects every item in the blocked list.
		/// </summary>
		private void lvwBlack_KeyDown(object sender, KeyEventArgs e)
		{
			try {
				if ((e.Modifiers == Keys.Control & e.KeyCode == Keys.A)) {
					foreach (ListViewItem itm in lvwBlack.Items) {
						itm.Selected = true;
					}
				}
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}
		/// <summary>
		/// The same hover logic as the master list, assigning the tooltip to lvwBlack and sharing
		/// m_myitem with the other two lists.
		/// </summary>
		private void lvwBlack_MouseMove(System.Object sender, System.Windows.Forms.MouseEventArgs e)
		{
			ListView lvw = ((ListView)sender);
			ListViewItem lvwItem = null;

			try {
				Point objPoint = lvw.PointToClient(new Point(Control.MousePosition.X, Control.MousePosition.Y));
				lvwItem = lvw.GetItemAt(objPoint.X, objPoint.Y);

				if (m_myitem != lvwItem) {
					m_myitem = lvwItem;
					if (m_myitem == null) {
						ToolTipURL.SetToolTip(lvwBlack, "");
					} else {
						ToolTipURL.RemoveAll();
						ToolTipURL.AutomaticDelay = 500;
						ToolTipURL.SetToolTip(lvwBlack, m_myitem.Text);
					}
				}
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}
		/// <summary>
		/// Double-clicking the allowed list moves its selection back to the master list.
		/// </summary>
		private void lvwWhite_DoubleClick(System.Object sender, System.EventArgs e)
		{
			btnMoveBack_Click(sender, e);
		}
		/// <summary>
		/// Double-clicking the blocked list moves its selection back to the master list.
		/// </summary>
		private void lvwBlack_DoubleClick(System.Object sender, System.EventArgs e)
		{
			btnMoveBack_Click(sender, e);
		}
		/// <summary>
		/// Double-clicking the master list moves its selection into whichever right-hand tab is
		/// visible.
		/// </summary>
		private void lvwURL_DoubleClick(System.Object sender, System.EventArgs e)
		{
			btnMoveTo_Click(sender, e);
		}
		/// <summary>
		/// The same hover logic as the master list, assigning the tooltip to lvwWhite.
		/// </summary>
		private void lvwWhite_MouseMove(System.Object sender, System.Windows.Forms.MouseEventArgs e)
		{
			ListView lvw = ((ListView)sender);
			ListViewItem lvwItem = null;

			try {
				Point objPoint = lvw.PointToClient(new Point(Control.MousePosition.X, Control.MousePosition.Y));
				lvwItem = lvw.GetItemAt(objPoint.X, objPoint.Y);

				if (m_myitem != lvwItem) {
					m_myitem = lvwItem;
					if (m_myitem == null) {
						ToolTipURL.SetToolTip(lvwWhite, "");
					} else {
						ToolTipURL.RemoveAll();
						ToolTipURL.AutomaticDelay = 500;
						ToolTipURL.SetToolTip(lvwWhite, m_myitem.Text);
					}
				}
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}
		/// <summary>
		/// Selects all text on entry, so typing replaces the previous entry.
		/// </summary>
		private void txtURL_Enter(object sender, System.EventArgs e)
		{
			txtURL.SelectAll();
		}
		/// <summary>
		/// Enter on the master list moves the selection right, like double-clicking.
		/// </summary>
		private void lvwURL_KeyPress(object sender, KeyPressEventArgs e)
		{
			EventArgs obj = null;

			if (e.KeyChar == '\r') {
				e.Handled = true;
				btnMoveTo_Click(sender, obj);
			}
		}
		/// <summary>
		/// Enter on the allowed list moves the selection back.
		/// </summary>
		private void lvwWhite_KeyPress(object sender, KeyPressEventArgs e)
		{
			EventArgs obj = null;

			if (e.KeyChar == '\r') {
				e.Handled = true;
				btnMoveBack_Click(sender, obj);
			}
		}
		/// <summary>
		/// Enter on the blocked list moves the selection back.
		/// </summary>
		private void lvwBlack_KeyPress(object sender, KeyPressEventArgs e)
		{
			EventArgs obj = null;

			if (e.KeyChar == '\r') {
				e.Handled = true;
				btnMoveBack_Click(sender, obj);
			}
		}
		/// <summary>
		/// Re-enables Add on any text change unless a restricted role lacks permission 11. This
		/// undoes the disabling done after a duplicate and in lvwURL_Click.
		/// </summary>
		private void txtURL_TextChanged(System.Object sender, System.EventArgs e)
		{
			if (BrowseControl.comn.config.g_INTUSERROLE != (int)cls.operations.USERROLE.ADMINISTRAOR & BrowseControl.comn.config.g_INTUSERROLE != -1) {
				BrowseControl.cls.operations objOperations = new BrowseControl.cls.operations();
				if (!objOperations.allowOperation(BrowseControl.comn.config.g_INTOPERATOR, (int)cls.operations.UserOperation.URLLIST_ADD)) {
					btnAdd.Enabled = false;
					return;
				}
			}
			btnAdd.Enabled = true;
		}
		/// <summary>
		/// A mouse-up over empty space clears the focused item, so no stale focus remains without a
		/// row under the cursor.
		/// </summary>
		private void lvwBlack_MouseUp(System.Object sender, System.Windows.Forms.MouseEventArgs e)
		{
			try {
				ListView lvwSender = ((ListView)sender);
				Point point = new Point(e.X, e.Y);
				ListViewItem item = lvwSender.GetItemAt(point.X, point.Y);
				if (item == null && lvwSender.FocusedItem != null) {
					lvwSender.FocusedItem.Focused = false;
				}
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}
		/// <summary>
		/// The same empty-space focus clearing for the allowed list.
		/// </summary>
		private void lvwWhite_MouseUp(System.Object sender, System.Windows.Forms.MouseEventArgs e)
		{
			try {
				ListView lvwSender = ((ListView)sender);
				Point point = new Point(e.X, e.Y);
				ListViewItem item = lvwSender.GetItemAt(point.X, point.Y);
				if (item == null && lvwSender.FocusedItem != null) {
					lvwSender.FocusedItem.Focused = false;
				}
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}
		/// <summary>
		/// A right-click on an item attaches the Remove context menu, but only while btnRemove is
		/// enabled, so users who cannot remove never see it. A click on empty space drops the
		/// focused item.
		/// </summary>
		private void lvwURL_MouseUp(System.Object sender, System.Windows.Forms.MouseEventArgs e)
		{
			try {
				ListView lvwSender = ((ListView)sender);
				Point point = new Point(e.X, e.Y);
				ListViewItem item = lvwSender.GetItemAt(point.X, point.Y);

				if (item == null) {
					lvwURL.ContextMenuStrip = null;
					if (lvwSender.FocusedItem != null) {
						lvwSender.FocusedItem.Focused = false;
					}
				} else if (e.Button == System.Windows.Forms.MouseButtons.Right && btnRemove.Enabled) {
					lvwURL.ContextMenuStrip = this.cMnuList;
				}

			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}
		/// <summary>
		/// Shows help positioned relative to the link and the form's location. Custom mode uses a
		/// smaller vertical offset.
		/// </summary>
		private void lnkHelp_LinkClicked(System.Object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
		{
			int yLocation = 32;
			if (blnCustom) {
				yLocation = 17;
			}
            Point location = this.Location;
            comn.func.showHelp(location.X + lnkHelp.Location.X +7, location.Y + lnkHelp.Location.Y + yLocation ,this);
		}
		/// <summary>
		/// The sorter is attached only around sortList, so later additions are not re-sorted
		/// automatically.
		/// </summary>
		private void lvwURL_ColumnClick(object sender, System.Windows.Forms.ColumnClickEventArgs e)
		{
			lvwURL.ListViewItemSorter = m_lvwColumnSorter;
			sortList(sender, e);
			lvwURL.ListViewItemSorter = null;
		}
		/// <summary>
		/// Attaches the shared sorter to the allowed list for this one sort.
		/// </summary>
		private void lvwWhite_ColumnClick(object sender, System.Windows.Forms.ColumnClickEventArgs e)
		{
			lvwWhite.ListViewItemSorter = m_lvwColumnSorter;
			sortList(sender, e);
			lvwWhite.ListViewItemSorter = null;
		}
		/// <summary>
		/// Attaches the shared sorter to the blocked list for this one sort.
		/// </summary>
		private void lvwBlack_ColumnClick(object sender, System.Windows.Forms.ColumnClickEventArgs e)
		{
			lvwBlack.ListViewItemSorter = m_lvwColumnSorter;
			sortList(sender, e);
			lvwBlack.ListViewItemSorter = null;
		}
		/// <summary>
		/// After a Yes answer, deletes the selected URLs from the master list through removeURL;
		/// the confirmation warns that they go for every group filter. An item leaves the list only
		/// if removeURL returns true. The HRESULT handling matches btnAdd_Click.
		/// </summary>
		private void btnRemove_Click(System.Object sender, System.EventArgs e)
		{
			bool blnServicenotify = false;

			try {
				if (lvwURL.SelectedItems.Count != 0) {
                    DialogResult dlgResult = MessageBox.Show("Are you sure you want to delete the URL(s)?" + Environment.NewLine + "This URL will be removed for all group filters.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
					if (dlgResult == System.Windows.Forms.DialogResult.Yes) {
						if (lvwURL.SelectedItems.Count > m_cINTURLMOVELIMIT) {
							blnServicenotify = true;
							m_intTotalURLcount = 0;
							lblURLcount.Text = "";
							lblLoading.Text = "Removing URLs";
							pnlURL.Enabled = false;
							PnlLoading.Show();
							GBLoading.Update();
							lblLoading.Update();
							lblURLcount.Update();
							btnCancel.Update();
						}
						foreach (ListViewItem itm in lvwURL.SelectedItems) {
							if (m_objURL.removeURL(itm.Text)) {
								itm.Remove();
							}
							if (blnServicenotify) {
								m_intTotalURLcount += 1;
								if ((m_intTotalURLcount % m_cINTURLLIMIT) == 0) {
									lblURLcount.Text = m_intTotalURLcount.ToString();
									lblURLcount.Update();
								}
								// Cancellation is checked only when the overlay is showing.
								if ((m_objURL.checkInput() == true && m_blnURLload == false)) {
									break;
								}
							}
						}
						if (blnServicenotify) {
							PnlLoading.Hide();
							pnlURL.Enabled = true;
							m_blnURLload = true;
						}
						if ((lvwURL.Items.Count < 16)) {
							lvwURL.Columns[0].Width = m_cINTNORMALCOLUMNWIDTH;
						}
						// After removal, Add is re-enabled for permitted roles and the text box is
						// cleared, because the box may have held a removed URL copied in by a
						// click.
						if (BrowseControl.comn.config.g_INTUSERROLE != (int)cls.operations.USERROLE.ADMINISTRAOR & BrowseControl.comn.config.g_INTUSERROLE != -1) {
							BrowseControl.cls.operations objOperations = new BrowseControl.cls.operations();
							if (!objOperations.allowOperation(BrowseControl.comn.config.g_INTOPERATOR, (int)cls.operations.UserOperation.URLLIST_ADD)) {
								btnAdd.Enabled = false;
							} else {
								btnAdd.Enabled = true;
							}
						} else {
							btnAdd.Enabled = true;
						}
						txtURL.Text = "";
					}
				} else {
					MessageBox.Show("Please select the URL that you want to delete!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				if (blnServicenotify) {
					if (PnlLoading.Visible) {
						PnlLoading.Hide();
					}
					pnlURL.Enabled = true;
					m_blnURLload = true;
					blnServicenotify = false;
				}
				if ((Marshal.GetHRForException(ex) == -2147467262 | Marshal.GetHRForException(ex) == -2147024809)) {
					MessageBox.Show("The group/computer you are trying to access is removed...! Please refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					this.Close();
				} else {
					MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
		}
		/// <summary>
		/// Click fires after Checked has already toggled, so Checked holds the new state. Answering
		/// No restores the old state. Yes writes 0 or 1 for the group and marks changes pending.
		/// </summary>
		private void chkEnable_Click(object sender, System.EventArgs e)
		{
			try {
				if (blnLoaded) {
					if (chkEnable.Checked == false) {
                        DialogResult result = MessageBox.Show("Are you sure you want to disable the URL filter?", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
						if (result == DialogResult.No) {
							chkEnable.Checked = true;
							return;
						}
						m_objURL.UpdateURLfilterState(m_intURLGroup, 0);
						this.m_blnRemove = true;
						this.btnApply.Enabled = true;
					} else {
                        DialogResult result = MessageBox.Show("Are you sure you want to enable the URL filter?", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
						if (result == DialogResult.No) {
							chkEnable.Checked = false;
							return;
						}
						m_objURL.UpdateURLfilterState(m_intURLGroup, 1);
						this.m_blnRemove = true;
						this.btnApply.Enabled = true;
					}
				}
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}
		/// <summary>
		/// Ctrl+A selects all text in the box and marks the key handled.
		/// </summary>
		private void txtURL_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.Control && e.KeyCode == Keys.A) {
				e.Handled = true;
				txtURL.SelectAll();
			}
		}
		/// <summary>
		/// Every category change reloads all the lists through LoadCategory, including the first
		/// selection made by the timer.
		/// </summary>
		private void cmbCategory_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			try {
				LoadCategory();
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}
		/// <summary>
		/// Copies the clicked URL into the text box and disables Add. The order matters: setting
		/// Text raises TextChanged, which may enable Add, so the disable must come afterwards.
		/// </summary>
		private void lvwURL_Click(object sender, System.EventArgs e)
		{
			ListView lvw = ((ListView)sender);
			ListViewItem lvwItem = null;

			try {
				Point objPoint = lvw.PointToClient(new Point(Control.MousePosition.X, Control.MousePosition.Y));
				lvwItem = lvw.GetItemAt(objPoint.X, objPoint.Y);

				if (lvwItem != null) {
					txtURL.Text = lvwItem.Text;
					btnAdd.Enabled = false;
				}
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}
		/// <summary>
		/// In group mode, sends the URL command for pending changes. In custom mode it only records
		/// them in blnChange. In both modes it clears the pending flag and disables Apply. Focus
		/// always returns to OK.
		/// </summary>
		private void btnApply_Click(object sender, System.EventArgs e)
		{
			try {
				if (m_blnRemove && !blnCustom) {
					comn.func.Send(comn.config.g_sktConsole, cls.dataProcess.getCommandData(this.m_intURLGroup.ToString(), "0", "URL"));
				}
				blnChange = m_blnRemove;
				m_blnRemove = false;
				this.btnApply.Enabled = false;
			} catch (Exception ex) {
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			} finally {
				btnOk.Focus();
			}
		}

        /// <summary>
        /// Only clears the flag. Running loops notice it the next time checkInput() returns true.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            m_blnURLload = false;
        }
		#endregion

    }
}
