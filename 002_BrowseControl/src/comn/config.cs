/*
 * Holds the program-wide state as public static fields of one class: references to each open form,
 * the console socket with its connect thread and event, connection and login flags, the user,
 * registration and options objects, column widths, and the character sets that input checks
 * reject. Apart from initializers it runs no logic. Every other part reads and writes these fields
 * directly, so a value one form sets is seen by all the others. The static initializers run once,
 * top to bottom, the first time any member of the class is touched.
 */
using System.Globalization;
using System.Net.Sockets;
using System.Windows.Forms;
using BrowseControl.cls;
using System.Threading;
using Application = System.Windows.Forms.Application;

namespace BrowseControl.comn
{
	internal class config
	{
		public static CultureInfo g_cLOCALCULTURE;
		public static CultureInfo g_cENGLISHCULTURE = new CultureInfo("en-US");
		public static string g_strResponse;
		public static string g_strCustomHourFormat;
		public static Thread g_threadConnect;
		public static Socket g_sktConsole;
		public static int g_intdataLength;
		/// <summary>
		/// Created unsignaled, so a wait on it blocks until some code calls Set. Being a
		/// manual-reset event, it then stays signaled for every waiter until Reset is called.
		/// </summary>
		public static ManualResetEvent g_evtConnectDone = new ManualResetEvent(false);
		public static int g_intBCformHeight;
		public static byte[] g_byteData;
		public static DateTimeFormatInfo dtFUS;
		public static DateTimeFormatInfo dtFLocal;
		public static string g_Chr = null;
		public static frmProperties g_frmProp;
		public static frmURLfilter g_frmURL;
		public static frmAppBlocker g_frmApp;
		public static frmScheduler g_frmSched;
		public static frmShtSch g_frmShtSched;
		public static frmSettings g_frmSett;
		public static frmTimer g_frmTimer;
		public static frmOptions g_frmOption;
		public static frmRegistration g_frmReg;
		public static frmAbout g_frmAbt;
		public static frmHelp g_frmHelpform;
		public static frmConsoleConnect g_frmConsole;
		public static frmVersionSplash g_frmVesrion;
		public static frmClient g_frmClientSettings;
		public static frmGSI g_frmGetSystemInfo;
		public static frmCopy g_frmC;
		public static frmUsers g_frmUser;
		public static frmDomainUsers frmDomain;
		public static frmDomainOperators g_frmDomainOp;
		public static frmGetClients frmClients;
		public static frmFind g_frmFind;
		public static frmInstSecond g_frmSecond;
		public static frmInstThird g_frmThird;
		public static frmInstFirst g_frmFirst;
		public static frmInstLast g_frmLast;
		public static frmInit g_frmI;
		public static frmConnecting g_frmCon;
		public static string g_strLocalFile;
		public static string g_strShutdownPath;
		public static int g_cINTSHUTDOWN = 1;
		public static int g_cINTRESTART = 2;
		public static string g_strCommand;

		public static string g_cSTRMSGTITLE = "BrowseControl";
		public static int g_cINTDEFAULTDATABASEPORT = 3050;

		public static int intWndstate = 0;
		public static int g_INTOPERATOR = 0;
		public static int g_INTUSERROLE = 0;
		public static short g_INTBCMODE = 1;
		public static int g_cINTTREEVIEWWIDTH = 200;
		public static int g_cINTALIASWIDTH = 100;
		public static int g_cINTCOMPUTERWIDTH = 100;
		public static int g_cINTGROUPWIDTH = 100;
		public static int g_cINTIPWIDTH = 100;
		public static int g_cINTCONNECTIONWIDTH = 100;
		public static int g_cINTSTATUSWIDTH = 200;
		public static int intConClient = 0;
		public static int intDisConClient = 0;

		public static int g_intLoginCount = 0;

		public static ListView.CheckedListViewItemCollection g_chkdItems;
		public static ListView.ListViewItemCollection g_Items;
		public static ListView.ListViewItemCollection g_lvwCollection;
		public delegate void showGSIdelegate(ref System.Windows.Forms.Form frm);
		public delegate void stopDelegate();
		/// <summary>
		/// Bound once, at type initialization, to func.showGSI. The ref parameter lets the target
		/// replace the caller's Form reference.
		/// </summary>
		public static showGSIdelegate g_showGSIdel = new showGSIdelegate(func.showGSI);

		private func objfn = new func();

		public static registration g_objReg = new registration();
		public static user g_objUser = new user();
		public static options g_objOptions = new options();
		public static bool g_blnRegFlag = false;

		public static bool g_blnConsoleConnectFlag = false;
		public static bool g_blnConnectedCon = false;
		public static bool g_blnInformSend = false;
		public static bool g_blnData = true;
		public static bool g_blndisConnect = false;
		public static bool g_rebootAfterUNI = false;

