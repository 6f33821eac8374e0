/*
 * Holds the main form's shared state as statics: the current node, the options, and static
 * delegates bound to the form's refresh and internet-status methods. Other code can trigger a
 * view, user or uninstall refresh, or a status message for a computer, through these delegates
 * without holding a form instance.
 */
namespace BrowseControl
{
	
	public partial class frmBrowseControl : System.Windows.Forms.Form
	{
		
		#region Variabili
		
		public static BrowseControl.cls.bcNode objNode = new BrowseControl.cls.bcNode();
		
		public static BrowseControl.cls.options g_objOptions = new BrowseControl.cls.options();
		
		public delegate int addDelegate(System.Windows.Forms.TreeNode Tn);
		
		public delegate void insertDelegate(int intIndex, System.Windows.Forms.TreeNode Tn);
		

        public delegate void updateDel(int intComp, string strMessage);
		private static System.Windows.Forms.TreeNode myCurnode = null;
		

        /// <summary>
        /// CompId is passed by ref, so any method bound to this delegate must take its int
        /// parameter by ref as well.
        /// </summary>
        public delegate void refreshDelegate(ref int CompId);
		
		public static refreshDelegate delUpdateView = new refreshDelegate(updateView);
		
		public static refreshDelegate delUpdateViewUser = new refreshDelegate(updateViewUser);
		
		public static refreshDelegate uniUpdateView = new refreshDelegate(updateViewUninstall);
		
		public static updateDel delUpdateInternet = new updateDel(updateLvwInternetStat);
		
		#endregion

        #region Funzioni
        #endregion
	}
}
