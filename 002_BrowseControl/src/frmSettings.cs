/*
 * Loads one group's filtering settings into a tabbed dialog, keeps edits only in the controls, and
 * writes everything back in a single Apply step. On Load, loader methods read rows through
 * m_objSettings for m_intGroupID and fill the General, Filter, Shutdown, Port/Proxy and Bypass
 * tabs. The loaders whose control changes fire change events switch Apply off again afterwards.
 * Every edit handler switches Apply on, so btnApply.Enabled is the unsaved-changes flag that OK
 * and FormClosing read. btnApply_Click reads all tabs back, saves five groups of settings in a
 * fixed order, then sends the group's settings over the console socket.
 */
using System;
using System.Runtime.InteropServices;

namespace BrowseControl
{
    /// <summary>
    /// One instance edits the group named by m_intGroupID, which the caller sets before the form
    /// loads, because every load and save passes that id to m_objSettings.
    /// </summary>
    public class frmSettings : System.Windows.Forms.Form
    {
        /// <summary>
        /// Designer container that owns the ToolTip created with it, so Dispose releases the
        /// tooltip along with the form.
        /// </summary>
        private System.ComponentModel.IContainer components;

        private System.Windows.Forms.GroupBox GroupBoxLabel;
        private System.Windows.Forms.TabControl TabSettings;
        private System.Windows.Forms.TabPage tabGeneral;
        private System.Windows.Forms.GroupBox GBBlockedList;
        private System.Windows.Forms.TabPage tabPort;
        private System.Windows.Forms.ListView lvwPorts;
        private System.Windows.Forms.Button btnAdd;
        private System.Windows.Forms.ColumnHeader chPort;
        private System.Windows.Forms.ColumnHeader chPortType;
        private System.Windows.Forms.ColumnHeader chFilter;
        private System.Windows.Forms.Button btnDelete;
        private System.Windows.Forms.Button btnOk;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnApply;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label lblSchedule;
        /// <summary>
        /// Public so the caller can show the group's name. It is read-only, borderless and limited
        /// to 30 characters, and nothing in the form reads it back.
        /// </summary>
        public System.Windows.Forms.TextBox txtGroupName;
        internal System.Windows.Forms.Label lblSettings;
        private System.Windows.Forms.PictureBox PBSettings;
        internal System.Windows.Forms.TextBox txtBlockedMessage;
        internal System.Windows.Forms.ComboBox cmbPortType;
        internal System.Windows.Forms.ComboBox CmbFilterType;
        private System.Windows.Forms.TextBox txtPortNo;
        private System.Windows.Forms.TabPage tabFilter;
        private System.Windows.Forms.GroupBox GBfilter;
        private System.Windows.Forms.Label lblPortno;
        private System.Windows.Forms.Label lblFilterType;
        private System.Windows.Forms.Label lblPortType;
        private System.Windows.Forms.TabPage tabBypass;
        private System.Windows.Forms.ListView lvwApplication;
        private System.Windows.Forms.ColumnHeader chEXE;
        private System.Windows.Forms.ColumnHeader chDesc;
        private System.Windows.Forms.Button btnBypassAdd;
        private System.Windows.Forms.TextBox txtDesc;
        private System.Windows.Forms.TextBox txtApp;
        private System.Windows.Forms.Label Description;
        private System.Windows.Forms.Label lblAppName;
        private System.Windows.Forms.LinkLabel lnkHelp;
        private System.Windows.Forms.TreeView tvwOptions;
        private System.Windows.Forms.TabPage tabShutdown;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.GroupBox grpLine;
        private System.Windows.Forms.Label label1;
        internal System.Windows.Forms.TextBox txtShtMsg;
        private System.Windows.Forms.Label lblSeconds;
        private System.Windows.Forms.NumericUpDown nudSeconds;
        private System.Windows.Forms.Label lblShutdownTime;

        #region Variables
        /// <summary>
        /// Upper limit on rows in the Bypass list. It is enforced both when a name is typed and
        /// when files are browsed: with 50 rows, the next add is refused with a message.
        /// </summary>
        private int intBypassExeCount = 50;
        /// <summary>
        /// Group whose settings are loaded and saved. It stays 0 unless the caller sets it before
        /// Load runs, because every database call and the console message use its value.
        /// </summary>
        public int m_intGroupID = 0;
        /// <summary>
        /// Column sorter created in Load and attached to the Ports list. The Ports column-click
        /// handler changes its SortColumn and Order; the Bypass list uses its own sorter.
        /// </summary>
        private BrowseControl.cls.ListViewColumnSorter m_lvwColumnSorter;
        private System.Windows.Forms.GroupBox GBAppBlocker;
        internal System.Windows.Forms.TextBox txtappMessage;
        private System.Windows.Forms.Label lblBypassCaption;
        private System.Windows.Forms.RadioButton rbNone;
        private System.Windows.Forms.RadioButton rbPrompt;
        private System.Windows.Forms.RadioButton rbParent;
        private System.Windows.Forms.RadioButton rbPopup;
        private System.Windows.Forms.RadioButton rbAppNone;
        private System.Windows.Forms.RadioButton rbAppPrompt;
        private System.Windows.Forms.Button btnBrowse;
        private System.Windows.Forms.OpenFileDialog OFD;
        private System.Windows.Forms.TextBox txtURL;
        private System.Windows.Forms.RadioButton rbWeb;
        private System.Windows.Forms.GroupBox groupBox2;

        /// <summary>
        /// Data-access object used for every read and write. The loaders get open FbDataReader
        /// objects from it and close them once every row has been read.
        /// </summary>
        BrowseControl.cls.settings m_objSettings = new BrowseControl.cls.settings();
        /// <summary>
        /// Balloon tooltip used on txtURL. It appears after 100 ms and stays for 3000 ms.
        /// </summary>
        private System.Windows.Forms.ToolTip toolDisplay;
        #endregion Variables

