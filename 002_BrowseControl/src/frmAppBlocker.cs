/*
 * Lets an operator keep a per-category catalogue of executables and the subset that is blocked for
 * the computer group in m_intAppGroup; each list item's Tag holds the executable's database id.
 * Load reads the group's blocker state and the categories, then a one-shot timer selects the first
 * category, and that selection change calls LoadExes to fill both lists through appBlocker. Adds,
 * browses, imports and removals write to the store at once. Moves between the two lists change
 * only the views and enable Apply, which saves the blocked list and sends it over the console
 * socket. Button states follow the operator's permitted operation numbers 17 to 22 wherever the
 * user role calls for it.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.IO;
using BrowseControl.cls;
using BrowseControl.comn;
using System.Collections.Generic;
using System.ComponentModel;
using System.ServiceProcess;
using System.Diagnostics;
using Runtime = System.Runtime;


namespace BrowseControl
{
    public class frmAppBlocker : System.Windows.Forms.Form
    {
        #region Checksum

        /// <summary>
        /// Return codes of the imagehlp MapFileAndCheckSum call. getCheckSum accepts only
        /// CHECKSUM_SUCCESS and turns any other outcome into an empty string.
        /// </summary>
        const long CHECKSUM_SUCCESS = 0;
        const long CHECKSUM_OPEN_FAILURE = 1;
        const long CHECKSUM_MAP_FAILURE = 2;
        const long CHECKSUM_MAPVIEW_FAILURE = 3;
        const long CHECKSUM_UNICODE_FAILURE = 4;

        /// <summary>
        /// Binds the ANSI entry point of the Windows imagehlp routine that maps a file and computes
        /// its PE image checksum. The header sum and the computed checksum come back through the
        /// two ref parameters, and the int result is one of the codes above.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("imagehlp.dll", EntryPoint = "MapFileAndCheckSumA", SetLastError = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true)]
        static extern int MapFileAndCheckSum(string Filename, ref long HeaderSum, ref long checksum);

        #endregion

        #region Windows Form Designer generated code
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

        private System.Windows.Forms.TabControl tabApp;
        private System.Windows.Forms.TabPage tabApplication;
        private System.Windows.Forms.TabControl TabBW;
        private System.Windows.Forms.TabPage tabBlockApplication;
        private System.Windows.Forms.LinkLabel lnkHelp;
        private System.Windows.Forms.GroupBox GBTitle;
        private System.Windows.Forms.Button btnRemove;
        private System.Windows.Forms.Button btnAdd;
        private System.Windows.Forms.Button btnBrowse;
        private System.Windows.Forms.Label lblAppName;
        private System.Windows.Forms.Label lblDesc;
        private System.Windows.Forms.TextBox txtDesc;
        private System.Windows.Forms.TextBox txtApp;

        private System.Windows.Forms.Label lblGroupNameLabel;
        private System.Windows.Forms.ComboBox cmbCategory;
        private System.Windows.Forms.Label lblCat;
        private System.Windows.Forms.Label lblGroupVal;
        private System.Windows.Forms.Button btnManage;
        private System.Windows.Forms.CheckBox chkEnable;
        /// <summary>
        /// Public and read by btnScheduler_Click, which passes its text to the scheduler as the
        /// group name.
        /// </summary>
        public System.Windows.Forms.TextBox txtGroupName;
        internal System.Windows.Forms.Label lblApp;


        private System.Windows.Forms.PictureBox PBAppBlocker;
        /// <summary>
        /// One OpenFileDialog serves both Browse (multi-select executables) and Import (a single
        /// text file). Each handler sets its own filter and title, and Browse calls Reset on it
        /// after every file.
        /// </summary>
        private System.Windows.Forms.OpenFileDialog OFD;
        /// <summary>
        /// Catalogue list for the selected category. Image index 0 marks unblocked items, and each
        /// item's Tag carries the executable id that removeEXE and the import lookup use.
        /// </summary>
        internal System.Windows.Forms.ListView lvwApp;
        internal System.Windows.Forms.ColumnHeader CHApp;
        internal System.Windows.Forms.ColumnHeader CHdesc;
        /// <summary>
        /// Blocked list for the group and category. Its items use image index 1, and Apply passes
        /// the whole list to applyBlockedList.
        /// </summary>
        internal System.Windows.Forms.ListView lvwBlockedapp;
        internal System.Windows.Forms.ColumnHeader CHApp2;
        internal System.Windows.Forms.ColumnHeader CHdisc2;
        internal System.Windows.Forms.Button btnMoveBack;
        internal System.Windows.Forms.Button btnMoveTo;
        internal System.Windows.Forms.Button btnExp;
        internal System.Windows.Forms.Button btnImp;
        internal System.Windows.Forms.Button btnCancel;
        internal System.Windows.Forms.Button btnOk;
        /// <summary>
        /// Starts disabled in the designer and is enabled by any unsaved move between the lists.
        /// btnOk_Click and FormClosing use its state as the unsaved-changes flag.
        /// </summary>
        internal System.Windows.Forms.Button btnApply;

        internal System.Windows.Forms.Button btnScheduler;

        /// <summary>
        /// Enabled at the end of Load and disabled on its first tick, so it fires once after the
        /// form has loaded to pick the initial category.
        /// </summary>
        private System.Windows.Forms.Timer TmrInitial;
        private System.Windows.Forms.ContextMenuStrip cMnuList;
        /// <summary>
        /// Index 0 holds the allowed icon and index 1 the blocked icon, going by their keys; moves
        /// set ImageIndex to match the target list.
        /// </summary>
        private System.Windows.Forms.ImageList ilsApp;
        private System.Windows.Forms.ToolTip ToolTipLwhite;
        private System.Windows.Forms.SaveFileDialog SFD;

        private System.Windows.Forms.ToolStripMenuItem mnuRemove;
        #endregion

        #region Variables -- related to this window

        /// <summary>
        /// Shared by both lists and replaced with a new instance on every LoadExes, so the sort
        /// column and order reset whenever the category changes. It stays null until the first
        /// LoadExes.
        /// </summary>
        private BrowseControl.cls.ListViewColumnSorter m_lvwColumnSorter;
        /// <summary>
        /// Id of the computer group being edited. Every appBlocker call and console message uses
        /// it, so it must be set before the form loads; otherwise it stays 0.
        /// </summary>
        public int m_intAppGroup;

        /// <summary>
        /// Cleared by the timer tick when no categories exist, at which point all editing controls
        /// are disabled. It is public so other code can read it.
        /// </summary>
        public bool m_blnValidCat = true;
        /// <summary>
        /// Data-access object for this form. All reads and writes of executables, blocked lists,
        /// categories and blocker state go through it, except in MoveToCategroy, which creates its
        /// own.
        /// </summary>
        private appBlocker m_objApp = new appBlocker();
        /// <summary>
        /// Width of the description column while a list holds 13 rows or fewer. With more than 13
        /// rows the column uses the adjusted width below, which is 17 pixels narrower.
        /// </summary>
        private int m_cLVWCOLUMN2NORMALWIDTH = 180;
        private int m_cLVWCOLUMN2ADJUSTEDWIDTH = 163;
        /// <summary>
        /// The item the mouse last hovered over, shared by both MouseMove handlers, so the tooltip
        /// is reset only when the hovered item changes.
        /// </summary>
        ListViewItem m_myitem;
        /// <summary>
        /// Cap on how many executables a group may block. It is compared with getEXEcount for the
        /// group before each move or imported line, and it is quoted in the limit message.
        /// </summary>
        private int m_cEXECOUNT = 200;
        /// <summary>
        /// Set at the end of Load; chkEnable_Click ignores clicks until then.
        /// </summary>
        private bool blnLoaded = false;

        #endregion

        /// <summary>
        /// IsAppInBCList lower-cases these names and matches them as substrings, so that Add,
        /// Browse and Import refuse the product's own components.
        /// </summary>
        private String[] strBCnameArray = new String[] {"cwClient", "BCServer", "DBUpdater","BCServerManager","BCSM", "BrowseControl", "bcHelper", "cwBCAgent" };
        public frmAppBlocker()
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                // Releases the timer, image list, context menu and tooltip that
                // InitializeComponent registered on this container.
                if (components != null) 
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmAppBlocker));
            this.tabApp = new System.Windows.Forms.TabControl();
            this.tabApplication = new System.Windows.Forms.TabPage();
            this.lvwApp = new System.Windows.Forms.ListView();
            this.CHApp = new System.Windows.Forms.ColumnHeader();
            this.CHdesc = new System.Windows.Forms.ColumnHeader();
            this.ilsApp = new System.Windows.Forms.ImageList(this.components);
            this.btnRemove = new System.Windows.Forms.Button();
            this.btnAdd = new System.Windows.Forms.Button();
            this.btnBrowse = new System.Windows.Forms.Button();
            this.lblDesc = new System.Windows.Forms.Label();
            this.txtDesc = new System.Windows.Forms.TextBox();
            this.txtApp = new System.Windows.Forms.TextBox();
            this.lblAppName = new System.Windows.Forms.Label();
            this.TabBW = new System.Windows.Forms.TabControl();
            this.tabBlockApplication = new System.Windows.Forms.TabPage();
            this.btnExp = new System.Windows.Forms.Button();
            this.btnImp = new System.Windows.Forms.Button();
            this.lvwBlockedapp = new System.Windows.Forms.ListView();
            this.CHApp2 = new System.Windows.Forms.ColumnHeader();
            this.CHdisc2 = new System.Windows.Forms.ColumnHeader();
            this.lnkHelp = new System.Windows.Forms.LinkLabel();
            this.GBTitle = new System.Windows.Forms.GroupBox();
            this.txtGroupName = new System.Windows.Forms.TextBox();
            this.btnManage = new System.Windows.Forms.Button();
            this.cmbCategory = new System.Windows.Forms.ComboBox();
            this.lblCat = new System.Windows.Forms.Label();
            this.lblGroupVal = new System.Windows.Forms.Label();
            this.lblGroupNameLabel = new System.Windows.Forms.Label();
            this.chkEnable = new System.Windows.Forms.CheckBox();
            this.lblApp = new System.Windows.Forms.Label();
            this.PBAppBlocker = new System.Windows.Forms.PictureBox();
            this.OFD = new System.Windows.Forms.OpenFileDialog();
            this.btnMoveBack = new System.Windows.Forms.Button();
            this.btnMoveTo = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOk = new System.Windows.Forms.Button();
            this.btnApply = new System.Windows.Forms.Button();
            this.btnScheduler = new System.Windows.Forms.Button();
            this.TmrInitial = new System.Windows.Forms.Timer(this.components);
            this.cMnuList = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.mnuRemove = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolTipLwhite = new System.Windows.Forms.ToolTip(this.components);
            this.SFD = new System.Windows.Forms.SaveFileDialog();
            this.tabApp.SuspendLayout();
            this.tabApplication.SuspendLayout();
            this.TabBW.SuspendLayout();
            this.tabBlockApplication.SuspendLayout();
            this.GBTitle.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PBAppBlocker)).BeginInit();
            this.cMnuList.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabApp
            // 
            this.tabApp.Controls.Add(this.tabApplication);
            this.tabApp.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tabApp.Location = new System.Drawing.Point(7, 83);
            this.tabApp.Name = "tabApp";
            this.tabApp.SelectedIndex = 0;
            this.tabApp.Size = new System.Drawing.Size(345, 376);
            this.tabApp.TabIndex = 1;
            // 
            // tabApplication
            // 
            this.tabApplication.Controls.Add(this.lvwApp);
            this.tabApplication.Controls.Add(this.btnRemove);
            this.tabApplication.Controls.Add(this.btnAdd);
            this.tabApplication.Controls.Add(this.btnBrowse);
            this.tabApplication.Controls.Add(this.lblDesc);
            this.tabApplication.Controls.Add(this.txtDesc);
            this.tabApplication.Controls.Add(this.txtApp);
            this.tabApplication.Controls.Add(this.lblAppName);
            this.tabApplication.Location = new System.Drawing.Point(4, 22);
            this.tabApplication.Name = "tabApplication";
            this.tabApplication.Padding = new System.Windows.Forms.Padding(3);
            this.tabApplication.Size = new System.Drawing.Size(337, 350);
            this.tabApplication.TabIndex = 0;
            this.tabApplication.Text = "Application List";
            // 
            // lvwApp
            // 
            this.lvwApp.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.CHApp,
            this.CHdesc});
            this.lvwApp.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lvwApp.FullRowSelect = true;
            this.lvwApp.GridLines = true;
            this.lvwApp.HideSelection = false;
            this.lvwApp.Location = new System.Drawing.Point(6, 7);
            this.lvwApp.Name = "lvwApp";
            this.lvwApp.Size = new System.Drawing.Size(325, 260);
            this.lvwApp.SmallImageList = this.ilsApp;
            this.lvwApp.TabIndex = 1;
            this.lvwApp.UseCompatibleStateImageBehavior = false;
            this.lvwApp.View = System.Windows.Forms.View.Details;
            this.lvwApp.DoubleClick += new System.EventHandler(this.lvwApp_DoubleClick);
            this.lvwApp.MouseUp += new System.Windows.Forms.MouseEventHandler(this.lvwApp_MouseUp);
            this.lvwApp.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.lvwApp_ColumnClick);
            this.lvwApp.MouseMove += new System.Windows.Forms.MouseEventHandler(this.lvwApp_MouseMove);
            this.lvwApp.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.lvwApp_KeyPress);
            this.lvwApp.KeyDown += new System.Windows.Forms.KeyEventHandler(this.lvwApp_KeyDown);
            this.lvwApp.Click += new System.EventHandler(this.lvwApp_Click);
            // 
            // CHApp
            // 
            this.CHApp.Text = "Application";
            this.CHApp.Width = 140;
            // 
            // CHdesc
            // 
            this.CHdesc.Text = "Description";
            this.CHdesc.Width = 180;
            // 
            // ilsApp
            // 
            this.ilsApp.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ilsApp.ImageStream")));
            this.ilsApp.TransparentColor = System.Drawing.Color.Transparent;
            this.ilsApp.Images.SetKeyName(0, "allowedEXE16.png");
            this.ilsApp.Images.SetKeyName(1, "blockedEXE16.png");
            // 
            // btnRemove
            // 
            this.btnRemove.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnRemove.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnRemove.Location = new System.Drawing.Point(257, 322);
            this.btnRemove.Name = "btnRemove";
            this.btnRemove.Size = new System.Drawing.Size(75, 21);
            this.btnRemove.TabIndex = 6;
            this.btnRemove.Text = "&Remove";
            this.btnRemove.UseVisualStyleBackColor = true;
            this.btnRemove.Click += new System.EventHandler(this.btnRemove_Click);
            // 
            // btnAdd
            // 
            this.btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnAdd.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnAdd.Location = new System.Drawing.Point(185, 322);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(68, 21);
            this.btnAdd.TabIndex = 5;
            this.btnAdd.Text = "&Add";
            this.btnAdd.UseVisualStyleBackColor = true;
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // btnBrowse
            // 
            this.btnBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnBrowse.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnBrowse.Location = new System.Drawing.Point(112, 322);
            this.btnBrowse.Name = "btnBrowse";
            this.btnBrowse.Size = new System.Drawing.Size(68, 21);
            this.btnBrowse.TabIndex = 4;
            this.btnBrowse.Text = "&Browse";
            this.btnBrowse.UseVisualStyleBackColor = true;
            this.btnBrowse.Click += new System.EventHandler(this.btnBrowse_Click);
            // 
            // lblDesc
            // 
            this.lblDesc.AutoSize = true;
            this.lblDesc.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblDesc.Location = new System.Drawing.Point(151, 273);
            this.lblDesc.Name = "lblDesc";
            this.lblDesc.Size = new System.Drawing.Size(60, 13);
            this.lblDesc.TabIndex = 3;
            this.lblDesc.Text = "Description";
            // 
            // txtDesc
            // 
            this.txtDesc.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtDesc.Location = new System.Drawing.Point(154, 289);
            this.txtDesc.Name = "txtDesc";
            this.txtDesc.Size = new System.Drawing.Size(177, 20);
            this.txtDesc.TabIndex = 3;
            this.txtDesc.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtDesc_KeyDown);
            this.txtDesc.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtDesc_KeyPress);
            this.txtDesc.Enter += new System.EventHandler(this.txtDesc_Enter);
            // 
            // txtApp
            // 
            this.txtApp.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtApp.Location = new System.Drawing.Point(6, 289);
            this.txtApp.Name = "txtApp";
            this.txtApp.Size = new System.Drawing.Size(142, 20);
            this.txtApp.TabIndex = 1;
            this.txtApp.TextChanged += new System.EventHandler(this.txtApp_TextChanged);
            this.txtApp.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtApp_KeyDown);
            this.txtApp.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtApp_KeyPress);
            this.txtApp.Enter += new System.EventHandler(this.txtApp_Enter);
            // 
            // lblAppName
            // 
            this.lblAppName.AutoSize = true;
            this.lblAppName.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblAppName.Location = new System.Drawing.Point(5, 273);
            this.lblAppName.Name = "lblAppName";
            this.lblAppName.Size = new System.Drawing.Size(145, 13);
            this.lblAppName.TabIndex = 1;
            this.lblAppName.Text = "Application Name/Checksum";
            // 
            // TabBW
            // 
            this.TabBW.Controls.Add(this.tabBlockApplication);
            this.TabBW.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.TabBW.Location = new System.Drawing.Point(407, 83);
            this.TabBW.Name = "TabBW";
            this.TabBW.SelectedIndex = 0;
            this.TabBW.Size = new System.Drawing.Size(345, 376);
            this.TabBW.TabIndex = 12;
            // 
            // tabBlockApplication
            // 
            this.tabBlockApplication.BackColor = System.Drawing.SystemColors.Control;
            this.tabBlockApplication.Controls.Add(this.btnExp);
            this.tabBlockApplication.Controls.Add(this.btnImp);
            this.tabBlockApplication.Controls.Add(this.lvwBlockedapp);
            this.tabBlockApplication.Location = new System.Drawing.Point(4, 22);
            this.tabBlockApplication.Name = "tabBlockApplication";
            this.tabBlockApplication.Padding = new System.Windows.Forms.Padding(3);
            this.tabBlockApplication.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.tabBlockApplication.Size = new System.Drawing.Size(337, 350);
            this.tabBlockApplication.TabIndex = 0;
            this.tabBlockApplication.Text = "Blocked Application List";
            // 
            // btnExp
            // 
            this.btnExp.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnExp.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnExp.Location = new System.Drawing.Point(252, 322);
            this.btnExp.Name = "btnExp";
            this.btnExp.Size = new System.Drawing.Size(80, 21);
            this.btnExp.TabIndex = 15;
            this.btnExp.Text = "&Export";
            this.btnExp.Click += new System.EventHandler(this.btnExp_Click);
            // 
            // btnImp
            // 
            this.btnImp.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnImp.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnImp.Location = new System.Drawing.Point(5, 322);
            this.btnImp.Name = "btnImp";
            this.btnImp.Size = new System.Drawing.Size(80, 21);
            this.btnImp.TabIndex = 14;
            this.btnImp.Text = "&Import";
            this.btnImp.Click += new System.EventHandler(this.btnImp_Click);
            // 
            // lvwBlockedapp
            // 
            this.lvwBlockedapp.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.CHApp2,
            this.CHdisc2});
            this.lvwBlockedapp.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lvwBlockedapp.FullRowSelect = true;
            this.lvwBlockedapp.GridLines = true;
            this.lvwBlockedapp.HideSelection = false;
            this.lvwBlockedapp.Location = new System.Drawing.Point(6, 6);
            this.lvwBlockedapp.Name = "lvwBlockedapp";
            this.lvwBlockedapp.Size = new System.Drawing.Size(325, 260);
            this.lvwBlockedapp.SmallImageList = this.ilsApp;
            this.lvwBlockedapp.TabIndex = 13;
            this.lvwBlockedapp.UseCompatibleStateImageBehavior = false;
            this.lvwBlockedapp.View = System.Windows.Forms.View.Details;
            this.lvwBlockedapp.DoubleClick += new System.EventHandler(this.lvwBlockedapp_DoubleClick);
            this.lvwBlockedapp.MouseUp += new System.Windows.Forms.MouseEventHandler(this.lvwBlockedapp_MouseUp);
            this.lvwBlockedapp.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.lvwBlockedapp_ColumnClick);
            this.lvwBlockedapp.MouseMove += new System.Windows.Forms.MouseEventHandler(this.lvwBlockedapp_MouseMove);
            this.lvwBlockedapp.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.lvwBlockedapp_KeyPress);
            this.lvwBlockedapp.KeyDown += new System.Windows.Forms.KeyEventHandler(this.lvwBlockedapp_KeyDown);
            // 
            // CHApp2
            // 
            this.CHApp2.Text = "Application";
            this.CHApp2.Width = 140;
            // 
            // CHdisc2
            // 
            this.CHdisc2.Text = "Description";
            this.CHdisc2.Width = 180;
            // 
            // lnkHelp
            // 
            this.lnkHelp.AutoSize = true;
            this.lnkHelp.Location = new System.Drawing.Point(4, 471);
            this.lnkHelp.Name = "lnkHelp";
            this.lnkHelp.Size = new System.Drawing.Size(29, 13);
            this.lnkHelp.TabIndex = 8;
            this.lnkHelp.TabStop = true;
            this.lnkHelp.Text = "Help";
            this.lnkHelp.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkHelp_LinkClicked);
            // 
            // GBTitle
            // 
            this.GBTitle.Controls.Add(this.txtGroupName);
            this.GBTitle.Controls.Add(this.btnManage);
            this.GBTitle.Controls.Add(this.cmbCategory);
            this.GBTitle.Controls.Add(this.lblCat);
            this.GBTitle.Controls.Add(this.lblGroupVal);
            this.GBTitle.Controls.Add(this.lblGroupNameLabel);
            this.GBTitle.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.GBTitle.Location = new System.Drawing.Point(7, 43);
            this.GBTitle.Name = "GBTitle";
            this.GBTitle.Size = new System.Drawing.Size(744, 32);
            this.GBTitle.TabIndex = 20;
            this.GBTitle.TabStop = false;
            // 
            // txtGroupName
            // 
            this.txtGroupName.BackColor = System.Drawing.SystemColors.Control;
            this.txtGroupName.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtGroupName.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtGroupName.ForeColor = System.Drawing.Color.Firebrick;
            this.txtGroupName.Location = new System.Drawing.Point(57, 12);
            this.txtGroupName.MaxLength = 30;
            this.txtGroupName.Name = "txtGroupName";
            this.txtGroupName.Size = new System.Drawing.Size(150, 13);
            this.txtGroupName.TabIndex = 22;
            // 
            // btnManage
            // 
            this.btnManage.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnManage.Location = new System.Drawing.Point(431, 10);
            this.btnManage.Name = "btnManage";
            this.btnManage.Size = new System.Drawing.Size(99, 21);
            this.btnManage.TabIndex = 25;
            this.btnManage.Text = "Manage &Category";
            this.btnManage.UseVisualStyleBackColor = true;
            this.btnManage.Visible = false;
            this.btnManage.Click += new System.EventHandler(this.btnManage_Click);
            // 
            // cmbCategory
            // 
            this.cmbCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbCategory.Location = new System.Drawing.Point(274, 9);
            this.cmbCategory.Name = "cmbCategory";
            this.cmbCategory.Size = new System.Drawing.Size(151, 21);
            this.cmbCategory.TabIndex = 24;
            this.cmbCategory.TabStop = false;
            this.cmbCategory.Visible = false;
            this.cmbCategory.SelectedIndexChanged += new System.EventHandler(this.cmbCategory_SelectedIndexChanged);
            // 
            // lblCat
            // 
            this.lblCat.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblCat.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblCat.Location = new System.Drawing.Point(213, 13);
            this.lblCat.Name = "lblCat";
            this.lblCat.Size = new System.Drawing.Size(59, 16);
            this.lblCat.TabIndex = 23;
            this.lblCat.Text = "Category";
            this.lblCat.Visible = false;
            // 
            // lblGroupVal
            // 
            this.lblGroupVal.Location = new System.Drawing.Point(65, 14);
            this.lblGroupVal.Name = "lblGroupVal";
            this.lblGroupVal.Size = new System.Drawing.Size(100, 16);
            this.lblGroupVal.TabIndex = 1;
            // 
            // lblGroupNameLabel
            // 
            this.lblGroupNameLabel.AutoSize = true;
            this.lblGroupNameLabel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblGroupNameLabel.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblGroupNameLabel.ForeColor = System.Drawing.Color.DarkGoldenrod;
            this.lblGroupNameLabel.Location = new System.Drawing.Point(12, 12);
            this.lblGroupNameLabel.Name = "lblGroupNameLabel";
            this.lblGroupNameLabel.Size = new System.Drawing.Size(44, 13);
            this.lblGroupNameLabel.TabIndex = 21;
            this.lblGroupNameLabel.Text = "Group:";
            // 
            // chkEnable
            // 
            this.chkEnable.CheckAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.chkEnable.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.chkEnable.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkEnable.Location = new System.Drawing.Point(632, 82);
            this.chkEnable.Name = "chkEnable";
            this.chkEnable.Size = new System.Drawing.Size(118, 18);
            this.chkEnable.TabIndex = 11;
            this.chkEnable.Text = "Enable App Blocker";
            this.chkEnable.UseVisualStyleBackColor = true;
            this.chkEnable.Click += new System.EventHandler(this.chkEnable_Click);
            this.chkEnable.CheckedChanged += new System.EventHandler(this.chkEnable_CheckedChanged);
            // 
            // lblApp
            // 
            this.lblApp.Location = new System.Drawing.Point(62, 9);
            this.lblApp.Name = "lblApp";
            this.lblApp.Size = new System.Drawing.Size(641, 28);
            this.lblApp.TabIndex = 20;
            this.lblApp.Text = "App Blocker denies access to the applications specified in the Blocked Application" +
                " List. Application access can be scheduled using the App Blocker Scheduler.";
            // 
            // PBAppBlocker
            // 
            this.PBAppBlocker.Image = global::BrowseControl.Properties.Resources.appBlocker32;
            this.PBAppBlocker.Location = new System.Drawing.Point(9, 7);
            this.PBAppBlocker.Name = "PBAppBlocker";
            this.PBAppBlocker.Size = new System.Drawing.Size(35, 38);
            this.PBAppBlocker.TabIndex = 29;
            this.PBAppBlocker.TabStop = false;
            // 
            // btnMoveBack
            // 
            this.btnMoveBack.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnMoveBack.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnMoveBack.Location = new System.Drawing.Point(359, 254);
            this.btnMoveBack.Name = "btnMoveBack";
            this.btnMoveBack.Size = new System.Drawing.Size(40, 24);
            this.btnMoveBack.TabIndex = 10;
            this.btnMoveBack.Text = "<<";
            this.btnMoveBack.Click += new System.EventHandler(this.btnMoveBack_Click);
            // 
            // btnMoveTo
            // 
            this.btnMoveTo.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnMoveTo.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnMoveTo.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnMoveTo.Location = new System.Drawing.Point(359, 222);
            this.btnMoveTo.Name = "btnMoveTo";
            this.btnMoveTo.Size = new System.Drawing.Size(40, 24);
            this.btnMoveTo.TabIndex = 9;
            this.btnMoveTo.Text = ">>";
            this.btnMoveTo.Click += new System.EventHandler(this.btnMoveTo_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnCancel.Location = new System.Drawing.Point(598, 465);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 21);
            this.btnCancel.TabIndex = 18;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnOk
            // 
            this.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnOk.Location = new System.Drawing.Point(519, 465);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(75, 21);
            this.btnOk.TabIndex = 17;
            this.btnOk.Text = "&OK";
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // btnApply
            // 
            this.btnApply.Enabled = false;
            this.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnApply.Location = new System.Drawing.Point(677, 465);
            this.btnApply.Name = "btnApply";
            this.btnApply.Size = new System.Drawing.Size(75, 21);
            this.btnApply.TabIndex = 19;
            this.btnApply.Text = "A&pply";
            this.btnApply.Click += new System.EventHandler(this.btnApply_Click);
            // 
            // btnScheduler
            // 
            this.btnScheduler.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnScheduler.Location = new System.Drawing.Point(387, 465);
            this.btnScheduler.Name = "btnScheduler";
            this.btnScheduler.Size = new System.Drawing.Size(128, 21);
            this.btnScheduler.TabIndex = 16;
            this.btnScheduler.Text = "App Blocker Scheduler";
            this.btnScheduler.Click += new System.EventHandler(this.btnScheduler_Click);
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
            // ToolTipLwhite
            // 
            this.ToolTipLwhite.AutoPopDelay = 5000;
            this.ToolTipLwhite.InitialDelay = 100;
            this.ToolTipLwhite.ReshowDelay = 100;
            // 
            // frmAppBlocker
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.ClientSize = new System.Drawing.Size(755, 490);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOk);
            this.Controls.Add(this.btnApply);
            this.Controls.Add(this.btnScheduler);
            this.Controls.Add(this.btnMoveBack);
            this.Controls.Add(this.btnMoveTo);
            this.Controls.Add(this.PBAppBlocker);
            this.Controls.Add(this.lblApp);
            this.Controls.Add(this.chkEnable);
            this.Controls.Add(this.GBTitle);
            this.Controls.Add(this.lnkHelp);
            this.Controls.Add(this.TabBW);
            this.Controls.Add(this.tabApp);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmAppBlocker";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "App Blocker";
            this.Load += new System.EventHandler(this.frmAppBlocker_Load);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmAppBlocker_FormClosed);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmAppBlocker_FormClosing);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmAppBlocker_KeyDown);
            this.tabApp.ResumeLayout(false);
            this.tabApplication.ResumeLayout(false);
            this.tabApplication.PerformLayout();
            this.TabBW.ResumeLayout(false);
            this.tabBlockApplication.ResumeLayout(false);
            this.GBTitle.ResumeLayout(false);
            this.GBTitle.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PBAppBlocker)).EndInit();
            this.cMnuList.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        #region Procedures/Funcations -- related to this window

        /// <summary>
        /// Prepares the form in a fixed order: it reads the group's blocker state into chkEnable,
        /// fills the categories, starts the one-shot timer and then applies permissions. Any
        /// failure is logged and shown, but the form stays open.
        /// </summary>
        private void frmAppBlocker_Load(System.Object sender, System.EventArgs e)
        {
            cls.operations objUserOpe = null;
            try
            {
                decideAppBlockerStatus();
                fillCategory();
                // Load does not select the first category; the timer's tick does, and that
                // selection triggers LoadExes. fillCategory must run before this, or the tick
                // finds no items and disables everything.
                TmrInitial.Enabled = true;

                // Only role 1 is restricted here. The operator's operation string is fetched once
                // and each number is tested against it: 17 for Add and Browse, 18 Remove, 19
                // Import, 20 Export, 21 the manage button and 22 the scheduler.
                if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                {
                    objUserOpe = new cls.operations();
                    string strOpe = objUserOpe.getUserOperations(comn.config.g_INTOPERATOR);
                    if (!objUserOpe.allowedOperation(ref strOpe, 17))
                    {
                        btnAdd.Enabled = false;
                        btnBrowse.Enabled = false;
                    }
                    if (!objUserOpe.allowedOperation(ref strOpe, 18))
                    {
                        btnRemove.Enabled = false;
                    }
                    if (!objUserOpe.allowedOperation(ref strOpe, 19))
                    {
                        btnImp.Enabled = false;
                    }
                    if (!objUserOpe.allowedOperation(ref strOpe, 20))
                    {
                        btnExp.Enabled = false;
                    }
                    if (!objUserOpe.allowedOperation(ref strOpe, 21))
                    {
                        btnManage.Enabled = false;
                    }
                    // Even with operation 22 allowed, the scheduler button is enabled only while
                    // App Blocker is switched on.
                    if (!objUserOpe.allowedOperation(ref strOpe, 22))
                    {
                        btnScheduler.Enabled = false;
                    }
                    else
                    {
                        btnScheduler.Enabled = chkEnable.Checked;
                    }

                    objUserOpe = null;
                }
                else
                {
                    btnScheduler.Enabled = chkEnable.Checked;
                }

                // Apply is cleared because nothing has changed yet. blnLoaded is set last, so
                // chkEnable_Click does nothing while the form is loading.
                btnApply.Enabled = false;
                blnLoaded = true;
                txtApp.Focus();

            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Re-enables the editing controls. For role -1, the Add, Browse, Remove, Import and Export
        /// buttons follow operations 17 to 20; every other role gets them all. Apply is left as it
        /// is, and errors are logged and then rethrown to the caller.
        /// </summary>
        public void enableButtons()
        {
            cls.operations objUserOpe = null;
            try
            {
                chkEnable.Enabled = true;
                txtApp.Enabled = true;
                txtDesc.Enabled = true;
                lvwApp.Enabled = true;
                lvwBlockedapp.Enabled = true;
                cmbCategory.Enabled = true;
                btnMoveTo.Enabled = true;
                btnMoveBack.Enabled = true;
                btnScheduler.Enabled = true;

                if (comn.config.g_INTUSERROLE == -1)
                {
                    objUserOpe = new cls.operations();
                    string strOpe = objUserOpe.getUserOperations(comn.config.g_INTOPERATOR);
                    btnAdd.Enabled = objUserOpe.allowedOperation(ref strOpe, 17);
                    btnBrowse.Enabled = objUserOpe.allowedOperation(ref strOpe, 17);
                    btnRemove.Enabled = objUserOpe.allowedOperation(ref strOpe, 18);
                    btnImp.Enabled = objUserOpe.allowedOperation(ref strOpe, 19);
                    btnExp.Enabled = objUserOpe.allowedOperation(ref strOpe, 20);

                    objUserOpe = null;
                }
                else
                {
                    btnAdd.Enabled = true;
                    btnBrowse.Enabled = true;
                    btnRemove.Enabled = true;
                    btnImp.Enabled = true;
                    btnExp.Enabled = true;
                }

            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }

        /// <summary>
        /// Turns off every control that can change the lists, including Apply and the scheduler
        /// button. TmrInitial_Tick calls it when no category exists. Errors are logged and
        /// rethrown.
        /// </summary>
        public void disableButtons()
        {
            try
            {
                btnApply.Enabled = false;
                chkEnable.Enabled = false;
                txtApp.Enabled = false;
                txtDesc.Enabled = false;
                lvwApp.Enabled = false;
                lvwBlockedapp.Enabled = false;
                cmbCategory.Enabled = false;
                btnMoveTo.Enabled = false;
                btnMoveBack.Enabled = false;
                btnAdd.Enabled = false;
                btnBrowse.Enabled = false;
                btnRemove.Enabled = false;
                btnImp.Enabled = false;
                btnExp.Enabled = false;
                btnScheduler.Enabled = false;
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }

        /// <summary>
        /// Mirrors the stored state in the checkbox: 0 unchecks it and any other value checks it.
        /// Setting Checked in code raises CheckedChanged, whose handler is empty, but not Click, so
        /// no confirmation appears.
        /// </summary>
        private void decideAppBlockerStatus()
        {
            int intAppBlockerState = 0;
            try
            {
                intAppBlockerState = m_objApp.getAppBlockerState(m_intAppGroup);
                if (intAppBlockerState == 0)
                {
                    chkEnable.Checked = false;
                }
                else
                {
                    chkEnable.Checked = true;
                }

            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Moves every selected catalogue item into the blocked view only; nothing is saved until
        /// Apply. Before each move it checks the cap against the blocked view, which Apply stores.
        /// The first refusal shows the limit message and stops the loop, leaving the remaining
        /// selected items where they were.
        /// </summary>
        private void Blocked()
        {
            ListViewItem objItem = null;
            if (lvwApp.SelectedItems.Count != 0)
            {
                try
                {
                    foreach (ListViewItem objItems in lvwApp.SelectedItems)
                    {
                        if (lvwBlockedapp.Items.Count < m_cEXECOUNT)
                        {
                            objItem = objItems;
                            objItems.Remove();
                            // Image 1 shows the blocked icon; the item keeps its Tag id and its
                            // description sub-item.
                            objItem.ImageIndex = 1;
                            // Mono fails to add an item that is still selected; it is selected
                            // again once it is in the blocked list.
                            objItem.Selected = false;
                            lvwBlockedapp.Items.Add(objItem);
                            objItem.Selected = true;
                            // A pending move enables Apply and disables Import and Export.
                            // btnApply_Click restores those two according to operations 19 and 20.
                            btnApply.Enabled = true;
                            btnImp.Enabled = false;
                            btnExp.Enabled = false;
                        }
                        else
                        {
                            MessageBox.Show("Maximum no. of applications can be blocked is " + m_cEXECOUNT + "...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            break;
                        }
                    }
                    // The shared sorter is attached only for this one sort and detached straight
                    // afterwards, the same pattern every sort in this form uses.
                    lvwBlockedapp.ListViewItemSorter = m_lvwColumnSorter;
                    lvwBlockedapp.Sort();
                    lvwBlockedapp.ListViewItemSorter = null;
                }
                catch (Exception err)
                {
                    clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    throw err;
                }
            }

            // Width rule: up to 13 rows give the description column 180 pixels, more than 13 give
            // it 163. For example, moving one item out of a 14-row catalogue leaves 13 rows and
            // restores 180.
            if (lvwApp.Items.Count < 14)
            {
                lvwApp.Columns[1].Width = m_cLVWCOLUMN2NORMALWIDTH;
            }

            if (lvwBlockedapp.Items.Count > 13)
            {
                lvwBlockedapp.Columns[1].Width = m_cLVWCOLUMN2ADJUSTEDWIDTH;
            }
        }

        /// <summary>
        /// Updates the shared sorter from a header click and sorts the list that was clicked; the
        /// caller must attach m_lvwColumnSorter first. Clicking the current column flips the order,
        /// so column 0 goes ascending and then descending, while a different column starts
        /// ascending. Because the sorter is shared, the order also carries over to the other list
        /// when it sorts on the same column index.
        /// </summary>
        private void sortList(object sender, System.Windows.Forms.ColumnClickEventArgs e)
        {
            ListView lwView = (System.Windows.Forms.ListView)sender;
            try
            {
                if (e.Column == m_lvwColumnSorter.SortColumn)
                {
                    if (m_lvwColumnSorter.Order == SortOrder.Ascending)
                    {
                        m_lvwColumnSorter.Order = SortOrder.Descending;

                    }
                    else
                    {
                        m_lvwColumnSorter.Order = SortOrder.Ascending;

                    }
                }
                else
                {
                    m_lvwColumnSorter.SortColumn = e.Column;
                    m_lvwColumnSorter.Order = SortOrder.Ascending;
                }
                lwView.Sort();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        #endregion

        #region Events

        //Move App --- lvwApp ---- >> --- lvwBlockedapp
        private void btnMoveTo_Click(System.Object sender, System.EventArgs e)
        {
            // Errors from Blocked are logged and shown. Focus moves to Apply in every case.
            try
            {
                Blocked();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            finally
            {
                btnApply.Focus();
            }

        }

        //Move App --- lvwApp ---- << --- lvwBlockedapp

        private void btnMoveBack_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                UnBlocked();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            finally
            {
                btnApply.Focus();
            }
        }

        /// <summary>
        /// Reverse of Blocked: moves the selected blocked items back into the catalogue view with
        /// image 0 and selects them there. There is no cap check, and like Blocked it only enables
        /// Apply without saving anything.
        /// </summary>
        private void UnBlocked()
        {
            ListViewItem objItem = null;
            if (lvwBlockedapp.SelectedItems.Count != 0)
            {
                try
                {
                    foreach (ListViewItem objItems in lvwBlockedapp.SelectedItems)
                    {
                        objItem = objItems;
                        objItems.Remove();
                        objItem.ImageIndex = 0;
                        lvwApp.Items.Add(objItem);
                        objItem.Selected = true;
                        btnApply.Enabled = true;
                        btnImp.Enabled = false;
                        btnExp.Enabled = false;
                    }
                    lvwApp.ListViewItemSorter = m_lvwColumnSorter;
                    lvwApp.Sort();
                    lvwApp.ListViewItemSorter = null;
                }
                catch (Exception err)
                {
                    clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    throw err;
                }
            }

            // With more than 13 catalogue rows the description column narrows to 163 pixels; once
            // the blocked list is down to 13 or fewer, it goes back to 180.
            if (lvwApp.Items.Count > 13)
            {
                lvwApp.Columns[1].Width = m_cLVWCOLUMN2ADJUSTEDWIDTH;
            }

            if (lvwBlockedapp.Items.Count < 14)
            {
                lvwBlockedapp.Columns[1].Width = m_cLVWCOLUMN2NORMALWIDTH;
            }
        }

        /// <summary>
        /// Saves pending changes first. btnApply_Click disables Apply as its first step and enables
        /// it again only after an ordinary error, so after a save the second test sees it off and
        /// the form closes without the unsaved-changes prompt in FormClosing.
        /// </summary>
        private void btnOk_Click(System.Object sender, System.EventArgs e)
        {
            if (btnApply.Enabled)
            {
                btnApply_Click(sender, e);
            }

            if (!btnApply.Enabled)
            {
                Close();
            }
        }

        //Applying for the settings - enabling or disabling
        private void btnApply_Click(System.Object sender, System.EventArgs e)
        {
            // Saves the blocked list for the current category and re-enables Import and Export,
            // subject to operations 19 and 20 for role 1. It then tells the console that the
            // group's blocked list has changed.
            cls.operations objUserOpe = null;
            try
            {
                // Disabled before anything else; btnOk_Click relies on this to decide whether to
                // close.
                btnApply.Enabled = false;
                if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                {
                    objUserOpe = new cls.operations();
                    if (!objUserOpe.allowOperation(comn.config.g_INTOPERATOR, (int)cls.operations.UserOperation.APPLIST_IMPORT))
                    {
                        btnImp.Enabled = false;
                    }
                    else
                    {
                        btnImp.Enabled = true;
                    }
                }
                else
                {
                    btnImp.Enabled = true;
                }

                if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                {
                    objUserOpe = new cls.operations();
                    if (!objUserOpe.allowOperation(comn.config.g_INTOPERATOR, (int)cls.operations.UserOperation.APPLIST_EXPORT))
                    {
                        btnExp.Enabled = false;
                    }
                    else
                    {
                        btnExp.Enabled = true;
                    }
                }
                else
                {
                    btnExp.Enabled = true;
                }

                // With no category selected nothing is saved, but the console message below is
                // still sent.
                if (cmbCategory.SelectedItem != null)
                {
                    // A false result is reported as the cap being exceeded. The limit is shown and
                    // LoadExes reloads both lists from the store, which drops the unsaved view.
                    if (!m_objApp.applyBlockedList(lvwBlockedapp, m_intAppGroup, ((ComboItem)cmbCategory.SelectedItem).Value))
                    {
                        MessageBox.Show("Maximum no. of applications can be blocked is " + m_cEXECOUNT + "...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        LoadExes();
                    }
                }
                // Sends the group id and "0" through the console socket. The same message follows
                // a successful import and every enable or disable of App Blocker.
                func.Send(comn.config.g_sktConsole, dataProcess.getBlockedProgramListData(m_intAppGroup.ToString(), "0"));

            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                // Two specific HRESULTs are reported as the group or computer having been removed,
                // and the form closes. Any other error is shown with its HRESULT. Import,
                // RemoveItem and Add use the same pattern.
                if (Runtime.InteropServices.Marshal.GetHRForException(err) == -2147467262 || Runtime.InteropServices.Marshal.GetHRForException(err) == -2147024809)
                {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Please refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    Close();
                }
                else
                {
                    MessageBox.Show(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    btnApply.Enabled = true;
                }
                return;
            }
            finally
            {
                objUserOpe = null;
                btnOk.Focus();
            }
        }

        /// <summary>
        /// Reads a text file with one executable per line, optionally followed by a comma and a
        /// description. Each name is added to the catalogue and saved straight into the group's
        /// stored blocked list, unlike the move buttons, which wait for Apply. Once the cap is
        /// reached, new names stay in the catalogue view as unblocked.
        /// </summary>
        private void btnImp_Click(System.Object sender, System.EventArgs e)
        {
            bool blnSuccessImp = false;
            int intEXEID = 0;
            ListViewItem objItem = null;
            ListViewItem objTemp = null;
            StreamReader objReader = null;
            try
            {
                OFD.Filter = "Text Files|*.txt";
                OFD.Title = "Select a Text File";
                // Cancelling the dialog does nothing. Moves and browses disable this button, so an
                // import starts only when no move is pending.
                if (OFD.ShowDialog() == DialogResult.OK)
                {

                    string strIn = null;
                    bool blnFound = false;
                    bool blnMaxExceed = false;
                    objReader = new StreamReader(OFD.FileName);

                    int intPos = 0;
                    string strEXE = null;
                    string strEXEdesc = null;
                    strEXE = "";
                    strEXEdesc = "";
                    do
                    {
                        strIn = objReader.ReadLine();
                        // Blank lines are skipped, and the loop ends when ReadLine returns null at
                        // the end of the file.
                        if (strIn != null && strIn != "")
                        {
                            strEXEdesc = "";
                            intEXEID = 0;
                            // Worked example: in "notepad.exe, Text editor" the comma is at index
                            // 11, so the name is "notepad.exe" and the description is the 12
                            // characters after the comma, trimmed to "Text editor". A line with no
                            // comma is taken whole as the name.
                            if (strIn.IndexOf(",") != -1)
                            {
                                intPos = strIn.IndexOf(",", 0);
                                strEXE = strIn.Substring(0, intPos).Trim();
                                if ((intPos + 1) < strIn.Length)
                                {
                                    strEXEdesc = Convert.ToString(strIn.Substring(intPos + 1, strIn.Length - intPos - 1)).Trim();
                                }
                            }
                            else
                            {
                                strEXE = strIn;
                            }

                            // Names and descriptions longer than 100 characters are cut to their
                            // first 99.
                            if (strEXE.Length > 100)
                            {
                                strEXE = strEXE.Substring(0, 99);
                            }

                            if (strEXEdesc.Length > 100)
                            {
                                strEXEdesc = strEXEdesc.Substring(0, 99);
                            }

                            // A name containing an apostrophe, or one matching a product
                            // component, is skipped and only triggers the "avoiding invalid
                            // Applications" wording. An apostrophe in the description just drops
                            // the description.
                            if ((strEXE).IndexOf("'") != -1)
                            {
                                blnFound = true;
                            }
                            else
                                //Do not import bc components to the list
                                if (IsAppInBCList(strEXE.ToLower()))
                                {
                                    blnFound = true;
                                }
                                else
                                {
                                    if (strEXEdesc.IndexOf("'") != -1)
                                    {
                                        strEXEdesc = "";
                                    }
                                    // A positive result is a new id. btnAdd_Click treats 0 as
                                    // meaning the name is already in the catalogue.
                                    intEXEID = m_objApp.insertEXE(strEXE, strEXEdesc, ((ComboItem)cmbCategory.SelectedItem).Value);
                                }

                            // When no new id comes back, the name is looked up in the catalogue
                            // view and its Tag is reused, so an existing unblocked entry is moved
                            // rather than duplicated. If the name is not in that view, the line is
                            // dropped.
                            if (intEXEID == 0)
                            {
                                objTemp = EXEListItem(strEXE);
                                if (objTemp != null)
                                {
                                    intEXEID = Convert.ToInt32(objTemp.Tag);
                                }
                                else
                                {
                                    intEXEID = 0;
                                }
                            }

                            if (intEXEID > 0)
                            {
                                // The cap is checked for each line against the group's count from
                                // getEXEcount.
                                if (m_objApp.getEXEcount(m_intAppGroup) < m_cEXECOUNT)
                                {
                                    // Saved immediately. The view changes only if the insert
                                    // succeeds: an existing catalogue item is moved, or a new
                                    // blocked item is created with the id as its Tag.
                                    if (m_objApp.insertBlockedList(intEXEID, m_intAppGroup))
                                    {
                                        if (objTemp != null)
                                        {
                                            lvwApp.Items.Remove(objTemp);
                                            objTemp.ImageIndex = 1;
                                            lvwBlockedapp.Items.Add(objTemp);
                                            objTemp.Selected = true;
                                        }
                                        else
                                        {
                                            objItem = lvwBlockedapp.Items.Add(strEXE, 1);
                                            objItem.SubItems.Add(strEXEdesc);
                                            objItem.Tag = intEXEID;
                                            objItem.Selected = true;
                                        }
                                        blnSuccessImp = true;
                                        objTemp = null;
                                    }
                                    if (lvwBlockedapp.Items.Count > 13)
                                    {
                                        lvwBlockedapp.Columns[1].Width = m_cLVWCOLUMN2ADJUSTEDWIDTH;
                                    }
                                }
                                else
                                {
                                    // Past the cap, the limit message appears only once per
                                    // import. New names are added to the catalogue view as
                                    // unblocked so that the inserted entry stays visible; an
                                    // existing item stays where it is.
                                    if (!blnMaxExceed)
                                    {
                                        MessageBox.Show("Maximum no. of applications can be blocked is " + m_cEXECOUNT + "...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                        blnMaxExceed = true;
                                    }

                                    if (objTemp == null)
                                    {
                                        objItem = lvwApp.Items.Add(strEXE, 0);
                                        objItem.SubItems.Add(strEXEdesc);
                                        objItem.Tag = intEXEID;
                                        objItem.Selected = true;
                                    }
                                    if (!blnSuccessImp)
                                    {
                                        blnSuccessImp = false;
                                    }

                                }
                            }
                            // Cleared for each line so a lookup from one line never carries into
                            // the next; intEXEID is reset at the start of each line for the same
                            // reason.
                            objTemp = null;
                        }
                    }
                    while (strIn != null);

                    lvwBlockedapp.ListViewItemSorter = m_lvwColumnSorter;
                    lvwBlockedapp.Sort();
                    lvwBlockedapp.ListViewItemSorter = null;

                    string str = null;
                    str = "Successfully imported Blocked List";

                    // The suffix is added whenever any line was skipped as invalid. The message
                    // and the console notification appear only if at least one line was blocked.
                    if (blnFound)
                    {
                        str += " avoiding invalid Applications";
                    }
                    if (blnSuccessImp)
                    {
                        func.Send(comn.config.g_sktConsole, dataProcess.getBlockedProgramListData(m_intAppGroup.ToString(), "0"));
                        MessageBox.Show(str, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    objReader.Close();
                    blnMaxExceed = false;
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                if (Runtime.InteropServices.Marshal.GetHRForException(err) == -2147467262 || Runtime.InteropServices.Marshal.GetHRForException(err) == -2147024809)
                {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Please refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    Close();
                }
                else
                {
                    MessageBox.Show(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                return;
            }
            finally
            {
                if (objReader != null)
                {
                    objReader.Close();
                }
                objReader = null;
            }
        }

        //to return existed executable listitem
        private ListViewItem EXEListItem(string strEXE)
        {
            // Linear, case-sensitive search of the catalogue view for an item whose text equals
            // the name exactly; it returns the first match or null. Import uses it to recover the
            // id of an executable that insertEXE did not insert.
            ListViewItem objRet = null;
            try
            {
                foreach (ListViewItem objTemp in lvwApp.Items)
                {
                    if (objTemp.Text == strEXE)
                    {
                        objRet = objTemp;
                        break;
                    }
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
            return objRet;
        }

        /// <summary>
        /// Writes the blocked view to a text file in the same per-line "name, description" form
        /// that Import reads, or just the name when the description is blank. Only the rows in view
        /// are written, which are the blocked items of the selected category.
        /// </summary>
        private void btnExp_Click(System.Object sender, System.EventArgs e)
        {
            string strOut = null;
            StreamWriter objWriter = null;
            try
            {
                SFD.Filter = "Text Files|*.txt";
                SFD.Title = "Save as a Text File";
                DialogResult dlgRes = SFD.ShowDialog();
                // Writing goes ahead only when the dialog is confirmed with a file name.
                if (dlgRes == DialogResult.OK && SFD.FileName != "")
                {

                    int i = 0;
                    objWriter = new StreamWriter(SFD.FileName);

                    int cItems = lvwBlockedapp.Items.Count;
                    for (i = 0; i < cItems; i++)
                    {
                        // Descriptions are trimmed before the test, so a whitespace-only
                        // description writes the name alone.
                        if (lvwBlockedapp.Items[i].SubItems[1].Text.Trim() != "")
                        {
                            strOut = (lvwBlockedapp.Items[i].Text) + ", " + (lvwBlockedapp.Items[i].SubItems[1].Text.Trim());
                        }
                        else
                        {
                            strOut = (lvwBlockedapp.Items[i].Text);
                        }
                        objWriter.WriteLine(strOut);
                    }
                    objWriter.Close();
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            finally
            {
                if (objWriter != null)
                {
                    try
                    {
                        objWriter.Close();
                    }
                    catch (IOException)
                    {
                    }
                }
                objWriter = null;
            }
        }

        //Remove the selected item from the list - lvwApp
        private void btnRemove_Click(System.Object sender, System.EventArgs e)
        {
            // Removal works only on the catalogue list; blocked items have to be moved back first.
            RemoveItem(ref lvwApp);
        }

        /// <summary>
        /// Deletes the selected executables from the catalogue store after the operator confirms;
        /// the prompt warns that this affects every group's blocker. An item leaves the view only
        /// when removeEXE reports success. An exception inside the loop is logged, ends the
        /// removal and is then reported like any other error.
        /// </summary>
        private void RemoveItem(ref System.Windows.Forms.ListView ListVw)
        {
            try
            {
                if (ListVw.SelectedItems.Count != 0)
                {
                    DialogResult objDltmsg = MessageBox.Show("Are you sure you want to delete the Application(s)?" + Environment.NewLine + "This Application will be removed for all group blockers.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                    if (objDltmsg == DialogResult.Yes)
                    {
                        try
                        {
                            foreach (ListViewItem objItems in ListVw.SelectedItems)
                            {
                                if (m_objApp.removeEXE(Convert.ToInt32(objItems.Tag)))
                                {
                                    objItems.Remove();
                                }
                                // Checked after each item, so the description column widens as
                                // soon as the list drops to 13 rows.
                                if (ListVw.Items.Count < 14)
                                {
                                    ListVw.Columns[1].Width = m_cLVWCOLUMN2NORMALWIDTH;
                                }
                            }
                            // Add is re-enabled, subject to operation 17 for role 1, because a
                            // list click may have disabled it. The text boxes that the click
                            // filled are then cleared.
                            if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                            {
                                cls.operations objUserOpe = new cls.operations();
                                if (!objUserOpe.allowOperation(comn.config.g_INTOPERATOR, (int)cls.operations.UserOperation.APPLIST_ADD))
                                {
                                    btnAdd.Enabled = false;
                                }
                                else
                                {
                                    btnAdd.Enabled = true;
                                }
                            }
                            else
                            {
                                btnAdd.Enabled = true;
                            }
                            txtApp.Text = "";
                            txtDesc.Text = "";
                        }
                        catch (Exception err)
                        {
                            clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                            throw;
                        }
                    }
                }
                else
                {
                    MessageBox.Show("Please select the application name that you want to delete...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                if (Runtime.InteropServices.Marshal.GetHRForException(err) == -2147467262 || Runtime.InteropServices.Marshal.GetHRForException(err) == -2147024809)
                {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Please refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    Close();
                }
                else
                {
                    MessageBox.Show(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                return;
            }
        }


        /// <summary>
        /// This method checks whether application can be added to blockable list
        /// List of BCs apps to be checked before adding application to the blockable list
        /// </summary>
        /// <param name="strAppName">App name</param>
        private bool IsAppInBCList(String strAppName)
        {
            // Tests each component name, lower-cased, as a substring of the given name; callers
            // pass an already lower-cased name. For example, "mybcserver.exe" contains "bcserver"
            // and is refused, while "notepad.exe" matches none. Any exception yields false.
            Boolean blnIsContain = false;
            try
            {
                foreach (String str in strBCnameArray)
                {
                    if (strAppName.Contains(str.ToLower()))
                    {
                        blnIsContain = true;
                        break;
                    }
                }
            }
            catch (Exception)
            {
                blnIsContain = false;
            }
            return blnIsContain;
        }


        //text box - txtApp -- add an items to the list - lvwApp
        private void btnAdd_Click(System.Object sender, System.EventArgs e)
        {
            // Adds the typed name, lower-cased and trimmed, with the trimmed description to the
            // catalogue under the selected category. The change is saved at once and does not
            // touch Apply.
            int intEXEID;
            ListViewItem objItem = null;
            try
            {
                if (txtApp.Text == "")
                {
                    MessageBox.Show("Please type in application name that you want to add to the list...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    txtApp.Focus();
                    return;
                }
                else
                {
                    string strApp = null;
                    strApp = (txtApp.Text.ToLower()).Trim();
                    // Apostrophes are refused here as well, because KeyPress stops only typed
                    // ones, not pasted text.
                    if (strApp.IndexOf("'") != -1)
                    {
                        MessageBox.Show("Application name is Invalid...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
                        txtApp.SelectAll();
                        txtApp.Focus();
                        return;
                    }
                    // Unlike Import and Browse, which truncate, Add refuses names over 100
                    // characters.
                    if (strApp.Length > 100)
                    {
                        MessageBox.Show("Application name length should be less than 100...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
                        txtApp.SelectAll();
                        txtApp.Focus();
                        return;
                    }
                    //Adding BC components to blockable list is restricted
                    if (IsAppInBCList(strApp))
                    {
                        MessageBox.Show("BrowseControl Components can't be added to the list!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
                        txtApp.SelectAll();
                        txtApp.Focus();
                        return;
                    }

                    // Clearing the selection first leaves the new item as the only selected one,
                    // and focus then moves to >> to block it.
                    lvwApp.SelectedItems.Clear();
                    intEXEID = m_objApp.insertEXE(strApp, (txtDesc.Text).Trim(), ((ComboItem)cmbCategory.SelectedItem).Value);

                    if (intEXEID > 0)
                    {

                        objItem = lvwApp.Items.Add(strApp, 0);
                        objItem.SubItems.Add((txtDesc.Text).Trim());
                        objItem.Tag = intEXEID;
                        lvwApp.ListViewItemSorter = m_lvwColumnSorter;
                        lvwApp.Sort();
                        lvwApp.ListViewItemSorter = null;
                        objItem.Selected = true;
                        if (lvwApp.Items.Count > 13)
                        {
                            lvwApp.Columns[1].Width = m_cLVWCOLUMN2ADJUSTEDWIDTH;
                        }

                        txtApp.Text = "";
                        txtDesc.Text = "";
                        btnMoveTo.Focus();
                    }
                    else
                    {
                        // Add stays disabled until the name text changes; txtApp_TextChanged then
                        // re-enables it according to permission.
                        MessageBox.Show("Application is already existing in the list.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
                        btnAdd.Enabled = false;
                        txtApp.SelectAll();
                        txtApp.Focus();
                    }
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                if (Runtime.InteropServices.Marshal.GetHRForException(err) == -2147467262 || Runtime.InteropServices.Marshal.GetHRForException(err) == -2147024809)
                {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Please refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    Close();
                }
                else
                {
                    MessageBox.Show(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                return;
            }
        }

        /// <summary>
        /// Ctrl+A selects every catalogue item.
        /// </summary>
        private void lvwApp_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            try
            {
                // Select all is pressed
                if (e.Modifiers == System.Windows.Forms.Keys.Control && e.KeyCode == System.Windows.Forms.Keys.A)
                {
                    foreach (ListViewItem temp in lvwApp.Items)
                    {
                        temp.Selected = true;
                    }
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Ctrl+A selects every blocked item.
        /// </summary>
        private void lvwBlockedapp_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            try
            {
                // Select all is pressed
                if (e.Modifiers == System.Windows.Forms.Keys.Control && e.KeyCode == System.Windows.Forms.Keys.A)
                {
                    foreach (ListViewItem temp in lvwBlockedapp.Items)
                    {
                        temp.Selected = true;
                    }
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Double-clicking blocks the selected items, just as &gt;&gt; does.
        /// </summary>
        private void lvwApp_DoubleClick(System.Object sender, System.EventArgs e)
        {
            try
            {
                Blocked();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            finally
            {
                btnApply.Focus();
            }
        }

        /// <summary>
        /// Double-clicking unblocks the selected items, just as &lt;&lt; does.
        /// </summary>
        private void lvwBlockedapp_DoubleClick(System.Object sender, System.EventArgs e)
        {
            try
            {
                UnBlocked();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            finally
            {
                btnApply.Focus();
            }
        }

        //browse the executables and add them to the list - lvwApp
        private void btnBrowse_Click(System.Object sender, System.EventArgs e)
        {
            // Adds one or more picked files to the catalogue. Each file is identified by its
            // version resource's OriginalFilename; if that is empty, by its PE checksum as a
            // decimal string; and if that also fails, by its bare file name. The description is
            // the file's FileDescription, or the file name when that is missing or blank.
            try
            {
                OFD.Filter = "Executables|*.exe;*.scr;*.com|All files|*.*";
                OFD.Title = "Select Executable Files";
                OFD.Multiselect = true;
                if (OFD.ShowDialog() != DialogResult.OK)
                {
                    return;
                }

                FileVersionInfo objFV = null;
                string strEXE = null;
                string strEXEFileName = null;
                string strEXEdesc = null;
                int intEXEID = 0;
                ListViewItem objItem = null;

                foreach (String strFile in OFD.FileNames)
                {
                    if (strFile != "")
                    {
                        try
                        {
                            // FileName holds the full path, so only the part after the last
                            // backslash is kept; for example, C:\Tools\app.exe becomes app.exe.
                            objFV = FileVersionInfo.GetVersionInfo(strFile);
                            strEXE = objFV.OriginalFilename;
                            strEXEFileName = objFV.FileName;
                            //Here we filter input,since we take PATH as input
                            if (strEXEFileName != null && strEXEFileName.Trim() != "" && strEXEFileName.Contains("\\"))
                                strEXEFileName = strEXEFileName.Substring(strEXEFileName.LastIndexOf("\\") + 1);

                            if ((strEXE == null) || (strEXE.Trim() == ""))
                            {
                                strEXE = getCheckSum(strFile);
                            }
                            //If checksum fails
                            if (strEXE == null || strEXE.Trim() == "")
                            {
                                strEXE = strEXEFileName;
                            }
                            //Do not add bc components to the list
                            if (IsAppInBCList(strEXE.ToLower()))
                            {
                                MessageBox.Show("BrowseControl Components can't be added to the list!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
                                txtApp.SelectAll();
                                txtApp.Focus();
                                return;
                            }


                            strEXEdesc = objFV.FileDescription;
                            if (strEXEdesc == null)
                            {
                                strEXEdesc = strEXEFileName;
                            }
                            else
                            {
                                if (strEXEdesc.Trim() == "")
                                {
                                    strEXEdesc = strEXEFileName;
                                }
                            }
                        }
                        catch (Exception)
                        {

                            // Any failure reading the file leaves both strings empty, and the
                            // empty name skips the insert below.
                            strEXE = "";
                            strEXEdesc = "";
                        }
                        finally
                        {
                            // Reset runs after every file and restores the dialog's defaults,
                            // including Multiselect, which is why both file handlers set their
                            // filter and title again each time.
                            OFD.Reset();
                        }

                        if (strEXE != null)
                        {
                            if (strEXE.Length > 100)
                            {
                                strEXE = strEXE.Substring(0, 99);
                            }

                            if (strEXEdesc.Length > 100)
                            {
                                strEXEdesc = strEXEdesc.Substring(0, 99);
                            }
                            // Names containing an apostrophe, and names already in the catalogue
                            // (id 0), are skipped without a message.
                            if (strEXE != "" && (strEXE).IndexOf("'") == -1)
                            {
                                intEXEID = m_objApp.insertEXE(strEXE, strEXEdesc, ((ComboItem)cmbCategory.SelectedItem).Value);

                                if (intEXEID > 0)
                                {
                                    objItem = lvwApp.Items.Add(strEXE, 0);
                                    objItem.SubItems.Add(strEXEdesc);
                                    objItem.Tag = intEXEID;
                                    objItem.Selected = true;
                                    // Import and Export are disabled after any new entry and come
                                    // back on Apply.
                                    btnImp.Enabled = false;
                                    btnExp.Enabled = false;
                                }
                            }
                        }
                    }
                    strEXE = "";
                    strEXEdesc = "";

                    if (lvwApp.Items.Count > 13)
                    {
                        lvwApp.Columns[1].Width = m_cLVWCOLUMN2ADJUSTEDWIDTH;
                    }
                }
                lvwApp.ListViewItemSorter = m_lvwColumnSorter;
                lvwApp.Sort();
                lvwApp.ListViewItemSorter = null;
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Returns the checksum in decimal when MapFileAndCheckSum reports success; a checksum of
        /// 74565, for example, yields "74565". Otherwise it returns an empty string. The header sum
        /// is discarded.
        /// </summary>
        private string getCheckSum(string strFilePath)
        {
            string strRet = "";
            long lngHeaderSum = 0;
            long lngCheckSum = 0;
            try
            {
                if (MapFileAndCheckSum(strFilePath, ref lngHeaderSum, ref lngCheckSum) == CHECKSUM_SUCCESS)
                {
                    strRet = lngCheckSum.ToString();
                }
            }
            catch (Exception)
            {
                strRet = "";
            }
            return strRet;
        }

        /// <summary>
        /// Enter runs the Add handler, after the operation 17 check for roles other than 0 and -1.
        /// A typed apostrophe is swallowed and never reaches the box.
        /// </summary>
        private void txtApp_KeyPress(System.Object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            try
            {
                if (e.KeyChar == '\r')
                {
                    e.Handled = true;
                    if (comn.config.g_INTUSERROLE != (int)cls.operations.USERROLE.ADMINISTRAOR && comn.config.g_INTUSERROLE != -1)
                    {
                        cls.operations objUserOpe = new cls.operations();
                        if (!objUserOpe.allowOperation(comn.config.g_INTOPERATOR, (int)cls.operations.UserOperation.APPLIST_ADD))
                        {
                            objUserOpe = null;
                            return;
                        }
                        objUserOpe = null;
                    }
                    EventArgs objEvent = null;
                    // btnAdd_Click does not use its arguments, so a null EventArgs is enough.
                    btnAdd_Click(sender, objEvent);
                }
                else if (e.KeyChar.ToString() == "'")
                {
                    e.Handled = true;
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Copies the clicked item's name and description into the text boxes and disables Add,
        /// since the item already exists. Assigning txtApp.Text raises TextChanged, which enables
        /// Add, so the disable must come after those assignments.
        /// </summary>
        private void lvwApp_Click(System.Object sender, System.EventArgs e)
        {
            ListView lWView = (ListView)sender;
            ListViewItem objItem = null;

            // Click carries no location, so the cursor's screen position is converted to list
            // coordinates.
            Point point = lWView.PointToClient(new Point(Control.MousePosition.X, Control.MousePosition.Y));

            try
            {
                objItem = lWView.GetItemAt(point.X, point.Y);

                if (objItem != null)
                {
                    txtApp.Text = objItem.Text;
                    txtDesc.Text = (objItem.SubItems[1]).Text;
                    btnAdd.Enabled = false;
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        //Create the tooltip description on Mouse Over
        private void lvwApp_MouseMove(object sender, MouseEventArgs e)
        {

            // Shows the hovered item's description as the list's tooltip. Because m_myitem is
            // compared first, the tooltip text is reset only when the cursor moves onto a
            // different item or off all items.
            ListView lWView = (ListView)sender;

            ListViewItem objItem = null;

            Point point;

            try
            {
                point = lWView.PointToClient(new Point(Control.MousePosition.X, Control.MousePosition.Y));

                objItem = lWView.GetItemAt(point.X, point.Y);
                if (objItem != m_myitem)
                {
                    m_myitem = objItem;

                    if (objItem == null)
                    {
                        ToolTipLwhite.SetToolTip(this.lvwApp, "");
                    }
                    else
                    {
                        // Set up the delays for the ToolTip.
                        this.ToolTipLwhite.AutomaticDelay = 500;
                        ToolTipLwhite.SetToolTip(this.lvwApp, (objItem.SubItems[1]).Text);
                    }
                }

            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Same hover tooltip for the blocked list, sharing m_myitem with the catalogue handler.
        /// </summary>
        private void lvwBlockedapp_MouseMove(object sender, MouseEventArgs e)
        {
            ListView lWView = (ListView)sender;

            ListViewItem objItem = null;

            Point point;

            try
            {
                point = lWView.PointToClient(new Point(Control.MousePosition.X, Control.MousePosition.Y));

                objItem = lWView.GetItemAt(point.X, point.Y);
                if (objItem != m_myitem)
                {
                    m_myitem = objItem;

                    if (objItem == null)
                    {
                        ToolTipLwhite.SetToolTip(this.lvwBlockedapp, "");
                    }
                    else
                    {
                        // Set up the delays for the ToolTip.
                        this.ToolTipLwhite.AutomaticDelay = 500;
                        ToolTipLwhite.SetToolTip(this.lvwBlockedapp, (objItem.SubItems[1]).Text);
                    }
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        //to move an item using enter key when selectedindexchanged event is intercepted by using keypress event of list
        private void lvwBlockedapp_KeyPress(System.Object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            // Enter unblocks the selected items, just as << does.
            EventArgs objEvent = null;

            try
            {
                if (e.KeyChar == '\r')
                {
                    e.Handled = true;
                    btnMoveBack_Click(sender, objEvent);
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        //to move an item using enter key when selectedindexchanged event is intercepted by using keypress event of list
        private void lvwApp_KeyPress(System.Object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            // Enter blocks the selected items, just as >> does.
            EventArgs objEvent = null;

            try
            {
                if (e.KeyChar == '\r')
                {
                    e.Handled = true;
                    btnMoveTo_Click(sender, objEvent);
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Any edit of the name re-enables Add, subject to operation 17 for roles other than 0 and
        /// -1. This undoes the disable left by a list click or a duplicate add.
        /// </summary>
        private void txtApp_TextChanged(System.Object sender, System.EventArgs e)
        {
            if (comn.config.g_INTUSERROLE != (int)cls.operations.USERROLE.ADMINISTRAOR && comn.config.g_INTUSERROLE != -1)
            {
                cls.operations objUserOpe = new cls.operations();
                if (!objUserOpe.allowOperation(comn.config.g_INTOPERATOR, (int)cls.operations.UserOperation.APPLIST_ADD))
                {
                    btnAdd.Enabled = false;
                    return;
                }
                btnAdd.Enabled = true;
            }
            else
            {
                btnAdd.Enabled = true;
            }
        }

        /// <summary>
        /// A right-click on an item attaches the Remove context menu to the catalogue list, and a
        /// click on empty space clears the focused item. Only the catalogue list ever gets this
        /// menu.
        /// </summary>
        private void lvwApp_MouseUp(System.Object sender, System.Windows.Forms.MouseEventArgs e)
        {
            try
            {
                ListView lWView = (ListView)sender;
                System.Drawing.Point point = new System.Drawing.Point(e.X, e.Y);
                ListViewItem objItem = lWView.GetItemAt(point.X, point.Y);

                if (objItem == null)
                {
                    lWView.ContextMenuStrip = null;
                    if (lWView.FocusedItem != null)
                    {
                        lWView.FocusedItem.Focused = false;
                    }

                }
                else
                {
                    // Determine whether the user clicked a node.

                    if (e.Button == MouseButtons.Right)
                    {
                        // Set the context menu on the item
                        lWView.ContextMenuStrip = cMnuList;
                    }
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Clicking empty space in the blocked list clears its focused item; this list gets no
        /// context menu.
        /// </summary>
        private void lvwBlockedapp_MouseUp(System.Object sender, System.Windows.Forms.MouseEventArgs e)
        {
            try
            {
                ListView lWView = (ListView)sender;

                Point point = new Point(e.X, e.Y);
                ListViewItem objItem = lWView.GetItemAt(point.X, point.Y);

                if ((objItem == null) && (lWView.FocusedItem != null))
                {
                    lWView.FocusedItem.Focused = false;
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Same Enter and apostrophe handling as the name box, so Enter in either box adds the
        /// entry.
        /// </summary>
        private void txtDesc_KeyPress(System.Object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            EventArgs objEvent = null;

            try
            {
                if (e.KeyChar == '\r')
                {
                    e.Handled = true;
                    if (comn.config.g_INTUSERROLE != (int)cls.operations.USERROLE.ADMINISTRAOR && comn.config.g_INTUSERROLE != -1)
                    {
                        cls.operations objUserOpe = new cls.operations();
                        if (!objUserOpe.allowOperation(comn.config.g_INTOPERATOR, (int)cls.operations.UserOperation.APPLIST_ADD))
                        {
                            objUserOpe = null;
                            return;
                        }
                        objUserOpe = null;
                    }
                    btnAdd_Click(sender, objEvent);
                }
                else if (e.KeyChar.ToString() == "'")
                {
                    e.Handled = true;
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }


        /// <summary>
        /// An enabled Apply means there are unsaved moves, and answering No cancels the close. OK,
        /// Cancel, Escape and the title bar all pass through here.
        /// </summary>
        private void frmAppBlocker_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                if (btnApply.Enabled)
                {
                    DialogResult ds = MessageBox.Show("Are you sure you want to quit without applying the changes?", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                    if (ds == DialogResult.No)
                    {
                        e.Cancel = true;
                    }
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Places the help near the link in screen terms: with the form at (100, 200) and the link
        /// at (4, 471), the help is placed at (111, 651).
        /// </summary>
        private void lnkHelp_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            Point pnt = this.Location;
            int x = pnt.X + lnkHelp.Location.X + 7;
            int y = this.Location.Y + lnkHelp.Location.Y - 20;
            func.showHelp(x, y, this);
        }

        /// <summary>
        /// The shared sorter is attached only for the sort this click causes.
        /// </summary>
        private void lvwApp_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            lvwApp.ListViewItemSorter = m_lvwColumnSorter;
            sortList(sender, e);
            lvwApp.ListViewItemSorter = null;
        }

        private void lvwBlockedapp_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            lvwBlockedapp.ListViewItemSorter = m_lvwColumnSorter;
            sortList(sender, e);
            lvwBlockedapp.ListViewItemSorter = null;
        }

        /// <summary>
        /// KeyPreview is on, so Escape closes the form from any control, still going through the
        /// FormClosing prompt.
        /// </summary>
        private void frmAppBlocker_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                Close();
            }
        }

        /// <summary>
        /// Opens the scheduler for this group with its displayed name. The button is enabled only
        /// while App Blocker is on.
        /// </summary>
        private void btnScheduler_Click(object sender, EventArgs e)
        {
            try
            {
                func.showScheduler(m_intAppGroup, txtGroupName.Text, 1);
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Rebuilds the category box from the reader's EXE_CATEGORY_ID and EXE_CATEGORY columns as
        /// ComboItem entries, then turns on sorting. The reader is closed on both paths, and errors
        /// are rethrown to Load, which shows them.
        /// </summary>
        public void fillCategory()
        {
            FirebirdSql.Data.FirebirdClient.FbDataReader objRd = null;
            try
            {
                objRd = m_objApp.getCategory();
                cmbCategory.Items.Clear();
                while (objRd.Read())
                {
                    cmbCategory.Items.Add(new ComboItem(Convert.ToInt32(objRd["EXE_CATEGORY_ID"]), (objRd["EXE_CATEGORY"].ToString())));
                }
                cmbCategory.Sorted = true;

                objRd.Close();
                objRd = null;
            }
            catch (Exception err)
            {
                if (objRd != null)
                {
                    if (!objRd.IsClosed)
                    {
                        objRd.Close();
                    }
                    objRd = null;
                }
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }

        /// <summary>
        /// Runs once. Selecting index 0 raises SelectedIndexChanged and so loads both lists. With
        /// no categories, every editing control is disabled, since inserts and loads all read the
        /// selected category.
        /// </summary>
        private void TmrInitial_Tick(object sender, EventArgs e)
        {
            try
            {
                TmrInitial.Enabled = false;
                if (cmbCategory.Items.Count > 0)
                {
                    cmbCategory.SelectedIndex = 0;
                }
                else
                {
                    m_blnValidCat = false;
                    disableButtons();
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Refills both lists from the store for the group and the selected category, discarding
        /// any unsaved moves, then sets column widths and sorts. It runs on every category change
        /// and after a failed Apply; errors are rethrown.
        /// </summary>
        private void LoadExes()
        {
            try
            {
                lvwApp.Items.Clear();
                lvwBlockedapp.Items.Clear();
                m_objApp.getEXEs(lvwApp, m_intAppGroup, ((ComboItem)cmbCategory.SelectedItem).Value);
                m_objApp.getBlockedEXEList(lvwBlockedapp, m_intAppGroup, ((ComboItem)cmbCategory.SelectedItem).Value);
                // A new sorter drops the previous sort column and order.
                m_lvwColumnSorter = new ListViewColumnSorter();
                if (lvwApp.Items.Count > 13)
                {
                    lvwApp.Columns[1].Width = m_cLVWCOLUMN2ADJUSTEDWIDTH;
                }
                else
                {
                    lvwApp.Columns[1].Width = m_cLVWCOLUMN2NORMALWIDTH;
                }
                if (lvwBlockedapp.Items.Count > 13)
                {
                    lvwBlockedapp.Columns[1].Width = m_cLVWCOLUMN2ADJUSTEDWIDTH;
                }
                else
                {
                    lvwBlockedapp.Columns[1].Width = m_cLVWCOLUMN2NORMALWIDTH;
                }
                lvwApp.ListViewItemSorter = m_lvwColumnSorter;
                lvwApp.Sort();
                lvwApp.ListViewItemSorter = null;
                lvwBlockedapp.ListViewItemSorter = m_lvwColumnSorter;
                lvwBlockedapp.Sort();
                lvwApp.ListViewItemSorter = null;
                cmbCategory.Focus();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }

        /// <summary>
        /// The context menu removes items only when the catalogue list (or, under Mono, its item
        /// area) is the active control.
        /// </summary>
        private void mnuRemove_Click(object sender, EventArgs e)
        {
            try
            {
                if (this.ActiveControl.Name == "lvwApp" || lvwApp.Contains(this.ActiveControl))
                {
                    RemoveItem(ref lvwApp);
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Expects a MenuItem sender whose text is a category name. Choosing the current category
        /// only warns; any other category moves the selected catalogue items there. The sender is
        /// disposed afterwards.
        /// </summary>
        protected void getAppCategroy(object sender, EventArgs e)
        {
            MenuItem objTemp = null;
            String strCategroyName = null;
            try
            {
                objTemp = (MenuItem)sender;

                if (objTemp != null)
                {
                    strCategroyName = objTemp.Text.Trim();

                    if (strCategroyName == cmbCategory.SelectedItem.ToString())
                    {

                        MessageBox.Show("Application(s) already existing in the specified category...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                    else
                    {
                        MoveToCategroy(strCategroyName);
                    }
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
            finally
            {
                objTemp.Dispose();
                objTemp = null;
            }
        }

        /// <summary>
        /// Changes each selected catalogue item's category by name through a separate appBlocker
        /// and removes the item from the view on success, since the view shows only the current
        /// category. The column width is rechecked even when an error occurs.
        /// </summary>
        private void MoveToCategroy(String strCategroyName)
        {
            appBlocker objTemp = null;
            try
            {
                objTemp = new BrowseControl.cls.appBlocker();

                if (strCategroyName != null)
                {
                    foreach (ListViewItem temp in lvwApp.SelectedItems)
                    {
                        if (objTemp.ChangeAppCategory(temp.Text, strCategroyName))
                        {
                            temp.Remove();
                        }
                    }
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
            finally
            {
                objTemp = null;
                if (lvwApp.Items.Count < 14)
                {
                    lvwApp.Columns[1].Width = m_cLVWCOLUMN2NORMALWIDTH;
                }
            }
        }

        /// <summary>
        /// Click arrives after the checkbox has toggled, so Checked already holds the requested
        /// state. Each change is confirmed, and No puts the box back. Disabling also switches the
        /// group's scheduler off before the state is stored. Both paths refresh the main form's
        /// scheduler item and notify the console, and all of this is stored at once, independent of
        /// Apply.
        /// </summary>
        private void chkEnable_Click(object sender, EventArgs e)
        {
            cls.operations objUserOpe = null;
            schSettings objSch = new schSettings();
            try
            {
                if (blnLoaded)
                {
                    DialogResult dlgRes;
                    if (!chkEnable.Checked)
                    {
                        dlgRes = MessageBox.Show("Are you sure you want to disable the App blocker? App blocker scheduler will also be disabled.", config.g_cSTRMSGTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                        if (dlgRes == DialogResult.No)
                        {
                            chkEnable.Checked = true;
                            return;
                        }
                        objSch.UpdateAppScheduler(m_intAppGroup, 0);
                        m_objApp.UpdateAppBlockerState(m_intAppGroup, 0);
                        decideBCMenu();
                        func.Send(comn.config.g_sktConsole, dataProcess.getBlockedProgramListData(m_intAppGroup.ToString(), "0"));
                    }
                    else
                    {
                        dlgRes = MessageBox.Show("Are you sure you want to enable the App blocker?", config.g_cSTRMSGTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                        if (dlgRes == DialogResult.No)
                        {
                            chkEnable.Checked = false;
                            return;
                        }
                        m_objApp.UpdateAppBlockerState(m_intAppGroup, 1);
                        decideBCMenu();
                        func.Send(comn.config.g_sktConsole, dataProcess.getBlockedProgramListData(m_intAppGroup.ToString(), "0"));
                    }

                    // The scheduler button follows the new state; for roles other than 0 and -1 it
                    // is changed only when operation 22 is allowed.
                    if (comn.config.g_INTUSERROLE != (int)cls.operations.USERROLE.ADMINISTRAOR && comn.config.g_INTUSERROLE != -1)
                    {
                        objUserOpe = new cls.operations();
                        if (objUserOpe.allowOperation(comn.config.g_INTOPERATOR, (int)cls.operations.UserOperation.APPSCHEDULER))
                        {
                            btnScheduler.Enabled = chkEnable.Checked;
                        }
                    }
                    else
                    {
                        btnScheduler.Enabled = chkEnable.Checked;
                    }
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            finally
            {
                objUserOpe = null;
            }
        }

        /// <summary>
        /// Re-reads the stored state and enables the main form's toolAppSCH item only when that
        /// state equals 1. Errors are logged and rethrown.
        /// </summary>
        private void decideBCMenu()
        {
            try
            {
                if (m_objApp.getAppBlockerState(m_intAppGroup) == 1)
                {
                    comn.config.g_frmBC.toolAppSCH.Enabled = true;
                }
                else
                {
                    comn.config.g_frmBC.toolAppSCH.Enabled = false;
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }

        private void btnManage_Click(object sender, EventArgs e)
        {
        }

        private void txtApp_KeyDown(object sender, KeyEventArgs e)
        {
            // Ctrl+A selects the whole name, and Handled stops the key from going any further.
            if (e.Control && e.KeyCode == Keys.A)
            {
                e.Handled = true;
                txtApp.SelectAll();
            }
        }

        private void txtDesc_KeyDown(object sender, KeyEventArgs e)
        {
            // Ctrl+A selects the whole description.
            if (e.Control && e.KeyCode == Keys.A)
            {
                e.Handled = true;
                txtDesc.SelectAll();
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Any category change reloads both lists, which drops unsaved moves without asking.
        /// </summary>
        private void cmbCategory_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                LoadExes();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Entering the box selects its text, so typing replaces it.
        /// </summary>
        private void txtApp_Enter(object sender, EventArgs e)
        {
            txtApp.SelectAll();
        }

        private void txtDesc_Enter(object sender, EventArgs e)
        {
            txtDesc.SelectAll();
        }

        private void chkEnable_CheckedChanged(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Clears the shared form reference in config once this form has closed.
        /// </summary>
        private void frmAppBlocker_FormClosed(object sender, FormClosedEventArgs e)
        {
            comn.config.g_frmApp = null;
        }
        #endregion
    }
}
