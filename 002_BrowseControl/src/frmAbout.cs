/*
 * Shows a modal About dialog with four tabs: version and registration, regional contacts, licence
 * text, and scrolling credits. A caller invokes LoadThisForm with the evaluation flag, which is
 * stored in m_blnEvalOver before ShowDialog so that frmAbout_Load can read it. frmAbout_Load fills
 * the version caption, reads and decrypts registration values through config.g_objReg and crypto,
 * builds the credits text and starts TmrCredit. Each timer tick moves the credits label upward,
 * but only while the Credits tab is selected, and TabAbout_SelectedIndexChanged switches the timer
 * on and off with the tab. Link handlers start mail or browser processes, and closing the form
 * stops the timer and clears config.g_frmAbt.
 */
namespace BrowseControl
{
	using System;
	using System.ComponentModel;
	using System.Diagnostics;
	using System.Drawing;
	using System.Data;
	using System.Runtime.InteropServices;
	using System.Windows.Forms;

	using FirebirdSql.Data.FirebirdClient;

	using BrowseControl.comn;
	using BrowseControl.cls;

    /// ----------------------------------------------------------------------------
    /// <summary>
    /// Summary description for frmAbout.
    /// </summary>
    /// ----------------------------------------------------------------------------
    public class frmAbout : System.Windows.Forms.Form
	{

		#region  Visual Inherited Deignment Code 

		/// <summary>
		/// Owns TmrCredit and ToolTipURL, which InitializeComponent creates inside it, so Dispose
		/// releases them together with the form.
		/// </summary>
		private System.ComponentModel.IContainer components;

        #endregion Visual Inherited Deignment Code

        #region "Constructor & Destructor"

        // -------------------------------------
        // Constructor
        // -------------------------------------
        public frmAbout()
		{
			// Builds every control and wires the handlers; the version, build, registration and
			// credits text are filled later in frmAbout_Load, not here.
			InitializeComponent();
		}

