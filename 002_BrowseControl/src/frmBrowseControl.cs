/*
 * Declares the main console window as a partial Windows Forms class that holds the tree and list
 * controls, the menus, toolbars, context menus, status bars and image lists, along with the helper
 * objects and the selection, drag and window state its handlers share. Beside these fields sit
 * native user32 calls: SendMessage with an LVBKIMAGE record can give the list view a background
 * image through LVM_SETBKIMAGE, FindWindow looks up a top-level window, and DestroyIcon releases
 * icon handles. The constructor only calls InitializeComponent, so every control field is set once
 * the form is built, while the helper objects already exist from their field initializers.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Runtime.InteropServices;

namespace BrowseControl
{
	public partial class frmBrowseControl : Form
	{

		/// <summary>
		/// Base of the Win32 list-view message range. The list-view messages are offsets from this
		/// value, so it has to match the native header exactly.
		/// </summary>
		private const System.Int32 LVM_FIRST = 0x1000;
		/// <summary>
		/// Message that sets a list view's background image, in its wide-string form. With LVM_FIRST
		/// at 0x1000 it works out to 0x1000 + 138 = 0x108A. It is sent with an LVBKIMAGE passed by
		/// reference as lParam.
		/// </summary>
		private const System.Int32 LVM_SETBKIMAGE = LVM_FIRST + 138;

		/// <summary>
		/// Flag for LVBKIMAGE.ulFlags saying the image comes from the string in pszImage and not
		/// from the bitmap handle in hbm.
		/// </summary>
		private const int LVBKIF_SOURCE_URL = 0x00000002;
		/// <summary>
		/// Style flag of zero: the image is drawn once, placed by the x and y offset percentages.
		/// Because it is zero, OR-ing it into ulFlags changes nothing, so it only documents intent.
		/// </summary>
		private const int LVBKIF_STYLE_NORMAL = 0x00000000;

		/// <summary>
		/// Style flag that repeats the image across the whole list view. It is OR-ed with a source
		/// flag; for example, 0x02 | 0x10 gives 0x12 for a tiled image loaded from a path.
		/// </summary>
		private const int LVBKIF_STYLE_TILE = 0x00000010;


		/// <summary>
		/// Frees a native icon handle. Handles made through unmanaged calls are not freed by the
		/// garbage collector, so each one must be passed here exactly once, and never used again
		/// afterwards.
		/// </summary>
		[DllImport("user32", EntryPoint = "DestroyIcon")]

		private static extern bool DestroyIcon(IntPtr hIcon);


		/// <summary>
		/// Returns the handle of a top-level window that matches a class name and/or a title, or
		/// IntPtr.Zero when there is no match. Passing null for either argument means that field is
		/// not used to match.
		/// </summary>
		[DllImport("user32", EntryPoint = "FindWindow", CharSet = CharSet.Auto)]
		private static extern IntPtr FindWindow(string lpClassName, string lpWindowName);



		/// <summary>
		/// Helper objects from the cls namespace. The form creates and owns them as field
		/// initializers, so they exist before InitializeComponent runs and stay alive as long as
		/// the form does.
		/// </summary>
		cls.schSettings objSHset = new cls.schSettings();
		cls.registration g_objReg = new cls.registration();
		cls.block m_objBlock = new cls.block();
		/// <summary>
		/// Public integer that code outside the class can read or set. Nothing shown here gives it
		/// a value, so it starts at 0.
		/// </summary>
		public int myIndex;
		/// <summary>
		/// Flags that start false. blnDrag is meant to be true only while an item is being dragged,
		/// so handlers that read it must reset it when the drag ends or is cancelled.
		/// </summary>
		private bool childFlag = false;
		private bool blnDrag = false;
		/// <summary>
		/// Tree node and list item that the form keeps between events. Both start as null, so any
		/// code that reads them has to cope with null until they are assigned.
		/// </summary>
		private TreeNode nodMyNode;
		private ListViewItem myitem;
		/// <summary>
		/// Two cursor fields that start as null. If they ever hold cursors loaded from native
		/// resources, those cursors should be disposed when the form closes.
		/// </summary>
		private Cursor Cur;
		private Cursor Cur2;
		/// <summary>
		/// Public sort settings that other code can read or set. blnTreeSort starts false and
		/// intListSort starts at 0.
		/// </summary>
		public bool blnTreeSort = false;
		public short intListSort = 0;
		/// <summary>
		/// Saved window height, width, top and left, in pixels. All four start at 0, so a restore
		/// that runs before they are recorded would give a zero-sized window at the screen origin.
		/// </summary>
		private int m_WndHeight;
		private int m_WndWidth;
		private int m_WndTop;
		private int m_WndLeft;
		/// <summary>
		/// Image for menu node entries. It starts as null until code assigns it.
		/// </summary>
		private Image m_icoMnuNode;
		/// <summary>
		/// Column sorter for the list view. It starts as null, so it has to be created and attached
		/// before any column-click sort can use it.
		/// </summary>
		private cls.ListViewColumnSorter m_lvwColumnSorter;
		/// <summary>
		/// Tree node kept as the current selection for later handlers; null until one is assigned.
		/// </summary>
		private TreeNode m_SelNode;
		/// <summary>
		/// 64-bit holder, initially 0, for a numeric result.
		/// </summary>
		private long lR;
		/// <summary>
		/// Lock bits for a computer, floppy, CD and USB. The values 1, 2, 4 and 8 each set a
		/// different single bit, so they can be combined in one mask and each one tested alone. For
		/// example, 1 | 8 = 9 means the computer and USB locks, and 9 &amp; 4 = 0 shows the CD lock
		/// is not set.
		/// </summary>
		private short m_INTCOMPUTERLOCK = 1;
		private short m_INTFLOPPYLOCK = 2;
		private short m_cINTCDLOCK = 4;
		private short m_cINTUSBLOCK = 8;
		/// <summary>
		/// Rectangle at the origin with zero width and height, so it covers no pixels until it is
		/// given a real size.
		/// </summary>
		private Rectangle highlightRect = new Rectangle(0, 0, 0, 0);

		/// <summary>
		/// Container for non-control components, such as the timer and image lists, so they are
		/// disposed along with the form.
		/// </summary>
		private System.ComponentModel.IContainer components;
		private MenuStrip mnuMain;
		private ToolStripMenuItem mnuFile;
		private StatusStrip statusBC;
		private ToolStrip toolBC;
		private Splitter splitter1;
		/// <summary>
		/// Public so that code outside this class can fill, read or restyle the station list
		/// directly.
		/// </summary>
		public ListView lvwBC;
		private ToolStripMenuItem mnuFileDelete;
		private ToolStripSeparator toolStripSeparator1;
		private ToolStripMenuItem mnuFileRefresh;
		private ToolStripSeparator toolStripSeparator2;
		private ToolStripMenuItem mnuFileProperties;
		private ToolStripSeparator toolStripSeparator3;
		private ToolStripMenuItem mnuFileExit;
		private ToolStripMenuItem mnuView;
		private ToolStripMenuItem mnuViewLarge;
		private ToolStripMenuItem mnuViewSmall;
		private ToolStripMenuItem mnuViewList;
		private ToolStripMenuItem mnuViewDetails;
		private ToolStripSeparator toolStripSeparator4;
		private ToolStripMenuItem mnuViewRefresh;
		private ToolStripMenuItem mnuTools;
		private ToolStripMenuItem mnuToolsName;
		private ToolStripMenuItem mnuToolsInternet;
		private ToolStripMenuItem mnuToolsServices;
		private ToolStripSeparator toolStripSeparator5;
		private ToolStripSeparator toolStripSeparator6;
		private ToolStripMenuItem mnuToolsInternetON;
		private ToolStripMenuItem mnuToolsInternetOFF;
		/// <summary>
		/// Some menu items, toolbar buttons and status labels below are public rather than private,
		/// so other classes can enable, hide or relabel them. They are still created by
		/// InitializeComponent.
		/// </summary>
		public ToolStripMenuItem mnuToolsInternetSch;
		public ToolStripMenuItem mnuToolsTimer;
		private ToolStripSeparator toolStripSeparator7;
		public ToolStripMenuItem mnuToolsURLfilter;
		private ToolStripSeparator toolStripSeparator8;
		public ToolStripMenuItem mnuToolsApp;
		public ToolStripMenuItem mnuToolsAppSCH;
		private ToolStripSeparator toolStripSeparator9;
		private ToolStripMenuItem mnuToolsApply;
		private ToolStripMenuItem mnuToolsInherit;
		private ToolStripMenuItem mnuToolsClear;
		private ToolStripSeparator toolStripSeparator10;
		public ToolStripMenuItem mnuToolsGroupSettings;
		public ToolStripMenuItem mnuToolsClientSettings;
		private ToolStripMenuItem mnuToolsShutdown;
		private ToolStripMenuItem mnuToolsRestart;
		private ToolStripMenuItem mnuToolsBoot;
		private ToolStripSeparator toolStripSeparator12;
		private ToolStripMenuItem mnuToolsGSI;
		private ToolStripSeparator toolStripSeparator13;
		private ToolStripMenuItem mnuToolsBlockFloppy;
		private ToolStripMenuItem mnuToolsBlockCD;
		private ToolStripMenuItem mnuToolsBlockUSB;
		private ToolStripMenuItem mnuToolsLock;
		private ToolStripMenuItem mnuHelp;
		private ToolStripMenuItem mnuHelpUserGuide;
		private ToolStripSeparator toolStripSeparator16;
		private ToolStripMenuItem mnuHelpBCOnline;
		private ToolStripMenuItem mnuHelpPricing;
		private ToolStripMenuItem mnuHelpFAQ;
		private ToolStripSeparator toolStripSeparator17;
		private ToolStripMenuItem mnuHelpAbout;
		private ToolStripButton toolAddNew;
		private ToolStripButton toolRename;
		private ToolStripButton toolDelete;
		private ToolStripSeparator toolStripSeparator19;
		private ToolStripButton toolRefresh;
		private ToolStripSeparator toolStripSeparator20;
		private ToolStripDropDownButton toolInternet;
		private ToolStripButton toolSCH;
		private ToolStripButton toolTimer;
		private ToolStripSeparator toolStripSeparator21;
		private ToolStripButton toolURL;
		private ToolStripButton toolApp;
		public ToolStripButton toolAppSCH;
		private ToolStripSeparator toolStripSeparator22;
		private ToolStripButton toolGroupSettings;
		private ToolStripButton toolCopy;
		private ToolStripButton toolClientSettings;
		private ToolStripSeparator toolStripSeparator23;
		private ToolStripButton toolProperties;
		private ToolStripSeparator toolStripSeparator24;
		private ToolStripDropDownButton toolView;
		private ToolStripSeparator toolStripSeparator25;
		private ToolStripSeparator toolStripSeparator26;
		private ToolStripSeparator toolStripSeparator27;
		private ToolStripButton toolHelp;
		private ToolStripMenuItem mnuToolsStopService;
		private ToolStripMenuItem mnuToolsUnInstall;
		private ContextMenuStrip cmnuContext;
		private ToolStripMenuItem mnuName;
		private ToolStripMenuItem mnuServices;
		private ToolStripMenuItem mnuStopService;
		private ToolStripMenuItem mnuUninstall;
		private ToolStripSeparator toolStripSeparator28;
		private ToolStripMenuItem mnuShutdown;
		private ToolStripMenuItem mnuRestart;
		private ToolStripMenuItem mnuBoot;
		private ToolStripSeparator toolStripSeparator29;
		private ToolStripMenuItem mnuGSI;
		private ToolStripSeparator toolStripSeparator30;
		private ToolStripMenuItem mnuBlockFloppy;
		private ToolStripMenuItem mnuBlockCD;
		private ToolStripMenuItem mnuBlockUSB;
		private ToolStripMenuItem mnuLock;
		private ToolStripSeparator toolStripSeparator31;
		public ToolStripMenuItem mnuFileAddNew;
		private ToolStripMenuItem mnuInternet;
		private ToolStripMenuItem mnuInternetON;
		private ToolStripMenuItem mnuInternetOFF;
		private ToolStripMenuItem mnuInternetSCH;
		private ToolStripMenuItem mnuTimer;
		private ToolStripSeparator toolStripSeparator32;
		private ToolStripMenuItem mnuURLfilter;
		private ToolStripSeparator toolStripSeparator33;
		private ToolStripMenuItem mnuApp;
		private ToolStripMenuItem mnuAppSCH;
		private ToolStripSeparator toolStripSeparator34;
		private ToolStripMenuItem mnuApply;
		private ToolStripMenuItem mnuInherit;
		private ToolStripMenuItem mnuClear;
		private ToolStripSeparator toolStripSeparator35;
		private ToolStripMenuItem mnuGroupSettings;
		private ToolStripMenuItem mnuClientSettings;
		private ToolStripSeparator toolStripSeparator36;
		private ToolStripMenuItem mnuFileRename;
		private ToolStripSeparator toolStripSeparator37;
		private ToolStripMenuItem mnuAdd;
		private ToolStripMenuItem mnuDelete;
		private ToolStripMenuItem mnuRename;
		private ToolStripStatusLabel statusBuild;
		private ToolStripStatusLabel statusWWW;
		private ColumnHeader chAlias;
		private ColumnHeader chSystem;
		private ColumnHeader chGroup;
		private ColumnHeader chIP;
		private ColumnHeader chConStat;
		private ColumnHeader chInterStatus;
		/// <summary>
		/// Windows Forms timer. Its Tick events run on the UI thread, so a handler can update the
		/// controls directly, but it also blocks the window for as long as it runs.
		/// </summary>
		private Timer tmrStatus;
		private ToolStripMenuItem mnuToolInternetON;
		private ToolStripMenuItem mnuToolInternetOFF;
		private ToolStripMenuItem mnuCopy;
		private ToolStripMenuItem mnuProperties;
		private ContextMenuStrip cmnuTree;
		public ToolStripMenuItem mnuTreeAddNew;
		private ToolStripSeparator toolStripSeparator38;
		private ToolStripMenuItem mnuTreeRefresh;
		private ToolStripSeparator toolStripSeparator39;
		private ToolStripMenuItem mnuTreeSort;
		private ToolStripMenuItem mnuToolLarge;
		private ToolStripMenuItem mnuToolSmall;
		private ToolStripMenuItem mnuToolList;
		private ToolStripMenuItem mnuToolDetails;
		private ToolStripMenuItem mnuRefresh;
		private ToolStripSeparator toolStripSeparator40;
		public ToolStripMenuItem mnuFileLogout;
		public ToolStripButton toolLogout;
		public ToolStripMenuItem mnuAdvUsers;
		public ToolStripStatusLabel statusUnreg;
		private ContextMenuStrip cmnuLvw;
		private ToolStripMenuItem mnuListLarge;
		private ToolStripMenuItem mnuListSmall;
		private ToolStripMenuItem mnuListList;
		private ToolStripMenuItem mnuListDetails;
		private ToolStripSeparator toolStripSeparator41;
		private ToolStripMenuItem mnuListRefresh;
		private ImageList ilsUser;
		private ImageList ilsUserLarge;
		public ToolStripSeparator toolStripSeparator14;
		public ToolStripSeparator toolStripSeparator42;
		public ToolStripMenuItem mnuAdvRemote;
		public ToolStripMenuItem mnuGetClients;
		public ToolStripMenuItem mnuToolsCopy;
		public ToolStripMenuItem mnuToolsOptions;
		public ToolStripButton toolOptions;
		public ToolStripMenuItem mnuHelpReg;
		/// <summary>
		/// Public tree of groups and stations, so other code can add, remove or select nodes.
		/// </summary>
		public TreeView tvwBC;
		public ToolStripMenuItem mnuAdv;
		private ToolStripSeparator toolStripSeparator15;
		private ToolStripMenuItem mnuViewFind;
		private ToolStripMenuItem mnuListFind;
		private ToolStripSeparator toolStripSeparator43;
		private ToolStripStatusLabel statusConnectedClients;
		private ToolStripStatusLabel statusDisconnectedClients;
		private ToolStripStatusLabel statusDate;
		private ToolStripSeparator toolStripSeparator44;
		public ToolStripMenuItem mnuToolsImport;
		private ToolStripSeparator toolStripSeparator11;
		public ToolStripSeparator toolStripSeparator18;
		private ToolStripSeparator toolStripSeparator45;
		private ToolStripMenuItem mnuTreeFind;
		private ImageList ilsLvwSmall;
		private ImageList ilsBC;
		private ImageList ilsUserSmall;
		private ImageList ilsLvwLarge;
		private ToolStripButton toolFind;
		private ToolStripSeparator toolStripSeparator46;
		private ToolStripMenuItem mnuToolsShtSch;
		private ToolStripMenuItem mnuShtSch;
		private ToolStripSeparator toolStripSeparator48;
		private ToolStripSeparator toolStripSeparator47;
		private ToolStripButton toolShtSch;
		private ToolStripSeparator toolStripSeparator49;
		private ImageList imageList1;
		private ContextMenuStrip contextMenuStrip1;
		private ToolStripSeparator toolStripSeparator54;
		private ToolStripMenuItem toolStripMenuItem14;
		private ToolStripMenuItem toolStripMenuItem15;
		private ToolStripMenuItem toolStripMenuItem16;
		private ToolStripMenuItem toolStripMenuItem17;
		private ToolStripMenuItem toolStripMenuItem18;
		private ToolStripSeparator toolStripSeparator55;
		private ToolStripMenuItem toolStripMenuItem19;
		private ToolStripSeparator toolStripSeparator56;
		private ToolStripMenuItem toolStripMenuItem20;
		private ToolStripMenuItem toolStripMenuItem21;
		private ToolStripSeparator toolStripSeparator57;
		private ToolStripMenuItem toolStripMenuItem22;
		private ToolStripMenuItem toolStripMenuItem23;
		private ToolStripMenuItem toolStripMenuItem24;
		private ToolStripSeparator toolStripSeparator58;
		private ToolStripMenuItem toolStripMenuItem25;
		private ToolStripMenuItem toolStripMenuItem26;
		private ToolStripMenuItem toolStripMenuItem27;
		private ToolStripSeparator toolStripSeparator59;
		private ToolStripMenuItem toolStripMenuItem28;
		private ToolStripSeparator toolStripSeparator60;
		private ToolStripMenuItem toolStripMenuItem29;
		private ToolStripMenuItem toolStripMenuItem30;
		private ToolStripMenuItem toolStripMenuItem31;
		private ToolStripSeparator toolStripSeparator61;
		private ToolStripMenuItem toolStripMenuItem32;
		private ToolStripMenuItem toolStripMenuItem3;
		private ToolStripMenuItem toolStripMenuItem4;
		private ToolStripSeparator toolStripSeparator50;
		private ToolStripMenuItem toolStripMenuItem5;
		private ToolStripMenuItem toolStripMenuItem6;
		private ToolStripMenuItem toolStripMenuItem7;
		private ToolStripSeparator toolStripSeparator51;
		private ToolStripMenuItem toolStripMenuItem8;
		private ToolStripSeparator toolStripSeparator52;
		private ToolStripMenuItem toolStripMenuItem9;
		private ToolStripSeparator toolStripSeparator53;
		private ToolStripMenuItem toolStripMenuItem10;
		private ToolStripMenuItem toolStripMenuItem11;
		private ToolStripMenuItem toolStripMenuItem12;
		private ToolStripMenuItem toolStripMenuItem13;
		private ToolStrip toolStrip1;
		private ToolStripButton toolStripButton1;
		private ToolStripButton toolStripButton2;
		private ToolStripButton toolStripButton3;
		private ToolStripSeparator toolStripSeparator62;
		private ToolStripButton toolStripButton4;
		private ToolStripSeparator toolStripSeparator63;
		private ToolStripButton toolStripButton5;
		private ToolStripSeparator toolStripSeparator64;
		private ToolStripDropDownButton toolStripDropDownButton1;
		private ToolStripMenuItem toolStripMenuItem33;
		private ToolStripMenuItem toolStripMenuItem34;
		private ToolStripButton toolStripButton6;
		private ToolStripButton toolStripButton7;
		private ToolStripSeparator toolStripSeparator65;
		private ToolStripButton toolStripButton8;
		private ToolStripSeparator toolStripSeparator66;
		private ToolStripButton toolStripButton9;
		public ToolStripButton toolStripButton10;
		private ToolStripSeparator toolStripSeparator67;
		private ToolStripButton toolStripButton11;
		private ToolStripButton toolStripButton12;
		private ToolStripButton toolStripButton13;
		private ToolStripSeparator toolStripSeparator68;
		private ToolStripButton toolStripButton14;
		private ToolStripSeparator toolStripSeparator69;
		private ToolStripButton toolStripButton15;
		private ToolStripSeparator toolStripSeparator70;
		public ToolStripButton toolStripButton16;
		private ToolStripSeparator toolStripSeparator71;
		private ToolStripDropDownButton toolStripDropDownButton2;
		private ToolStripMenuItem toolStripMenuItem35;
		private ToolStripMenuItem toolStripMenuItem36;
		private ToolStripMenuItem toolStripMenuItem37;
		private ToolStripMenuItem toolStripMenuItem38;
		private ToolStripSeparator toolStripSeparator72;
		public ToolStripButton toolStripButton17;
		private ToolStripSeparator toolStripSeparator73;
		private ToolStripButton toolStripButton18;
		private StatusStrip statusStrip1;
		private ToolStripStatusLabel toolStripStatusLabel1;
		private ToolStripStatusLabel toolStripStatusLabel2;
		private ToolStripStatusLabel toolStripStatusLabel3;
		private ToolStripStatusLabel toolStripStatusLabel4;
		public ToolStripStatusLabel toolStripStatusLabel5;
		private ToolStripStatusLabel toolStripStatusLabel6;
		private MenuStrip menuStrip1;
		private ToolStripMenuItem toolStripMenuItem39;
		public ToolStripMenuItem toolStripMenuItem40;
		private ToolStripMenuItem toolStripMenuItem41;
		private ToolStripMenuItem toolStripMenuItem42;
		private ToolStripSeparator toolStripSeparator74;
		private ToolStripMenuItem toolStripMenuItem43;
		private ToolStripSeparator toolStripSeparator75;
		private ToolStripMenuItem toolStripMenuItem44;
		private ToolStripSeparator toolStripSeparator76;
		public ToolStripMenuItem toolStripMenuItem45;
		private ToolStripMenuItem toolStripMenuItem46;
		private ToolStripMenuItem toolStripMenuItem47;
		private ToolStripMenuItem toolStripMenuItem48;
		private ToolStripMenuItem toolStripMenuItem49;
		private ToolStripMenuItem toolStripMenuItem50;
		private ToolStripMenuItem toolStripMenuItem51;
		private ToolStripSeparator toolStripSeparator77;
		private ToolStripMenuItem toolStripMenuItem52;
		private ToolStripSeparator toolStripSeparator78;
		private ToolStripMenuItem toolStripMenuItem53;
		private ToolStripMenuItem toolStripMenuItem54;
		private ToolStripMenuItem toolStripMenuItem55;
		private ToolStripMenuItem toolStripMenuItem56;
		private ToolStripMenuItem toolStripMenuItem57;
		private ToolStripMenuItem toolStripMenuItem58;
		private ToolStripSeparator toolStripSeparator79;
		private ToolStripMenuItem toolStripMenuItem59;
		private ToolStripMenuItem toolStripMenuItem60;
		private ToolStripMenuItem toolStripMenuItem61;
		private ToolStripSeparator toolStripSeparator80;
		private ToolStripMenuItem toolStripMenuItem62;
		private ToolStripSeparator toolStripSeparator81;
		private ToolStripMenuItem toolStripMenuItem63;
		private ToolStripSeparator toolStripSeparator82;
		private ToolStripMenuItem toolStripMenuItem64;
		private ToolStripMenuItem toolStripMenuItem65;
		private ToolStripMenuItem toolStripMenuItem66;
		private ToolStripMenuItem toolStripMenuItem67;
		private ToolStripSeparator toolStripSeparator83;
		private ToolStripMenuItem toolStripMenuItem68;
		private ToolStripMenuItem toolStripMenuItem69;
		private ToolStripMenuItem toolStripMenuItem70;
		public ToolStripMenuItem toolStripMenuItem71;
		public ToolStripMenuItem toolStripMenuItem72;
		private ToolStripSeparator toolStripSeparator84;
		public ToolStripMenuItem toolStripMenuItem73;
		private ToolStripSeparator toolStripSeparator85;
		public ToolStripMenuItem toolStripMenuItem74;
		public ToolStripMenuItem toolStripMenuItem75;
		private ToolStripSeparator toolStripSeparator86;
		private ToolStripMenuItem toolStripMenuItem76;
		private ToolStripMenuItem toolStripMenuItem77;
		private ToolStripMenuItem toolStripMenuItem78;
		private ToolStripSeparator toolStripSeparator87;
		public ToolStripMenuItem toolStripMenuItem79;
		public ToolStripMenuItem toolStripMenuItem80;
		public ToolStripMenuItem toolStripMenuItem81;
		private ToolStripSeparator toolStripSeparator88;
		public ToolStripMenuItem toolStripMenuItem82;
		public ToolStripMenuItem toolStripMenuItem83;
		public ToolStripMenuItem toolStripMenuItem84;
		public ToolStripSeparator toolStripSeparator89;
		public ToolStripMenuItem toolStripMenuItem85;
		public ToolStripSeparator toolStripSeparator90;
		public ToolStripMenuItem toolStripMenuItem86;
		public ToolStripSeparator toolStripSeparator91;
		public ToolStripMenuItem toolStripMenuItem87;
		private ToolStripMenuItem toolStripMenuItem88;
		private ToolStripMenuItem toolStripMenuItem89;
		private ToolStripMenuItem toolStripMenuItem90;
		public ToolStripMenuItem toolStripMenuItem91;
		private ToolStripSeparator toolStripSeparator92;
		private ToolStripMenuItem toolStripMenuItem92;
		private ToolStripMenuItem toolStripMenuItem93;
		private ToolStripMenuItem toolStripMenuItem94;
		private ToolStripSeparator toolStripSeparator93;
		private ToolStripMenuItem toolStripMenuItem95;

		/// <summary>
		/// Managed copy of the native LVBKIMAGE record. Sequential layout keeps the fields in
		/// native order with native alignment. CharSet.Auto marshals pszImage as a wide string,
		/// which matches the wide SendMessage entry point that the same CharSet chooses.
		/// </summary>
		[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
		private struct LVBKIMAGE
		{
			/// <summary>
			/// Combination of one source flag and one style flag, for example LVBKIF_SOURCE_URL |
			/// LVBKIF_STYLE_TILE.
			/// </summary>
			internal int ulFlags;
			/// <summary>
			/// Bitmap handle. It is used only when the source flag names a bitmap; otherwise it
			/// stays IntPtr.Zero.
			/// </summary>
			internal IntPtr hbm;
			/// <summary>
			/// Path or URL of the image. It is read when ulFlags includes LVBKIF_SOURCE_URL.
			/// </summary>
			public string pszImage;
			/// <summary>
			/// Buffer length, in characters, for pszImage. It matters only when the image is being
			/// read back, not when it is set.
			/// </summary>
			public uint cchImageMax;
			/// <summary>
			/// Placement of the image as a percentage of the list view's size, so 0 and 0 put it at
			/// the top-left and 100 and 100 at the bottom-right. Tiling ignores these values.
			/// </summary>
			public int xOffsetPercent;
			public int yOffsetPercent;
		}

		/// <summary>
		/// SendMessage overload whose lParam is a reference to an LVBKIMAGE, so the address of the
		/// marshalled record reaches the native list view. It returns nonzero on success.
		/// SetLastError lets Marshal.GetLastWin32Error report the cause after a failure.
		/// </summary>
		[DllImport("user32.dll", EntryPoint = "SendMessage", SetLastError = true, CharSet = CharSet.Auto)]
		private static extern bool SendMessage(IntPtr hWnd, int wMsg,
		int wParam, ref LVBKIMAGE lParam);

		/// <summary>
		/// Second binding to the same native SendMessage. Here lParam is a reference to an int, for
		/// messages that pass or return a single integer through a pointer, and the function result
		/// comes back as an int.
		/// </summary>
		[DllImport("user32.dll", EntryPoint = "SendMessage", SetLastError = true, CharSet = CharSet.Auto)]
		private static extern int SendMessageLong(IntPtr hwnd, int wMsg,
		int wParam, ref int lParam);

		/// <summary>
		/// Builds the form. By the time this body runs, the field initializers above have already
		/// created the helper objects and the lock bit values.
		/// </summary>
		public frmBrowseControl()
		{
			// Creates and lays out every control assigned to the fields above and wires up their
			// events. No control field may be used before this call, because until then they are
			// all null.
			InitializeComponent();
		}
	}
}