        /// <summary>
        /// Only builds the controls. No data is read until the Load event, so m_intGroupID can
        /// still be set after construction.
        /// </summary>
        public frmSettings()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Releases the designer components, which include the tooltip, when disposing, then lets
        /// the base Form dispose its controls.
        /// </summary>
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
        /// Designer-built layout and event wiring. The handlers rely on several rules set here:
        /// Apply starts disabled, and the shutdown spinner allows 0 to 60. txtPortNo takes at most
        /// 5 characters, the message boxes 200, the bypass name 100 and the description 150.
        /// CmbFilterType is a fixed drop-down of Blocked and HTTP Filter, while cmbPortType also
        /// accepts typed text. KeyPreview lets the form see Escape before any child control does.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmSettings));
            this.GroupBoxLabel = new System.Windows.Forms.GroupBox();
            this.txtGroupName = new System.Windows.Forms.TextBox();
            this.label5 = new System.Windows.Forms.Label();
            this.lblSchedule = new System.Windows.Forms.Label();
            this.TabSettings = new System.Windows.Forms.TabControl();
            this.tabGeneral = new System.Windows.Forms.TabPage();
            this.GBBlockedList = new System.Windows.Forms.GroupBox();
            this.txtBlockedMessage = new System.Windows.Forms.TextBox();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.rbWeb = new System.Windows.Forms.RadioButton();
            this.txtURL = new System.Windows.Forms.TextBox();
            this.rbNone = new System.Windows.Forms.RadioButton();
            this.rbPrompt = new System.Windows.Forms.RadioButton();
            this.rbParent = new System.Windows.Forms.RadioButton();
            this.rbPopup = new System.Windows.Forms.RadioButton();
            this.GBAppBlocker = new System.Windows.Forms.GroupBox();
            this.rbAppNone = new System.Windows.Forms.RadioButton();
            this.rbAppPrompt = new System.Windows.Forms.RadioButton();
            this.txtappMessage = new System.Windows.Forms.TextBox();
            this.tabPort = new System.Windows.Forms.TabPage();
            this.lblFilterType = new System.Windows.Forms.Label();
            this.lblPortType = new System.Windows.Forms.Label();
            this.lblPortno = new System.Windows.Forms.Label();
            this.txtPortNo = new System.Windows.Forms.TextBox();
            this.cmbPortType = new System.Windows.Forms.ComboBox();
            this.CmbFilterType = new System.Windows.Forms.ComboBox();
            this.lvwPorts = new System.Windows.Forms.ListView();
            this.chPort = new System.Windows.Forms.ColumnHeader();
            this.chPortType = new System.Windows.Forms.ColumnHeader();
            this.chFilter = new System.Windows.Forms.ColumnHeader();
            this.btnAdd = new System.Windows.Forms.Button();
            this.tabFilter = new System.Windows.Forms.TabPage();
            this.GBfilter = new System.Windows.Forms.GroupBox();
            this.lnkHelp = new System.Windows.Forms.LinkLabel();
            this.tvwOptions = new System.Windows.Forms.TreeView();
            this.tabShutdown = new System.Windows.Forms.TabPage();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.grpLine = new System.Windows.Forms.GroupBox();
            this.label1 = new System.Windows.Forms.Label();
            this.txtShtMsg = new System.Windows.Forms.TextBox();
            this.lblSeconds = new System.Windows.Forms.Label();
            this.nudSeconds = new System.Windows.Forms.NumericUpDown();
            this.lblShutdownTime = new System.Windows.Forms.Label();
            this.tabBypass = new System.Windows.Forms.TabPage();
            this.btnBrowse = new System.Windows.Forms.Button();
            this.lblBypassCaption = new System.Windows.Forms.Label();
            this.Description = new System.Windows.Forms.Label();
            this.lblAppName = new System.Windows.Forms.Label();
            this.txtDesc = new System.Windows.Forms.TextBox();
            this.txtApp = new System.Windows.Forms.TextBox();
            this.lvwApplication = new System.Windows.Forms.ListView();
            this.chEXE = new System.Windows.Forms.ColumnHeader();
            this.chDesc = new System.Windows.Forms.ColumnHeader();
            this.btnBypassAdd = new System.Windows.Forms.Button();
            this.btnDelete = new System.Windows.Forms.Button();
            this.btnOk = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnApply = new System.Windows.Forms.Button();
            this.lblSettings = new System.Windows.Forms.Label();
            this.PBSettings = new System.Windows.Forms.PictureBox();
            this.OFD = new System.Windows.Forms.OpenFileDialog();
            this.toolDisplay = new System.Windows.Forms.ToolTip(this.components);
            this.GroupBoxLabel.SuspendLayout();
            this.TabSettings.SuspendLayout();
            this.tabGeneral.SuspendLayout();
            this.GBBlockedList.SuspendLayout();
            this.GBAppBlocker.SuspendLayout();
            this.tabPort.SuspendLayout();
            this.tabFilter.SuspendLayout();
            this.GBfilter.SuspendLayout();
            this.tabShutdown.SuspendLayout();
            this.groupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudSeconds)).BeginInit();
            this.tabBypass.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PBSettings)).BeginInit();
            this.SuspendLayout();
            // 
            // GroupBoxLabel
            // 
            this.GroupBoxLabel.Controls.Add(this.txtGroupName);
            this.GroupBoxLabel.Controls.Add(this.label5);
            this.GroupBoxLabel.Controls.Add(this.lblSchedule);
            this.GroupBoxLabel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.GroupBoxLabel.Location = new System.Drawing.Point(2, 45);
            this.GroupBoxLabel.Name = "GroupBoxLabel";
            this.GroupBoxLabel.Size = new System.Drawing.Size(478, 30);
            this.GroupBoxLabel.TabIndex = 19;
            this.GroupBoxLabel.TabStop = false;
            // 
            // txtGroupName
            // 
            this.txtGroupName.BackColor = System.Drawing.SystemColors.Control;
            this.txtGroupName.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtGroupName.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtGroupName.ForeColor = System.Drawing.Color.Firebrick;
            this.txtGroupName.Location = new System.Drawing.Point(120, 12);
            this.txtGroupName.MaxLength = 30;
            this.txtGroupName.Name = "txtGroupName";
            this.txtGroupName.ReadOnly = true;
            this.txtGroupName.Size = new System.Drawing.Size(263, 13);
            this.txtGroupName.TabIndex = 20;
            this.txtGroupName.TabStop = false;
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(127, 12);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(0, 13);
            this.label5.TabIndex = 1;
            // 
            // lblSchedule
            // 
            this.lblSchedule.AutoSize = true;
            this.lblSchedule.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblSchedule.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblSchedule.ForeColor = System.Drawing.Color.DarkGoldenrod;
            this.lblSchedule.Location = new System.Drawing.Point(7, 12);
            this.lblSchedule.Name = "lblSchedule";
            this.lblSchedule.Size = new System.Drawing.Size(114, 13);
            this.lblSchedule.TabIndex = 0;
            this.lblSchedule.Text = "Settings for Group:";
            // 
            // TabSettings
            // 
            this.TabSettings.Controls.Add(this.tabGeneral);
            this.TabSettings.Controls.Add(this.tabPort);
            this.TabSettings.Controls.Add(this.tabFilter);
            this.TabSettings.Controls.Add(this.tabShutdown);
            this.TabSettings.Controls.Add(this.tabBypass);
            this.TabSettings.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.TabSettings.Location = new System.Drawing.Point(4, 81);
            this.TabSettings.Name = "TabSettings";
            this.TabSettings.SelectedIndex = 0;
            this.TabSettings.Size = new System.Drawing.Size(480, 234);
            this.TabSettings.TabIndex = 1;
            this.TabSettings.SelectedIndexChanged += new System.EventHandler(this.TabSettings_SelectedIndexChanged);
            // 
            // tabGeneral
            // 
            this.tabGeneral.BackColor = System.Drawing.SystemColors.Control;
            this.tabGeneral.Controls.Add(this.GBBlockedList);
            this.tabGeneral.Controls.Add(this.GBAppBlocker);
            this.tabGeneral.Location = new System.Drawing.Point(4, 22);
            this.tabGeneral.Name = "tabGeneral";
            this.tabGeneral.Padding = new System.Windows.Forms.Padding(3);
            this.tabGeneral.Size = new System.Drawing.Size(472, 208);
            this.tabGeneral.TabIndex = 0;
            this.tabGeneral.Text = "General";
            // 
            // GBBlockedList
            // 
            this.GBBlockedList.BackColor = System.Drawing.SystemColors.Control;
            this.GBBlockedList.Controls.Add(this.txtBlockedMessage);
            this.GBBlockedList.Controls.Add(this.groupBox2);
            this.GBBlockedList.Controls.Add(this.rbWeb);
            this.GBBlockedList.Controls.Add(this.txtURL);
            this.GBBlockedList.Controls.Add(this.rbNone);
            this.GBBlockedList.Controls.Add(this.rbPrompt);
            this.GBBlockedList.Controls.Add(this.rbParent);
            this.GBBlockedList.Controls.Add(this.rbPopup);
            this.GBBlockedList.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.GBBlockedList.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.GBBlockedList.Location = new System.Drawing.Point(5, 2);
            this.GBBlockedList.Name = "GBBlockedList";
            this.GBBlockedList.Size = new System.Drawing.Size(460, 129);
            this.GBBlockedList.TabIndex = 2;
            this.GBBlockedList.TabStop = false;
            this.GBBlockedList.Text = "URL Blocker Message";
            // 
            // txtBlockedMessage
            // 
            this.txtBlockedMessage.Location = new System.Drawing.Point(167, 15);
            this.txtBlockedMessage.MaxLength = 200;
            this.txtBlockedMessage.Multiline = true;
            this.txtBlockedMessage.Name = "txtBlockedMessage";
            this.txtBlockedMessage.Size = new System.Drawing.Size(284, 54);
            this.txtBlockedMessage.TabIndex = 3;
            this.txtBlockedMessage.TextChanged += new System.EventHandler(this.txtBlockedMessage_TextChanged);
            this.txtBlockedMessage.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtBlockedMessage_KeyDown);
            this.txtBlockedMessage.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtBlockedMessage_KeyPress);
            // 
            // groupBox2
            // 
            this.groupBox2.Location = new System.Drawing.Point(10, 78);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(441, 2);
            this.groupBox2.TabIndex = 40;
            this.groupBox2.TabStop = false;
            // 
            // rbWeb
            // 
            this.rbWeb.AutoSize = true;
            this.rbWeb.Location = new System.Drawing.Point(9, 87);
            this.rbWeb.Name = "rbWeb";
            this.rbWeb.Size = new System.Drawing.Size(113, 17);
            this.rbWeb.TabIndex = 7;
            this.rbWeb.TabStop = true;
            this.rbWeb.Text = "Display Web Page";
            this.rbWeb.UseVisualStyleBackColor = true;
            this.rbWeb.CheckedChanged += new System.EventHandler(this.rbWeb_CheckedChanged);
            // 
            // txtURL
            // 
            this.txtURL.Location = new System.Drawing.Point(167, 88);
            this.txtURL.MaxLength = 200;
            this.txtURL.Name = "txtURL";
            this.txtURL.Size = new System.Drawing.Size(284, 20);
            this.txtURL.TabIndex = 9;
            this.toolDisplay.SetToolTip(this.txtURL, "Please ensure this URL is in the allowed list.");
            this.txtURL.TextChanged += new System.EventHandler(this.txtURL_TextChanged);
            this.txtURL.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtURL_KeyPress);
            // 
            // rbNone
            // 
            this.rbNone.AutoSize = true;
            this.rbNone.Location = new System.Drawing.Point(9, 106);
            this.rbNone.Name = "rbNone";
            this.rbNone.Size = new System.Drawing.Size(51, 17);
            this.rbNone.TabIndex = 8;
            this.rbNone.TabStop = true;
            this.rbNone.Text = "None";
            this.rbNone.UseVisualStyleBackColor = true;
            this.rbNone.CheckedChanged += new System.EventHandler(this.rbNone_CheckedChanged);
            // 
            // rbPrompt
            // 
            this.rbPrompt.AutoSize = true;
            this.rbPrompt.Location = new System.Drawing.Point(9, 53);
            this.rbPrompt.Name = "rbPrompt";
            this.rbPrompt.Size = new System.Drawing.Size(89, 17);
            this.rbPrompt.TabIndex = 6;
            this.rbPrompt.TabStop = true;
            this.rbPrompt.Text = "Message Box";
            this.rbPrompt.UseVisualStyleBackColor = true;
            this.rbPrompt.CheckedChanged += new System.EventHandler(this.rbPrompt_CheckedChanged);
            // 
            // rbParent
            // 
            this.rbParent.Location = new System.Drawing.Point(9, 15);
            this.rbParent.Name = "rbParent";
            this.rbParent.Size = new System.Drawing.Size(152, 17);
            this.rbParent.TabIndex = 5;
            this.rbParent.TabStop = true;
            this.rbParent.Text = "Display in Browser";
            this.rbParent.UseVisualStyleBackColor = true;
            this.rbParent.CheckedChanged += new System.EventHandler(this.rbParent_CheckedChanged);
            // 
            // rbPopup
            // 
            this.rbPopup.AutoSize = true;
            this.rbPopup.Location = new System.Drawing.Point(9, 34);
            this.rbPopup.Name = "rbPopup";
            this.rbPopup.Size = new System.Drawing.Size(101, 17);
            this.rbPopup.TabIndex = 4;
            this.rbPopup.TabStop = true;
            this.rbPopup.Text = "Pop-up Window";
            this.rbPopup.UseVisualStyleBackColor = true;
            this.rbPopup.CheckedChanged += new System.EventHandler(this.rbPopup_CheckedChanged);
            // 
            // GBAppBlocker
            // 
            this.GBAppBlocker.BackColor = System.Drawing.SystemColors.Control;
            this.GBAppBlocker.Controls.Add(this.rbAppNone);
            this.GBAppBlocker.Controls.Add(this.rbAppPrompt);
            this.GBAppBlocker.Controls.Add(this.txtappMessage);
            this.GBAppBlocker.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.GBAppBlocker.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.GBAppBlocker.Location = new System.Drawing.Point(5, 137);
            this.GBAppBlocker.Name = "GBAppBlocker";
            this.GBAppBlocker.Size = new System.Drawing.Size(460, 64);
            this.GBAppBlocker.TabIndex = 10;
            this.GBAppBlocker.TabStop = false;
            this.GBAppBlocker.Text = "App Blocker Message";
            // 
            // rbAppNone
            // 
            this.rbAppNone.AutoSize = true;
            this.rbAppNone.Location = new System.Drawing.Point(9, 37);
            this.rbAppNone.Name = "rbAppNone";
            this.rbAppNone.Size = new System.Drawing.Size(51, 17);
            this.rbAppNone.TabIndex = 12;
            this.rbAppNone.TabStop = true;
            this.rbAppNone.Text = "None";
            this.rbAppNone.UseVisualStyleBackColor = true;
            this.rbAppNone.CheckedChanged += new System.EventHandler(this.rbAppNone_CheckedChanged);
            // 
            // rbAppPrompt
            // 
            this.rbAppPrompt.AutoSize = true;
            this.rbAppPrompt.Location = new System.Drawing.Point(9, 18);
            this.rbAppPrompt.Name = "rbAppPrompt";
            this.rbAppPrompt.Size = new System.Drawing.Size(89, 17);
            this.rbAppPrompt.TabIndex = 11;
            this.rbAppPrompt.TabStop = true;
            this.rbAppPrompt.Text = "Message Box";
            this.rbAppPrompt.UseVisualStyleBackColor = true;
            this.rbAppPrompt.CheckedChanged += new System.EventHandler(this.rbAppPrompt_CheckedChanged);
            // 
            // txtappMessage
            // 
            this.txtappMessage.Location = new System.Drawing.Point(167, 15);
            this.txtappMessage.MaxLength = 200;
            this.txtappMessage.Multiline = true;
            this.txtappMessage.Name = "txtappMessage";
            this.txtappMessage.Size = new System.Drawing.Size(284, 39);
            this.txtappMessage.TabIndex = 13;
            this.txtappMessage.TextChanged += new System.EventHandler(this.txtappMessage_TextChanged);
            this.txtappMessage.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtappMessage_KeyDown);
            this.txtappMessage.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtappMessage_KeyPress);
            // 
            // tabPort
            // 
            this.tabPort.BackColor = System.Drawing.SystemColors.Control;
            this.tabPort.Controls.Add(this.lblFilterType);
            this.tabPort.Controls.Add(this.lblPortType);
            this.tabPort.Controls.Add(this.lblPortno);
            this.tabPort.Controls.Add(this.txtPortNo);
            this.tabPort.Controls.Add(this.cmbPortType);
            this.tabPort.Controls.Add(this.CmbFilterType);
            this.tabPort.Controls.Add(this.lvwPorts);
            this.tabPort.Controls.Add(this.btnAdd);
            this.tabPort.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tabPort.Location = new System.Drawing.Point(4, 22);
            this.tabPort.Name = "tabPort";
            this.tabPort.Padding = new System.Windows.Forms.Padding(3);
            this.tabPort.Size = new System.Drawing.Size(472, 208);
            this.tabPort.TabIndex = 1;
            this.tabPort.Text = "Port/Proxy";
            // 
            // lblFilterType
            // 
            this.lblFilterType.AutoSize = true;
            this.lblFilterType.Location = new System.Drawing.Point(266, 12);
            this.lblFilterType.Name = "lblFilterType";
            this.lblFilterType.Size = new System.Drawing.Size(56, 13);
            this.lblFilterType.TabIndex = 15;
            this.lblFilterType.Text = "Filter Type";
            // 
            // lblPortType
            // 
            this.lblPortType.AutoSize = true;
            this.lblPortType.Location = new System.Drawing.Point(85, 12);
            this.lblPortType.Name = "lblPortType";
            this.lblPortType.Size = new System.Drawing.Size(53, 13);
            this.lblPortType.TabIndex = 14;
            this.lblPortType.Text = "Port Type";
            // 
            // lblPortno
            // 
            this.lblPortno.AutoSize = true;
            this.lblPortno.Location = new System.Drawing.Point(5, 12);
            this.lblPortno.Name = "lblPortno";
            this.lblPortno.Size = new System.Drawing.Size(43, 13);
            this.lblPortno.TabIndex = 13;
            this.lblPortno.Text = "Port No";
            // 
            // txtPortNo
            // 
            this.txtPortNo.Location = new System.Drawing.Point(7, 28);
            this.txtPortNo.MaxLength = 5;
            this.txtPortNo.Multiline = true;
            this.txtPortNo.Name = "txtPortNo";
            this.txtPortNo.Size = new System.Drawing.Size(73, 21);
            this.txtPortNo.TabIndex = 6;
            this.txtPortNo.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtPortNo_KeyDown);
            this.txtPortNo.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtPortNo_KeyPress);
            // 
            // cmbPortType
            // 
            this.cmbPortType.Location = new System.Drawing.Point(87, 28);
            this.cmbPortType.MaxLength = 30;
            this.cmbPortType.Name = "cmbPortType";
            this.cmbPortType.Size = new System.Drawing.Size(174, 21);
            this.cmbPortType.TabIndex = 7;
            this.cmbPortType.SelectedIndexChanged += new System.EventHandler(this.cmbPortType_SelectedIndexChanged);
            // 
            // CmbFilterType
            // 
            this.CmbFilterType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.CmbFilterType.Items.AddRange(new object[] {
            "Blocked",
            "HTTP Filter"});
            this.CmbFilterType.Location = new System.Drawing.Point(269, 28);
            this.CmbFilterType.Name = "CmbFilterType";
            this.CmbFilterType.Size = new System.Drawing.Size(128, 21);
            this.CmbFilterType.TabIndex = 8;
            // 
            // lvwPorts
            // 
            this.lvwPorts.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.chPort,
            this.chPortType,
            this.chFilter});
            this.lvwPorts.FullRowSelect = true;
            this.lvwPorts.GridLines = true;
            this.lvwPorts.HideSelection = false;
            this.lvwPorts.Location = new System.Drawing.Point(7, 56);
            this.lvwPorts.Name = "lvwPorts";
            this.lvwPorts.Size = new System.Drawing.Size(456, 145);
            this.lvwPorts.TabIndex = 10;
            this.lvwPorts.UseCompatibleStateImageBehavior = false;
            this.lvwPorts.View = System.Windows.Forms.View.Details;
            this.lvwPorts.MouseUp += new System.Windows.Forms.MouseEventHandler(this.lvwPorts_MouseUp);
            this.lvwPorts.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.lvwPorts_ColumnClick);
            this.lvwPorts.KeyDown += new System.Windows.Forms.KeyEventHandler(this.lvwPorts_KeyDown);
            this.lvwPorts.Click += new System.EventHandler(this.lvwPorts_Click);
            // 
            // chPort
            // 
            this.chPort.Text = "Port No";
            this.chPort.Width = 70;
            // 
            // chPortType
            // 
            this.chPortType.Text = "Port Type";
            this.chPortType.Width = 182;
            // 
            // chFilter
            // 
            this.chFilter.Text = "Filter Type";
            this.chFilter.Width = 200;
            // 
            // btnAdd
            // 
            this.btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnAdd.Location = new System.Drawing.Point(403, 28);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(61, 22);
            this.btnAdd.TabIndex = 9;
            this.btnAdd.Text = "&Add";
            this.btnAdd.UseVisualStyleBackColor = true;
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // tabFilter
            // 
            this.tabFilter.BackColor = System.Drawing.SystemColors.Control;
            this.tabFilter.Controls.Add(this.GBfilter);
            this.tabFilter.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tabFilter.Location = new System.Drawing.Point(4, 22);
            this.tabFilter.Name = "tabFilter";
            this.tabFilter.Size = new System.Drawing.Size(472, 208);
            this.tabFilter.TabIndex = 2;
            this.tabFilter.Text = "Filter";
            // 
            // GBfilter
            // 
            this.GBfilter.Controls.Add(this.lnkHelp);
            this.GBfilter.Controls.Add(this.tvwOptions);
            this.GBfilter.Location = new System.Drawing.Point(5, 2);
            this.GBfilter.Name = "GBfilter";
            this.GBfilter.Size = new System.Drawing.Size(460, 199);
            this.GBfilter.TabIndex = 0;
            this.GBfilter.TabStop = false;
            this.GBfilter.Text = "Filter Options";
            // 
            // lnkHelp
            // 
            this.lnkHelp.AutoSize = true;
            this.lnkHelp.Location = new System.Drawing.Point(6, 179);
            this.lnkHelp.Name = "lnkHelp";
            this.lnkHelp.Size = new System.Drawing.Size(29, 13);
            this.lnkHelp.TabIndex = 11;
            this.lnkHelp.TabStop = true;
            this.lnkHelp.Text = "Help";
            this.lnkHelp.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkHelp_LinkClicked);
            // 
            // tvwOptions
            // 
            this.tvwOptions.CheckBoxes = true;
            this.tvwOptions.Location = new System.Drawing.Point(9, 16);
            this.tvwOptions.Name = "tvwOptions";
            this.tvwOptions.Size = new System.Drawing.Size(442, 159);
            this.tvwOptions.TabIndex = 10;
            this.tvwOptions.AfterCheck += new System.Windows.Forms.TreeViewEventHandler(this.tvwOptions_AfterCheck);
            // 
            // tabShutdown
            // 
            this.tabShutdown.BackColor = System.Drawing.SystemColors.Control;
            this.tabShutdown.Controls.Add(this.groupBox1);
            this.tabShutdown.Location = new System.Drawing.Point(4, 22);
            this.tabShutdown.Name = "tabShutdown";
            this.tabShutdown.Size = new System.Drawing.Size(472, 208);
            this.tabShutdown.TabIndex = 3;
            this.tabShutdown.Text = "Shutdown";
            // 
            // groupBox1
            // 
            this.groupBox1.BackColor = System.Drawing.SystemColors.Control;
            this.groupBox1.Controls.Add(this.grpLine);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Controls.Add(this.txtShtMsg);
            this.groupBox1.Controls.Add(this.lblSeconds);
            this.groupBox1.Controls.Add(this.nudSeconds);
            this.groupBox1.Controls.Add(this.lblShutdownTime);
            this.groupBox1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBox1.Location = new System.Drawing.Point(5, 2);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(460, 199);
            this.groupBox1.TabIndex = 0;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Shutdown Options";
            // 
            // grpLine
            // 
            this.grpLine.Location = new System.Drawing.Point(4, 65);
            this.grpLine.Name = "grpLine";
            this.grpLine.Size = new System.Drawing.Size(450, 3);
            this.grpLine.TabIndex = 25;
            this.grpLine.TabStop = false;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(7, 79);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(101, 13);
            this.label1.TabIndex = 24;
            this.label1.Text = "Shutdown Message";
            // 
            // txtShtMsg
            // 
            this.txtShtMsg.Location = new System.Drawing.Point(10, 100);
            this.txtShtMsg.MaxLength = 200;
            this.txtShtMsg.Multiline = true;
            this.txtShtMsg.Name = "txtShtMsg";
            this.txtShtMsg.Size = new System.Drawing.Size(440, 89);
            this.txtShtMsg.TabIndex = 21;
            this.txtShtMsg.TextChanged += new System.EventHandler(this.txtShtMsg_TextChanged);
            // 
            // lblSeconds
            // 
            this.lblSeconds.AutoSize = true;
            this.lblSeconds.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblSeconds.Location = new System.Drawing.Point(190, 31);
            this.lblSeconds.Name = "lblSeconds";
            this.lblSeconds.Size = new System.Drawing.Size(47, 13);
            this.lblSeconds.TabIndex = 23;
            this.lblSeconds.Text = "seconds";
            // 
            // nudSeconds
            // 
            this.nudSeconds.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.nudSeconds.Location = new System.Drawing.Point(150, 28);
            this.nudSeconds.Maximum = new decimal(new int[] {
            60,
            0,
            0,
            0});
            this.nudSeconds.Name = "nudSeconds";
            this.nudSeconds.Size = new System.Drawing.Size(38, 20);
            this.nudSeconds.TabIndex = 20;
            this.nudSeconds.ValueChanged += new System.EventHandler(this.nudSeconds_ValueChanged);
            // 
            // lblShutdownTime
            // 
            this.lblShutdownTime.AutoSize = true;
            this.lblShutdownTime.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblShutdownTime.Location = new System.Drawing.Point(7, 31);
            this.lblShutdownTime.Name = "lblShutdownTime";
            this.lblShutdownTime.Size = new System.Drawing.Size(140, 13);
            this.lblShutdownTime.TabIndex = 22;
            this.lblShutdownTime.Text = "Time before client shutdown";
            // 
            // tabBypass
            // 
            this.tabBypass.BackColor = System.Drawing.SystemColors.Control;
            this.tabBypass.Controls.Add(this.btnBrowse);
            this.tabBypass.Controls.Add(this.lblBypassCaption);
            this.tabBypass.Controls.Add(this.Description);
            this.tabBypass.Controls.Add(this.lblAppName);
            this.tabBypass.Controls.Add(this.txtDesc);
            this.tabBypass.Controls.Add(this.txtApp);
            this.tabBypass.Controls.Add(this.lvwApplication);
            this.tabBypass.Controls.Add(this.btnBypassAdd);
            this.tabBypass.Location = new System.Drawing.Point(4, 22);
            this.tabBypass.Name = "tabBypass";
            this.tabBypass.Size = new System.Drawing.Size(472, 208);
            this.tabBypass.TabIndex = 4;
            this.tabBypass.Text = "Bypass";
            // 
            // btnBrowse
            // 
            this.btnBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnBrowse.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnBrowse.Location = new System.Drawing.Point(324, 53);
            this.btnBrowse.Name = "btnBrowse";
            this.btnBrowse.Size = new System.Drawing.Size(68, 22);
            this.btnBrowse.TabIndex = 40;
            this.btnBrowse.Text = "&Browse";
            this.btnBrowse.UseVisualStyleBackColor = true;
            this.btnBrowse.Click += new System.EventHandler(this.btnBrowse_Click);
            // 
            // lblBypassCaption
            // 
            this.lblBypassCaption.AutoSize = true;
            this.lblBypassCaption.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblBypassCaption.Location = new System.Drawing.Point(3, 11);
            this.lblBypassCaption.Name = "lblBypassCaption";
            this.lblBypassCaption.Size = new System.Drawing.Size(406, 13);
            this.lblBypassCaption.TabIndex = 38;
            this.lblBypassCaption.Text = "Communication from the bypassed applications will not be blocked by BrowseControl.";
            // 
            // Description
            // 
            this.Description.AutoSize = true;
            this.Description.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Description.Location = new System.Drawing.Point(151, 38);
            this.Description.Name = "Description";
            this.Description.Size = new System.Drawing.Size(60, 13);
            this.Description.TabIndex = 39;
            this.Description.Text = "Description";
            // 
            // lblAppName
            // 
            this.lblAppName.AutoSize = true;
            this.lblAppName.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblAppName.Location = new System.Drawing.Point(6, 38);
            this.lblAppName.Name = "lblAppName";
            this.lblAppName.Size = new System.Drawing.Size(145, 13);
            this.lblAppName.TabIndex = 38;
            this.lblAppName.Text = "Application Name/Checksum";
            // 
            // txtDesc
            // 
            this.txtDesc.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtDesc.Location = new System.Drawing.Point(155, 54);
            this.txtDesc.MaxLength = 150;
            this.txtDesc.Name = "txtDesc";
            this.txtDesc.Size = new System.Drawing.Size(164, 20);
            this.txtDesc.TabIndex = 15;
            this.txtDesc.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtDesc_KeyPress);
            // 
            // txtApp
            // 
            this.txtApp.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtApp.Location = new System.Drawing.Point(8, 54);
            this.txtApp.MaxLength = 100;
            this.txtApp.Name = "txtApp";
            this.txtApp.Size = new System.Drawing.Size(141, 20);
            this.txtApp.TabIndex = 14;
            this.txtApp.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtApp_KeyPress);
            // 
            // lvwApplication
            // 
            this.lvwApplication.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.chEXE,
            this.chDesc});
            this.lvwApplication.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lvwApplication.FullRowSelect = true;
            this.lvwApplication.GridLines = true;
            this.lvwApplication.HideSelection = false;
            this.lvwApplication.Location = new System.Drawing.Point(8, 80);
            this.lvwApplication.Name = "lvwApplication";
            this.lvwApplication.Size = new System.Drawing.Size(456, 121);
            this.lvwApplication.TabIndex = 17;
            this.lvwApplication.UseCompatibleStateImageBehavior = false;
            this.lvwApplication.View = System.Windows.Forms.View.Details;
            this.lvwApplication.MouseUp += new System.Windows.Forms.MouseEventHandler(this.lvwApplication_MouseUp);
            this.lvwApplication.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.lvwApplication_ColumnClick);
            this.lvwApplication.KeyDown += new System.Windows.Forms.KeyEventHandler(this.lvwApplication_KeyDown);
            this.lvwApplication.Click += new System.EventHandler(this.lvwApplication_Click);
            // 
            // chEXE
            // 
            this.chEXE.Text = "Application";
            this.chEXE.Width = 200;
            // 
            // chDesc
            // 
            this.chDesc.Text = "Description";
            this.chDesc.Width = 250;
            // 
            // btnBypassAdd
            // 
            this.btnBypassAdd.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnBypassAdd.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnBypassAdd.Location = new System.Drawing.Point(396, 53);
            this.btnBypassAdd.Name = "btnBypassAdd";
            this.btnBypassAdd.Size = new System.Drawing.Size(68, 22);
            this.btnBypassAdd.TabIndex = 16;
            this.btnBypassAdd.Text = "&Add";
            this.btnBypassAdd.UseVisualStyleBackColor = true;
            this.btnBypassAdd.Click += new System.EventHandler(this.btnBypassAdd_Click);
            // 
            // btnDelete
            // 
            this.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnDelete.Location = new System.Drawing.Point(172, 321);
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.Size = new System.Drawing.Size(75, 21);
            this.btnDelete.TabIndex = 18;
            this.btnDelete.Text = "&Remove";
            this.btnDelete.UseVisualStyleBackColor = true;
            this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
            // 
            // btnOk
            // 
            this.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnOk.Location = new System.Drawing.Point(251, 321);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(75, 21);
            this.btnOk.TabIndex = 19;
            this.btnOk.Text = "&OK";
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnCancel.Location = new System.Drawing.Point(330, 321);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 21);
            this.btnCancel.TabIndex = 20;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnApply
            // 
            this.btnApply.Enabled = false;
            this.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnApply.Location = new System.Drawing.Point(409, 321);
            this.btnApply.Name = "btnApply";
            this.btnApply.Size = new System.Drawing.Size(75, 21);
            this.btnApply.TabIndex = 21;
            this.btnApply.Text = "A&pply";
            this.btnApply.UseVisualStyleBackColor = true;
            this.btnApply.Click += new System.EventHandler(this.btnApply_Click);
            // 
            // lblSettings
            // 
            this.lblSettings.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblSettings.Location = new System.Drawing.Point(55, 19);
            this.lblSettings.Name = "lblSettings";
            this.lblSettings.Size = new System.Drawing.Size(421, 22);
            this.lblSettings.TabIndex = 36;
            this.lblSettings.Text = "Manage Group Settings.";
            // 
            // PBSettings
            // 
            this.PBSettings.Image = global::BrowseControl.Properties.Resources.groupSettings32;
            this.PBSettings.Location = new System.Drawing.Point(7, 6);
            this.PBSettings.Name = "PBSettings";
            this.PBSettings.Size = new System.Drawing.Size(37, 37);
            this.PBSettings.TabIndex = 37;
            this.PBSettings.TabStop = false;
            // 
            // toolDisplay
            // 
            this.toolDisplay.AutomaticDelay = 100;
            this.toolDisplay.AutoPopDelay = 3000;
            this.toolDisplay.InitialDelay = 100;
            this.toolDisplay.IsBalloon = true;
            this.toolDisplay.ReshowDelay = 20;
            // 
            // frmSettings
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.ClientSize = new System.Drawing.Size(488, 346);
            this.Controls.Add(this.PBSettings);
            this.Controls.Add(this.lblSettings);
            this.Controls.Add(this.btnDelete);
            this.Controls.Add(this.btnOk);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnApply);
            this.Controls.Add(this.TabSettings);
            this.Controls.Add(this.GroupBoxLabel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmSettings";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Group Settings";
            this.Load += new System.EventHandler(this.frmSettings_Load);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmSettings_FormClosed);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmSettings_FormClosing);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmSettings_KeyDown);
            this.GroupBoxLabel.ResumeLayout(false);
            this.GroupBoxLabel.PerformLayout();
            this.TabSettings.ResumeLayout(false);
            this.tabGeneral.ResumeLayout(false);
            this.GBBlockedList.ResumeLayout(false);
            this.GBBlockedList.PerformLayout();
            this.GBAppBlocker.ResumeLayout(false);
            this.GBAppBlocker.PerformLayout();
            this.tabPort.ResumeLayout(false);
            this.tabPort.PerformLayout();
            this.tabFilter.ResumeLayout(false);
            this.GBfilter.ResumeLayout(false);
            this.GBfilter.PerformLayout();
            this.tabShutdown.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudSeconds)).EndInit();
            this.tabBypass.ResumeLayout(false);
            this.tabBypass.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PBSettings)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion

        /// <summary>
        /// Fills every tab from the database in a fixed order, then sets up the port-type combo,
        /// column widths and defaults. Each loader logs and rethrows, so one failure skips every
        /// later step and lands in the handler below with the form only partly filled.
        /// </summary>
        private void frmSettings_Load(object sender, System.EventArgs e)
        {
            try
            {
                // Checking radio buttons inside settingsMsg runs their CheckedChanged handlers,
                // which decide which message boxes are enabled and switch Apply on. settingsMsg
                // switches Apply off again once its rows are read.
                this.settingsMsg();
                this.filterSettings();
                this.ShutdownOptions();
                this.Ports();
                this.bypassEXEs();
                // The port-type names are added only after Ports has run. Rows read from the
                // database show whatever PORT_TYPE text was stored, even if it is not one of these
                // twelve names.
                this.FillCombo();
                this.setListWidth();
                // Default filter type for new ports. CmbFilterType has no change handler, so this
                // selection does not switch Apply on.
                this.CmbFilterType.SelectedItem = "Blocked";

                //adding comparer class
                this.m_lvwColumnSorter = new BrowseControl.cls.ListViewColumnSorter();
                // Attached after Ports() has already filled the list, so it governs the later Sort
                // calls made by header clicks.
                this.lvwPorts.ListViewItemSorter = m_lvwColumnSorter;
                // Remove starts disabled because the first tab, General, has no list.
                // TabSettings_SelectedIndexChanged turns it on for Port/Proxy and Bypass.
                this.btnDelete.Enabled = false;
            }
            catch (Exception oException)
            {
                // Logs the HRESULT, message and stack trace before choosing which dialog to show.
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                // This one HRESULT is handled as the group having been removed elsewhere: the user
                // is told to refresh and the dialog closes. Any other failure shows its code and
                // message and leaves the partly filled form open.
                if (Marshal.GetHRForException(oException) == -2147467262)
                {
                    System.Windows.Forms.MessageBox.Show("The group/computer you are trying to access is removed...! Please refresh the console.", BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                    this.Close();
                }
                else
                {
                    System.Windows.Forms.MessageBox.Show(Marshal.GetHRForException(oException) + ": " + oException.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);                    
                }
            }
        }

        /// <summary>
        /// Builds the Filter tab's checkbox tree from the group's filter row. Each column becomes
        /// one node whose Tag is the FILTER_OPTIONS value that btnApply_Click later switches on.
        /// Every row read adds another full set of six nodes.
        /// </summary>
        public void filterSettings()
        {
            FirebirdSql.Data.FirebirdClient.FbDataReader rstFilter = null;
            System.Windows.Forms.TreeNodeCollection TreeNodes = this.tvwOptions.Nodes;
            try
            {
                rstFilter = m_objSettings.getFilterSettings(this.m_intGroupID);
                while (rstFilter.Read())
                {
                    formTreeNode(ref TreeNodes, "Disable image filtering(.gif, .png, .jpg, .jpeg, .bmp, .tiff)", (int)comn.config.FILTER_OPTIONS.Filter_DisableImage, System.Convert.ToInt32(rstFilter["AVOID_IMAGE_FILTER"]));
                    formTreeNode(ref TreeNodes, "Disable layout/style filtering(.js, .css, .swf)", (int)comn.config.FILTER_OPTIONS.Filter_DisableLayout, System.Convert.ToInt32(rstFilter["DISABLE_STYLE_FILTER"]));
                    formTreeNode(ref TreeNodes, "Block downloads(.zip, .exe, .cab, .tar, .rar, .tgz)", (int)comn.config.FILTER_OPTIONS.Filter_DisableDownload, System.Convert.ToInt32(rstFilter["BLOCK_DOWNLOADS"]));
                    formTreeNode(ref TreeNodes, "Block video downloads(.3gp, .avi, .dat, .flv, .mpeg, .mpg, .mov, .rm, .wmv)", (int)comn.config.FILTER_OPTIONS.Filter_DisableVideoDownload, System.Convert.ToInt32(rstFilter["BLOCK_VIDEO_DOWNLOADS"]));
                    formTreeNode(ref TreeNodes, "Block audio downloads(.mp3, .rm, .wma, .wav)", (int)comn.config.FILTER_OPTIONS.Filter_DisableAudioDownload, System.Convert.ToInt32(rstFilter["BLOCK_AUDIO_DOWNLOADS"]));
                    // ALWAYS_BLOCK_PORT is stored inverted relative to this caption. formTreeNode
                    // flips the value for this Tag only.
                    formTreeNode(ref TreeNodes, "Apply port blocking only when Internet is OFF", (int)comn.config.FILTER_OPTIONS.Filter_AlwaysBlockPort, System.Convert.ToInt32(rstFilter["ALWAYS_BLOCK_PORT"]));
                }
                rstFilter.Close();
                // Apply is reset so that loading the tree never counts as an unsaved edit.
                btnApply.Enabled = false;
            }
            catch (Exception oException)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw oException;
            }
            finally
            {
                if (rstFilter != null && !rstFilter.IsClosed)
                    rstFilter.Close();
                rstFilter = null;
            }    
        }

        /// <summary>
        /// Shorthand for adding a node that is drawn normally, with blnDisabled false.
        /// </summary>
        private void formTreeNode(ref System.Windows.Forms.TreeNodeCollection TNCollection, string strNodeName, int intTag, int intCheck)
        {
            this.formTreeNode(ref TNCollection, strNodeName, intTag, intCheck, false);
        }

        /// <summary>
        /// Creates one checkbox node and appends it to TNCollection. Any non-zero intCheck means
        /// checked, except for Filter_AlwaysBlockPort, which is inverted: a stored 1 gives an
        /// unchecked node and a stored 0 a checked one. blnDisabled only greys the text; the node
        /// can still be checked.
        /// </summary>
        private void formTreeNode(ref System.Windows.Forms.TreeNodeCollection TNCollection, string strNodeName, int intTag, int intCheck, bool blnDisabled)
        {
            System.Windows.Forms.TreeNode TempNode = null;
            try
            {
                TempNode = new System.Windows.Forms.TreeNode(strNodeName);
                TempNode.Tag = intTag;
                // Example: ALWAYS_BLOCK_PORT = 1 leaves "Apply port blocking only when Internet is
                // OFF" unchecked. btnApply_Click writes !Checked back, so the stored 1 is kept if
                // the user leaves the node alone.
                if (intTag == (int)comn.config.FILTER_OPTIONS.Filter_AlwaysBlockPort)
                    TempNode.Checked = !System.Convert.ToBoolean(intCheck);
                else
                    TempNode.Checked = System.Convert.ToBoolean(intCheck);
                if (blnDisabled)
                    TempNode.ForeColor = System.Drawing.SystemColors.GrayText;
                TNCollection.Add(TempNode);
            }
            catch (Exception oException)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw oException;
            }
            finally
            {
                TempNode = null;
            }
        }

        /// <summary>
        /// Loads the client shutdown delay and message. With several rows the last one wins; with
        /// none, the spinner and text keep their designer values of 0 and empty. A stored
        /// GROUP_SHT_TIME outside 0 to 60 makes the Value assignment throw, because the spinner
        /// allows only that range.
        /// </summary>
        public void ShutdownOptions()
        {
             FirebirdSql.Data.FirebirdClient.FbDataReader rstShutdown = null;
            try
            {
                rstShutdown = m_objSettings.getShutDownDetails(this.m_intGroupID);
                while (rstShutdown.Read())
                {
                    // A NULL GROUP_SHT_TIME cannot be converted to Int32 and throws. That aborts
                    // the rest of the form load through Load's catch.
                    this.nudSeconds.Value = System.Convert.ToInt32(rstShutdown["GROUP_SHT_TIME"]);
                    this.txtShtMsg.Text = rstShutdown["GROUP_SHT_MESSAGE"].ToString();
                }
                rstShutdown.Close();
                // Setting Value and Text above can fire the ValueChanged and TextChanged handlers
                // that switch Apply on, so Apply is switched off again here.
                btnApply.Enabled = false;
            }
            catch (Exception oException)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw oException;
            }
            finally
            {
                if (rstShutdown != null && !rstShutdown.IsClosed)
                    rstShutdown.Close();
                rstShutdown = null;
            }            
        }

        /// <summary>
        /// Fills the General tab from the group's message row. It loads the two message texts and
        /// the specific-page URL, and checks the radio buttons that say how blocked URLs and
        /// blocked applications are reported.
        /// </summary>
        public void settingsMsg()
        {
             FirebirdSql.Data.FirebirdClient.FbDataReader rstMessages = null;
            try
            {
                rstMessages = m_objSettings.getMessages(this.m_intGroupID);
                while (rstMessages.Read())
                {
                    this.txtappMessage.Text = rstMessages["APPBLOCKER_MESSAGE"].ToString();
                    this.txtBlockedMessage.Text = rstMessages["BLOCKED_URL_MESSAGE"].ToString();
                    this.txtURL.Text = rstMessages["GROUP_DISPLAY_URL"].ToString();
                    Int16 disableApp = 0;
                    Int16 disableURL = 0;
                    disableApp = System.Convert.ToInt16(rstMessages["DISABLE_APP_MESSAGE"]);
                    disableURL = System.Convert.ToInt16(rstMessages["DISABLE_URL_MESSAGE"]);
                    // Only exactly Message_AppMessageBox selects the message box. Any other stored
                    // value, not just None, selects rbAppNone.
                    if (disableApp == (int)comn.config.MESSAGES.Message_AppMessageBox)
                        this.rbAppPrompt.Checked = true;
                    else
                        this.rbAppNone.Checked = true;
                    // Maps DISABLE_URL_MESSAGE to one of five radio buttons, and an unrecognised
                    // value falls back to rbPopup. btnApply_Click writes Message_WebPopup when
                    // rbPopup is checked, so an unknown value is saved back as Message_WebPopup.
                    if(disableURL == (int)comn.config.MESSAGES.Message_WebPopup)
                        this.rbPopup.Checked = true;
                    else if (disableURL == (int)comn.config.MESSAGES.Message_WebDisplay)
                        this.rbParent.Checked = true;
                    else if (disableURL == (int)comn.config.MESSAGES.Message_MessageBox)
                        this.rbPrompt.Checked = true;
                    else if (disableURL == (int)comn.config.MESSAGES.Message_WebSpecificPage)
                        this.rbWeb.Checked = true;
                    else if (disableURL == (int)comn.config.MESSAGES.None)
                        this.rbNone.Checked = true;
                    else // default popup
                        this.rbPopup.Checked = true;
                }
                rstMessages.Close();
                // The radio and text changes above switch Apply on through their handlers.
                // Resetting it here keeps a freshly loaded form free of unsaved changes.
                btnApply.Enabled = false;

                this.txtappMessage.Focus();
            }
            catch (Exception oException)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw oException;
            }
            finally
            {
                if (rstMessages != null && !rstMessages.IsClosed)
                    rstMessages.Close();
                rstMessages = null;
            }               
        }

        /// <summary>
        /// Sizes the Filter Type column by row count. Up to 8 ports it is 200 wide, so the columns
        /// total 70+182+200 = 452 of the list's 456 pixels. From 9 ports it shrinks to 183, a total
        /// of 435. It is called from Load and after every add and remove.
        /// </summary>
        private void setListWidth()
        {
            try
            {
                if (lvwPorts.Items.Count > 8)
                    lvwPorts.Columns[2].Width = 183;
                else
                    lvwPorts.Columns[2].Width = 200;
            }
            catch (Exception oException)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw oException;
            }
        }

        /// <summary>
        /// Same rule for the Bypass list's Description column. Up to 6 rows it is 252 wide (200+252
        /// = 452); from 7 rows it is 235, a total of 435.
        /// </summary>
        private void setListWidthBypass()
        {
            try
            {
                if (lvwApplication.Items.Count > 6)
                    lvwApplication.Columns[1].Width = 235;
                else
                    lvwApplication.Columns[1].Width = 252;
            }
            catch (Exception oException)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw oException;
            }
        }

        /// <summary>
        /// Appends one row per stored port: the number, the port-type text as stored, and a filter
        /// label. FILTER_TYPE 1 shows as HTTP Filter and every other value as Blocked, matching the
        /// two entries of CmbFilterType. Rows are appended to whatever the list already holds, so a
        /// second call would duplicate them.
        /// </summary>
        public void Ports()
        {
            FirebirdSql.Data.FirebirdClient.FbDataReader rstPorts = null;
            System.Windows.Forms.ListViewItem ListItem = null;
            string strportType = null;
            try
            {
                rstPorts = m_objSettings.getPorts(this.m_intGroupID);
                while (rstPorts.Read())
                {
                    ListItem = lvwPorts.Items.Add(rstPorts["PORT_NUMBER"].ToString());
                    ListItem.SubItems.Add(rstPorts["PORT_TYPE"].ToString());
                    if (System.Convert.ToInt32(rstPorts["FILTER_TYPE"]) == 1)
                        strportType = "HTTP Filter";
                    else
                        strportType = "Blocked";
                    ListItem.SubItems.Add(strportType.Trim());
                }
                rstPorts.Close();
                lvwPorts.Sort();
            }
            catch (Exception oException)
            {
                // On failure the reader is closed here if it is still open, because the rethrow
                // skips the normal Close above.
                if (rstPorts != null)
                {
                    if (!rstPorts.IsClosed)
                        rstPorts.Close();
                    rstPorts = null;        
                }
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw oException;
            }
            finally
            {
                rstPorts = null;
            }
        }

        /// <summary>
        /// Appends one row per bypassed executable, with name and description. It recomputes the
        /// Description column width after each row, so the final width reflects the full count.
        /// </summary>
        public void bypassEXEs()
        {
            FirebirdSql.Data.FirebirdClient.FbDataReader rstBypass = null;
            System.Windows.Forms.ListViewItem ListItem = null;
            try
            {
                rstBypass = m_objSettings.getBypassEXEs(this.m_intGroupID);
                while (rstBypass.Read())
                {
                    ListItem = lvwApplication.Items.Add(rstBypass["EXE_NAME"].ToString());
                    ListItem.SubItems.Add(rstBypass["EXE_DESC"].ToString());
                    this.setListWidthBypass();
                }
                rstBypass.Close();
                lvwApplication.Sort();
            }
            catch (Exception oException)
            {
                // Closes the reader on failure, as in Ports, before logging and rethrowing.
                if (rstBypass != null)
                {
                    if (!rstBypass.IsClosed)
                        rstBypass.Close();
                    rstBypass = null;
                }
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw oException;
            }
            finally
            {
                rstBypass = null;
            }            
        }

        /// <summary>
        /// OK saves first only when there are unsaved changes. btnApply_Click switches Apply off
        /// before it does any work, so once it returns the second test passes and the form closes.
        /// </summary>
        private void btnOk_Click(object sender, System.EventArgs e)
        {
            if (btnApply.Enabled)
                btnApply_Click(sender, e);
            if (!btnApply.Enabled)
                this.Close();
        }

        /// <summary>
        /// Clears the shared comn.config.g_frmSett field once the dialog has closed, so that field
        /// no longer refers to this instance.
        /// </summary>
        private void frmSettings_FormClosed(object sender, System.Windows.Forms.FormClosedEventArgs e)
        {
            comn.config.g_frmSett = null;
        }

        /// <summary>
        /// Reads every tab back into values and saves them through m_objSettings in a fixed order:
        /// messages, ports, bypass list, filter options, shutdown options. Only after all five
        /// succeed is the group's settings message sent to the console socket. An exception stops
        /// the sequence at that step, so earlier updates stay written and later ones, and the send,
        /// are skipped.
        /// </summary>
        private void btnApply_Click(object sender, System.EventArgs e)
        {
            // Each filter flag becomes 0 or 1 through Convert.ToInt16(bool). A flag whose node is
            // missing from the tree stays 0.
            short intImageFilter = 0;
            short intStyleFilter = 0;
            short intDownloadFilter = 0;
            short intVideoFilter = 0;
            short intAudioFilter = 0;
            short intPortsAlways = 0;
            // Defaults used when no other option is checked: the application message box, and the
            // URL popup. The popup default is how rbPopup, or no checked URL button at all, gets
            // saved.
            short intBypassAppMsg = (short)comn.config.MESSAGES.Message_AppMessageBox;
            short intBlockedURLMsg = (short)comn.config.MESSAGES.Message_WebPopup;
            try
            {
                // Switched off before any saving; an ordinary failure switches it on again in the
                // catch below, so OK and FormClosing still see the pending changes.
                btnApply.Enabled = false;

                // The node Tag set by formTreeNode decides which flag a node feeds, so the order
                // of nodes in the tree does not matter.
                foreach (System.Windows.Forms.TreeNode node in tvwOptions.Nodes)
                {
                    switch (System.Convert.ToInt16(node.Tag))
                    {
                        case (int)comn.config.FILTER_OPTIONS.Filter_DisableImage:
                            intImageFilter = System.Convert.ToInt16(node.Checked);
                            break;
                        case (int)comn.config.FILTER_OPTIONS.Filter_DisableLayout:
                            intStyleFilter = System.Convert.ToInt16(node.Checked);
                            break;
                        case (int)comn.config.FILTER_OPTIONS.Filter_DisableDownload:
                            intDownloadFilter = System.Convert.ToInt16(node.Checked);
                            break;
                        case (int)comn.config.FILTER_OPTIONS.Filter_DisableVideoDownload:
                            intVideoFilter = System.Convert.ToInt16(node.Checked);
                            break;
                        case (int)comn.config.FILTER_OPTIONS.Filter_DisableAudioDownload:
                            intAudioFilter = System.Convert.ToInt16(node.Checked);
                            break;
                        case (int)comn.config.FILTER_OPTIONS.Filter_AlwaysBlockPort:
                            // Undoes the inversion made when loading: a checked node saves 0 and
                            // an unchecked node saves 1.
                            intPortsAlways = System.Convert.ToInt16(!node.Checked);
                            break;
                    }
                }

                // The first checked button in this chain wins. If rbPopup is checked, none of
                // these match and the Message_WebPopup default stays.
                if (rbNone.Checked)
                    intBlockedURLMsg = (short)comn.config.MESSAGES.None;
                else if (rbParent.Checked)
                    intBlockedURLMsg = (short)comn.config.MESSAGES.Message_WebDisplay;
                else if (rbPrompt.Checked)
                    intBlockedURLMsg = (short)comn.config.MESSAGES.Message_MessageBox;
                else if (rbWeb.Checked)
                    intBlockedURLMsg = (short)comn.config.MESSAGES.Message_WebSpecificPage;

                // Only rbAppNone changes the application default; rbAppPrompt keeps
                // Message_AppMessageBox.
                if (rbAppNone.Checked)
                    intBypassAppMsg = (short)comn.config.MESSAGES.None;

                // The message texts and URL are trimmed before saving, so leading or trailing
                // spaces and line breaks typed into the multiline boxes are not stored.
                m_objSettings.UpdateGroupMessages(txtappMessage.Text.Trim(), txtBlockedMessage.Text.Trim(), txtURL.Text.Trim(), intBlockedURLMsg, intBypassAppMsg, this.m_intGroupID);
                // The two list views are passed as they are, so the stored ports and bypass
                // entries come from their current rows.
                m_objSettings.applyPorts(lvwPorts, this.m_intGroupID);
                m_objSettings.applyBypassExes(lvwApplication, this.m_intGroupID);
                m_objSettings.UpdateGroupFilterSettings(intImageFilter, intStyleFilter, intDownloadFilter, intVideoFilter, intAudioFilter, intPortsAlways, this.m_intGroupID);
                m_objSettings.UpdateShutdownOptions(System.Convert.ToInt32(this.nudSeconds.Value), this.txtShtMsg.Text.Trim(), this.m_intGroupID);
                // Sent last, after all database writes. The message is built by
                // dataProcess.getSettingsData from the group id and the fixed second argument "0".
                comn.func.Send(comn.config.g_sktConsole, BrowseControl.cls.dataProcess.getSettingsData(this.m_intGroupID.ToString(), "0"));            
            }
            catch (Exception ex)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                // Either of these two HRESULT values is handled as the group having been removed:
                // the user is told and the form closes. Other errors show the code and message,
                // and Apply is enabled again.
                if (Marshal.GetHRForException(ex) == -2147467262 || Marshal.GetHRForException(ex) == -2147024809)
                {
                    System.Windows.Forms.MessageBox.Show("The group/computer you are trying to access is removed...! Please refresh the console.", BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
                    this.Close();
                }
                else
                {
                    System.Windows.Forms.MessageBox.Show(Marshal.GetHRForException(ex) + ": " + ex.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);                
                    btnApply.Enabled = true;
                }
            }
            finally
            {
                btnOk.Focus(); //to remove the focus from textboxes
            }

        }

        /// <summary>
        /// Drops every apostrophe keystroke. Enter triggers an immediate Apply instead of adding a
        /// new line in this multiline box. Because btnApply_Click is called directly, Enter saves
        /// even when Apply is disabled.
        /// </summary>
        private void txtBlockedMessage_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            if (e.KeyChar.ToString() == "'")
            { e.Handled = true; }
            else if (e.KeyChar == '\r')
            {
                System.EventArgs noEvent = new EventArgs();
                e.Handled = true;
                this.btnApply_Click(sender, noEvent);
            }
        }

        /// <summary>
        /// Same keystroke rules for the application message: apostrophes are dropped and Enter
        /// saves at once.
        /// </summary>
        private void txtappMessage_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {

            if (e.KeyChar.ToString() == "'")
            { e.Handled = true; }
            else if (e.KeyChar == '\r')
            {
                System.EventArgs noEvent = new EventArgs();
                e.Handled = true;
                this.btnApply_Click(sender, noEvent);
            }
        }

        /// <summary>
        /// Any edit, including text set by settingsMsg during load, marks the form as changed.
        /// settingsMsg resets the flag once loading is done.
        /// </summary>
        private void txtBlockedMessage_TextChanged(object sender, System.EventArgs e)
        {
            this.btnApply.Enabled = true;
        }

        private void txtappMessage_TextChanged(object sender, System.EventArgs e)
        {
            this.btnApply.Enabled = true;
        }

        /// <summary>
        /// Validates the port box and appends a row to the Ports list; nothing is saved until
        /// Apply. The checks run in this order: empty box, 20-row limit, range 1 to 65535, then
        /// duplicate.
        /// </summary>
        private void btnAdd_Click(object sender, System.EventArgs e)
        {

            try
            {
                // Only an exactly empty box is caught here. Any other text that is not a whole
                // number makes Convert.ToInt32 throw, and the catch below shows the exception
                // message.
                if (txtPortNo.Text == "")
                {
                    System.Windows.Forms.MessageBox.Show("Please enter the port number to blocked!", BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                    return;
                }

                // At most 20 ports are allowed; with 20 rows the add is refused.
                if (this.lvwPorts.Items.Count < 20)
                {
                    int intPort = 0;
                    System.Windows.Forms.ListViewItem ListItem = null;
                    intPort = System.Convert.ToInt32(this.txtPortNo.Text.Trim());
                    // txtPortNo holds up to five digits, so values up to 99999 reach this test.
                    // For example, 70000 and 0 are both rejected here.
                    if (intPort > 65535 || intPort < 1)
                    {
                        System.Windows.Forms.MessageBox.Show("Port Number should be in the range 1 and 65535.", BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                        return;
                    }

                    //check if the port is already selected
                    if (this.checkPortInList(intPort))
                    {
                        System.Windows.Forms.MessageBox.Show("The Port Number is already blocked.", BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                        this.txtPortNo.Focus();
                        this.txtPortNo.SelectAll();
                        return;
                    }

                    // The row text is the parsed number, so typing 080 adds 80. checkPortInList
                    // compares in that same form.
                    ListItem = lvwPorts.Items.Add(intPort.ToString());
                    // The port type is whatever text is in the combo, chosen or typed (up to 30
                    // characters), and may be empty.
                    ListItem.SubItems.Add(this.cmbPortType.Text.Trim());
                    // Needs a selected filter type; with no selection SelectedItem is null, this
                    // line throws, and the catch shows the message.
                    ListItem.SubItems.Add(CmbFilterType.SelectedItem.ToString());
                    this.setListWidth();
                    btnApply.Enabled = true;
                    this.txtPortNo.Text = "";
                    this.cmbPortType.Text = "";
                }
                else
                {
                    System.Windows.Forms.MessageBox.Show("Maximum no. of ports can be filtered is 20", BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                    return;
                }
            }
            catch (Exception oException)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(oException.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Case-insensitive scan of the Bypass list's first column, so NOTEPAD.EXE and notepad.exe
        /// count as the same entry. It stops at the first match.
        /// </summary>
        private bool checkExeInList(string strEXE)
        {
            bool blnFlag = false;
            try
            {
                foreach (System.Windows.Forms.ListViewItem litem in this.lvwApplication.Items)
                {
                    if (litem.Text.ToUpper() == strEXE.ToUpper())
                    {
                        blnFlag = true;
                        return blnFlag;
                    }
                }
            }
            catch (Exception oException)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw oException;
            }

            return blnFlag;
        }

        /// <summary>
        /// Compares intPort.ToString() exactly against each row's first column, so a match needs
        /// the same digits with no leading zeros. Rows added by btnAdd_Click always have that form.
        /// </summary>
        private bool checkPortInList(int intPort)
        {
            bool blnFlag = false;
            try
            {
                foreach (System.Windows.Forms.ListViewItem litem in this.lvwPorts.Items)
                {
                    if (litem.Text == intPort.ToString())
                    {
                        blnFlag = true;
                        return blnFlag;
                    }
                }
            }
            catch (Exception oException)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw oException;
            }
            return blnFlag;
        }

        /// <summary>
        /// Lets digits and control characters such as Backspace through. Every other typed
        /// character is swallowed by setting Handled.
        /// </summary>
        private void txtPortNo_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            try
            {
                if (Char.IsDigit(e.KeyChar) || Char.IsControl(e.KeyChar))
                {
                    e.Handled = false;
                }
                else
                {
                    e.Handled = true;
                }
            }
            catch (Exception oException)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(oException.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Removes the selected rows from the list on the current tab after a Yes/No confirmation;
        /// the other tabs have no branch here. The rows leave only the list, and Apply later saves
        /// the list as it then stands.
        /// </summary>
        private void btnDelete_Click(object sender, System.EventArgs e)
        {
            try
            {
                if (TabSettings.SelectedTab == tabBypass)
                {
                    if (this.lvwApplication.SelectedItems.Count == 0)
                    {
                        System.Windows.Forms.MessageBox.Show("Select the exe to be removed.", BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                        return;
                    }

                    System.Windows.Forms.DialogResult ans = System.Windows.Forms.MessageBox.Show("Are you sure you want to remove the exe(s)?", BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question);
                    this.lvwApplication.Focus();
                    if (ans == System.Windows.Forms.DialogResult.Yes)
                    {
                        foreach (System.Windows.Forms.ListViewItem litem in this.lvwApplication.SelectedItems)
                        {
                            litem.Remove();
                        }
                        this.setListWidthBypass();
                        this.txtApp.Text = "";
                        this.txtDesc.Text = "";
                        btnApply.Enabled = true;
                    }
                }
                else if (TabSettings.SelectedTab == tabPort)
                {
                    if (this.lvwPorts.SelectedItems.Count == 0)
                    {
                        System.Windows.Forms.MessageBox.Show("Select the port to be removed.", BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                        return;
                    }

                    System.Windows.Forms.DialogResult ans = System.Windows.Forms.MessageBox.Show("Are you sure you want to remove the Port(s)?", BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question);
                    this.lvwPorts.Focus();
                    if (ans == System.Windows.Forms.DialogResult.Yes)
                    {
                        foreach (System.Windows.Forms.ListViewItem litem in this.lvwPorts.SelectedItems)
                        {
                            litem.Remove();
                        }
                        this.setListWidth();
                        this.txtPortNo.Text = "";
                        this.cmbPortType.Text = "";
                        this.CmbFilterType.Text = "";
                        btnApply.Enabled = true;
                    }
                }
            }
            catch (Exception oException)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(oException.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
            }           
        }

        /// <summary>
        /// Ctrl+A selects every port row. The Modifiers test is exact, so Ctrl+Shift+A does nothing
        /// here.
        /// </summary>
        private void lvwPorts_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            try
            {
                if (e.Modifiers == System.Windows.Forms.Keys.Control && e.KeyCode == System.Windows.Forms.Keys.A)
                {
                    foreach (System.Windows.Forms.ListViewItem i in lvwPorts.Items)
                    {
                        i.Selected = true;
                    }
                }
            }
            catch (Exception oException)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(oException.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Releasing the mouse over empty space clears the focused item's focus. Releasing it over
        /// a row changes nothing.
        /// </summary>
        private void lvwPorts_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            try
            {
                System.Windows.Forms.ListView sndrLview = (System.Windows.Forms.ListView)sender;
                System.Drawing.Point cp = new System.Drawing.Point(e.X, e.Y);
                System.Windows.Forms.ListViewItem dragToItem = sndrLview.GetItemAt(cp.X, cp.Y);
                if (dragToItem == null)
                {
                    if(sndrLview.FocusedItem != null)
                        sndrLview.FocusedItem.Focused = false;
                }
            }
            catch (Exception oException)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(oException.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Runs for every close path: OK, Cancel, Escape, the title bar, and Close calls from the
        /// error handlers. With Apply enabled there are unsaved changes, so the user may cancel the
        /// close. If the close goes ahead, the shared g_frmSett field is then cleared.
        /// </summary>
        private void frmSettings_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            try
            {
                if (btnApply.Enabled)
                {
                    System.Windows.Forms.DialogResult ans = System.Windows.Forms.MessageBox.Show("Are you sure you want to quit without applying the changes?", BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question);
                    if (ans == System.Windows.Forms.DialogResult.No)
                        e.Cancel = true;
                }
                if (!e.Cancel)
                    comn.config.g_frmSett = null;
            }
            catch (Exception oException)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(oException.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Adds the twelve port-type names that getPortNo knows. Each name here must match a case
        /// label there for a default port to be filled in.
        /// </summary>
        private void FillCombo()
        {
            try
            {
                this.cmbPortType.Items.Add("FTP");
                this.cmbPortType.Items.Add("HTTP");
                this.cmbPortType.Items.Add("HTTPS");
                this.cmbPortType.Items.Add("ICQ");
                this.cmbPortType.Items.Add("IRC");
                this.cmbPortType.Items.Add("NEWS");
                this.cmbPortType.Items.Add("MSN");
                this.cmbPortType.Items.Add("POP3");
                this.cmbPortType.Items.Add("SMTP");
                this.cmbPortType.Items.Add("SOCKS");
                this.cmbPortType.Items.Add("Telnet");
                this.cmbPortType.Items.Add("Yahoo");
            }
            catch (Exception oException)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw oException;
            }
        }

        /// <summary>
        /// Fills the port box with the default port for the chosen type, for example 443 for HTTPS
        /// and 1080 for SOCKS. It then focuses and selects the box so the user can overtype it. A
        /// type with no case label leaves the box unchanged. With no selection, SelectedItem is
        /// null and this throws; cmbPortType_SelectedIndexChanged reports the error.
        /// </summary>
        private void getPortNo()
        {
            try
            {
                switch (this.cmbPortType.SelectedItem.ToString())
                {
                    case "FTP":
                        this.txtPortNo.Text = "21";
                        break;
                    case "HTTP":
                        this.txtPortNo.Text = "80";
                        break;
                    case "HTTPS":
                        this.txtPortNo.Text = "443";
                        break;
                    case "ICQ":
                        this.txtPortNo.Text = "1020";
                        break;
                    case "IRC":
                        this.txtPortNo.Text = "194";
                        break;
                    case "NEWS":
                        this.txtPortNo.Text = "119";
                        break;
                    case "MSN":
                        this.txtPortNo.Text = "1863";
                        break;
                    case "POP3":
                        this.txtPortNo.Text = "110";
                        break;
                    case "SMTP":
                        this.txtPortNo.Text = "25";
                        break;
                    case "SOCKS":
                        this.txtPortNo.Text = "1080";
                        break;
                    case "Telnet":
                        this.txtPortNo.Text = "23";
                        break;
                    case "Yahoo":
                        this.txtPortNo.Text = "5050";
                        break;
                }
                this.txtPortNo.Focus();
                this.txtPortNo.SelectAll();
            }
            catch (Exception oException)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw oException;
            }
        }

        /// <summary>
        /// Copies the clicked row back into the three editors. Click carries no coordinates, so the
        /// current screen mouse position is converted to list coordinates to find the row.
        /// </summary>
        private void lvwPorts_Click(object sender, System.EventArgs e)
        {
            System.Windows.Forms.ListView sndrLview = (System.Windows.Forms.ListView)sender;
            System.Windows.Forms.ListViewItem dragToItem = null;
            System.Drawing.Point cp = sndrLview.PointToClient(new System.Drawing.Point(System.Windows.Forms.Control.MousePosition.X, System.Windows.Forms.Control.MousePosition.Y));
            try
            {
                dragToItem = sndrLview.GetItemAt(cp.X, cp.Y);
                if (dragToItem != null)
                {
                    this.cmbPortType.Text = dragToItem.SubItems[1].Text;
                    this.CmbFilterType.Text = dragToItem.SubItems[2].Text;
                    this.txtPortNo.Text = dragToItem.Text;
                }
            }
            catch (Exception oException)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(oException.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Clicking the current sort column flips between ascending and descending; clicking
        /// another column makes it the sort column, ascending. Example: two clicks on Port Type
        /// sort it ascending, then descending.
        /// </summary>
        private void lvwPorts_ColumnClick(object sender, System.Windows.Forms.ColumnClickEventArgs e)
        {
            System.Windows.Forms.ListView sndrLview = (System.Windows.Forms.ListView)sender;
            try
            {

                // Determine if clicked column is already the column that is being sorted.
                if (e.Column == m_lvwColumnSorter.SortColumn)
                {
                    // Reverse the current sort direction for this column.
                    if (m_lvwColumnSorter.Order == System.Windows.Forms.SortOrder.Ascending)
                    {
                        m_lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Descending;
                    }
                    else
                    {
                        m_lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending;
                    }
                }
                else
                {
                    // Set the column number that is to be sorted; default to ascending.
                    m_lvwColumnSorter.SortColumn = e.Column;
                    m_lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending;
                }

                // Perform the sort with these new sort options.
                sndrLview.Sort();
            }
            catch (Exception oException)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(oException.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Every selection change fills in the default port number through getPortNo.
        /// </summary>
        private void cmbPortType_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            try
            {
                this.getPortNo();
            }
            catch (Exception oException)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(oException.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Remove is enabled only on the two list tabs, Port/Proxy and Bypass. It is disabled on
        /// General, Filter and Shutdown.
        /// </summary>
        private void TabSettings_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            try
            {
                if (TabSettings.SelectedTab == tabGeneral || TabSettings.SelectedTab == tabFilter || TabSettings.SelectedTab == tabShutdown)
                    this.btnDelete.Enabled = false;
                else
                    this.btnDelete.Enabled = true;
            }
            catch (Exception oException)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(oException.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// KeyPreview lets the form see Escape first, so Escape closes the dialog from any control.
        /// FormClosing still asks about unsaved changes.
        /// </summary>
        private void frmSettings_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            if (e.KeyCode == System.Windows.Forms.Keys.Escape)
                this.Close();
        }

        /// <summary>
        /// Ctrl+A selects the whole message, and Handled stops further processing of the key.
        /// </summary>
        private void txtBlockedMessage_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            if (e.Control && e.KeyCode == System.Windows.Forms.Keys.A)
            {
                e.Handled = true;
                this.txtBlockedMessage.SelectAll();
            }
        }

        /// <summary>
        /// Same Ctrl+A handling for the application message box.
        /// </summary>
        private void txtappMessage_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            if (e.Control && e.KeyCode == System.Windows.Forms.Keys.A)
            {
                e.Handled = true;
                this.txtappMessage.SelectAll();
            }
        }

        /// <summary>
        /// Same Ctrl+A handling for the port box.
        /// </summary>
        private void txtPortNo_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            if (e.Control && e.KeyCode == System.Windows.Forms.Keys.A)
            {
                e.Handled = true;
                this.txtPortNo.SelectAll();
            }
        }

        /// <summary>
        /// Cancel only closes the form. FormClosing asks first if there are unsaved changes, and
        /// answering Yes discards them.
        /// </summary>
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            this.Close();
        }

        private void chkBlockImages_CheckedChanged(object sender, System.EventArgs e)
        {
            this.btnApply.Enabled = true;
        }

        private void chkBlockDownload_CheckedChanged(object sender, System.EventArgs e)
        {
            this.btnApply.Enabled = true;
        }

        private void chkBlockPort_CheckedChanged(object sender, System.EventArgs e)
        {
            this.btnApply.Enabled = true;
        }

        private void chkURL_CheckedChanged(object sender, System.EventArgs e)
        {
            this.btnApply.Enabled = true;
        }

        private void chkApp_CheckedChanged(object sender, System.EventArgs e)
        {
            this.btnApply.Enabled = true;
        }

        /// <summary>
        /// Adds the typed name and description as a Bypass row after three checks: the name is not
        /// blank, there are fewer than intBypassExeCount rows, and there is no case-insensitive
        /// duplicate. The name is trimmed, but the description is stored as typed. Nothing is saved
        /// until Apply.
        /// </summary>
        private void btnBypassAdd_Click(object sender, System.EventArgs e)
        {
            try
            {
                if (txtApp.Text.Trim() == "")
                {
                    System.Windows.Forms.MessageBox.Show("Please enter the exe name to be bypassed!", BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                    return;
                }

                if (this.lvwApplication.Items.Count < intBypassExeCount)
                {
                    System.Windows.Forms.ListViewItem ListItem;
                    string strEXE = txtApp.Text.Trim();
                    if (this.checkExeInList(strEXE))
                    {
                        System.Windows.Forms.MessageBox.Show("The exe is already bypassed.", BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                        this.txtApp.Focus();
                        this.txtApp.SelectAll();
                        return;
                    }

                    ListItem = lvwApplication.Items.Add(strEXE);
                    ListItem.SubItems.Add(this.txtDesc.Text);
                    this.setListWidthBypass();
                    btnApply.Enabled = true;
                    this.txtApp.Text = "";
                    this.txtDesc.Text = "";
                    this.txtApp.Focus();
                }
                else
                {
                    System.Windows.Forms.MessageBox.Show("Maximum no. of Exes can be bypassed is " + intBypassExeCount.ToString(), BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                    return;
                }
            }
            catch (Exception oException)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(oException.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Ctrl+A selects every Bypass row, with the same exact modifier test as the Ports list.
        /// </summary>
        private void lvwApplication_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            if (e.Modifiers == System.Windows.Forms.Keys.Control && e.KeyCode == System.Windows.Forms.Keys.A)
            {
                foreach (System.Windows.Forms.ListViewItem i in lvwApplication.Items)
                {
                    i.Selected = true;
                }
            }
        }

        /// <summary>
        /// Releasing the mouse over empty space clears the focused item's focus, as in the Ports
        /// list.
        /// </summary>
        private void lvwApplication_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            System.Windows.Forms.ListView sndrLview = (System.Windows.Forms.ListView)sender;
            System.Drawing.Point cp = new System.Drawing.Point(e.X, e.Y);
            System.Windows.Forms.ListViewItem dragToItem = sndrLview.GetItemAt(cp.X, cp.Y);
            if (dragToItem == null)
            {
                if (sndrLview.FocusedItem != null)
                    sndrLview.FocusedItem.Focused = false;
            }
        }

        /// <summary>
        /// Same toggle logic as the Ports header click. It uses its own sorter object, attached to
        /// the Bypass list on the first header click, so the two lists keep separate sort state.
        /// </summary>
        private void lvwApplication_ColumnClick(object sender, System.Windows.Forms.ColumnClickEventArgs e)
        {
            System.Windows.Forms.ListView sndrLview = (System.Windows.Forms.ListView)sender;
            try
            {
                BrowseControl.cls.ListViewColumnSorter objSorter = sndrLview.ListViewItemSorter as BrowseControl.cls.ListViewColumnSorter;
                if (objSorter == null)
                {
                    objSorter = new BrowseControl.cls.ListViewColumnSorter();
                    sndrLview.ListViewItemSorter = objSorter;
                }

                // Determine if clicked column is already the column that is being sorted.
                if (e.Column == objSorter.SortColumn)
                {
                    // Reverse the current sort direction for this column.
                    if (objSorter.Order == System.Windows.Forms.SortOrder.Ascending)
                    {
                        objSorter.Order = System.Windows.Forms.SortOrder.Descending;
                    }
                    else
                    {
                        objSorter.Order = System.Windows.Forms.SortOrder.Ascending;
                    }
                }
                else
                {
                    // Set the column number that is to be sorted; default to ascending.
                    objSorter.SortColumn = e.Column;
                    objSorter.Order = System.Windows.Forms.SortOrder.Ascending;
                }

                // Perform the sort with these new sort options.
                sndrLview.Sort();
            }
            catch (Exception oException)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(oException.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Copies the clicked Bypass row into the name and description boxes. The current mouse
        /// position is mapped into list coordinates to find the row.
        /// </summary>
        private void lvwApplication_Click(object sender, System.EventArgs e)
        {
            System.Windows.Forms.ListView sndrLview = (System.Windows.Forms.ListView)sender;
            System.Windows.Forms.ListViewItem dragToItem = null;
            System.Drawing.Point cp = sndrLview.PointToClient(new System.Drawing.Point(System.Windows.Forms.Control.MousePosition.X, System.Windows.Forms.Control.MousePosition.Y));
            try
            {
                dragToItem = sndrLview.GetItemAt(cp.X, cp.Y);
                if (dragToItem != null)
                {
                    this.txtApp.Text = dragToItem.Text;
                    this.txtDesc.Text = dragToItem.SubItems[1].Text;
                }
            }
            catch (Exception oException)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(oException.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Any checkbox change in the filter tree marks the form as changed.
        /// </summary>
        private void tvwOptions_AfterCheck(object sender, System.Windows.Forms.TreeViewEventArgs e)
        {
            btnApply.Enabled = true;
        }

        /// <summary>
        /// Opens help near the link. The position is the form's position plus the link's position
        /// plus fixed offsets of 20 and 129. Example: a form at (100, 200) and the link at (6, 179)
        /// give (126, 508).
        /// </summary>
        private void lnkHelp_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
        {
            System.Drawing.Point pt = this.Location;
            comn.func.showHelp(pt.X + lnkHelp.Location.X + 20, this.Location.Y + lnkHelp.Location.Y + 129, this);
        }

        /// <summary>
        /// Enter in the name box adds the row, like the Add button.
        /// </summary>
        private void txtApp_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            if (e.KeyChar == '\r')
            {
                System.EventArgs noEvent = new EventArgs();
                e.Handled = true;
                this.btnBypassAdd_Click(sender, noEvent);
            }
        }

        /// <summary>
        /// Enter in the description box also adds the row, using the name typed beside it.
        /// </summary>
        private void txtDesc_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            if (e.KeyChar == '\r')
            {
                System.EventArgs noEvent = new EventArgs();
                e.Handled = true;
                this.btnBypassAdd_Click(sender, noEvent);
            }
        }

        /// <summary>
        /// A change to the shutdown delay marks the form as changed.
        /// </summary>
        private void nudSeconds_ValueChanged(object sender, System.EventArgs e)
        {
            btnApply.Enabled = true;
        }

        /// <summary>
        /// A change to the shutdown message marks the form as changed.
        /// </summary>
        private void txtShtMsg_TextChanged(object sender, System.EventArgs e)
        {
            btnApply.Enabled = true;
        }

        /// <summary>
        /// Popup, browser and message-box modes all use the message text, so the text box is
        /// enabled and the URL box disabled. The handler also runs when this button is unchecked,
        /// and it switches Apply on then too.
        /// </summary>
        private void rbPopup_CheckedChanged(object sender, System.EventArgs e)
        {
            this.txtBlockedMessage.Enabled = true;
            this.txtURL.Enabled = false;
            btnApply.Enabled = true;
        }

        /// <summary>
        /// Browser display uses the message text, like the popup, so the same controls are enabled.
        /// </summary>
        private void rbParent_CheckedChanged(object sender, System.EventArgs e)
        {
            this.txtBlockedMessage.Enabled = true;
            this.txtURL.Enabled = false;
            btnApply.Enabled = true;
        }

        /// <summary>
        /// Message-box mode also uses the message text, not the URL.
        /// </summary>
        private void rbPrompt_CheckedChanged(object sender, System.EventArgs e)
        {
            this.txtBlockedMessage.Enabled = true;
            this.txtURL.Enabled = false;
            btnApply.Enabled = true;
        }

        /// <summary>
        /// None shows nothing, so both the message text and the URL are disabled. Their contents
        /// stay and are still saved by Apply.
        /// </summary>
        private void rbNone_CheckedChanged(object sender, System.EventArgs e)
        {
            this.txtURL.Enabled = false;
            this.txtBlockedMessage.Enabled = false;
            btnApply.Enabled = true;
        }

        /// <summary>
        /// The application message is editable only in message-box mode.
        /// </summary>
        private void rbAppPrompt_CheckedChanged(object sender, System.EventArgs e)
        {
            this.txtappMessage.Enabled = true;
            btnApply.Enabled = true;
        }

        /// <summary>
        /// With no application message, the text box is disabled, but its text is still saved by
        /// Apply.
        /// </summary>
        private void rbAppNone_CheckedChanged(object sender, System.EventArgs e)
        {
            this.txtappMessage.Enabled = false;
            btnApply.Enabled = true;
        }

        /// <summary>
        /// Lets the user pick one or more executables and adds a Bypass row for each. The row name
        /// is the version resource's OriginalFilename, failing that the checksum from getCheckSum,
        /// and failing that the bare file name. The description is FileDescription or, if that is
        /// blank, the bare file name. Files whose name comes out empty or contains an apostrophe
        /// are skipped silently, and so are duplicates.
        /// </summary>
        private void btnBrowse_Click(object sender, EventArgs e)
        {
            try
            {
                this.OFD.Filter = "Executables|*.exe;*.scr;*.com|All files|*.*";
                this.OFD.Title = "Select Executable Files";
                this.OFD.Multiselect = true;
                if (this.OFD.ShowDialog() != System.Windows.Forms.DialogResult.OK)
                    return;

                System.Diagnostics.FileVersionInfo objExeInfo = null;
                string strProductTitle = null;
                string strActualFileName = null;
                string strFullFilePath = null;
                System.Windows.Forms.ListViewItem ListItem;
                foreach (string s in this.OFD.FileNames)
                {    
                    if (s != "")
                    {
                        try
                        {
                            objExeInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(s);
                            strActualFileName = objExeInfo.OriginalFilename;
                            strFullFilePath = objExeInfo.FileName;
                            // Keeps only the part after the last backslash; for example,
                            // C:\Tools\app.exe becomes app.exe.
                            if (strFullFilePath != null && strFullFilePath.Trim() != "" && strFullFilePath.Contains("\\"))
                            {
                                strFullFilePath = strFullFilePath.Substring(strFullFilePath.LastIndexOf("\\") + 1);
                            }
                            // Without an OriginalFilename in the version resource the checksum is
                            // tried. If that is empty too, the bare file name is used.
                            if (strActualFileName == null || strActualFileName.Trim() == "")
                            {
                                //try to get the checksum of the files
                                strActualFileName = getCheckSum(strFullFilePath);
                            }
                            if (strActualFileName == null || strActualFileName.Trim() == "")
                            {
                                strActualFileName = strFullFilePath;
                            }
                            strProductTitle = objExeInfo.FileDescription;
                            if (strProductTitle == null)
                            {
                                strProductTitle = strFullFilePath;
                            }
                            else
                            {
                                if (strProductTitle.Trim() == "")
                                {
                                    strProductTitle = strFullFilePath;
                                }
                            }
                        }
                        catch (Exception)
                        {
                            // A file whose version information cannot be read gets empty strings,
                            // and the empty-name test below then skips it without a message.
                            strActualFileName = "";
                            strProductTitle = "";
                        }
                        finally
                        {
                            this.OFD.Reset();
                        }

                        if (strActualFileName != null)
                        {
                            // Names and titles longer than 100 characters are cut to their first
                            // 99; a 120-character title, for example, keeps 99.
                            if (strActualFileName.Length > 100)
                            {
                                strActualFileName = strActualFileName.Substring(0, 99);
                            }
                            if (strProductTitle.Length > 100)
                            {
                                strProductTitle = strProductTitle.Substring(0, 99);
                            }
                            // Empty names and names containing an apostrophe are not added.
                            if (strActualFileName != "" && strActualFileName.IndexOf("'") == -1)
                            {
                                // The limit is checked per file. Once the list holds
                                // intBypassExeCount rows, a message is shown and the remaining
                                // selected files are not processed, while the files already added
                                // stay.
                                if (this.lvwApplication.Items.Count < intBypassExeCount)
                                {
                                    // A duplicate, compared case-insensitively, is skipped without
                                    // any message.
                                    if (!this.checkExeInList(strActualFileName))
                                    {
                                        ListItem = lvwApplication.Items.Add(strActualFileName);
                                        ListItem.SubItems.Add(strProductTitle);
                                        this.setListWidthBypass();
                                        btnApply.Enabled = true;
                                        this.txtApp.Text = "";
                                        this.txtDesc.Text = "";
                                        this.btnBrowse.Focus();
                                    }
                                }
                                else
                                {
                                    System.Windows.Forms.MessageBox.Show("Maximum no. of Exes can be bypassed is " + intBypassExeCount.ToString(), BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                                    return;
                                }
                            }
                        }
                    }
                    strActualFileName = "";
                    strProductTitle = "";
                }
            }
            catch (Exception oException)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(oException) + ": " + oException.Message + Environment.NewLine + oException.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(oException.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Declares the Windows imagehlp function that maps a PE file and returns two checksums:
        /// the one stored in its header (HeaderSum) and a freshly computed one (checksum). The ANSI
        /// entry point is bound explicitly.
        /// </summary>
        [DllImport("imagehlp.dll", EntryPoint = "MapFileAndCheckSumA", CharSet = System.Runtime.InteropServices.CharSet.Ansi, SetLastError = true, ExactSpelling = true)]
        static extern int MapFileAndCheckSum(string Filename, ref long HeaderSum, ref long checksum);

        /// <summary>
        /// Return codes of MapFileAndCheckSum. Only CHECKSUM_SUCCESS is tested, and any other
        /// result yields an empty string.
        /// </summary>
        private const long CHECKSUM_SUCCESS = 0;
        private const long CHECKSUM_OPEN_FAILURE = 1;
        private const long CHECKSUM_MAP_FAILURE = 2;
        private const long CHECKSUM_MAPVIEW_FAILURE = 3;
        private const long CHECKSUM_UNICODE_FAILURE = 4;

        /// <summary>
        /// Returns the computed checksum as decimal text. It returns an empty string when the call
        /// reports anything but success or throws, for example when the library or entry point
        /// cannot be loaded. An empty result makes btnBrowse_Click fall back to the file name.
        /// </summary>
        private string getCheckSum(string strFilePath)
        {
            string strCheckSum = "";
            long HeaderSum = 0;
            long RealSum = 0;
            try
            {
                if (MapFileAndCheckSum(strFilePath, ref HeaderSum, ref RealSum) == CHECKSUM_SUCCESS)
                {
                    // RealSum, the recomputed value, is used rather than the header value.
                    strCheckSum = RealSum.ToString();
                }
            }
            catch (Exception)
            {
                strCheckSum = "";
            }
            return strCheckSum;
        }

        private void rbWeb_CheckedChanged(object sender, System.EventArgs e)
        {
            this.txtURL.Enabled = true;
            if (rbWeb.Checked & txtURL.Text.Trim() == "")
                txtURL.Text = "http://";
            this.txtBlockedMessage.Enabled = false;
            btnApply.Enabled = true;
        }

        /// <summary>
        /// Any URL edit marks the form as changed.
        /// </summary>
        private void txtURL_TextChanged(object sender, System.EventArgs e)
        {
            if (!btnApply.Enabled)
                this.btnApply.Enabled = true;
        }

        /// <summary>
        /// Enter in the URL box saves at once, like Enter in the message boxes. Unlike them,
        /// apostrophes are not filtered here.
        /// </summary>
        private void txtURL_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            if (e.KeyChar == '\r')
            {
                System.EventArgs noEvent = new EventArgs();
                e.Handled = true;
                this.btnApply_Click(sender, noEvent);
            }
        }
    }
}