		public static frmBrowseControl g_frmBC = null;
		public static frmLogin g_frmLog = null;
		public static frmOperations g_frmOp = null;
		public static frmLimitSystem g_frmLmt = null;

		public static System.Threading.Thread g_installThread;

		public static stopDelegate g_stopDel = new stopDelegate(frmBrowseControl.showMsg);
		public static string g_cSTRBCUSER = "Dorvavik";

		public static string g_strVer = "3.3.1100";
		public static long g_cLNGVAL = -1073741822;
		public static int g_cINTDEFAULTDAYSREMAINING = 30;
		/// <summary>
		/// Each character set is kept as a string and turned into a char array once, at type
		/// initialization. The string must stay declared above its array: static initializers run
		/// top to bottom, and a string still null at that point would make ToCharArray throw and
		/// the whole class fail to initialize.
		/// </summary>
		private static string strNonCharName = "`~!@#$%^&*()=+[]©{}®\\|;:'<>/?,_\"";

		public static char[] g_anyOfName = strNonCharName.ToCharArray();
		/// <summary>
		/// This is the name set without the underscore, so system names may contain one.
		/// </summary>
		private static string strNonCharSystemName = "`~!@#$%^&*()=+[]©{}®\\|;:'<>/?,\"";

		public static char[] g_anyOfSystemName = strNonCharSystemName.ToCharArray();
		/// <summary>
		/// This string is public, but the array below is copied from it only once, so changing the
		/// string later does not change g_anyOfGroup. Unlike the other sets it rejects the dot and
		/// lets through #, $, parentheses, brackets, braces, = and +.
		/// </summary>
		public static string strNonCharGroup = "`~!@%^&*©®\\|;:'<.>/?,\"";

		public static char[] g_anyOfGroup = strNonCharGroup.ToCharArray();
		/// <summary>
		/// This set lets &amp; and / through, which the name sets reject.
		/// </summary>
		private static string strNonCharOrg = "`~!@#$%^*()=+[]©{}®\\|;:'<>?,\"";

		public static char[] g_anyOfOrg = strNonCharOrg.ToCharArray();
		/// <summary>
		/// The strictest set: beyond the name set it also rejects the hyphen and the space.
		/// </summary>
		private static string strNonCharPassword = "`~!@#$%^&*()=+[]©{}®\\|;:'<>/?,_-\" ";

		public static char[] g_anyOfpassword = strNonCharPassword.ToCharArray();
		public static bool g_blnClientFreshInstall = true;
		public static int g_intRestartDelay = 0;
		public static string g_strServer = null;
		public static string g_strPass = null;
		public static string g_strOldClientPass = null;
		public static bool g_blnReboot = true;
		public static bool g_blnChangeClientPwd = false;
		public static bool g_blnSelectAll = false;
		public static string g_strPackname = "cwbcclient.msi";

		/// <summary>
		/// Values follow declaration order from 0, so a name's suffix does not always match its
		/// value: AppImport18 is 19 and GroupSettings24 is 23. ImportUsers27 is set to 27
		/// explicitly, so 26 is never used and the members after it run from 28 to 31.
		/// </summary>
		public enum Operation
		{
			AddEditDelete0,
			Service1,
			DragDrop2,
			Internet3,
			StartShutdown4,
			Lock5,
			Root6,
			General7,
			Registration8,
			Users9,
			URLfilter10,
			URLAdd11,
			URLRemove12,
			URLImport13,
			URLExport14,
			URLCategory15,
			AppBlocker16,
			AppAdd17,
			AppRemove18,
			AppImport18,
			AppExport20,
			AppCategory21,
			AppScheduler22,
			GroupSettings24,
			ClientSettings24,
			CopySettings25,
			ImportUsers27 = 27,
			RemoteInstallClients28,
			RedirectClients29,
			ChangePassword30,
			ShutdownScheduler31
		}

		/// <summary>
		/// Codes stored in DISABLE_APP_MESSAGE and DISABLE_URL_MESSAGE, which the clients read.
		/// </summary>
		public enum MESSAGES
		{
			None = 0,
			Message_WebPopup = 1,
			Message_WebDisplay = 2,
			Message_MessageBox = 3,
			Message_AppMessageBox = 3,
			Message_WebSpecificPage = 4
		}

		/// <summary>
		/// Tags of the filter option nodes in the group settings; they are not stored.
		/// </summary>
		public enum FILTER_OPTIONS
		{
			Filter_DisableImage = 1,
			Filter_DisableLayout = 2,
			Filter_DisableDownload = 3,
			Filter_DisableVideoDownload = 4,
			Filter_DisableAudioDownload = 5,
			Filter_AlwaysBlockPort = 6
		}

		public static int g_intselectedSoftwareIndex = 0;
		public static int g_intNMin = 0;
		public static int g_intNSec = 0;

	}
}