        // -------------------------------------
        // Destructor
        // -------------------------------------
		protected override void Dispose(bool disposing)
		{
			// Managed components are released only on an explicit Dispose; on the finalizer path
			// disposing is false and only the base class cleans up.
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

        #endregion "Constructor & Destructor"

        #region "Private, Public, Protected, Friend and Internal Declarations"

        internal System.Windows.Forms.TabControl TabAbout;
		internal System.Windows.Forms.TabPage tabAbt;
		private System.Windows.Forms.PictureBox PbLogin;
		internal System.Windows.Forms.TextBox txtNol;
		internal System.Windows.Forms.TextBox txtregdto;
		internal System.Windows.Forms.Label lbllicences;
		internal System.Windows.Forms.Label lblOrg;
		internal System.Windows.Forms.GroupBox GroupBox1;
		internal System.Windows.Forms.LinkLabel LinkURL;
		internal System.Windows.Forms.LinkLabel Linksupport;
		internal System.Windows.Forms.Label lbCopy;
		internal System.Windows.Forms.Label lblbuild;
		internal System.Windows.Forms.Label lblBCver;
		internal System.Windows.Forms.TabPage tabReg;
		internal System.Windows.Forms.TextBox txtAddress1;
		internal System.Windows.Forms.TextBox txtNAAddress;
		internal System.Windows.Forms.LinkLabel LinkBC;
		internal System.Windows.Forms.LinkLabel LinkSpt;
		internal System.Windows.Forms.LinkLabel LinkInfo;
		internal System.Windows.Forms.Label lblNA;
		internal System.Windows.Forms.Label lblEurope;
		internal System.Windows.Forms.Label lbltitle;
		internal System.Windows.Forms.TabPage tabLicense;
		internal System.Windows.Forms.TextBox txtLicense;
		internal System.Windows.Forms.TabPage TabCredits;
		internal System.Windows.Forms.TextBox txtCredit;
		private System.Windows.Forms.Button btnOk;
        /// <summary>
        /// Hidden by InitializeComponent and made visible by frmAbout_Load only when the evaluation
        /// flag is set.
        /// </summary>
        private System.Windows.Forms.LinkLabel linkReg;
        /// <summary>
        /// Starts with an interval of 1000 ms, but frmAbout_Load changes it to 25 ms, so each tick
        /// moves the credits one pixel about forty times a second.
        /// </summary>
        private System.Windows.Forms.Timer TmrCredit;
        private System.Windows.Forms.ToolTip ToolTipURL;
        internal System.Windows.Forms.TextBox txtAddress2;
        internal System.Windows.Forms.Label lblAsia;
        /// <summary>
        /// A tall transparent label that holds the whole credits text; TmrCredit_Tick moves its Top
        /// to scroll it through the Credits tab.
        /// </summary>
        private Label lblCredit;
        /// <summary>
        /// Set by LoadThisForm before the dialog opens; frmAbout_Load and getReginfo read it to
        /// show the register link and to force the unregistered display.
        /// </summary>
        private bool m_blnEvalOver;

        #endregion "Private, Public, Protected, Friend and Internal Declarations"

        #region " Initializing "

        /// <summary>
        /// Tab pages are added in the order About, Registration, License, Credits, which gives the
        /// indexes 0 to 3 that TabAbout_SelectedIndexChanged switches on. KeyPreview is on so that
        /// frmAbout_KeyDown sees Escape even when a child control has focus.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmAbout));
            this.TabAbout = new System.Windows.Forms.TabControl();
            this.tabAbt = new System.Windows.Forms.TabPage();
            this.PbLogin = new System.Windows.Forms.PictureBox();
            this.txtNol = new System.Windows.Forms.TextBox();
            this.txtregdto = new System.Windows.Forms.TextBox();
            this.lbllicences = new System.Windows.Forms.Label();
            this.lblOrg = new System.Windows.Forms.Label();
            this.GroupBox1 = new System.Windows.Forms.GroupBox();
            this.LinkURL = new System.Windows.Forms.LinkLabel();
            this.Linksupport = new System.Windows.Forms.LinkLabel();
            this.lbCopy = new System.Windows.Forms.Label();
            this.lblbuild = new System.Windows.Forms.Label();
            this.lblBCver = new System.Windows.Forms.Label();
            this.tabReg = new System.Windows.Forms.TabPage();
            this.txtAddress2 = new System.Windows.Forms.TextBox();
            this.lblAsia = new System.Windows.Forms.Label();
            this.txtAddress1 = new System.Windows.Forms.TextBox();
            this.txtNAAddress = new System.Windows.Forms.TextBox();
            this.LinkBC = new System.Windows.Forms.LinkLabel();
            this.LinkSpt = new System.Windows.Forms.LinkLabel();
            this.LinkInfo = new System.Windows.Forms.LinkLabel();
            this.lblNA = new System.Windows.Forms.Label();
            this.lblEurope = new System.Windows.Forms.Label();
            this.lbltitle = new System.Windows.Forms.Label();
            this.tabLicense = new System.Windows.Forms.TabPage();
            this.txtLicense = new System.Windows.Forms.TextBox();
            this.TabCredits = new System.Windows.Forms.TabPage();
            this.lblCredit = new System.Windows.Forms.Label();
            this.txtCredit = new System.Windows.Forms.TextBox();
            this.btnOk = new System.Windows.Forms.Button();
            this.linkReg = new System.Windows.Forms.LinkLabel();
            this.TmrCredit = new System.Windows.Forms.Timer(this.components);
            this.ToolTipURL = new System.Windows.Forms.ToolTip(this.components);
            this.TabAbout.SuspendLayout();
            this.tabAbt.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PbLogin)).BeginInit();
            this.tabReg.SuspendLayout();
            this.tabLicense.SuspendLayout();
            this.TabCredits.SuspendLayout();
            this.SuspendLayout();
            // 
            // TabAbout
            // 
            this.TabAbout.Controls.Add(this.tabAbt);
            this.TabAbout.Controls.Add(this.tabReg);
            this.TabAbout.Controls.Add(this.tabLicense);
            this.TabAbout.Controls.Add(this.TabCredits);
            this.TabAbout.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.TabAbout.Location = new System.Drawing.Point(7, 7);
            this.TabAbout.Name = "TabAbout";
            this.TabAbout.SelectedIndex = 0;
            this.TabAbout.ShowToolTips = true;
            this.TabAbout.Size = new System.Drawing.Size(408, 264);
            this.TabAbout.TabIndex = 45;
            this.TabAbout.SelectedIndexChanged += new System.EventHandler(this.TabAbout_SelectedIndexChanged);
            // 
            // tabAbt
            // 
            this.tabAbt.Controls.Add(this.PbLogin);
            this.tabAbt.Controls.Add(this.txtNol);
            this.tabAbt.Controls.Add(this.txtregdto);
            this.tabAbt.Controls.Add(this.lbllicences);
            this.tabAbt.Controls.Add(this.lblOrg);
            this.tabAbt.Controls.Add(this.GroupBox1);
            this.tabAbt.Controls.Add(this.LinkURL);
            this.tabAbt.Controls.Add(this.Linksupport);
            this.tabAbt.Controls.Add(this.lbCopy);
            this.tabAbt.Controls.Add(this.lblbuild);
            this.tabAbt.Controls.Add(this.lblBCver);
            this.tabAbt.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tabAbt.ForeColor = System.Drawing.SystemColors.ControlText;
            this.tabAbt.Location = new System.Drawing.Point(4, 22);
            this.tabAbt.Name = "tabAbt";
            this.tabAbt.Size = new System.Drawing.Size(400, 238);
            this.tabAbt.TabIndex = 0;
            this.tabAbt.Text = "About";
            // 
            // PbLogin
            // 
            this.PbLogin.Image = global::BrowseControl.Properties.Resources.bc80;
            this.PbLogin.Location = new System.Drawing.Point(27, 25);
            this.PbLogin.Name = "PbLogin";
            this.PbLogin.Size = new System.Drawing.Size(88, 66);
            this.PbLogin.TabIndex = 16;
            this.PbLogin.TabStop = false;
            // 
            // txtNol
            // 
            this.txtNol.BackColor = System.Drawing.SystemColors.Control;
            this.txtNol.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtNol.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtNol.ForeColor = System.Drawing.Color.DarkGreen;
            this.txtNol.Location = new System.Drawing.Point(120, 196);
            this.txtNol.MaxLength = 10;
            this.txtNol.Name = "txtNol";
            this.txtNol.ReadOnly = true;
            this.txtNol.Size = new System.Drawing.Size(96, 13);
            this.txtNol.TabIndex = 15;
            this.txtNol.TabStop = false;
            // 
            // txtregdto
            // 
            this.txtregdto.BackColor = System.Drawing.SystemColors.Control;
            this.txtregdto.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtregdto.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtregdto.ForeColor = System.Drawing.Color.DarkGreen;
            this.txtregdto.Location = new System.Drawing.Point(146, 180);
            this.txtregdto.MaxLength = 50;
            this.txtregdto.Name = "txtregdto";
            this.txtregdto.ReadOnly = true;
            this.txtregdto.Size = new System.Drawing.Size(230, 13);
            this.txtregdto.TabIndex = 14;
            this.txtregdto.TabStop = false;
            // 
            // lbllicences
            // 
            this.lbllicences.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lbllicences.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lbllicences.ForeColor = System.Drawing.Color.DarkGreen;
            this.lbllicences.Location = new System.Drawing.Point(24, 196);
            this.lbllicences.Name = "lbllicences";
            this.lbllicences.Size = new System.Drawing.Size(104, 16);
            this.lbllicences.TabIndex = 13;
            this.lbllicences.Text = "Number of licences:";
            // 
            // lblOrg
            // 
            this.lblOrg.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblOrg.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblOrg.ForeColor = System.Drawing.Color.DarkGreen;
            this.lblOrg.Location = new System.Drawing.Point(24, 180);
            this.lblOrg.Name = "lblOrg";
            this.lblOrg.Size = new System.Drawing.Size(176, 16);
            this.lblOrg.TabIndex = 12;
            this.lblOrg.Text = "This copy is registered to:";
            // 
            // GroupBox1
            // 
            this.GroupBox1.Location = new System.Drawing.Point(24, 164);
            this.GroupBox1.Name = "GroupBox1";
            this.GroupBox1.Size = new System.Drawing.Size(352, 4);
            this.GroupBox1.TabIndex = 11;
            this.GroupBox1.TabStop = false;
            // 
            // LinkURL
            // 
            this.LinkURL.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.LinkURL.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline;
            this.LinkURL.Location = new System.Drawing.Point(128, 132);
            this.LinkURL.Name = "LinkURL";
            this.LinkURL.Size = new System.Drawing.Size(264, 13);
            this.LinkURL.TabIndex = 9;
            this.LinkURL.TabStop = true;
            this.LinkURL.Text = "www.dorvavik.example";
            this.LinkURL.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            this.LinkURL.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.LinkURL_LinkClicked);
            this.LinkURL.MouseHover += new System.EventHandler(this.LinkURL_MouseHover);
            // 
            // Linksupport
            // 
            this.Linksupport.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.Linksupport.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline;
            this.Linksupport.Location = new System.Drawing.Point(128, 116);
            this.Linksupport.Name = "Linksupport";
            this.Linksupport.Size = new System.Drawing.Size(264, 13);
            this.Linksupport.TabIndex = 8;
            this.Linksupport.TabStop = true;
            this.Linksupport.Text = "support@dorvavik.example";
            this.Linksupport.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            this.Linksupport.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.Linksupport_LinkClicked);
            this.Linksupport.MouseHover += new System.EventHandler(this.Linksupport_MouseHover);
            // 
            // lbCopy
            // 
            this.lbCopy.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lbCopy.Location = new System.Drawing.Point(128, 67);
            this.lbCopy.Name = "lbCopy";
            this.lbCopy.Size = new System.Drawing.Size(264, 17);
            this.lbCopy.TabIndex = 3;
            this.lbCopy.Text = "Copyright © Dorvavik Inc. 2002-2009";
            this.lbCopy.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // lblbuild
            // 
            this.lblbuild.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblbuild.Location = new System.Drawing.Point(128, 51);
            this.lblbuild.Name = "lblbuild";
            this.lblbuild.Size = new System.Drawing.Size(264, 17);
            this.lblbuild.TabIndex = 2;
            this.lblbuild.Text = "(Build)";
            this.lblbuild.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // lblBCver
            // 
            this.lblBCver.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblBCver.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblBCver.Location = new System.Drawing.Point(128, 28);
            this.lblBCver.Name = "lblBCver";
            this.lblBCver.Size = new System.Drawing.Size(264, 24);
            this.lblBCver.TabIndex = 1;
            this.lblBCver.Text = "BrowseControl";
            this.lblBCver.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // tabReg
            // 
            this.tabReg.Controls.Add(this.txtAddress2);
            this.tabReg.Controls.Add(this.lblAsia);
            this.tabReg.Controls.Add(this.txtAddress1);
            this.tabReg.Controls.Add(this.txtNAAddress);
            this.tabReg.Controls.Add(this.LinkBC);
            this.tabReg.Controls.Add(this.LinkSpt);
            this.tabReg.Controls.Add(this.LinkInfo);
            this.tabReg.Controls.Add(this.lblNA);
            this.tabReg.Controls.Add(this.lblEurope);
            this.tabReg.Controls.Add(this.lbltitle);
            this.tabReg.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tabReg.Location = new System.Drawing.Point(4, 22);
            this.tabReg.Name = "tabReg";
            this.tabReg.Size = new System.Drawing.Size(400, 238);
            this.tabReg.TabIndex = 1;
            this.tabReg.Text = "Registration";
            this.tabReg.Visible = false;
            // 
            // txtAddress2
            // 
            this.txtAddress2.BackColor = System.Drawing.SystemColors.Control;
            this.txtAddress2.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtAddress2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
            this.txtAddress2.ForeColor = System.Drawing.Color.Black;
            this.txtAddress2.Location = new System.Drawing.Point(275, 80);
            this.txtAddress2.MaxLength = 250;
            this.txtAddress2.Multiline = true;
            this.txtAddress2.Name = "txtAddress2";
            this.txtAddress2.ReadOnly = true;
            this.txtAddress2.Size = new System.Drawing.Size(114, 94);
            this.txtAddress2.TabIndex = 18;
            this.txtAddress2.TabStop = false;
            this.txtAddress2.Text = "Dorvavik Solutions\r\n\'Example Tower\', Techpark,\r\nSampleward,\r\nSampleville, Samplestate,\r\nIndia - 0000" +
    "00\r\nTel: +91-555-0100300\r\nFax: +91-555-0100301";
            // 
            // lblAsia
            // 
            this.lblAsia.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblAsia.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblAsia.ForeColor = System.Drawing.Color.Firebrick;
            this.lblAsia.Location = new System.Drawing.Point(277, 56);
            this.lblAsia.Name = "lblAsia";
            this.lblAsia.Size = new System.Drawing.Size(112, 16);
            this.lblAsia.TabIndex = 17;
            this.lblAsia.Text = "Asia";
            // 
            // txtAddress1
            // 
            this.txtAddress1.BackColor = System.Drawing.SystemColors.Control;
            this.txtAddress1.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtAddress1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
            this.txtAddress1.ForeColor = System.Drawing.Color.Black;
            this.txtAddress1.Location = new System.Drawing.Point(142, 80);
            this.txtAddress1.MaxLength = 250;
            this.txtAddress1.Multiline = true;
            this.txtAddress1.Name = "txtAddress1";
            this.txtAddress1.ReadOnly = true;
            this.txtAddress1.Size = new System.Drawing.Size(114, 94);
            this.txtAddress1.TabIndex = 16;
            this.txtAddress1.TabStop = false;
            this.txtAddress1.Text = "Dorvavik Limited\r\nSample House,\r\n10 Example Rd,\r\nSampleton, AB1 2CD,\r\nUnited Ki" +
    "ngdom\r\nTel:  +44-555-010-0200\r\nFax: +44-555-010-0201";
            // 
            // txtNAAddress
            // 
            this.txtNAAddress.BackColor = System.Drawing.SystemColors.Control;
            this.txtNAAddress.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtNAAddress.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
            this.txtNAAddress.ForeColor = System.Drawing.Color.Black;
            this.txtNAAddress.Location = new System.Drawing.Point(11, 80);
            this.txtNAAddress.MaxLength = 250;
            this.txtNAAddress.Multiline = true;
            this.txtNAAddress.Name = "txtNAAddress";
            this.txtNAAddress.ReadOnly = true;
            this.txtNAAddress.Size = new System.Drawing.Size(121, 94);
            this.txtNAAddress.TabIndex = 15;
            this.txtNAAddress.TabStop = false;
            this.txtNAAddress.Text = "Dorvavik Inc.\r\n100, Example Rd #1, Springfield,\r\nNY 00000-0000,\r\nUnited Sta" +
    "tes of America\r\nTel: 555-010-0100\r\nFax: 555-010-0102";
            // 
            // LinkBC
            // 
            this.LinkBC.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.LinkBC.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline;
            this.LinkBC.Location = new System.Drawing.Point(118, 216);
            this.LinkBC.Name = "LinkBC";
            this.LinkBC.Size = new System.Drawing.Size(159, 16);
            this.LinkBC.TabIndex = 14;
            this.LinkBC.TabStop = true;
            this.LinkBC.Text = "www.browsecontrol.example";
            this.LinkBC.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            this.LinkBC.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.LinkBC_LinkClicked);
            // 
            // LinkSpt
            // 
            this.LinkSpt.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.LinkSpt.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline;
            this.LinkSpt.Location = new System.Drawing.Point(137, 200);
            this.LinkSpt.Name = "LinkSpt";
            this.LinkSpt.Size = new System.Drawing.Size(130, 16);
            this.LinkSpt.TabIndex = 13;
            this.LinkSpt.TabStop = true;
            this.LinkSpt.Text = "support@dorvavik.example";
            this.LinkSpt.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.LinkSpt_LinkClicked);
            // 
            // LinkInfo
            // 
            this.LinkInfo.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.LinkInfo.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline;
            this.LinkInfo.Location = new System.Drawing.Point(146, 184);
            this.LinkInfo.Name = "LinkInfo";
            this.LinkInfo.Size = new System.Drawing.Size(108, 16);
            this.LinkInfo.TabIndex = 12;
            this.LinkInfo.TabStop = true;
            this.LinkInfo.Text = "info@dorvavik.example";
            this.LinkInfo.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.LinkInfo_LinkClicked);
            // 
            // lblNA
            // 
            this.lblNA.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblNA.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblNA.ForeColor = System.Drawing.Color.Firebrick;
            this.lblNA.Location = new System.Drawing.Point(12, 56);
            this.lblNA.Name = "lblNA";
            this.lblNA.Size = new System.Drawing.Size(121, 16);
            this.lblNA.TabIndex = 10;
            this.lblNA.Text = "North America";
            // 
            // lblEurope
            // 
            this.lblEurope.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblEurope.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblEurope.ForeColor = System.Drawing.Color.Firebrick;
            this.lblEurope.Location = new System.Drawing.Point(142, 56);
            this.lblEurope.Name = "lblEurope";
            this.lblEurope.Size = new System.Drawing.Size(123, 16);
            this.lblEurope.TabIndex = 8;
            this.lblEurope.Text = "Europe/International";
            // 
            // lbltitle
            // 
            this.lbltitle.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lbltitle.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lbltitle.Location = new System.Drawing.Point(90, 24);
            this.lbltitle.Name = "lbltitle";
            this.lbltitle.Size = new System.Drawing.Size(220, 16);
            this.lbltitle.TabIndex = 7;
            this.lbltitle.Text = "For Registration, Ordering and Support ";
            // 
            // tabLicense
            // 
            this.tabLicense.Controls.Add(this.txtLicense);
            this.tabLicense.Location = new System.Drawing.Point(4, 22);
            this.tabLicense.Name = "tabLicense";
            this.tabLicense.Size = new System.Drawing.Size(400, 238);
            this.tabLicense.TabIndex = 2;
            this.tabLicense.Text = "License";
            this.tabLicense.Visible = false;
            // 
            // txtLicense
            // 
            this.txtLicense.BackColor = System.Drawing.SystemColors.Control;
            this.txtLicense.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtLicense.Location = new System.Drawing.Point(8, 8);
            this.txtLicense.Multiline = true;
            this.txtLicense.Name = "txtLicense";
            this.txtLicense.ReadOnly = true;
            this.txtLicense.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtLicense.Size = new System.Drawing.Size(384, 224);
            this.txtLicense.TabIndex = 0;
            this.txtLicense.TabStop = false;
            this.txtLicense.Text = resources.GetString("txtLicense.Text");
            // 
            // TabCredits
            // 
            this.TabCredits.BackgroundImage = global::BrowseControl.Properties.Resources.stbg;
            this.TabCredits.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.TabCredits.Controls.Add(this.lblCredit);
            this.TabCredits.Location = new System.Drawing.Point(4, 22);
            this.TabCredits.Name = "TabCredits";
            this.TabCredits.Size = new System.Drawing.Size(400, 238);
            this.TabCredits.TabIndex = 3;
            this.TabCredits.Text = "Credits";
            // 
            // lblCredit
            // 
            this.lblCredit.BackColor = System.Drawing.Color.Transparent;
            this.lblCredit.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblCredit.ForeColor = System.Drawing.Color.White;
            this.lblCredit.Location = new System.Drawing.Point(8, -261);
            this.lblCredit.Name = "lblCredit";
            this.lblCredit.Size = new System.Drawing.Size(380, 756);
            this.lblCredit.TabIndex = 61;
            this.lblCredit.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // txtCredit
            // 
            this.txtCredit.BackColor = System.Drawing.Color.Black;
            this.txtCredit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.txtCredit.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtCredit.ForeColor = System.Drawing.Color.Gold;
            this.txtCredit.Location = new System.Drawing.Point(435, -149);
            this.txtCredit.Multiline = true;
            this.txtCredit.Name = "txtCredit";
            this.txtCredit.ReadOnly = true;
            this.txtCredit.Size = new System.Drawing.Size(428, 756);
            this.txtCredit.TabIndex = 53;
            this.txtCredit.TabStop = false;
            this.txtCredit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // btnOk
            // 
            this.btnOk.Location = new System.Drawing.Point(340, 274);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(75, 21);
            this.btnOk.TabIndex = 46;
            this.btnOk.Text = "&OK";
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // linkReg
            // 
            this.linkReg.AutoSize = true;
            this.linkReg.Location = new System.Drawing.Point(4, 280);
            this.linkReg.Name = "linkReg";
            this.linkReg.Size = new System.Drawing.Size(110, 13);
            this.linkReg.TabIndex = 47;
            this.linkReg.TabStop = true;
            this.linkReg.Text = "Click Here to Register";
            this.linkReg.Visible = false;
            this.linkReg.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkReg_LinkClicked);
            // 
            // TmrCredit
            // 
            this.TmrCredit.Interval = 1000;
            this.TmrCredit.Tick += new System.EventHandler(this.TmrCredit_Tick);
            // 
            // frmAbout
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.ClientSize = new System.Drawing.Size(419, 298);
            this.Controls.Add(this.linkReg);
            this.Controls.Add(this.txtCredit);
            this.Controls.Add(this.btnOk);
            this.Controls.Add(this.TabAbout);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmAbout";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "About";
            this.Load += new System.EventHandler(this.frmAbout_Load);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmAbout_FormClosed);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmAbout_KeyDown);
            this.TabAbout.ResumeLayout(false);
            this.tabAbt.ResumeLayout(false);
            this.tabAbt.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PbLogin)).EndInit();
            this.tabReg.ResumeLayout(false);
            this.tabReg.PerformLayout();
            this.tabLicense.ResumeLayout(false);
            this.tabLicense.PerformLayout();
            this.TabCredits.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion " Initializing "

        #region "Public function(s)"

        /// <summary>
        /// Returns the DialogResult of ShowDialog cast to long; the OK button and Escape only call
        /// Close, and closing a modal form that way leaves DialogResult.Cancel.
        /// </summary>
        public long LoadThisForm(bool blnEvalOver)
        {
            // Must be stored before ShowDialog, because ShowDialog raises Load, which reads this
            // field.
            m_blnEvalOver = blnEvalOver;
            if (blnEvalOver)
            {
                // The message box blocks until the user acknowledges it, so the warning always
                // appears before the dialog itself.
                MessageBox.Show("Your evaluation period is over. Please contact Dorvavik to register the software...!" , config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
            return (long)ShowDialog();

        }

        #endregion

        #region "Control Event(s)"

        // -------------------------------------
        // frmAbout - LoadForm
        // -------------------------------------
        private void frmAbout_Load(System.Object sender, System.EventArgs e)
        {
            string strBCver = null;
            // Every step below shares one try, so an exception from getConsoleVersion, the build
            // lookup or fillCredits skips the remaining steps, including starting the timer and
            // setting the register link. getReginfo handles its own failures and does not stop the
            // sequence.
            try
            {
                //Get Console Conusole Version
                strBCver = getConsoleVersion();
                if (strBCver != "")
                {
                    lblBCver.Text = lblBCver.Text + " Ver " + strBCver;
                }
                //Get the Registeration Informantion
                getReginfo();
                //Build Number
                lblbuild.Text = "(Build " + func.getBuildNo() + ")";
                //Credits
                 fillCredits();
                //move textbox controll up
                txtCredit.Top = TabCredits.Height - 50;
                // Overrides the 1000 ms interval set in InitializeComponent.
                TmrCredit.Interval = 25;
                // Enabled even when the About tab is showing; TmrCredit_Tick does nothing unless
                // the Credits tab is selected.
                TmrCredit.Enabled = true;
                // The register link follows the evaluation flag passed to LoadThisForm.
                if (m_blnEvalOver)
                {
                    linkReg.Visible = true;
                }
                else
                {
                    linkReg.Visible = false;
                }
            }
            catch (Exception ex)
            {
                // The HRESULT from Marshal.GetHRForException prefixes both the log entry and the
                // message box; only the log gets the stack trace.
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(Marshal.GetHRForException(ex) + ": " + ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        private void linkReg_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                this.Visible = false;
                func.getLicense(true);
            }
            catch (Exception ex)
            {
                // An exception from hiding the form or from func.getLicense is logged and shown,
                // and the dialog stays hidden if the hide already succeeded.
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(Marshal.GetHRForException(ex) + ": " + ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        // -------------------------------------
        // frmAbout - GetConsoleVersion
        // -------------------------------------
        private string getConsoleVersion()
        {
            string getConsoleVersionRet = null;			
            try
            {
                // Both frmAbout_Load and fillCredits call this method, so the same shortened
                // version appears in the caption and in the credits.
                getConsoleVersionRet = Application.ProductVersion;

                //Keep only the first three characters of the product version
                getConsoleVersionRet = getConsoleVersionRet.Substring(0, 3);
            }
            catch (Exception ex)
            {
                // The error is logged here and rethrown; a product version shorter than three
                // characters makes Substring throw, and that failure reaches frmAbout_Load, which
                // logs it again and shows it.
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            return getConsoleVersionRet;
        }

        // -------------------------------------
        // frmAbout - FillCredits
        // -------------------------------------
        private void fillCredits()
        {
            try
            {
                // Starts as null; C# string concatenation treats null as empty, so the first +=
                // yields just the line break.
                string strCredit = null;

                strCredit += Environment.NewLine;
                // Calls getConsoleVersion and then func.getBuildNo again, so the credits repeat
                // the caption and the build label; a failure in either is rethrown to
                // frmAbout_Load.
                strCredit += "BrowseControl  Ver. " + getConsoleVersion() + Environment.NewLine;

                strCredit += "(Build " + func.getBuildNo() + ")" + Environment.NewLine;
                strCredit += Environment.NewLine;

                strCredit += Environment.NewLine;
                strCredit += "Copyright © Dorvavik Inc. 2002-2009. All rights reserved." + Environment.NewLine;
                strCredit += Environment.NewLine;
                strCredit += Environment.NewLine;

                strCredit += "EUROPE/INTERNATIONAL" + Environment.NewLine;
                strCredit += "Dorvavik Limited" + Environment.NewLine;
                strCredit += "Sample House, 10 Example Rd," + Environment.NewLine;
                strCredit += "Sampleton, AB1 2CD," + Environment.NewLine;
                strCredit += "United Kingdom" + Environment.NewLine;
                strCredit += Environment.NewLine;
                strCredit += "Tel: +44-555-010-0200" + Environment.NewLine;
                strCredit += "Fax: +44-555-010-0201" + Environment.NewLine;
                strCredit += "Email: info@dorvavik.example" + Environment.NewLine;
                strCredit += Environment.NewLine;
                strCredit += Environment.NewLine;
                strCredit += Environment.NewLine;


                strCredit += "USA" + Environment.NewLine;
                strCredit += "Dorvavik Inc." + Environment.NewLine;
                strCredit += "100, Example Rd #1," + Environment.NewLine;
                strCredit += "Springfield, NY 00000-0000," + Environment.NewLine;
                strCredit += "United States of America" + Environment.NewLine;
                strCredit += Environment.NewLine;
                strCredit += "Tel: 555-010-0100" + Environment.NewLine;
                strCredit += "Fax: 555-010-0101" + Environment.NewLine;
                strCredit += "Email: info@dorvavik.example" + Environment.NewLine;
                strCredit += Environment.NewLine;
                strCredit += Environment.NewLine;
                strCredit += Environment.NewLine;

                strCredit += "CANADA" + Environment.NewLine;
                strCredit += "Dorvavik Inc." + Environment.NewLine;
                strCredit += "200 Sample Crescent.," + Environment.NewLine;
                strCredit += "Sampletown, ON" + Environment.NewLine;
                strCredit += "A1A 1A1" + Environment.NewLine;
                strCredit += Environment.NewLine;
                strCredit += "Tel: 555-010-0100" + Environment.NewLine;
                strCredit += "Fax: 555-010-0101" + Environment.NewLine;
                strCredit += "Email: info@dorvavik.example" + Environment.NewLine;
                strCredit += Environment.NewLine;
                strCredit += Environment.NewLine;
                strCredit += Environment.NewLine;

                strCredit += "ASIA" + Environment.NewLine;
                strCredit += "Dorvavik Solutions (P) Ltd.," + Environment.NewLine;
                strCredit += "'Example Tower', Techpark" + Environment.NewLine;
                strCredit += "Sampleward," + Environment.NewLine;
                strCredit += "Sampleville, Samplestate," + Environment.NewLine;
                strCredit += "India - 000000" + Environment.NewLine;
                strCredit += Environment.NewLine;
                strCredit += "Tel: +91-555-0100300" + Environment.NewLine;
                strCredit += "Fax: +91-555-0100301" + Environment.NewLine;
                strCredit += "Email: india@dorvavik.example" + Environment.NewLine;
                strCredit += Environment.NewLine;
                strCredit += Environment.NewLine;
                strCredit += Environment.NewLine;
                strCredit += "http://www.browsecontrol.example";

                // The label keeps its fixed height of 756 pixels from InitializeComponent, and
                // TmrCredit_Tick uses that height to tell when the text has fully left the top.
                lblCredit.Text = strCredit;
                // Places the text near the bottom of the tab: with the bounds from
                // InitializeComponent the page's Bottom is 22 + 238 = 260, so the label starts at
                // 230 and the first lines appear at the lower edge.
                lblCredit.Top = TabCredits.Bottom - 30;
            }
            catch (Exception ex)
            {
                // The error is logged here and rethrown, so frmAbout_Load logs it a second time
                // and shows it to the user.
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }

        // -------------------------------------
        // frmAbout - GetRegInfo
        // -------------------------------------
        private void getReginfo()
        {
            FbDataReader objTrnRdr = null;
            string strRgOrg = null;
            string strRgNOL = null;
            string strRgnDys = null;
            // Receives the decrypted NO_OF_LICENCES value and stays 0 when the reader returns no
            // rows.
            int intOrg = 0;
            // Receives the decrypted DAYS_MORE value; with no rows it stays 0, which later selects
            // the unregistered text.
            int daytillnow = 0;

            try
            {
                objTrnRdr = config.g_objReg.getReg();
                // Each row overwrites all three values, so when there are several rows the last
                // one wins.
                while (objTrnRdr.Read())
                {
                    strRgOrg = objTrnRdr["ORGANIZATION"].ToString();

                    //Retrieve the number of licences available
                    strRgNOL = objTrnRdr["NO_OF_LICENCES"].ToString();
                    // The stored column holds encrypted text; crypto.DecryptString must yield a
                    // decimal integer string, or Convert.ToInt32 throws and the catch below takes
                    // over.
                    intOrg = Convert.ToInt32(crypto.DecryptString(strRgNOL));

                    strRgnDys = objTrnRdr["DAYS_MORE"].ToString();

                    //Obtain evaluation days
                    daytillnow = Convert.ToInt32(crypto.DecryptString(strRgnDys));
                }

                objTrnRdr.Close();
                objTrnRdr = null;

                // An expired evaluation overrides whatever the registration rows say: the
                // unregistered text is shown with a count of 0.
                if (m_blnEvalOver)
                {
                    lblOrg.Text = "This copy is unregistered.";
                    txtNol.Text = "0";
                }
                else
                {
                    //Determine Weather it is Registered or Not
                    if (daytillnow != 9999)
                    {
                        // Any decrypted day value other than 9999 shows the unregistered text and
                        // leaves the owner box empty; only 9999 puts the ORGANIZATION value into
                        // txtregdto.
                        lblOrg.Text = "This copy is unregistered.";
                    }
                    else
                    {
                        txtregdto.Text = strRgOrg;
                    }

                    // The count is shown in both branches, so an unregistered copy still shows its
                    // decrypted count; for example, days 30 with a count of 5 shows the
                    // unregistered text and 5.
                    txtNol.Text = intOrg.ToString();
                }
            }
            catch(Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                // On any failure, including decryption or number conversion, the error is only
                // logged; the count is appended to the caption itself, giving "Number of licences:
                // 0", and txtNol keeps its earlier text.
                lblOrg.Text = "This copy is unregistered";
                intOrg = 0;
                lbllicences.Text = lbllicences.Text + " " + intOrg;
            }
        }

        // -------------------------------------
        // frmAbout - frmAbout_FormClosed
        // -------------------------------------
        private void frmAbout_FormClosed(object sender, System.Windows.Forms.FormClosedEventArgs e)
        {
            //Stop the Timer
            TmrCredit.Enabled = false;
            //Permit reloading frmAbt
            config.g_frmAbt = null;
        }

        // -------------------------------------
        // frmAbout - btnOk_Click
        // -------------------------------------
        private void btnOk_Click(System.Object sender, System.EventArgs e)
        {
            // Close raises FormClosed, which stops the timer and clears config.g_frmAbt.
            this.Close();
        }

        // -------------------------------------
        // frmAbout - TmrCredit_Tick
        // -------------------------------------
        private void TmrCredit_Tick(System.Object sender, System.EventArgs e)
        {
            // Ticks on other tabs return without moving anything, so the credits keep their
            // position until the Credits tab is shown again.
            if (TabAbout.SelectedTab==TabCredits)
            {
                // The label moves up one pixel per tick until its bottom edge passes the top of
                // the tab, that is, until Top reaches minus its height.
                if (lblCredit.Top>-lblCredit.Height)
                {
                    lblCredit.Top = lblCredit.Top - 1;
                }
                else
                {
                    // The label then restarts just below the visible area: with a height of 756
                    // and a tab height of 238 it jumps from -756 to 238, so one full pass takes
                    // 994 ticks, roughly 25 seconds at the nominal 25 ms.
                    lblCredit.Top = TabCredits.Height;
                }
            }
        }

        // -------------------------------------
        // frmAbout - Linksupport_LinkClicked
        // -------------------------------------
        private void Linksupport_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                // The link is marked visited before the launch, so it shows as visited even if
                // Process.Start fails.
                Linksupport.LinkVisited = true;
                // A mailto: string is handed to explorer.exe like the web links, which passes it to
                // the default mail handler; unlike the other link handlers, a failure here shows
                // the stack trace in the message box.
                getAppBC("mailto:support@dorvavik.example");
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        // -------------------------------------
        // frmAbout - getAppBC
        // -------------------------------------
        private void getAppBC(string strProcessName)
        {
            ProcessStartInfo processInfo = null;
            //open it in the explorer 
            try
            {
                // explorer.exe receives the address as its argument and hands it to the shell,
                // which opens it with the default handler for that address.
                processInfo = new ProcessStartInfo("explorer.exe");
                processInfo.WindowStyle = ProcessWindowStyle.Normal;
                processInfo.Arguments = strProcessName;
                processInfo.CreateNoWindow = false;

                Process.Start(processInfo);

            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                // The error is logged here and rethrown, so each calling link handler logs it a
                // second time.
                throw ex;
            }
            finally
            {
                processInfo = null;
            }
        }

        // -------------------------------------
        // frmAbout - LinkURL_LinkClicked
        // -------------------------------------
        private void LinkURL_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                LinkURL.LinkVisited = true;
                // A failure here is only logged and no message is shown, unlike in
                // LinkBC_LinkClicked.
                getAppBC("http://www.dorvavik.example");
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
            }
        }

        private void Linksupport_MouseHover(object sender, System.EventArgs e)
        {
            // SetToolTip replaces any earlier tip for the control, so repeated hovers still leave
            // a single tip showing the link target.
            ToolTipURL.SetToolTip(Linksupport, "support@dorvavik.example");
        }

        private void LinkURL_MouseHover(object sender, System.EventArgs e)
        {
            ToolTipURL.SetToolTip(LinkURL, "www.dorvavik.example");
        }

        // -------------------------------------
        // frmAbout - LinkInfo_LinkClicked
        // -------------------------------------
        private void LinkInfo_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                LinkInfo.LinkVisited = true;
                // Opens the general information mail address through explorer.exe, with the same
                // error handling as LinkSpt_LinkClicked.
                getAppBC("mailto:info@dorvavik.example");
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(Marshal.GetHRForException(ex) + ": " + ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        // -------------------------------------
        // frmAbout - LinkSpt_LinkClicked
        // -------------------------------------
        private void LinkSpt_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                LinkSpt.LinkVisited = true;
                getAppBC("mailto:support@dorvavik.example");
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(Marshal.GetHRForException(ex) + ": " + ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        // -------------------------------------
        // frmAbout - LinkBC_LinkClicked
        // -------------------------------------
        private void LinkBC_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                LinkBC.LinkVisited = true;
                getAppBC("http://www.browsecontrol.example");
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(Marshal.GetHRForException(ex) + ": " + ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        // -------------------------------------
        // frmAbout - TabAbout_SelectedIndexChanged
        // -------------------------------------
        private void TabAbout_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // Index 3 is the Credits page; any index outside 0 to 3 leaves the timer as it was.
            switch (TabAbout.SelectedIndex)
            {
                case 0:
                    TmrCredit.Enabled = false;
                    break;
                case 1:
                    TmrCredit.Enabled = false;
                    break;
                case 2:
                    TmrCredit.Enabled = false;
                    break;
                case 3:
                    // Re-enabling the timer resumes scrolling from wherever the label stopped.
                    TmrCredit.Enabled = true;
                    break;
            }
        }

        // -------------------------------------
        // frmAbout - frmAbout_KeyDown
        // -------------------------------------
        private void frmAbout_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            // This works because KeyPreview is set, so Escape reaches the form before any focused
            // control; Close then runs frmAbout_FormClosed.
            if (e.KeyCode==Keys.Escape)
            {
                Close();
            }
        }

        #endregion
    }
}
