/*
 * Builds the console window's menus, toolbar, group tree, client list, status bar and 30-second
 * status timer, wiring each control to its handler.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace BrowseControl
{
    public partial class frmBrowseControl : System.Windows.Forms.Form
    {

        /// <summary>
        /// Layout stays suspended until every control is configured; the list view, added first,
        /// fills whatever space the docked tree, splitter, toolbar, status bar and menu leave, and
        /// the status timer is not started here.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmBrowseControl));
            this.mnuMain = new System.Windows.Forms.MenuStrip();
            this.mnuFile = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuFileAddNew = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuFileRename = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuFileDelete = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuFileRefresh = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuFileProperties = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuFileLogout = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuFileExit = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuView = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuViewLarge = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuViewSmall = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuViewList = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuViewDetails = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuViewFind = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator15 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuViewRefresh = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuTools = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuToolsName = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuToolsServices = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuToolsStopService = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuToolsUnInstall = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuToolsShutdown = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuToolsRestart = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuToolsBoot = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator48 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuToolsShtSch = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator12 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuToolsGSI = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator13 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuToolsBlockFloppy = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuToolsBlockCD = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuToolsBlockUSB = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuToolsLock = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator6 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuToolsInternet = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuToolsInternetON = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuToolsInternetOFF = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuToolsInternetSch = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuToolsTimer = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator7 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuToolsURLfilter = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator8 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuToolsApp = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuToolsAppSCH = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator9 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuToolsApply = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuToolsInherit = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuToolsClear = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator10 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuToolsGroupSettings = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuToolsCopy = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuToolsClientSettings = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator11 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuToolsOptions = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuAdv = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuAdvUsers = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator14 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuAdvRemote = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator42 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuGetClients = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator18 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuToolsImport = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuHelp = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuHelpUserGuide = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuHelpReg = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator16 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuHelpBCOnline = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuHelpPricing = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuHelpFAQ = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator17 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuHelpAbout = new System.Windows.Forms.ToolStripMenuItem();
            this.statusBC = new System.Windows.Forms.StatusStrip();
            this.statusConnectedClients = new System.Windows.Forms.ToolStripStatusLabel();
            this.statusDisconnectedClients = new System.Windows.Forms.ToolStripStatusLabel();
            this.statusBuild = new System.Windows.Forms.ToolStripStatusLabel();
            this.statusWWW = new System.Windows.Forms.ToolStripStatusLabel();
            this.statusUnreg = new System.Windows.Forms.ToolStripStatusLabel();
            this.statusDate = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolBC = new System.Windows.Forms.ToolStrip();
            this.toolAddNew = new System.Windows.Forms.ToolStripButton();
            this.toolRename = new System.Windows.Forms.ToolStripButton();
            this.toolDelete = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator19 = new System.Windows.Forms.ToolStripSeparator();
            this.toolRefresh = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator20 = new System.Windows.Forms.ToolStripSeparator();
            this.toolFind = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator46 = new System.Windows.Forms.ToolStripSeparator();
            this.toolInternet = new System.Windows.Forms.ToolStripDropDownButton();
            this.mnuToolInternetON = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuToolInternetOFF = new System.Windows.Forms.ToolStripMenuItem();
            this.toolSCH = new System.Windows.Forms.ToolStripButton();
            this.toolTimer = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator21 = new System.Windows.Forms.ToolStripSeparator();
            this.toolURL = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator44 = new System.Windows.Forms.ToolStripSeparator();
            this.toolApp = new System.Windows.Forms.ToolStripButton();
            this.toolAppSCH = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator22 = new System.Windows.Forms.ToolStripSeparator();
            this.toolGroupSettings = new System.Windows.Forms.ToolStripButton();
            this.toolCopy = new System.Windows.Forms.ToolStripButton();
            this.toolClientSettings = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator23 = new System.Windows.Forms.ToolStripSeparator();
            this.toolShtSch = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator49 = new System.Windows.Forms.ToolStripSeparator();
            this.toolProperties = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator24 = new System.Windows.Forms.ToolStripSeparator();
            this.toolOptions = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator25 = new System.Windows.Forms.ToolStripSeparator();
            this.toolView = new System.Windows.Forms.ToolStripDropDownButton();
            this.mnuToolLarge = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuToolSmall = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuToolList = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuToolDetails = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator26 = new System.Windows.Forms.ToolStripSeparator();
            this.toolLogout = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator27 = new System.Windows.Forms.ToolStripSeparator();
            this.toolHelp = new System.Windows.Forms.ToolStripButton();
            this.tvwBC = new System.Windows.Forms.TreeView();
            this.ilsBC = new System.Windows.Forms.ImageList(this.components);
            this.splitter1 = new System.Windows.Forms.Splitter();
            this.cmnuContext = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.mnuName = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuServices = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuStopService = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuUninstall = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator28 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuShutdown = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuRestart = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuBoot = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator47 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuShtSch = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator29 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuGSI = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator30 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuBlockFloppy = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuBlockCD = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuBlockUSB = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuLock = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator31 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuInternet = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuInternetON = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuInternetOFF = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuInternetSCH = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuTimer = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator32 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuURLfilter = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator33 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuApp = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuAppSCH = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator34 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuApply = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuInherit = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuClear = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator37 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuAdd = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuRename = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuDelete = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator35 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuRefresh = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator40 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuGroupSettings = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuCopy = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuClientSettings = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator36 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuProperties = new System.Windows.Forms.ToolStripMenuItem();
            this.tmrStatus = new System.Windows.Forms.Timer(this.components);
            this.cmnuTree = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.mnuTreeAddNew = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator38 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuTreeRefresh = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator39 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuTreeSort = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator45 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuTreeFind = new System.Windows.Forms.ToolStripMenuItem();
            this.cmnuLvw = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.mnuListLarge = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuListSmall = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuListList = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuListDetails = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator41 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuListFind = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator43 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuListRefresh = new System.Windows.Forms.ToolStripMenuItem();
            this.ilsUser = new System.Windows.Forms.ImageList(this.components);
            this.ilsUserLarge = new System.Windows.Forms.ImageList(this.components);
            this.lvwBC = new System.Windows.Forms.ListView();
            this.chAlias = new System.Windows.Forms.ColumnHeader();
            this.chSystem = new System.Windows.Forms.ColumnHeader();
            this.chGroup = new System.Windows.Forms.ColumnHeader();
            this.chIP = new System.Windows.Forms.ColumnHeader();
            this.chConStat = new System.Windows.Forms.ColumnHeader();
            this.chInterStatus = new System.Windows.Forms.ColumnHeader();
            this.ilsLvwLarge = new System.Windows.Forms.ImageList(this.components);
            this.ilsLvwSmall = new System.Windows.Forms.ImageList(this.components);
            this.ilsUserSmall = new System.Windows.Forms.ImageList(this.components);
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripSeparator54 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem14 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem15 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem16 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem17 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem18 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator55 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem19 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator56 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem20 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem21 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator57 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem22 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem23 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem24 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator58 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem25 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem26 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem27 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator59 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem28 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator60 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem29 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem30 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem31 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator61 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem32 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem3 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem4 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator50 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem5 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem6 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem7 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator51 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem8 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator52 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem9 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator53 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem10 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem11 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem12 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem13 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.toolStripButton1 = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton2 = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton3 = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator62 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripButton4 = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator63 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripButton5 = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator64 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripDropDownButton1 = new System.Windows.Forms.ToolStripDropDownButton();
            this.toolStripMenuItem33 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem34 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripButton6 = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton7 = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator65 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripButton8 = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator66 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripButton9 = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton10 = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator67 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripButton11 = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton12 = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton13 = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator68 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripButton14 = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator69 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripButton15 = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator70 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripButton16 = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator71 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripDropDownButton2 = new System.Windows.Forms.ToolStripDropDownButton();
            this.toolStripMenuItem35 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem36 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem37 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem38 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator72 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripButton17 = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator73 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripButton18 = new System.Windows.Forms.ToolStripButton();
            this.statusStrip1 = new System.Windows.Forms.StatusStrip();
            this.toolStripStatusLabel1 = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabel2 = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabel3 = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabel4 = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabel5 = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabel6 = new System.Windows.Forms.ToolStripStatusLabel();
            this.menuStrip1 = new System.Windows.Forms.MenuStrip();
            this.toolStripMenuItem39 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem40 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem41 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem42 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator74 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem43 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator75 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem44 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator76 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem45 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem46 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem47 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem48 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem49 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem50 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem51 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator77 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem52 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator78 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem53 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem54 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem55 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem56 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem57 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem58 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator79 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem59 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem60 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem61 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator80 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem62 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator81 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem63 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator82 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem64 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem65 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem66 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem67 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator83 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem68 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem69 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem70 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem71 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem72 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator84 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem73 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator85 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem74 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem75 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator86 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem76 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem77 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem78 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator87 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem79 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem80 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem81 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator88 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem82 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem83 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem84 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator89 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem85 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator90 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem86 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator91 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem87 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem88 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem89 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem90 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem91 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator92 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem92 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem93 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem94 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator93 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripMenuItem95 = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuMain.SuspendLayout();
            this.statusBC.SuspendLayout();
            this.toolBC.SuspendLayout();
            this.cmnuContext.SuspendLayout();
            this.cmnuTree.SuspendLayout();
            this.cmnuLvw.SuspendLayout();
            this.contextMenuStrip1.SuspendLayout();
            this.toolStrip1.SuspendLayout();
            this.statusStrip1.SuspendLayout();
            this.menuStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // mnuMain
            // 
            this.mnuMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuFile,
            this.mnuView,
            this.mnuTools,
            this.mnuAdv,
            this.mnuHelp});
            this.mnuMain.Location = new System.Drawing.Point(0, 0);
            this.mnuMain.Name = "mnuMain";
            this.mnuMain.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional;
            this.mnuMain.Size = new System.Drawing.Size(767, 24);
            this.mnuMain.TabIndex = 0;
            // 
            // mnuFile
            // 
            this.mnuFile.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuFileAddNew,
            this.mnuFileRename,
            this.mnuFileDelete,
            this.toolStripSeparator1,
            this.mnuFileRefresh,
            this.toolStripSeparator2,
            this.mnuFileProperties,
            this.toolStripSeparator3,
            this.mnuFileLogout,
            this.mnuFileExit});
            this.mnuFile.Name = "mnuFile";
            this.mnuFile.Size = new System.Drawing.Size(37, 20);
            this.mnuFile.Text = "&File";
            this.mnuFile.DropDownOpening += new System.EventHandler(this.mnuFile_DropDownOpening);
            // 
            // mnuFileAddNew
            // 
            this.mnuFileAddNew.Image = ((System.Drawing.Image)(resources.GetObject("mnuFileAddNew.Image")));
            this.mnuFileAddNew.Name = "mnuFileAddNew";
            this.mnuFileAddNew.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.N)));
            this.mnuFileAddNew.Size = new System.Drawing.Size(202, 22);
            this.mnuFileAddNew.Text = "Add New &Group";
            this.mnuFileAddNew.Click += new System.EventHandler(this.mnuFileAddNew_Click);
            // 
            // mnuFileRename
            // 
            this.mnuFileRename.Image = ((System.Drawing.Image)(resources.GetObject("mnuFileRename.Image")));
            this.mnuFileRename.Name = "mnuFileRename";
            this.mnuFileRename.ShortcutKeys = System.Windows.Forms.Keys.F2;
            this.mnuFileRename.Size = new System.Drawing.Size(202, 22);
            this.mnuFileRename.Text = "&Rename";
            this.mnuFileRename.Click += new System.EventHandler(this.mnuFileRename_Click);
            // 
            // mnuFileDelete
            // 
            this.mnuFileDelete.Image = ((System.Drawing.Image)(resources.GetObject("mnuFileDelete.Image")));
            this.mnuFileDelete.Name = "mnuFileDelete";
            this.mnuFileDelete.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Shift | System.Windows.Forms.Keys.Delete)));
            this.mnuFileDelete.Size = new System.Drawing.Size(202, 22);
            this.mnuFileDelete.Text = "&Delete";
            this.mnuFileDelete.Click += new System.EventHandler(this.mnuFileDelete_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(199, 6);
            // 
            // mnuFileRefresh
            // 
            this.mnuFileRefresh.Image = ((System.Drawing.Image)(resources.GetObject("mnuFileRefresh.Image")));
            this.mnuFileRefresh.Name = "mnuFileRefresh";
            this.mnuFileRefresh.Size = new System.Drawing.Size(202, 22);
            this.mnuFileRefresh.Text = "Re&fresh Data to &Clients";
            this.mnuFileRefresh.Click += new System.EventHandler(this.mnuFileRefresh_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(199, 6);
            // 
            // mnuFileProperties
            // 
            this.mnuFileProperties.Image = ((System.Drawing.Image)(resources.GetObject("mnuFileProperties.Image")));
            this.mnuFileProperties.Name = "mnuFileProperties";
            this.mnuFileProperties.ShortcutKeys = System.Windows.Forms.Keys.F4;
            this.mnuFileProperties.Size = new System.Drawing.Size(202, 22);
            this.mnuFileProperties.Text = "&Properties";
            this.mnuFileProperties.Click += new System.EventHandler(this.mnuFileProperties_Click);
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            this.toolStripSeparator3.Size = new System.Drawing.Size(199, 6);
            // 
            // mnuFileLogout
            // 
            this.mnuFileLogout.Image = ((System.Drawing.Image)(resources.GetObject("mnuFileLogout.Image")));
            this.mnuFileLogout.Name = "mnuFileLogout";
            this.mnuFileLogout.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.L)));
            this.mnuFileLogout.Size = new System.Drawing.Size(202, 22);
            this.mnuFileLogout.Text = "&Logout";
            this.mnuFileLogout.Click += new System.EventHandler(this.mnuFileLogout_Click);
            // 
            // mnuFileExit
            // 
            this.mnuFileExit.Image = ((System.Drawing.Image)(resources.GetObject("mnuFileExit.Image")));
            this.mnuFileExit.Name = "mnuFileExit";
            this.mnuFileExit.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.E)));
            this.mnuFileExit.Size = new System.Drawing.Size(202, 22);
            this.mnuFileExit.Text = "E&xit";
            this.mnuFileExit.Click += new System.EventHandler(this.mnuFileExit_Click);
            // 
            // mnuView
            // 
            this.mnuView.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuViewLarge,
            this.mnuViewSmall,
            this.mnuViewList,
            this.mnuViewDetails,
            this.toolStripSeparator4,
            this.mnuViewFind,
            this.toolStripSeparator15,
            this.mnuViewRefresh});
            this.mnuView.Name = "mnuView";
            this.mnuView.Size = new System.Drawing.Size(44, 20);
            this.mnuView.Text = "View";
            // 
            // mnuViewLarge
            // 
            this.mnuViewLarge.CheckOnClick = true;
            this.mnuViewLarge.Name = "mnuViewLarge";
            this.mnuViewLarge.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.F1)));
            this.mnuViewLarge.Size = new System.Drawing.Size(180, 22);
            this.mnuViewLarge.Text = "La&rge Icons";
            this.mnuViewLarge.Click += new System.EventHandler(this.mnuViewLarge_Click);
            // 
            // mnuViewSmall
            // 
            this.mnuViewSmall.CheckOnClick = true;
            this.mnuViewSmall.Name = "mnuViewSmall";
            this.mnuViewSmall.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.F2)));
            this.mnuViewSmall.Size = new System.Drawing.Size(180, 22);
            this.mnuViewSmall.Text = "S&mall Icons";
            this.mnuViewSmall.Click += new System.EventHandler(this.mnuViewSmall_Click);
            // 
            // mnuViewList
            // 
            this.mnuViewList.CheckOnClick = true;
            this.mnuViewList.Name = "mnuViewList";
            this.mnuViewList.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.F3)));
            this.mnuViewList.Size = new System.Drawing.Size(180, 22);
            this.mnuViewList.Text = "Li&st";
            this.mnuViewList.Click += new System.EventHandler(this.mnuViewList_Click);
            // 
            // mnuViewDetails
            // 
            this.mnuViewDetails.CheckOnClick = true;
            this.mnuViewDetails.Name = "mnuViewDetails";
            this.mnuViewDetails.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.F4)));
            this.mnuViewDetails.Size = new System.Drawing.Size(180, 22);
            this.mnuViewDetails.Text = "D&etails";
            this.mnuViewDetails.Click += new System.EventHandler(this.mnuViewDetails_Click);
            // 
            // toolStripSeparator4
            // 
            this.toolStripSeparator4.Name = "toolStripSeparator4";
            this.toolStripSeparator4.Size = new System.Drawing.Size(177, 6);
            // 
            // mnuViewFind
            // 
            this.mnuViewFind.Image = ((System.Drawing.Image)(resources.GetObject("mnuViewFind.Image")));
            this.mnuViewFind.Name = "mnuViewFind";
            this.mnuViewFind.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.F)));
            this.mnuViewFind.Size = new System.Drawing.Size(180, 22);
            this.mnuViewFind.Text = "Find";
            this.mnuViewFind.Click += new System.EventHandler(this.mnuViewFind_Click);
            // 
            // toolStripSeparator15
            // 
            this.toolStripSeparator15.Name = "toolStripSeparator15";
            this.toolStripSeparator15.Size = new System.Drawing.Size(177, 6);
            // 
            // mnuViewRefresh
            // 
            this.mnuViewRefresh.Image = ((System.Drawing.Image)(resources.GetObject("mnuViewRefresh.Image")));
            this.mnuViewRefresh.Name = "mnuViewRefresh";
            this.mnuViewRefresh.ShortcutKeys = System.Windows.Forms.Keys.F5;
            this.mnuViewRefresh.Size = new System.Drawing.Size(180, 22);
            this.mnuViewRefresh.Text = "Refresh Console";
            this.mnuViewRefresh.Click += new System.EventHandler(this.mnuViewRefresh_Click);
            // 
            // mnuTools
            // 
            this.mnuTools.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuToolsName,
            this.toolStripSeparator6,
            this.mnuToolsInternet,
            this.mnuToolsInternetSch,
            this.mnuToolsTimer,
            this.toolStripSeparator7,
            this.mnuToolsURLfilter,
            this.toolStripSeparator8,
            this.mnuToolsApp,
            this.mnuToolsAppSCH,
            this.toolStripSeparator9,
            this.mnuToolsApply,
            this.mnuToolsInherit,
            this.mnuToolsClear,
            this.toolStripSeparator10,
            this.mnuToolsGroupSettings,
            this.mnuToolsCopy,
            this.mnuToolsClientSettings,
            this.toolStripSeparator11,
            this.mnuToolsOptions});
            this.mnuTools.Name = "mnuTools";
            this.mnuTools.Size = new System.Drawing.Size(48, 20);
            this.mnuTools.Text = "Tools";
            this.mnuTools.DropDownOpening += new System.EventHandler(this.mnuTools_DropDownOpening);
            // 
            // mnuToolsName
            // 
            this.mnuToolsName.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuToolsServices,
            this.toolStripSeparator5,
            this.mnuToolsShutdown,
            this.mnuToolsRestart,
            this.mnuToolsBoot,
            this.toolStripSeparator48,
            this.mnuToolsShtSch,
            this.toolStripSeparator12,
            this.mnuToolsGSI,
            this.toolStripSeparator13,
            this.mnuToolsBlockFloppy,
            this.mnuToolsBlockCD,
            this.mnuToolsBlockUSB,
            this.mnuToolsLock});
            this.mnuToolsName.Name = "mnuToolsName";
            this.mnuToolsName.Size = new System.Drawing.Size(247, 22);
            this.mnuToolsName.Paint += new System.Windows.Forms.PaintEventHandler(this.mnuToolsName_Paint);
            this.mnuToolsName.MouseEnter += new System.EventHandler(this.mnuToolsName_MouseEnter);
            // 
            // mnuToolsServices
            // 
            this.mnuToolsServices.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuToolsStopService,
            this.mnuToolsUnInstall});
            this.mnuToolsServices.Image = global::BrowseControl.Properties.Resources.services;
            this.mnuToolsServices.Name = "mnuToolsServices";
            this.mnuToolsServices.Size = new System.Drawing.Size(185, 22);
            this.mnuToolsServices.Text = "Services";
            this.mnuToolsServices.MouseEnter += new System.EventHandler(this.mnuToolsServices_MouseEnter);
            // 
            // mnuToolsStopService
            // 
            this.mnuToolsStopService.Image = global::BrowseControl.Properties.Resources.stopservice16_2;
            this.mnuToolsStopService.Name = "mnuToolsStopService";
            this.mnuToolsStopService.Size = new System.Drawing.Size(138, 22);
            this.mnuToolsStopService.Text = "Stop Service";
            this.mnuToolsStopService.Click += new System.EventHandler(this.mnuToolsStopService_Click);
            // 
            // mnuToolsUnInstall
            // 
            this.mnuToolsUnInstall.Image = global::BrowseControl.Properties.Resources.uninstall16_2;
            this.mnuToolsUnInstall.Name = "mnuToolsUnInstall";
            this.mnuToolsUnInstall.Size = new System.Drawing.Size(138, 22);
            this.mnuToolsUnInstall.Text = "UnInstall";
            this.mnuToolsUnInstall.Click += new System.EventHandler(this.mnuToolsUnInstall_Click);
            // 
            // toolStripSeparator5
            // 
            this.toolStripSeparator5.Name = "toolStripSeparator5";
            this.toolStripSeparator5.Size = new System.Drawing.Size(182, 6);
            // 
            // mnuToolsShutdown
            // 
            this.mnuToolsShutdown.Image = global::BrowseControl.Properties.Resources.shutdown16;
            this.mnuToolsShutdown.Name = "mnuToolsShutdown";
            this.mnuToolsShutdown.Size = new System.Drawing.Size(185, 22);
            this.mnuToolsShutdown.Text = "Shutdown Computer";
            this.mnuToolsShutdown.Click += new System.EventHandler(this.mnuToolsShutdown_Click);
            // 
            // mnuToolsRestart
            // 
            this.mnuToolsRestart.Image = global::BrowseControl.Properties.Resources.restart16;
            this.mnuToolsRestart.Name = "mnuToolsRestart";
            this.mnuToolsRestart.Size = new System.Drawing.Size(185, 22);
            this.mnuToolsRestart.Text = "Restart Computer";
            this.mnuToolsRestart.Click += new System.EventHandler(this.mnuToolsRestart_Click);
            // 
            // mnuToolsBoot
            // 
            this.mnuToolsBoot.Image = global::BrowseControl.Properties.Resources.boot16;
            this.mnuToolsBoot.Name = "mnuToolsBoot";
            this.mnuToolsBoot.Size = new System.Drawing.Size(185, 22);
            this.mnuToolsBoot.Text = "Boot Computer";
            this.mnuToolsBoot.Click += new System.EventHandler(this.mnuToolsBoot_Click);
            // 
            // toolStripSeparator48
            // 
            this.toolStripSeparator48.Name = "toolStripSeparator48";
            this.toolStripSeparator48.Size = new System.Drawing.Size(182, 6);
            // 
            // mnuToolsShtSch
            // 
            this.mnuToolsShtSch.Image = global::BrowseControl.Properties.Resources.shtScheduler16;
            this.mnuToolsShtSch.Name = "mnuToolsShtSch";
            this.mnuToolsShtSch.Size = new System.Drawing.Size(185, 22);
            this.mnuToolsShtSch.Text = "Shutdown Scheduler";
            this.mnuToolsShtSch.Click += new System.EventHandler(this.mnuToolsShtSch_Click);
            // 
            // toolStripSeparator12
            // 
            this.toolStripSeparator12.Name = "toolStripSeparator12";
            this.toolStripSeparator12.Size = new System.Drawing.Size(182, 6);
            // 
            // mnuToolsGSI
            // 
            this.mnuToolsGSI.Image = global::BrowseControl.Properties.Resources.getsystemInfo16;
            this.mnuToolsGSI.Name = "mnuToolsGSI";
            this.mnuToolsGSI.Size = new System.Drawing.Size(185, 22);
            this.mnuToolsGSI.Text = "Get System Info";
            this.mnuToolsGSI.Click += new System.EventHandler(this.mnuToolsGSI_Click);
            // 
            // toolStripSeparator13
            // 
            this.toolStripSeparator13.Name = "toolStripSeparator13";
            this.toolStripSeparator13.Size = new System.Drawing.Size(182, 6);
            // 
            // mnuToolsBlockFloppy
            // 
            this.mnuToolsBlockFloppy.Image = global::BrowseControl.Properties.Resources.floppydrive161;
            this.mnuToolsBlockFloppy.Name = "mnuToolsBlockFloppy";
            this.mnuToolsBlockFloppy.Size = new System.Drawing.Size(185, 22);
            this.mnuToolsBlockFloppy.Text = "Block Floppy Drive";
            this.mnuToolsBlockFloppy.Click += new System.EventHandler(this.mnuToolsBlockFloppy_Click);
            // 
            // mnuToolsBlockCD
            // 
            this.mnuToolsBlockCD.Image = global::BrowseControl.Properties.Resources.cddrive16;
            this.mnuToolsBlockCD.Name = "mnuToolsBlockCD";
            this.mnuToolsBlockCD.Size = new System.Drawing.Size(185, 22);
            this.mnuToolsBlockCD.Text = "Block CD Drive";
            this.mnuToolsBlockCD.Click += new System.EventHandler(this.mnuToolsBlockCD_Click);
            // 
            // mnuToolsBlockUSB
            // 
            this.mnuToolsBlockUSB.Image = global::BrowseControl.Properties.Resources.usbdrive16;
            this.mnuToolsBlockUSB.Name = "mnuToolsBlockUSB";
            this.mnuToolsBlockUSB.Size = new System.Drawing.Size(185, 22);
            this.mnuToolsBlockUSB.Text = "Block USB Drive";
            this.mnuToolsBlockUSB.Click += new System.EventHandler(this.mnuToolsBlockUSB_Click);
            // 
            // mnuToolsLock
            // 
            this.mnuToolsLock.Image = global::BrowseControl.Properties.Resources.lock16;
            this.mnuToolsLock.Name = "mnuToolsLock";
            this.mnuToolsLock.Size = new System.Drawing.Size(185, 22);
            this.mnuToolsLock.Text = "Lock Computer";
            this.mnuToolsLock.Click += new System.EventHandler(this.mnuToolsLock_Click);
            // 
            // toolStripSeparator6
            // 
            this.toolStripSeparator6.Name = "toolStripSeparator6";
            this.toolStripSeparator6.Size = new System.Drawing.Size(244, 6);
            // 
            // mnuToolsInternet
            // 
            this.mnuToolsInternet.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuToolsInternetON,
            this.mnuToolsInternetOFF});
            this.mnuToolsInternet.Name = "mnuToolsInternet";
            this.mnuToolsInternet.Size = new System.Drawing.Size(247, 22);
            this.mnuToolsInternet.Text = "&Internet";
            this.mnuToolsInternet.MouseEnter += new System.EventHandler(this.mnuToolsInternet_MouseEnter);
            // 
            // mnuToolsInternetON
            // 
            this.mnuToolsInternetON.Name = "mnuToolsInternetON";
            this.mnuToolsInternetON.Size = new System.Drawing.Size(95, 22);
            this.mnuToolsInternetON.Text = "ON";
            this.mnuToolsInternetON.Click += new System.EventHandler(this.mnuToolsInternetON_Click);
            // 
            // mnuToolsInternetOFF
            // 
            this.mnuToolsInternetOFF.Name = "mnuToolsInternetOFF";
            this.mnuToolsInternetOFF.Size = new System.Drawing.Size(95, 22);
            this.mnuToolsInternetOFF.Text = "OFF";
            this.mnuToolsInternetOFF.Click += new System.EventHandler(this.mnuToolsInternetOFF_Click);
            // 
            // mnuToolsInternetSch
            // 
            this.mnuToolsInternetSch.Name = "mnuToolsInternetSch";
            this.mnuToolsInternetSch.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.S)));
            this.mnuToolsInternetSch.Size = new System.Drawing.Size(247, 22);
            this.mnuToolsInternetSch.Text = "Internet &Scheduler";
            this.mnuToolsInternetSch.Click += new System.EventHandler(this.mnuToolsInternetSch_Click);
            // 
            // mnuToolsTimer
            // 
            this.mnuToolsTimer.Name = "mnuToolsTimer";
            this.mnuToolsTimer.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.T)));
            this.mnuToolsTimer.Size = new System.Drawing.Size(247, 22);
            this.mnuToolsTimer.Text = "&Timer";
            this.mnuToolsTimer.Click += new System.EventHandler(this.mnuToolsTimer_Click);
            // 
            // toolStripSeparator7
            // 
            this.toolStripSeparator7.Name = "toolStripSeparator7";
            this.toolStripSeparator7.Size = new System.Drawing.Size(244, 6);
            // 
            // mnuToolsURLfilter
            // 
            this.mnuToolsURLfilter.Image = ((System.Drawing.Image)(resources.GetObject("mnuToolsURLfilter.Image")));
            this.mnuToolsURLfilter.Name = "mnuToolsURLfilter";
            this.mnuToolsURLfilter.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.U)));
            this.mnuToolsURLfilter.Size = new System.Drawing.Size(247, 22);
            this.mnuToolsURLfilter.Text = "URL &Filter";
            this.mnuToolsURLfilter.Click += new System.EventHandler(this.mnuToolsURLfilter_Click);
            // 
            // toolStripSeparator8
            // 
            this.toolStripSeparator8.Name = "toolStripSeparator8";
            this.toolStripSeparator8.Size = new System.Drawing.Size(244, 6);
            // 
            // mnuToolsApp
            // 
            this.mnuToolsApp.Image = ((System.Drawing.Image)(resources.GetObject("mnuToolsApp.Image")));
            this.mnuToolsApp.Name = "mnuToolsApp";
            this.mnuToolsApp.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.B)));
            this.mnuToolsApp.Size = new System.Drawing.Size(247, 22);
            this.mnuToolsApp.Text = "App &Blocker";
            this.mnuToolsApp.Click += new System.EventHandler(this.mnuToolsApp_Click);
            // 
            // mnuToolsAppSCH
            // 
            this.mnuToolsAppSCH.Image = ((System.Drawing.Image)(resources.GetObject("mnuToolsAppSCH.Image")));
            this.mnuToolsAppSCH.Name = "mnuToolsAppSCH";
            this.mnuToolsAppSCH.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.K)));
            this.mnuToolsAppSCH.Size = new System.Drawing.Size(247, 22);
            this.mnuToolsAppSCH.Text = "App Bloc&ker Scheduler";
            this.mnuToolsAppSCH.Click += new System.EventHandler(this.mnuToolsAppSCH_Click);
            // 
            // toolStripSeparator9
            // 
            this.toolStripSeparator9.Name = "toolStripSeparator9";
            this.toolStripSeparator9.Size = new System.Drawing.Size(244, 6);
            // 
            // mnuToolsApply
            // 
            this.mnuToolsApply.Image = ((System.Drawing.Image)(resources.GetObject("mnuToolsApply.Image")));
            this.mnuToolsApply.Name = "mnuToolsApply";
            this.mnuToolsApply.Size = new System.Drawing.Size(247, 22);
            this.mnuToolsApply.Text = "&Apply Internet Settings to Clients";
            this.mnuToolsApply.Click += new System.EventHandler(this.mnuToolsApply_Click);
            // 
            // mnuToolsInherit
            // 
            this.mnuToolsInherit.Image = ((System.Drawing.Image)(resources.GetObject("mnuToolsInherit.Image")));
            this.mnuToolsInherit.Name = "mnuToolsInherit";
            this.mnuToolsInherit.Size = new System.Drawing.Size(247, 22);
            this.mnuToolsInherit.Text = "In&herit Parent Internet Settings";
            this.mnuToolsInherit.Click += new System.EventHandler(this.mnuToolsInherit_Click);
            // 
            // mnuToolsClear
            // 
            this.mnuToolsClear.Image = ((System.Drawing.Image)(resources.GetObject("mnuToolsClear.Image")));
            this.mnuToolsClear.Name = "mnuToolsClear";
            this.mnuToolsClear.Size = new System.Drawing.Size(247, 22);
            this.mnuToolsClear.Text = "Clea&r Internet Settings";
            this.mnuToolsClear.Click += new System.EventHandler(this.mnuToolsClear_Click);
            // 
            // toolStripSeparator10
            // 
            this.toolStripSeparator10.Name = "toolStripSeparator10";
            this.toolStripSeparator10.Size = new System.Drawing.Size(244, 6);
            // 
            // mnuToolsGroupSettings
            // 
            this.mnuToolsGroupSettings.Image = ((System.Drawing.Image)(resources.GetObject("mnuToolsGroupSettings.Image")));
            this.mnuToolsGroupSettings.Name = "mnuToolsGroupSettings";
            this.mnuToolsGroupSettings.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.G)));
            this.mnuToolsGroupSettings.Size = new System.Drawing.Size(247, 22);
            this.mnuToolsGroupSettings.Text = "&Group Settings";
            this.mnuToolsGroupSettings.Click += new System.EventHandler(this.mnuToolsGroupSettings_Click);
            // 
            // mnuToolsCopy
            // 
            this.mnuToolsCopy.Image = ((System.Drawing.Image)(resources.GetObject("mnuToolsCopy.Image")));
            this.mnuToolsCopy.Name = "mnuToolsCopy";
            this.mnuToolsCopy.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Y)));
            this.mnuToolsCopy.Size = new System.Drawing.Size(247, 22);
            this.mnuToolsCopy.Text = "Co&py Group Settings";
            this.mnuToolsCopy.Click += new System.EventHandler(this.mnuToolsCopy_Click);
            // 
            // mnuToolsClientSettings
            // 
            this.mnuToolsClientSettings.Image = ((System.Drawing.Image)(resources.GetObject("mnuToolsClientSettings.Image")));
            this.mnuToolsClientSettings.Name = "mnuToolsClientSettings";
            this.mnuToolsClientSettings.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.C)));
            this.mnuToolsClientSettings.Size = new System.Drawing.Size(247, 22);
            this.mnuToolsClientSettings.Text = "&Client Settings";
            this.mnuToolsClientSettings.Click += new System.EventHandler(this.mnuToolsClientSettings_Click);
            // 
            // toolStripSeparator11
            // 
            this.toolStripSeparator11.Name = "toolStripSeparator11";
            this.toolStripSeparator11.Size = new System.Drawing.Size(244, 6);
            // 
            // mnuToolsOptions
            // 
            this.mnuToolsOptions.Image = ((System.Drawing.Image)(resources.GetObject("mnuToolsOptions.Image")));
            this.mnuToolsOptions.Name = "mnuToolsOptions";
            this.mnuToolsOptions.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.O)));
            this.mnuToolsOptions.Size = new System.Drawing.Size(247, 22);
            this.mnuToolsOptions.Text = "&Options";
            this.mnuToolsOptions.Click += new System.EventHandler(this.mnuToolsOptions_Click);
            // 
            // mnuAdv
            // 
            this.mnuAdv.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuAdvUsers,
            this.toolStripSeparator14,
            this.mnuAdvRemote,
            this.toolStripSeparator42,
            this.mnuGetClients,
            this.toolStripSeparator18,
            this.mnuToolsImport});
            this.mnuAdv.Name = "mnuAdv";
            this.mnuAdv.Size = new System.Drawing.Size(72, 20);
            this.mnuAdv.Text = "Advanced";
            this.mnuAdv.DropDownOpening += new System.EventHandler(this.mnuAdv_DropDownOpening);
            // 
            // mnuAdvUsers
            // 
            this.mnuAdvUsers.Image = ((System.Drawing.Image)(resources.GetObject("mnuAdvUsers.Image")));
            this.mnuAdvUsers.Name = "mnuAdvUsers";
            this.mnuAdvUsers.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.P)));
            this.mnuAdvUsers.Size = new System.Drawing.Size(220, 22);
            this.mnuAdvUsers.Text = "&Operators";
            this.mnuAdvUsers.Click += new System.EventHandler(this.mnuAdvUsers_Click);
            // 
            // toolStripSeparator14
            // 
            this.toolStripSeparator14.Name = "toolStripSeparator14";
            this.toolStripSeparator14.Size = new System.Drawing.Size(217, 6);
            // 
            // mnuAdvRemote
            // 
            this.mnuAdvRemote.Image = ((System.Drawing.Image)(resources.GetObject("mnuAdvRemote.Image")));
            this.mnuAdvRemote.Name = "mnuAdvRemote";
            this.mnuAdvRemote.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.I)));
            this.mnuAdvRemote.Size = new System.Drawing.Size(220, 22);
            this.mnuAdvRemote.Text = "Remote Client Install";
            this.mnuAdvRemote.Click += new System.EventHandler(this.mnuAdvRemote_Click);
            // 
            // toolStripSeparator42
            // 
            this.toolStripSeparator42.Name = "toolStripSeparator42";
            this.toolStripSeparator42.Size = new System.Drawing.Size(217, 6);
            // 
            // mnuGetClients
            // 
            this.mnuGetClients.Image = ((System.Drawing.Image)(resources.GetObject("mnuGetClients.Image")));
            this.mnuGetClients.Name = "mnuGetClients";
            this.mnuGetClients.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.R)));
            this.mnuGetClients.Size = new System.Drawing.Size(220, 22);
            this.mnuGetClients.Text = "&Redirect Clients";
            this.mnuGetClients.Click += new System.EventHandler(this.mnuGetClients_Click);
            // 
            // toolStripSeparator18
            // 
            this.toolStripSeparator18.Name = "toolStripSeparator18";
            this.toolStripSeparator18.Size = new System.Drawing.Size(217, 6);
            // 
            // mnuToolsImport
            // 
            this.mnuToolsImport.Image = ((System.Drawing.Image)(resources.GetObject("mnuToolsImport.Image")));
            this.mnuToolsImport.Name = "mnuToolsImport";
            this.mnuToolsImport.ShortcutKeys = ((System.Windows.Forms.Keys)(((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Shift)
                        | System.Windows.Forms.Keys.U)));
            this.mnuToolsImport.Size = new System.Drawing.Size(220, 22);
            this.mnuToolsImport.Text = "Import &Users";
            this.mnuToolsImport.Click += new System.EventHandler(this.mnuToolsImport_Click);
            // 
            // mnuHelp
            // 
            this.mnuHelp.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuHelpUserGuide,
            this.mnuHelpReg,
            this.toolStripSeparator16,
            this.mnuHelpBCOnline,
            this.mnuHelpPricing,
            this.mnuHelpFAQ,
            this.toolStripSeparator17,
            this.mnuHelpAbout});
            this.mnuHelp.Name = "mnuHelp";
            this.mnuHelp.Size = new System.Drawing.Size(44, 20);
            this.mnuHelp.Text = "Help";
            // 
            // mnuHelpUserGuide
            // 
            this.mnuHelpUserGuide.Image = global::BrowseControl.Properties.Resources.help16;
            this.mnuHelpUserGuide.Name = "mnuHelpUserGuide";
            this.mnuHelpUserGuide.ShortcutKeys = System.Windows.Forms.Keys.F1;
            this.mnuHelpUserGuide.Size = new System.Drawing.Size(221, 22);
            this.mnuHelpUserGuide.Text = "&User Guide";
            this.mnuHelpUserGuide.Click += new System.EventHandler(this.mnuHelpUserGuide_Click);
            // 
            // mnuHelpReg
            // 
            this.mnuHelpReg.Image = ((System.Drawing.Image)(resources.GetObject("mnuHelpReg.Image")));
            this.mnuHelpReg.Name = "mnuHelpReg";
            this.mnuHelpReg.Size = new System.Drawing.Size(221, 22);
            this.mnuHelpReg.Text = "&Registration";
            this.mnuHelpReg.Click += new System.EventHandler(this.mnuHelpReg_Click);
            // 
            // toolStripSeparator16
            // 
            this.toolStripSeparator16.Name = "toolStripSeparator16";
            this.toolStripSeparator16.Size = new System.Drawing.Size(218, 6);
            // 
            // mnuHelpBCOnline
            // 
            this.mnuHelpBCOnline.Image = ((System.Drawing.Image)(resources.GetObject("mnuHelpBCOnline.Image")));
            this.mnuHelpBCOnline.Name = "mnuHelpBCOnline";
            this.mnuHelpBCOnline.Size = new System.Drawing.Size(221, 22);
            this.mnuHelpBCOnline.Text = "BrowseControl &Online";
            this.mnuHelpBCOnline.Click += new System.EventHandler(this.mnuHelpBCOnline_Click);
            // 
            // mnuHelpPricing
            // 
            this.mnuHelpPricing.Image = ((System.Drawing.Image)(resources.GetObject("mnuHelpPricing.Image")));
            this.mnuHelpPricing.Name = "mnuHelpPricing";
            this.mnuHelpPricing.Size = new System.Drawing.Size(221, 22);
            this.mnuHelpPricing.Text = "&Pricing and Ordering";
            this.mnuHelpPricing.Click += new System.EventHandler(this.mnuHelpPricing_Click);
            // 
            // mnuHelpFAQ
            // 
            this.mnuHelpFAQ.Image = ((System.Drawing.Image)(resources.GetObject("mnuHelpFAQ.Image")));
            this.mnuHelpFAQ.Name = "mnuHelpFAQ";
            this.mnuHelpFAQ.Size = new System.Drawing.Size(221, 22);
            this.mnuHelpFAQ.Text = "&Frequently Asked Questions";
            this.mnuHelpFAQ.Click += new System.EventHandler(this.mnuHelpFAQ_Click);
            // 
            // toolStripSeparator17
            // 
            this.toolStripSeparator17.Name = "toolStripSeparator17";
            this.toolStripSeparator17.Size = new System.Drawing.Size(218, 6);
            // 
            // mnuHelpAbout
            // 
            this.mnuHelpAbout.Image = ((System.Drawing.Image)(resources.GetObject("mnuHelpAbout.Image")));
            this.mnuHelpAbout.Name = "mnuHelpAbout";
            this.mnuHelpAbout.ShortcutKeys = ((System.Windows.Forms.Keys)(((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Shift)
                        | System.Windows.Forms.Keys.A)));
            this.mnuHelpAbout.Size = new System.Drawing.Size(221, 22);
            this.mnuHelpAbout.Text = "&About";
            this.mnuHelpAbout.Click += new System.EventHandler(this.mnuHelpAbout_Click);
            // 
            // statusBC
            // 
            this.statusBC.AllowItemReorder = true;
            this.statusBC.AllowMerge = false;
            this.statusBC.AutoSize = false;
            this.statusBC.GripMargin = new System.Windows.Forms.Padding(0);
            this.statusBC.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.statusConnectedClients,
            this.statusDisconnectedClients,
            this.statusBuild,
            this.statusWWW,
            this.statusUnreg,
            this.statusDate});
            this.statusBC.Location = new System.Drawing.Point(0, 488);
            this.statusBC.Name = "statusBC";
            this.statusBC.Size = new System.Drawing.Size(767, 24);
            this.statusBC.SizingGrip = false;
            this.statusBC.TabIndex = 1;
            // 
            // statusConnectedClients
            // 
            this.statusConnectedClients.AutoSize = false;
            this.statusConnectedClients.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right;
            this.statusConnectedClients.Image = global::BrowseControl.Properties.Resources.computer16;
            this.statusConnectedClients.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.statusConnectedClients.Name = "statusConnectedClients";
            this.statusConnectedClients.Size = new System.Drawing.Size(125, 19);
            this.statusConnectedClients.Spring = true;
            // 
            // statusDisconnectedClients
            // 
            this.statusDisconnectedClients.AutoSize = false;
            this.statusDisconnectedClients.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right;
            this.statusDisconnectedClients.Image = global::BrowseControl.Properties.Resources.computerOff16;
            this.statusDisconnectedClients.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.statusDisconnectedClients.Name = "statusDisconnectedClients";
            this.statusDisconnectedClients.Size = new System.Drawing.Size(125, 19);
            this.statusDisconnectedClients.Spring = true;
            // 
            // statusBuild
            // 
            this.statusBuild.AutoSize = false;
            this.statusBuild.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right;
            this.statusBuild.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.statusBuild.DoubleClickEnabled = true;
            this.statusBuild.ForeColor = System.Drawing.SystemColors.ControlText;
            this.statusBuild.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline;
            this.statusBuild.LinkColor = System.Drawing.SystemColors.ActiveCaption;
            this.statusBuild.Name = "statusBuild";
            this.statusBuild.Size = new System.Drawing.Size(125, 19);
            this.statusBuild.Spring = true;
            this.statusBuild.Text = "Build";
            this.statusBuild.DoubleClick += new System.EventHandler(this.statusBuild_DoubleClick);
            // 
            // statusWWW
            // 
            this.statusWWW.AutoSize = false;
            this.statusWWW.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right;
            this.statusWWW.DoubleClickEnabled = true;
            this.statusWWW.ForeColor = System.Drawing.SystemColors.ControlText;
            this.statusWWW.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline;
            this.statusWWW.LinkColor = System.Drawing.SystemColors.ActiveCaption;
            this.statusWWW.Name = "statusWWW";
            this.statusWWW.Size = new System.Drawing.Size(125, 19);
            this.statusWWW.Spring = true;
            this.statusWWW.Text = "www.vendor.example";
            this.statusWWW.ToolTipText = "www.vendor.example";
            this.statusWWW.DoubleClick += new System.EventHandler(this.statusWWW_DoubleClick);
            // 
            // statusUnreg
            // 
            this.statusUnreg.AutoSize = false;
            this.statusUnreg.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right;
            this.statusUnreg.DoubleClickEnabled = true;
            this.statusUnreg.ForeColor = System.Drawing.SystemColors.ControlText;
            this.statusUnreg.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline;
            this.statusUnreg.LinkColor = System.Drawing.SystemColors.ActiveCaption;
            this.statusUnreg.Name = "statusUnreg";
            this.statusUnreg.Size = new System.Drawing.Size(125, 19);
            this.statusUnreg.Spring = true;
            this.statusUnreg.Text = "Unregistered";
            this.statusUnreg.DoubleClick += new System.EventHandler(this.statusUnreg_DoubleClick);
            // 
            // statusDate
            // 
            this.statusDate.AutoSize = false;
            this.statusDate.DoubleClickEnabled = true;
            this.statusDate.ForeColor = System.Drawing.SystemColors.ControlText;
            this.statusDate.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline;
            this.statusDate.LinkColor = System.Drawing.SystemColors.ActiveCaption;
            this.statusDate.Name = "statusDate";
            this.statusDate.Size = new System.Drawing.Size(125, 19);
            this.statusDate.Spring = true;
            this.statusDate.DoubleClick += new System.EventHandler(this.statusDate_DoubleClick);
            // 
            // toolBC
            // 
            this.toolBC.AllowItemReorder = true;
            this.toolBC.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolBC.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolAddNew,
            this.toolRename,
            this.toolDelete,
            this.toolStripSeparator19,
            this.toolRefresh,
            this.toolStripSeparator20,
            this.toolFind,
            this.toolStripSeparator46,
            this.toolInternet,
            this.toolSCH,
            this.toolTimer,
            this.toolStripSeparator21,
            this.toolURL,
            this.toolStripSeparator44,
            this.toolApp,
            this.toolAppSCH,
            this.toolStripSeparator22,
            this.toolGroupSettings,
            this.toolCopy,
            this.toolClientSettings,
            this.toolStripSeparator23,
            this.toolShtSch,
            this.toolStripSeparator49,
            this.toolProperties,
            this.toolStripSeparator24,
            this.toolOptions,
            this.toolStripSeparator25,
            this.toolView,
            this.toolStripSeparator26,
            this.toolLogout,
            this.toolStripSeparator27,
            this.toolHelp});
            this.toolBC.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow;
            this.toolBC.Location = new System.Drawing.Point(0, 24);
            this.toolBC.Name = "toolBC";
            this.toolBC.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional;
            this.toolBC.Size = new System.Drawing.Size(767, 25);
            this.toolBC.TabIndex = 2;
            this.toolBC.Text = "toolStrip1";
            // 
            // toolAddNew
            // 
            this.toolAddNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolAddNew.Image = ((System.Drawing.Image)(resources.GetObject("toolAddNew.Image")));
            this.toolAddNew.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolAddNew.Name = "toolAddNew";
            this.toolAddNew.Size = new System.Drawing.Size(23, 22);
            this.toolAddNew.Text = "Add New Group";
            this.toolAddNew.Click += new System.EventHandler(this.toolAddNew_Click);
            // 
            // toolRename
            // 
            this.toolRename.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolRename.Image = ((System.Drawing.Image)(resources.GetObject("toolRename.Image")));
            this.toolRename.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolRename.Name = "toolRename";
            this.toolRename.Size = new System.Drawing.Size(23, 22);
            this.toolRename.Text = "Rename";
            this.toolRename.Click += new System.EventHandler(this.toolRename_Click);
            // 
            // toolDelete
            // 
            this.toolDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolDelete.Image = ((System.Drawing.Image)(resources.GetObject("toolDelete.Image")));
            this.toolDelete.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolDelete.Name = "toolDelete";
            this.toolDelete.Size = new System.Drawing.Size(23, 22);
            this.toolDelete.Text = "Delete";
            this.toolDelete.Click += new System.EventHandler(this.toolDelete_Click);
            // 
            // toolStripSeparator19
            // 
            this.toolStripSeparator19.Name = "toolStripSeparator19";
            this.toolStripSeparator19.Size = new System.Drawing.Size(6, 25);
            // 
            // toolRefresh
            // 
            this.toolRefresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolRefresh.Image = ((System.Drawing.Image)(resources.GetObject("toolRefresh.Image")));
            this.toolRefresh.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolRefresh.Name = "toolRefresh";
            this.toolRefresh.Size = new System.Drawing.Size(23, 22);
            this.toolRefresh.Text = "Refresh";
            this.toolRefresh.Click += new System.EventHandler(this.toolRefresh_Click);
            // 
            // toolStripSeparator20
            // 
            this.toolStripSeparator20.Name = "toolStripSeparator20";
            this.toolStripSeparator20.Size = new System.Drawing.Size(6, 25);
            // 
            // toolFind
            // 
            this.toolFind.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolFind.Image = global::BrowseControl.Properties.Resources.find16_6;
            this.toolFind.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolFind.Name = "toolFind";
            this.toolFind.Size = new System.Drawing.Size(23, 22);
            this.toolFind.Text = "Find";
            this.toolFind.Click += new System.EventHandler(this.toolFind_Click);
            // 
            // toolStripSeparator46
            // 
            this.toolStripSeparator46.Name = "toolStripSeparator46";
            this.toolStripSeparator46.Size = new System.Drawing.Size(6, 25);
            // 
            // toolInternet
            // 
            this.toolInternet.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolInternet.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuToolInternetON,
            this.mnuToolInternetOFF});
            this.toolInternet.Image = ((System.Drawing.Image)(resources.GetObject("toolInternet.Image")));
            this.toolInternet.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolInternet.Name = "toolInternet";
            this.toolInternet.Size = new System.Drawing.Size(29, 22);
            this.toolInternet.Text = "Internet ON/OFF";
            this.toolInternet.Click += new System.EventHandler(this.toolInternet_Click);
            // 
            // mnuToolInternetON
            // 
            this.mnuToolInternetON.Name = "mnuToolInternetON";
            this.mnuToolInternetON.Size = new System.Drawing.Size(95, 22);
            this.mnuToolInternetON.Text = "ON";
            this.mnuToolInternetON.Click += new System.EventHandler(this.mnuToolInternetON_Click);
            // 
            // mnuToolInternetOFF
            // 
            this.mnuToolInternetOFF.Name = "mnuToolInternetOFF";
            this.mnuToolInternetOFF.Size = new System.Drawing.Size(95, 22);
            this.mnuToolInternetOFF.Text = "OFF";
            this.mnuToolInternetOFF.Click += new System.EventHandler(this.mnuToolInternetOFF_Click);
            // 
            // toolSCH
            // 
            this.toolSCH.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolSCH.Image = ((System.Drawing.Image)(resources.GetObject("toolSCH.Image")));
            this.toolSCH.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolSCH.Name = "toolSCH";
            this.toolSCH.Size = new System.Drawing.Size(23, 22);
            this.toolSCH.Text = "Internet Scheduler";
            this.toolSCH.Click += new System.EventHandler(this.toolSCH_Click);
            // 
            // toolTimer
            // 
            this.toolTimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolTimer.Image = ((System.Drawing.Image)(resources.GetObject("toolTimer.Image")));
            this.toolTimer.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolTimer.Name = "toolTimer";
            this.toolTimer.Size = new System.Drawing.Size(23, 22);
            this.toolTimer.Text = "Timer";
            this.toolTimer.Click += new System.EventHandler(this.toolTimer_Click);
            // 
            // toolStripSeparator21
            // 
            this.toolStripSeparator21.Name = "toolStripSeparator21";
            this.toolStripSeparator21.Size = new System.Drawing.Size(6, 25);
            // 
            // toolURL
            // 
            this.toolURL.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolURL.Image = ((System.Drawing.Image)(resources.GetObject("toolURL.Image")));
            this.toolURL.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolURL.Name = "toolURL";
            this.toolURL.Size = new System.Drawing.Size(23, 22);
            this.toolURL.Text = "URL Filter";
            this.toolURL.Click += new System.EventHandler(this.toolURL_Click);
            // 
            // toolStripSeparator44
            // 
            this.toolStripSeparator44.Name = "toolStripSeparator44";
            this.toolStripSeparator44.Size = new System.Drawing.Size(6, 25);
            // 
            // toolApp
            // 
            this.toolApp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolApp.Image = ((System.Drawing.Image)(resources.GetObject("toolApp.Image")));
            this.toolApp.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolApp.Name = "toolApp";
            this.toolApp.Size = new System.Drawing.Size(23, 22);
            this.toolApp.Text = "App Blocker";
            this.toolApp.Click += new System.EventHandler(this.toolApp_Click);
            // 
            // toolAppSCH
            // 
            this.toolAppSCH.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolAppSCH.Image = ((System.Drawing.Image)(resources.GetObject("toolAppSCH.Image")));
            this.toolAppSCH.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolAppSCH.Name = "toolAppSCH";
            this.toolAppSCH.Size = new System.Drawing.Size(23, 22);
            this.toolAppSCH.Text = "App Blocker Scheduler";
            this.toolAppSCH.Click += new System.EventHandler(this.toolAppSCH_Click);
            // 
            // toolStripSeparator22
            // 
            this.toolStripSeparator22.Name = "toolStripSeparator22";
            this.toolStripSeparator22.Size = new System.Drawing.Size(6, 25);
            // 
            // toolGroupSettings
            // 
            this.toolGroupSettings.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolGroupSettings.Image = ((System.Drawing.Image)(resources.GetObject("toolGroupSettings.Image")));
            this.toolGroupSettings.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolGroupSettings.Name = "toolGroupSettings";
            this.toolGroupSettings.Size = new System.Drawing.Size(23, 22);
            this.toolGroupSettings.Text = "Group Settings";
            this.toolGroupSettings.Click += new System.EventHandler(this.toolGroupSettings_Click);
            // 
            // toolCopy
            // 
            this.toolCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolCopy.Image = ((System.Drawing.Image)(resources.GetObject("toolCopy.Image")));
            this.toolCopy.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolCopy.Name = "toolCopy";
            this.toolCopy.Size = new System.Drawing.Size(23, 22);
            this.toolCopy.Text = "Copy Group Settings";
            this.toolCopy.Click += new System.EventHandler(this.toolCopy_Click);
            // 
            // toolClientSettings
            // 
            this.toolClientSettings.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolClientSettings.Image = ((System.Drawing.Image)(resources.GetObject("toolClientSettings.Image")));
            this.toolClientSettings.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolClientSettings.Name = "toolClientSettings";
            this.toolClientSettings.Size = new System.Drawing.Size(23, 22);
            this.toolClientSettings.Text = "toolStripButton12";
            this.toolClientSettings.ToolTipText = "Client Settings";
            this.toolClientSettings.Click += new System.EventHandler(this.toolClientSettings_Click);
            // 
            // toolStripSeparator23
            // 
            this.toolStripSeparator23.Name = "toolStripSeparator23";
            this.toolStripSeparator23.Size = new System.Drawing.Size(6, 25);
            // 
            // toolShtSch
            // 
            this.toolShtSch.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolShtSch.Image = global::BrowseControl.Properties.Resources.shtScheduler161;
            this.toolShtSch.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolShtSch.Name = "toolShtSch";
            this.toolShtSch.Size = new System.Drawing.Size(23, 22);
            this.toolShtSch.Text = "Shutdown Scheduler";
            this.toolShtSch.Click += new System.EventHandler(this.toolShtSch_Click);
            // 
            // toolStripSeparator49
            // 
            this.toolStripSeparator49.Name = "toolStripSeparator49";
            this.toolStripSeparator49.Size = new System.Drawing.Size(6, 25);
            // 
            // toolProperties
            // 
            this.toolProperties.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolProperties.Image = ((System.Drawing.Image)(resources.GetObject("toolProperties.Image")));
            this.toolProperties.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolProperties.Name = "toolProperties";
            this.toolProperties.Size = new System.Drawing.Size(23, 22);
            this.toolProperties.Text = "toolStripButton13";
            this.toolProperties.ToolTipText = "Properties";
            this.toolProperties.Click += new System.EventHandler(this.toolProperties_Click);
            // 
            // toolStripSeparator24
            // 
            this.toolStripSeparator24.Name = "toolStripSeparator24";
            this.toolStripSeparator24.Size = new System.Drawing.Size(6, 25);
            // 
            // toolOptions
            // 
            this.toolOptions.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolOptions.Image = ((System.Drawing.Image)(resources.GetObject("toolOptions.Image")));
            this.toolOptions.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolOptions.Name = "toolOptions";
            this.toolOptions.Size = new System.Drawing.Size(23, 22);
            this.toolOptions.Text = "toolStripButton14";
            this.toolOptions.ToolTipText = "Options";
            this.toolOptions.Click += new System.EventHandler(this.toolOptions_Click);
            // 
            // toolStripSeparator25
            // 
            this.toolStripSeparator25.Name = "toolStripSeparator25";
            this.toolStripSeparator25.Size = new System.Drawing.Size(6, 25);
            // 
            // toolView
            // 
            this.toolView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolView.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuToolLarge,
            this.mnuToolSmall,
            this.mnuToolList,
            this.mnuToolDetails});
            this.toolView.Image = ((System.Drawing.Image)(resources.GetObject("toolView.Image")));
            this.toolView.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolView.Name = "toolView";
            this.toolView.Size = new System.Drawing.Size(29, 22);
            this.toolView.Text = "toolStripDropDownButton2";
            this.toolView.ToolTipText = "View";
            // 
            // mnuToolLarge
            // 
            this.mnuToolLarge.CheckOnClick = true;
            this.mnuToolLarge.Name = "mnuToolLarge";
            this.mnuToolLarge.Size = new System.Drawing.Size(134, 22);
            this.mnuToolLarge.Text = "Large Icons";
            this.mnuToolLarge.Click += new System.EventHandler(this.mnuToolLarge_Click);
            // 
            // mnuToolSmall
            // 
            this.mnuToolSmall.CheckOnClick = true;
            this.mnuToolSmall.Name = "mnuToolSmall";
            this.mnuToolSmall.Size = new System.Drawing.Size(134, 22);
            this.mnuToolSmall.Text = "Small Icons";
            this.mnuToolSmall.Click += new System.EventHandler(this.mnuToolSmall_Click);
            // 
            // mnuToolList
            // 
            this.mnuToolList.CheckOnClick = true;
            this.mnuToolList.Name = "mnuToolList";
            this.mnuToolList.Size = new System.Drawing.Size(134, 22);
            this.mnuToolList.Text = "List";
            this.mnuToolList.Click += new System.EventHandler(this.mnuToolList_Click);
            // 
            // mnuToolDetails
            // 
            this.mnuToolDetails.CheckOnClick = true;
            this.mnuToolDetails.Name = "mnuToolDetails";
            this.mnuToolDetails.Size = new System.Drawing.Size(134, 22);
            this.mnuToolDetails.Text = "Details";
            this.mnuToolDetails.Click += new System.EventHandler(this.mnuToolDetails_Click);
            // 
            // toolStripSeparator26
            // 
            this.toolStripSeparator26.Name = "toolStripSeparator26";
            this.toolStripSeparator26.Size = new System.Drawing.Size(6, 25);
            // 
            // toolLogout
            // 
            this.toolLogout.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolLogout.Image = ((System.Drawing.Image)(resources.GetObject("toolLogout.Image")));
            this.toolLogout.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolLogout.Name = "toolLogout";
            this.toolLogout.Size = new System.Drawing.Size(23, 22);
            this.toolLogout.Text = "toolStripButton15";
            this.toolLogout.ToolTipText = "Logout";
            this.toolLogout.Click += new System.EventHandler(this.toolLogout_Click);
            // 
            // toolStripSeparator27
            // 
            this.toolStripSeparator27.Name = "toolStripSeparator27";
            this.toolStripSeparator27.Size = new System.Drawing.Size(6, 25);
            // 
            // toolHelp
            // 
            this.toolHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolHelp.Image = global::BrowseControl.Properties.Resources.help16;
            this.toolHelp.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolHelp.Name = "toolHelp";
            this.toolHelp.Size = new System.Drawing.Size(23, 22);
            this.toolHelp.Text = "toolStripButton16";
            this.toolHelp.ToolTipText = "User Guide";
            this.toolHelp.Click += new System.EventHandler(this.toolHelp_Click);
            // 
            // tvwBC
            // 
            this.tvwBC.AllowDrop = true;
            this.tvwBC.CausesValidation = false;
            this.tvwBC.Dock = System.Windows.Forms.DockStyle.Left;
            this.tvwBC.HideSelection = false;
            this.tvwBC.ImageIndex = 0;
            this.tvwBC.ImageList = this.ilsBC;
            this.tvwBC.LabelEdit = true;
            this.tvwBC.Location = new System.Drawing.Point(0, 49);
            this.tvwBC.Name = "tvwBC";
            this.tvwBC.SelectedImageIndex = 0;
            this.tvwBC.ShowRootLines = false;
            this.tvwBC.Size = new System.Drawing.Size(172, 439);
            this.tvwBC.TabIndex = 3;
            this.tvwBC.GiveFeedback += new System.Windows.Forms.GiveFeedbackEventHandler(this.tvwBC_GiveFeedback);
            this.tvwBC.DragLeave += new System.EventHandler(this.tvwBC_DragLeave);
            this.tvwBC.AfterLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this.tvwBC_AfterLabelEdit);
            this.tvwBC.Enter += new System.EventHandler(this.tvwBC_Enter);
            this.tvwBC.DragDrop += new System.Windows.Forms.DragEventHandler(this.tvwBC_DragDrop);
            this.tvwBC.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.tvwBC_AfterSelect);
            this.tvwBC.MouseDown += new System.Windows.Forms.MouseEventHandler(this.tvwBC_MouseDown);
            this.tvwBC.DragEnter += new System.Windows.Forms.DragEventHandler(this.tvwBC_DragEnter);
            this.tvwBC.KeyUp += new System.Windows.Forms.KeyEventHandler(this.tvwBC_KeyUp);
            this.tvwBC.BeforeLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this.tvwBC_BeforeLabelEdit);
            this.tvwBC.BeforeSelect += new System.Windows.Forms.TreeViewCancelEventHandler(this.tvwBC_BeforeSelect);
            this.tvwBC.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this.tvwBC_ItemDrag);
            this.tvwBC.DragOver += new System.Windows.Forms.DragEventHandler(this.tvwBC_DragOver);
            // 
            // ilsBC
            // 
            this.ilsBC.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ilsBC.ImageStream")));
            this.ilsBC.TransparentColor = System.Drawing.Color.Transparent;
            this.ilsBC.Images.SetKeyName(0, "root16.png");
            this.ilsBC.Images.SetKeyName(1, "Group16.png");
            this.ilsBC.Images.SetKeyName(2, "openGroup16.png");
            this.ilsBC.Images.SetKeyName(3, "computer16.png");
            this.ilsBC.Images.SetKeyName(4, "computerOff16.png");
            // 
            // splitter1
            // 
            this.splitter1.Location = new System.Drawing.Point(172, 49);
            this.splitter1.Name = "splitter1";
            this.splitter1.Size = new System.Drawing.Size(3, 439);
            this.splitter1.TabIndex = 4;
            this.splitter1.TabStop = false;
            // 
            // cmnuContext
            // 
            this.cmnuContext.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuName,
            this.toolStripSeparator31,
            this.mnuInternet,
            this.mnuInternetSCH,
            this.mnuTimer,
            this.toolStripSeparator32,
            this.mnuURLfilter,
            this.toolStripSeparator33,
            this.mnuApp,
            this.mnuAppSCH,
            this.toolStripSeparator34,
            this.mnuApply,
            this.mnuInherit,
            this.mnuClear,
            this.toolStripSeparator37,
            this.mnuAdd,
            this.mnuRename,
            this.mnuDelete,
            this.toolStripSeparator35,
            this.mnuRefresh,
            this.toolStripSeparator40,
            this.mnuGroupSettings,
            this.mnuCopy,
            this.mnuClientSettings,
            this.toolStripSeparator36,
            this.mnuProperties});
            this.cmnuContext.Name = "mnuContext";
            this.cmnuContext.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional;
            this.cmnuContext.Size = new System.Drawing.Size(248, 448);
            this.cmnuContext.Opening += new System.ComponentModel.CancelEventHandler(this.cmnuContext_Opening);
            // 
            // mnuName
            // 
            this.mnuName.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuServices,
            this.toolStripSeparator28,
            this.mnuShutdown,
            this.mnuRestart,
            this.mnuBoot,
            this.toolStripSeparator47,
            this.mnuShtSch,
            this.toolStripSeparator29,
            this.mnuGSI,
            this.toolStripSeparator30,
            this.mnuBlockFloppy,
            this.mnuBlockCD,
            this.mnuBlockUSB,
            this.mnuLock});
            this.mnuName.Name = "mnuName";
            this.mnuName.Size = new System.Drawing.Size(247, 22);
            this.mnuName.Paint += new System.Windows.Forms.PaintEventHandler(this.mnuName_Paint);
            this.mnuName.MouseEnter += new System.EventHandler(this.mnuName_MouseEnter);
            // 
            // mnuServices
            // 
            this.mnuServices.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuStopService,
            this.mnuUninstall});
            this.mnuServices.Image = global::BrowseControl.Properties.Resources.services;
            this.mnuServices.Name = "mnuServices";
            this.mnuServices.Size = new System.Drawing.Size(185, 22);
            this.mnuServices.Text = "Services";
            this.mnuServices.MouseEnter += new System.EventHandler(this.mnuServices_MouseEnter);
            // 
            // mnuStopService
            // 
            this.mnuStopService.Image = global::BrowseControl.Properties.Resources.stopservice16_2;
            this.mnuStopService.Name = "mnuStopService";
            this.mnuStopService.Size = new System.Drawing.Size(138, 22);
            this.mnuStopService.Text = "Stop Service";
            this.mnuStopService.Click += new System.EventHandler(this.mnuStopService_Click);
            // 
            // mnuUninstall
            // 
            this.mnuUninstall.Image = global::BrowseControl.Properties.Resources.uninstall16_2;
            this.mnuUninstall.Name = "mnuUninstall";
            this.mnuUninstall.Size = new System.Drawing.Size(138, 22);
            this.mnuUninstall.Text = "UnInstall";
            this.mnuUninstall.Click += new System.EventHandler(this.mnuUninstall_Click);
            // 
            // toolStripSeparator28
            // 
            this.toolStripSeparator28.Name = "toolStripSeparator28";
            this.toolStripSeparator28.Size = new System.Drawing.Size(182, 6);
            // 
            // mnuShutdown
            // 
            this.mnuShutdown.Image = global::BrowseControl.Properties.Resources.shutdown16;
            this.mnuShutdown.Name = "mnuShutdown";
            this.mnuShutdown.Size = new System.Drawing.Size(185, 22);
            this.mnuShutdown.Text = "Shutdown Computer";
            this.mnuShutdown.Click += new System.EventHandler(this.mnuShutdown_Click);
            // 
            // mnuRestart
            // 
            this.mnuRestart.Image = global::BrowseControl.Properties.Resources.restart16;
            this.mnuRestart.Name = "mnuRestart";
            this.mnuRestart.Size = new System.Drawing.Size(185, 22);
            this.mnuRestart.Text = "Restart Computer";
            this.mnuRestart.Click += new System.EventHandler(this.mnuRestart_Click);
            // 
            // mnuBoot
            // 
            this.mnuBoot.Image = global::BrowseControl.Properties.Resources.boot161;
            this.mnuBoot.Name = "mnuBoot";
            this.mnuBoot.Size = new System.Drawing.Size(185, 22);
            this.mnuBoot.Text = "Boot Computer";
            this.mnuBoot.Click += new System.EventHandler(this.mnuBoot_Click);
            // 
            // toolStripSeparator47
            // 
            this.toolStripSeparator47.Name = "toolStripSeparator47";
            this.toolStripSeparator47.Size = new System.Drawing.Size(182, 6);
            // 
            // mnuShtSch
            // 
            this.mnuShtSch.Image = global::BrowseControl.Properties.Resources.shtScheduler161;
            this.mnuShtSch.Name = "mnuShtSch";
            this.mnuShtSch.Size = new System.Drawing.Size(185, 22);
            this.mnuShtSch.Text = "Shutdown Scheduler";
            this.mnuShtSch.Click += new System.EventHandler(this.mnuShtSch_Click);
            // 
            // toolStripSeparator29
            // 
            this.toolStripSeparator29.Name = "toolStripSeparator29";
            this.toolStripSeparator29.Size = new System.Drawing.Size(182, 6);
            // 
            // mnuGSI
            // 
            this.mnuGSI.Image = global::BrowseControl.Properties.Resources.getsystemInfo16;
            this.mnuGSI.Name = "mnuGSI";
            this.mnuGSI.Size = new System.Drawing.Size(185, 22);
            this.mnuGSI.Text = "Get System Info";
            this.mnuGSI.Click += new System.EventHandler(this.mnuGSI_Click);
            // 
            // toolStripSeparator30
            // 
            this.toolStripSeparator30.Name = "toolStripSeparator30";
            this.toolStripSeparator30.Size = new System.Drawing.Size(182, 6);
            // 
            // mnuBlockFloppy
            // 
            this.mnuBlockFloppy.Image = global::BrowseControl.Properties.Resources.floppydrive162;
            this.mnuBlockFloppy.Name = "mnuBlockFloppy";
            this.mnuBlockFloppy.Size = new System.Drawing.Size(185, 22);
            this.mnuBlockFloppy.Text = "Block Floppy Drive";
            this.mnuBlockFloppy.Click += new System.EventHandler(this.mnuBlockFloppy_Click);
            // 
            // mnuBlockCD
            // 
            this.mnuBlockCD.Image = global::BrowseControl.Properties.Resources.cddrive16;
            this.mnuBlockCD.Name = "mnuBlockCD";
            this.mnuBlockCD.Size = new System.Drawing.Size(185, 22);
            this.mnuBlockCD.Text = "Block CD Drive";
            this.mnuBlockCD.Click += new System.EventHandler(this.mnuBlockCD_Click);
            // 
            // mnuBlockUSB
            // 
            this.mnuBlockUSB.Image = global::BrowseControl.Properties.Resources.usbdrive16;
            this.mnuBlockUSB.Name = "mnuBlockUSB";
            this.mnuBlockUSB.Size = new System.Drawing.Size(185, 22);
            this.mnuBlockUSB.Text = "Block USB Drive";
            this.mnuBlockUSB.Click += new System.EventHandler(this.mnuBlockUSB_Click);
            // 
            // mnuLock
            // 
            this.mnuLock.Image = global::BrowseControl.Properties.Resources.lock16;
            this.mnuLock.Name = "mnuLock";
            this.mnuLock.Size = new System.Drawing.Size(185, 22);
            this.mnuLock.Text = "Lock Computer";
            this.mnuLock.Click += new System.EventHandler(this.mnuLock_Click);
            // 
            // toolStripSeparator31
            // 
            this.toolStripSeparator31.Name = "toolStripSeparator31";
            this.toolStripSeparator31.Size = new System.Drawing.Size(244, 6);
            // 
            // mnuInternet
            // 
            this.mnuInternet.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuInternetON,
            this.mnuInternetOFF});
            this.mnuInternet.Name = "mnuInternet";
            this.mnuInternet.Size = new System.Drawing.Size(247, 22);
            this.mnuInternet.Text = "Internet";
            this.mnuInternet.MouseEnter += new System.EventHandler(this.mnuInternet_MouseEnter);
            // 
            // mnuInternetON
            // 
            this.mnuInternetON.Name = "mnuInternetON";
            this.mnuInternetON.Size = new System.Drawing.Size(95, 22);
            this.mnuInternetON.Text = "ON";
            this.mnuInternetON.Click += new System.EventHandler(this.mnuInternetON_Click);
            // 
            // mnuInternetOFF
            // 
            this.mnuInternetOFF.Name = "mnuInternetOFF";
            this.mnuInternetOFF.Size = new System.Drawing.Size(95, 22);
            this.mnuInternetOFF.Text = "OFF";
            this.mnuInternetOFF.Click += new System.EventHandler(this.mnuInternetOFF_Click);
            // 
            // mnuInternetSCH
            // 
            this.mnuInternetSCH.Name = "mnuInternetSCH";
            this.mnuInternetSCH.Size = new System.Drawing.Size(247, 22);
            this.mnuInternetSCH.Text = "Internet Scheduler";
            this.mnuInternetSCH.Click += new System.EventHandler(this.mnuInternetSCH_Click);
            // 
            // mnuTimer
            // 
            this.mnuTimer.Name = "mnuTimer";
            this.mnuTimer.Size = new System.Drawing.Size(247, 22);
            this.mnuTimer.Text = "Timer";
            this.mnuTimer.Click += new System.EventHandler(this.mnuTimer_Click);
            // 
            // toolStripSeparator32
            // 
            this.toolStripSeparator32.Name = "toolStripSeparator32";
            this.toolStripSeparator32.Size = new System.Drawing.Size(244, 6);
            // 
            // mnuURLfilter
            // 
            this.mnuURLfilter.Image = ((System.Drawing.Image)(resources.GetObject("mnuURLfilter.Image")));
            this.mnuURLfilter.Name = "mnuURLfilter";
            this.mnuURLfilter.Size = new System.Drawing.Size(247, 22);
            this.mnuURLfilter.Text = "URL Filter";
            this.mnuURLfilter.Click += new System.EventHandler(this.mnuURLfilter_Click);
            // 
            // toolStripSeparator33
            // 
            this.toolStripSeparator33.Name = "toolStripSeparator33";
            this.toolStripSeparator33.Size = new System.Drawing.Size(244, 6);
            // 
            // mnuApp
            // 
            this.mnuApp.Image = ((System.Drawing.Image)(resources.GetObject("mnuApp.Image")));
            this.mnuApp.Name = "mnuApp";
            this.mnuApp.Size = new System.Drawing.Size(247, 22);
            this.mnuApp.Text = "App Blocker";
            this.mnuApp.Click += new System.EventHandler(this.mnuApp_Click);
            // 
            // mnuAppSCH
            // 
            this.mnuAppSCH.Image = ((System.Drawing.Image)(resources.GetObject("mnuAppSCH.Image")));
            this.mnuAppSCH.Name = "mnuAppSCH";
            this.mnuAppSCH.Size = new System.Drawing.Size(247, 22);
            this.mnuAppSCH.Text = "App Blocker Scheduler";
            this.mnuAppSCH.Click += new System.EventHandler(this.mnuAppSCH_Click);
            // 
            // toolStripSeparator34
            // 
            this.toolStripSeparator34.Name = "toolStripSeparator34";
            this.toolStripSeparator34.Size = new System.Drawing.Size(244, 6);
            // 
            // mnuApply
            // 
            this.mnuApply.Image = ((System.Drawing.Image)(resources.GetObject("mnuApply.Image")));
            this.mnuApply.Name = "mnuApply";
            this.mnuApply.Size = new System.Drawing.Size(247, 22);
            this.mnuApply.Text = "Apply Internet Settings to Clients";
            this.mnuApply.Click += new System.EventHandler(this.mnuApply_Click);
            // 
            // mnuInherit
            // 
            this.mnuInherit.Image = ((System.Drawing.Image)(resources.GetObject("mnuInherit.Image")));
            this.mnuInherit.Name = "mnuInherit";
            this.mnuInherit.Size = new System.Drawing.Size(247, 22);
            this.mnuInherit.Text = "Inherit Parent Internet Settings";
            this.mnuInherit.Click += new System.EventHandler(this.mnuInherit_Click);
            // 
            // mnuClear
            // 
            this.mnuClear.Image = ((System.Drawing.Image)(resources.GetObject("mnuClear.Image")));
            this.mnuClear.Name = "mnuClear";
            this.mnuClear.Size = new System.Drawing.Size(247, 22);
            this.mnuClear.Text = "Clear Internet Settings";
            this.mnuClear.Click += new System.EventHandler(this.mnuClear_Click);
            // 
            // toolStripSeparator37
            // 
            this.toolStripSeparator37.Name = "toolStripSeparator37";
            this.toolStripSeparator37.Size = new System.Drawing.Size(244, 6);
            // 
            // mnuAdd
            // 
            this.mnuAdd.Image = ((System.Drawing.Image)(resources.GetObject("mnuAdd.Image")));
            this.mnuAdd.Name = "mnuAdd";
            this.mnuAdd.Size = new System.Drawing.Size(247, 22);
            this.mnuAdd.Text = "Add New &Group";
            this.mnuAdd.Click += new System.EventHandler(this.mnuAdd_Click);
            // 
            // mnuRename
            // 
            this.mnuRename.Image = ((System.Drawing.Image)(resources.GetObject("mnuRename.Image")));
            this.mnuRename.Name = "mnuRename";
            this.mnuRename.Size = new System.Drawing.Size(247, 22);
            this.mnuRename.Text = "&Rename";
            this.mnuRename.Click += new System.EventHandler(this.mnuRename_Click);
            // 
            // mnuDelete
            // 
            this.mnuDelete.Image = ((System.Drawing.Image)(resources.GetObject("mnuDelete.Image")));
            this.mnuDelete.Name = "mnuDelete";
            this.mnuDelete.Size = new System.Drawing.Size(247, 22);
            this.mnuDelete.Text = "&Delete";
            this.mnuDelete.Click += new System.EventHandler(this.mnuDelete_Click);
            // 
            // toolStripSeparator35
            // 
            this.toolStripSeparator35.Name = "toolStripSeparator35";
            this.toolStripSeparator35.Size = new System.Drawing.Size(244, 6);
            // 
            // mnuRefresh
            // 
            this.mnuRefresh.Image = ((System.Drawing.Image)(resources.GetObject("mnuRefresh.Image")));
            this.mnuRefresh.Name = "mnuRefresh";
            this.mnuRefresh.Size = new System.Drawing.Size(247, 22);
            this.mnuRefresh.Text = "Re&fresh Data to Clients";
            this.mnuRefresh.Click += new System.EventHandler(this.mnuRefresh_Click);
            // 
            // toolStripSeparator40
            // 
            this.toolStripSeparator40.Name = "toolStripSeparator40";
            this.toolStripSeparator40.Size = new System.Drawing.Size(244, 6);
            // 
            // mnuGroupSettings
            // 
            this.mnuGroupSettings.Image = ((System.Drawing.Image)(resources.GetObject("mnuGroupSettings.Image")));
            this.mnuGroupSettings.Name = "mnuGroupSettings";
            this.mnuGroupSettings.Size = new System.Drawing.Size(247, 22);
            this.mnuGroupSettings.Text = "Group Settings";
            this.mnuGroupSettings.Click += new System.EventHandler(this.mnuGroupSettings_Click);
            // 
            // mnuCopy
            // 
            this.mnuCopy.Image = ((System.Drawing.Image)(resources.GetObject("mnuCopy.Image")));
            this.mnuCopy.Name = "mnuCopy";
            this.mnuCopy.Size = new System.Drawing.Size(247, 22);
            this.mnuCopy.Text = "Copy Group Settings";
            this.mnuCopy.Click += new System.EventHandler(this.mnuCopy_Click);
            // 
            // mnuClientSettings
            // 
            this.mnuClientSettings.Image = ((System.Drawing.Image)(resources.GetObject("mnuClientSettings.Image")));
            this.mnuClientSettings.Name = "mnuClientSettings";
            this.mnuClientSettings.Size = new System.Drawing.Size(247, 22);
            this.mnuClientSettings.Text = "Client Settings";
            this.mnuClientSettings.Click += new System.EventHandler(this.mnuClientSettings_Click);
            // 
            // toolStripSeparator36
            // 
            this.toolStripSeparator36.Name = "toolStripSeparator36";
            this.toolStripSeparator36.Size = new System.Drawing.Size(244, 6);
            // 
            // mnuProperties
            // 
            this.mnuProperties.Image = ((System.Drawing.Image)(resources.GetObject("mnuProperties.Image")));
            this.mnuProperties.Name = "mnuProperties";
            this.mnuProperties.Size = new System.Drawing.Size(247, 22);
            this.mnuProperties.Text = "Properties";
            this.mnuProperties.Click += new System.EventHandler(this.mnuProperties_Click);
            // 
            // tmrStatus
            // 
            this.tmrStatus.Interval = 30000;
            this.tmrStatus.Tick += new System.EventHandler(this.tmrStatus_Tick);
            // 
            // cmnuTree
            // 
            this.cmnuTree.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuTreeAddNew,
            this.toolStripSeparator38,
            this.mnuTreeRefresh,
            this.toolStripSeparator39,
            this.mnuTreeSort,
            this.toolStripSeparator45,
            this.mnuTreeFind});
            this.cmnuTree.Name = "cmnuTree";
            this.cmnuTree.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional;
            this.cmnuTree.Size = new System.Drawing.Size(160, 110);
            this.cmnuTree.Opening += new System.ComponentModel.CancelEventHandler(this.cmnuTree_Opening);
            // 
            // mnuTreeAddNew
            // 
            this.mnuTreeAddNew.Image = ((System.Drawing.Image)(resources.GetObject("mnuTreeAddNew.Image")));
            this.mnuTreeAddNew.Name = "mnuTreeAddNew";
            this.mnuTreeAddNew.Size = new System.Drawing.Size(159, 22);
            this.mnuTreeAddNew.Text = "Add New Group";
            this.mnuTreeAddNew.Click += new System.EventHandler(this.mnuTreeAddNew_Click);
            // 
            // toolStripSeparator38
            // 
            this.toolStripSeparator38.Name = "toolStripSeparator38";
            this.toolStripSeparator38.Size = new System.Drawing.Size(156, 6);
            // 
            // mnuTreeRefresh
            // 
            this.mnuTreeRefresh.Image = ((System.Drawing.Image)(resources.GetObject("mnuTreeRefresh.Image")));
            this.mnuTreeRefresh.Name = "mnuTreeRefresh";
            this.mnuTreeRefresh.Size = new System.Drawing.Size(159, 22);
            this.mnuTreeRefresh.Text = "Refresh Console";
            this.mnuTreeRefresh.Click += new System.EventHandler(this.mnuTreeRefresh_Click);
            // 
            // toolStripSeparator39
            // 
            this.toolStripSeparator39.Name = "toolStripSeparator39";
            this.toolStripSeparator39.Size = new System.Drawing.Size(156, 6);
            // 
            // mnuTreeSort
            // 
            this.mnuTreeSort.Image = ((System.Drawing.Image)(resources.GetObject("mnuTreeSort.Image")));
            this.mnuTreeSort.Name = "mnuTreeSort";
            this.mnuTreeSort.Size = new System.Drawing.Size(159, 22);
            this.mnuTreeSort.Text = "Sort Items";
            this.mnuTreeSort.Click += new System.EventHandler(this.mnuTreeSort_Click);
            // 
            // toolStripSeparator45
            // 
            this.toolStripSeparator45.Name = "toolStripSeparator45";
            this.toolStripSeparator45.Size = new System.Drawing.Size(156, 6);
            // 
            // mnuTreeFind
            // 
            this.mnuTreeFind.Image = global::BrowseControl.Properties.Resources.find16_61;
            this.mnuTreeFind.Name = "mnuTreeFind";
            this.mnuTreeFind.Size = new System.Drawing.Size(159, 22);
            this.mnuTreeFind.Text = "Find";
            this.mnuTreeFind.Click += new System.EventHandler(this.mnuTreeFind_Click);
            // 
            // cmnuLvw
            // 
            this.cmnuLvw.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuListLarge,
            this.mnuListSmall,
            this.mnuListList,
            this.mnuListDetails,
            this.toolStripSeparator41,
            this.mnuListFind,
            this.toolStripSeparator43,
            this.mnuListRefresh});
            this.cmnuLvw.Name = "cmnuLvw";
            this.cmnuLvw.Size = new System.Drawing.Size(160, 148);
            // 
            // mnuListLarge
            // 
            this.mnuListLarge.CheckOnClick = true;
            this.mnuListLarge.Name = "mnuListLarge";
            this.mnuListLarge.Size = new System.Drawing.Size(159, 22);
            this.mnuListLarge.Text = "Large Icons";
            this.mnuListLarge.Click += new System.EventHandler(this.mnuListLarge_Click);
            // 
            // mnuListSmall
            // 
            this.mnuListSmall.CheckOnClick = true;
            this.mnuListSmall.Name = "mnuListSmall";
            this.mnuListSmall.Size = new System.Drawing.Size(159, 22);
            this.mnuListSmall.Text = "Small Icons";
            this.mnuListSmall.Click += new System.EventHandler(this.mnuListSmall_Click);
            // 
            // mnuListList
            // 
            this.mnuListList.CheckOnClick = true;
            this.mnuListList.Name = "mnuListList";
            this.mnuListList.Size = new System.Drawing.Size(159, 22);
            this.mnuListList.Text = "List";
            this.mnuListList.Click += new System.EventHandler(this.mnuListList_Click);
            // 
            // mnuListDetails
            // 
            this.mnuListDetails.CheckOnClick = true;
            this.mnuListDetails.Name = "mnuListDetails";
            this.mnuListDetails.Size = new System.Drawing.Size(159, 22);
            this.mnuListDetails.Text = "Details";
            this.mnuListDetails.Click += new System.EventHandler(this.mnuListDetails_Click);
            // 
            // toolStripSeparator41
            // 
            this.toolStripSeparator41.Name = "toolStripSeparator41";
            this.toolStripSeparator41.Size = new System.Drawing.Size(156, 6);
            // 
            // mnuListFind
            // 
            this.mnuListFind.Image = global::BrowseControl.Properties.Resources.find16_6;
            this.mnuListFind.Name = "mnuListFind";
            this.mnuListFind.Size = new System.Drawing.Size(159, 22);
            this.mnuListFind.Text = "Find";
            this.mnuListFind.Click += new System.EventHandler(this.mnuListFind_Click);
            // 
            // toolStripSeparator43
            // 
            this.toolStripSeparator43.Name = "toolStripSeparator43";
            this.toolStripSeparator43.Size = new System.Drawing.Size(156, 6);
            // 
            // mnuListRefresh
            // 
            this.mnuListRefresh.Image = ((System.Drawing.Image)(resources.GetObject("mnuListRefresh.Image")));
            this.mnuListRefresh.Name = "mnuListRefresh";
            this.mnuListRefresh.Size = new System.Drawing.Size(159, 22);
            this.mnuListRefresh.Text = "Refresh Console";
            this.mnuListRefresh.Click += new System.EventHandler(this.mnuListRefresh_Click);
            // 
            // ilsUser
            // 
            this.ilsUser.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ilsUser.ImageStream")));
            this.ilsUser.TransparentColor = System.Drawing.Color.Transparent;
            this.ilsUser.Images.SetKeyName(0, "root16.png");
            this.ilsUser.Images.SetKeyName(1, "Group16.png");
            this.ilsUser.Images.SetKeyName(2, "openGroup16.png");
            this.ilsUser.Images.SetKeyName(3, "User16_22.png");
            this.ilsUser.Images.SetKeyName(4, "usersmall16_22.png");
            // 
            // ilsUserLarge
            // 
            this.ilsUserLarge.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ilsUserLarge.ImageStream")));
            this.ilsUserLarge.TransparentColor = System.Drawing.Color.Transparent;
            this.ilsUserLarge.Images.SetKeyName(0, "Resetsystem32.png");
            this.ilsUserLarge.Images.SetKeyName(1, "openGroup32.png");
            this.ilsUserLarge.Images.SetKeyName(2, "openGroup32.png");
            this.ilsUserLarge.Images.SetKeyName(3, "User32_2.png");
            this.ilsUserLarge.Images.SetKeyName(4, "User32_grey.png");
            // 
            // lvwBC
            // 
            this.lvwBC.Alignment = System.Windows.Forms.ListViewAlignment.Default;
            this.lvwBC.AllowColumnReorder = true;
            this.lvwBC.AllowDrop = true;
            this.lvwBC.AutoArrange = false;
            this.lvwBC.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.chAlias,
            this.chSystem,
            this.chGroup,
            this.chIP,
            this.chConStat,
            this.chInterStatus});
            this.lvwBC.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvwBC.HideSelection = false;
            this.lvwBC.LabelEdit = true;
            this.lvwBC.LargeImageList = this.ilsLvwLarge;
            this.lvwBC.Location = new System.Drawing.Point(175, 49);
            this.lvwBC.Name = "lvwBC";
            this.lvwBC.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.lvwBC.Size = new System.Drawing.Size(592, 439);
            this.lvwBC.SmallImageList = this.ilsLvwSmall;
            this.lvwBC.TabIndex = 5;
            this.lvwBC.UseCompatibleStateImageBehavior = false;
            this.lvwBC.View = System.Windows.Forms.View.Details;
            this.lvwBC.AfterLabelEdit += new System.Windows.Forms.LabelEditEventHandler(this.lvwBC_AfterLabelEdit);
            this.lvwBC.SelectedIndexChanged += new System.EventHandler(this.lvwBC_SelectedIndexChanged);
            this.lvwBC.DoubleClick += new System.EventHandler(this.lvwBC_DoubleClick);
            this.lvwBC.MouseUp += new System.Windows.Forms.MouseEventHandler(this.lvwBC_MouseUp);
            this.lvwBC.MouseDown += new System.Windows.Forms.MouseEventHandler(this.lvwBC_MouseDown);
            this.lvwBC.Enter += new System.EventHandler(this.lvwBC_Enter);
            this.lvwBC.DragDrop += new System.Windows.Forms.DragEventHandler(this.lvwBC_DragDrop);
            this.lvwBC.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.lvwBC_ColumnClick);
            this.lvwBC.DragEnter += new System.Windows.Forms.DragEventHandler(this.lvwBC_DragEnter);
            this.lvwBC.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.lvwBC_KeyPress);
            this.lvwBC.KeyUp += new System.Windows.Forms.KeyEventHandler(this.lvwBC_KeyUp);
            this.lvwBC.GiveFeedback += new System.Windows.Forms.GiveFeedbackEventHandler(this.lvwBC_GiveFeedback);
            this.lvwBC.BeforeLabelEdit += new System.Windows.Forms.LabelEditEventHandler(this.lvwBC_BeforeLabelEdit);
            this.lvwBC.KeyDown += new System.Windows.Forms.KeyEventHandler(this.lvwBC_KeyDown);
            this.lvwBC.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this.lvwBC_ItemDrag);
            this.lvwBC.DragOver += new System.Windows.Forms.DragEventHandler(this.lvwBC_DragOver);
            // 
            // chAlias
            // 
            this.chAlias.Text = "Alias";
            // 
            // chSystem
            // 
            this.chSystem.Text = "Computer";
            // 
            // chGroup
            // 
            this.chGroup.Text = "Group";
            // 
            // chIP
            // 
            this.chIP.Text = "IPAddress";
            // 
            // chConStat
            // 
            this.chConStat.Text = "Connection Status";
            // 
            // chInterStatus
            // 
            this.chInterStatus.Text = "Internet Status";
            // 
            // ilsLvwLarge
            // 
            this.ilsLvwLarge.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ilsLvwLarge.ImageStream")));
            this.ilsLvwLarge.TransparentColor = System.Drawing.Color.Transparent;
            this.ilsLvwLarge.Images.SetKeyName(0, "Resetsystem32.png");
            this.ilsLvwLarge.Images.SetKeyName(1, "openGroup32.png");
            this.ilsLvwLarge.Images.SetKeyName(2, "openGroup32.png");
            this.ilsLvwLarge.Images.SetKeyName(3, "computer32.png");
            this.ilsLvwLarge.Images.SetKeyName(4, "computer32Off_3.png");
            // 
            // ilsLvwSmall
            // 
            this.ilsLvwSmall.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ilsLvwSmall.ImageStream")));
            this.ilsLvwSmall.TransparentColor = System.Drawing.Color.Transparent;
            this.ilsLvwSmall.Images.SetKeyName(0, "root16.png");
            this.ilsLvwSmall.Images.SetKeyName(1, "Group16.png");
            this.ilsLvwSmall.Images.SetKeyName(2, "openGroup16.png");
            this.ilsLvwSmall.Images.SetKeyName(3, "computer16.png");
            this.ilsLvwSmall.Images.SetKeyName(4, "computerOff16.png");
            // 
            // ilsUserSmall
            // 
            this.ilsUserSmall.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ilsUserSmall.ImageStream")));
            this.ilsUserSmall.TransparentColor = System.Drawing.Color.Transparent;
            this.ilsUserSmall.Images.SetKeyName(0, "root16.png");
            this.ilsUserSmall.Images.SetKeyName(1, "Group16.png");
            this.ilsUserSmall.Images.SetKeyName(2, "openGroup16.png");
            this.ilsUserSmall.Images.SetKeyName(3, "User16_22.png");
            this.ilsUserSmall.Images.SetKeyName(4, "usersmall16_22.png");
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "Resetsystem32.png");
            this.imageList1.Images.SetKeyName(1, "openGroup32.png");
            this.imageList1.Images.SetKeyName(2, "openGroup32.png");
            this.imageList1.Images.SetKeyName(3, "User32_2.png");
            this.imageList1.Images.SetKeyName(4, "User32_grey.png");
            // 
            // contextMenuStrip1
            // 
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripSeparator54,
            this.toolStripMenuItem14,
            this.toolStripMenuItem17,
            this.toolStripMenuItem18,
            this.toolStripSeparator55,
            this.toolStripMenuItem19,
            this.toolStripSeparator56,
            this.toolStripMenuItem20,
            this.toolStripMenuItem21,
            this.toolStripSeparator57,
            this.toolStripMenuItem22,
            this.toolStripMenuItem23,
            this.toolStripMenuItem24,
            this.toolStripSeparator58,
            this.toolStripMenuItem25,
            this.toolStripMenuItem26,
            this.toolStripMenuItem27,
            this.toolStripSeparator59,
            this.toolStripMenuItem28,
            this.toolStripSeparator60,
            this.toolStripMenuItem29,
            this.toolStripMenuItem30,
            this.toolStripMenuItem31,
            this.toolStripSeparator61,
            this.toolStripMenuItem32});
            this.contextMenuStrip1.Name = "mnuContext";
            this.contextMenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional;
            this.contextMenuStrip1.Size = new System.Drawing.Size(248, 426);
            this.contextMenuStrip1.Opening += new System.ComponentModel.CancelEventHandler(this.cmnuContext_Opening);
            // 
            // toolStripSeparator54
            // 
            this.toolStripSeparator54.Name = "toolStripSeparator54";
            this.toolStripSeparator54.Size = new System.Drawing.Size(244, 6);
            // 
            // toolStripMenuItem14
            // 
            this.toolStripMenuItem14.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem15,
            this.toolStripMenuItem16});
            this.toolStripMenuItem14.Name = "toolStripMenuItem14";
            this.toolStripMenuItem14.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem14.Text = "Internet";
            this.toolStripMenuItem14.MouseEnter += new System.EventHandler(this.mnuInternet_MouseEnter);
            // 
            // toolStripMenuItem15
            // 
            this.toolStripMenuItem15.Name = "toolStripMenuItem15";
            this.toolStripMenuItem15.Size = new System.Drawing.Size(95, 22);
            this.toolStripMenuItem15.Text = "ON";
            this.toolStripMenuItem15.Click += new System.EventHandler(this.mnuInternetON_Click);
            // 
            // toolStripMenuItem16
            // 
            this.toolStripMenuItem16.Name = "toolStripMenuItem16";
            this.toolStripMenuItem16.Size = new System.Drawing.Size(95, 22);
            this.toolStripMenuItem16.Text = "OFF";
            this.toolStripMenuItem16.Click += new System.EventHandler(this.mnuInternetOFF_Click);
            // 
            // toolStripMenuItem17
            // 
            this.toolStripMenuItem17.Name = "toolStripMenuItem17";
            this.toolStripMenuItem17.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem17.Text = "Internet Scheduler";
            this.toolStripMenuItem17.Click += new System.EventHandler(this.mnuInternetSCH_Click);
            // 
            // toolStripMenuItem18
            // 
            this.toolStripMenuItem18.Name = "toolStripMenuItem18";
            this.toolStripMenuItem18.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem18.Text = "Timer";
            this.toolStripMenuItem18.Click += new System.EventHandler(this.mnuTimer_Click);
            // 
            // toolStripSeparator55
            // 
            this.toolStripSeparator55.Name = "toolStripSeparator55";
            this.toolStripSeparator55.Size = new System.Drawing.Size(244, 6);
            // 
            // toolStripMenuItem19
            // 
            this.toolStripMenuItem19.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem19.Image")));
            this.toolStripMenuItem19.Name = "toolStripMenuItem19";
            this.toolStripMenuItem19.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem19.Text = "URL Filter";
            this.toolStripMenuItem19.Click += new System.EventHandler(this.mnuURLfilter_Click);
            // 
            // toolStripSeparator56
            // 
            this.toolStripSeparator56.Name = "toolStripSeparator56";
            this.toolStripSeparator56.Size = new System.Drawing.Size(244, 6);
            // 
            // toolStripMenuItem20
            // 
            this.toolStripMenuItem20.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem20.Image")));
            this.toolStripMenuItem20.Name = "toolStripMenuItem20";
            this.toolStripMenuItem20.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem20.Text = "App Blocker";
            this.toolStripMenuItem20.Click += new System.EventHandler(this.mnuApp_Click);
            // 
            // toolStripMenuItem21
            // 
            this.toolStripMenuItem21.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem21.Image")));
            this.toolStripMenuItem21.Name = "toolStripMenuItem21";
            this.toolStripMenuItem21.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem21.Text = "App Blocker Scheduler";
            this.toolStripMenuItem21.Click += new System.EventHandler(this.mnuAppSCH_Click);
            // 
            // toolStripSeparator57
            // 
            this.toolStripSeparator57.Name = "toolStripSeparator57";
            this.toolStripSeparator57.Size = new System.Drawing.Size(244, 6);
            // 
            // toolStripMenuItem22
            // 
            this.toolStripMenuItem22.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem22.Image")));
            this.toolStripMenuItem22.Name = "toolStripMenuItem22";
            this.toolStripMenuItem22.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem22.Text = "Apply Internet Settings to Clients";
            this.toolStripMenuItem22.Click += new System.EventHandler(this.mnuApply_Click);
            // 
            // toolStripMenuItem23
            // 
            this.toolStripMenuItem23.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem23.Image")));
            this.toolStripMenuItem23.Name = "toolStripMenuItem23";
            this.toolStripMenuItem23.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem23.Text = "Inherit Parent Internet Settings";
            this.toolStripMenuItem23.Click += new System.EventHandler(this.mnuInherit_Click);
            // 
            // toolStripMenuItem24
            // 
            this.toolStripMenuItem24.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem24.Image")));
            this.toolStripMenuItem24.Name = "toolStripMenuItem24";
            this.toolStripMenuItem24.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem24.Text = "Clear Internet Settings";
            this.toolStripMenuItem24.Click += new System.EventHandler(this.mnuClear_Click);
            // 
            // toolStripSeparator58
            // 
            this.toolStripSeparator58.Name = "toolStripSeparator58";
            this.toolStripSeparator58.Size = new System.Drawing.Size(244, 6);
            // 
            // toolStripMenuItem25
            // 
            this.toolStripMenuItem25.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem25.Image")));
            this.toolStripMenuItem25.Name = "toolStripMenuItem25";
            this.toolStripMenuItem25.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem25.Text = "Add New &Group";
            this.toolStripMenuItem25.Click += new System.EventHandler(this.mnuAdd_Click);
            // 
            // toolStripMenuItem26
            // 
            this.toolStripMenuItem26.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem26.Image")));
            this.toolStripMenuItem26.Name = "toolStripMenuItem26";
            this.toolStripMenuItem26.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem26.Text = "&Rename";
            this.toolStripMenuItem26.Click += new System.EventHandler(this.mnuRename_Click);
            // 
            // toolStripMenuItem27
            // 
            this.toolStripMenuItem27.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem27.Image")));
            this.toolStripMenuItem27.Name = "toolStripMenuItem27";
            this.toolStripMenuItem27.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem27.Text = "&Delete";
            this.toolStripMenuItem27.Click += new System.EventHandler(this.mnuDelete_Click);
            // 
            // toolStripSeparator59
            // 
            this.toolStripSeparator59.Name = "toolStripSeparator59";
            this.toolStripSeparator59.Size = new System.Drawing.Size(244, 6);
            // 
            // toolStripMenuItem28
            // 
            this.toolStripMenuItem28.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem28.Image")));
            this.toolStripMenuItem28.Name = "toolStripMenuItem28";
            this.toolStripMenuItem28.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem28.Text = "Re&fresh Data to Clients";
            this.toolStripMenuItem28.Click += new System.EventHandler(this.mnuRefresh_Click);
            // 
            // toolStripSeparator60
            // 
            this.toolStripSeparator60.Name = "toolStripSeparator60";
            this.toolStripSeparator60.Size = new System.Drawing.Size(244, 6);
            // 
            // toolStripMenuItem29
            // 
            this.toolStripMenuItem29.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem29.Image")));
            this.toolStripMenuItem29.Name = "toolStripMenuItem29";
            this.toolStripMenuItem29.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem29.Text = "Group Settings";
            this.toolStripMenuItem29.Click += new System.EventHandler(this.mnuGroupSettings_Click);
            // 
            // toolStripMenuItem30
            // 
            this.toolStripMenuItem30.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem30.Image")));
            this.toolStripMenuItem30.Name = "toolStripMenuItem30";
            this.toolStripMenuItem30.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem30.Text = "Copy Group Settings";
            this.toolStripMenuItem30.Click += new System.EventHandler(this.mnuCopy_Click);
            // 
            // toolStripMenuItem31
            // 
            this.toolStripMenuItem31.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem31.Image")));
            this.toolStripMenuItem31.Name = "toolStripMenuItem31";
            this.toolStripMenuItem31.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem31.Text = "Client Settings";
            this.toolStripMenuItem31.Click += new System.EventHandler(this.mnuClientSettings_Click);
            // 
            // toolStripSeparator61
            // 
            this.toolStripSeparator61.Name = "toolStripSeparator61";
            this.toolStripSeparator61.Size = new System.Drawing.Size(244, 6);
            // 
            // toolStripMenuItem32
            // 
            this.toolStripMenuItem32.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem32.Image")));
            this.toolStripMenuItem32.Name = "toolStripMenuItem32";
            this.toolStripMenuItem32.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem32.Text = "Properties";
            this.toolStripMenuItem32.Click += new System.EventHandler(this.mnuProperties_Click);
            // 
            // toolStripMenuItem3
            // 
            this.toolStripMenuItem3.Image = global::BrowseControl.Properties.Resources.stopservice16_2;
            this.toolStripMenuItem3.Name = "toolStripMenuItem3";
            this.toolStripMenuItem3.Size = new System.Drawing.Size(145, 22);
            this.toolStripMenuItem3.Text = "Stop Service";
            this.toolStripMenuItem3.Click += new System.EventHandler(this.mnuStopService_Click);
            // 
            // toolStripMenuItem4
            // 
            this.toolStripMenuItem4.Image = global::BrowseControl.Properties.Resources.uninstall16_2;
            this.toolStripMenuItem4.Name = "toolStripMenuItem4";
            this.toolStripMenuItem4.Size = new System.Drawing.Size(145, 22);
            this.toolStripMenuItem4.Text = "UnInstall";
            this.toolStripMenuItem4.Click += new System.EventHandler(this.mnuUninstall_Click);
            // 
            // toolStripSeparator50
            // 
            this.toolStripSeparator50.Name = "toolStripSeparator50";
            this.toolStripSeparator50.Size = new System.Drawing.Size(180, 6);
            // 
            // toolStripMenuItem5
            // 
            this.toolStripMenuItem5.Image = global::BrowseControl.Properties.Resources.shutdown16;
            this.toolStripMenuItem5.Name = "toolStripMenuItem5";
            this.toolStripMenuItem5.Size = new System.Drawing.Size(183, 22);
            this.toolStripMenuItem5.Text = "Shutdown Computer";
            this.toolStripMenuItem5.Click += new System.EventHandler(this.mnuShutdown_Click);
            // 
            // toolStripMenuItem6
            // 
            this.toolStripMenuItem6.Image = global::BrowseControl.Properties.Resources.restart16;
            this.toolStripMenuItem6.Name = "toolStripMenuItem6";
            this.toolStripMenuItem6.Size = new System.Drawing.Size(183, 22);
            this.toolStripMenuItem6.Text = "Restart Computer";
            this.toolStripMenuItem6.Click += new System.EventHandler(this.mnuRestart_Click);
            // 
            // toolStripMenuItem7
            // 
            this.toolStripMenuItem7.Image = global::BrowseControl.Properties.Resources.boot161;
            this.toolStripMenuItem7.Name = "toolStripMenuItem7";
            this.toolStripMenuItem7.Size = new System.Drawing.Size(183, 22);
            this.toolStripMenuItem7.Text = "Boot Computer";
            this.toolStripMenuItem7.Click += new System.EventHandler(this.mnuBoot_Click);
            // 
            // toolStripSeparator51
            // 
            this.toolStripSeparator51.Name = "toolStripSeparator51";
            this.toolStripSeparator51.Size = new System.Drawing.Size(180, 6);
            // 
            // toolStripMenuItem8
            // 
            this.toolStripMenuItem8.Image = global::BrowseControl.Properties.Resources.shtScheduler161;
            this.toolStripMenuItem8.Name = "toolStripMenuItem8";
            this.toolStripMenuItem8.Size = new System.Drawing.Size(183, 22);
            this.toolStripMenuItem8.Text = "Shutdown Scheduler";
            this.toolStripMenuItem8.Click += new System.EventHandler(this.mnuShtSch_Click);
            // 
            // toolStripSeparator52
            // 
            this.toolStripSeparator52.Name = "toolStripSeparator52";
            this.toolStripSeparator52.Size = new System.Drawing.Size(180, 6);
            // 
            // toolStripMenuItem9
            // 
            this.toolStripMenuItem9.Image = global::BrowseControl.Properties.Resources.getsystemInfo16;
            this.toolStripMenuItem9.Name = "toolStripMenuItem9";
            this.toolStripMenuItem9.Size = new System.Drawing.Size(183, 22);
            this.toolStripMenuItem9.Text = "Get System Info";
            this.toolStripMenuItem9.Click += new System.EventHandler(this.mnuGSI_Click);
            // 
            // toolStripSeparator53
            // 
            this.toolStripSeparator53.Name = "toolStripSeparator53";
            this.toolStripSeparator53.Size = new System.Drawing.Size(180, 6);
            // 
            // toolStripMenuItem10
            // 
            this.toolStripMenuItem10.Image = global::BrowseControl.Properties.Resources.floppydrive162;
            this.toolStripMenuItem10.Name = "toolStripMenuItem10";
            this.toolStripMenuItem10.Size = new System.Drawing.Size(183, 22);
            this.toolStripMenuItem10.Text = "Block Floppy Drive";
            this.toolStripMenuItem10.Click += new System.EventHandler(this.mnuBlockFloppy_Click);
            // 
            // toolStripMenuItem11
            // 
            this.toolStripMenuItem11.Image = global::BrowseControl.Properties.Resources.cddrive16;
            this.toolStripMenuItem11.Name = "toolStripMenuItem11";
            this.toolStripMenuItem11.Size = new System.Drawing.Size(183, 22);
            this.toolStripMenuItem11.Text = "Block CD Drive";
            this.toolStripMenuItem11.Click += new System.EventHandler(this.mnuBlockCD_Click);
            // 
            // toolStripMenuItem12
            // 
            this.toolStripMenuItem12.Image = global::BrowseControl.Properties.Resources.usbdrive16;
            this.toolStripMenuItem12.Name = "toolStripMenuItem12";
            this.toolStripMenuItem12.Size = new System.Drawing.Size(183, 22);
            this.toolStripMenuItem12.Text = "Block USB drive";
            this.toolStripMenuItem12.Click += new System.EventHandler(this.mnuBlockUSB_Click);
            // 
            // toolStripMenuItem13
            // 
            this.toolStripMenuItem13.Image = global::BrowseControl.Properties.Resources.lock16;
            this.toolStripMenuItem13.Name = "toolStripMenuItem13";
            this.toolStripMenuItem13.Size = new System.Drawing.Size(183, 22);
            this.toolStripMenuItem13.Text = "Lock Computer";
            this.toolStripMenuItem13.Click += new System.EventHandler(this.mnuLock_Click);
            // 
            // toolStrip1
            // 
            this.toolStrip1.AllowItemReorder = true;
            this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButton1,
            this.toolStripButton2,
            this.toolStripButton3,
            this.toolStripSeparator62,
            this.toolStripButton4,
            this.toolStripSeparator63,
            this.toolStripButton5,
            this.toolStripSeparator64,
            this.toolStripDropDownButton1,
            this.toolStripButton6,
            this.toolStripButton7,
            this.toolStripSeparator65,
            this.toolStripButton8,
            this.toolStripSeparator66,
            this.toolStripButton9,
            this.toolStripButton10,
            this.toolStripSeparator67,
            this.toolStripButton11,
            this.toolStripButton12,
            this.toolStripButton13,
            this.toolStripSeparator68,
            this.toolStripButton14,
            this.toolStripSeparator69,
            this.toolStripButton15,
            this.toolStripSeparator70,
            this.toolStripButton16,
            this.toolStripSeparator71,
            this.toolStripDropDownButton2,
            this.toolStripSeparator72,
            this.toolStripButton17,
            this.toolStripSeparator73,
            this.toolStripButton18});
            this.toolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow;
            this.toolStrip1.Location = new System.Drawing.Point(0, 24);
            this.toolStrip1.Name = "toolStrip1";
            this.toolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional;
            this.toolStrip1.Size = new System.Drawing.Size(767, 25);
            this.toolStrip1.TabIndex = 2;
            this.toolStrip1.Text = "toolStrip1";
            // 
            // toolStripButton1
            // 
            this.toolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton1.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButton1.Image")));
            this.toolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripButton1.Name = "toolStripButton1";
            this.toolStripButton1.Size = new System.Drawing.Size(23, 22);
            this.toolStripButton1.Text = "Add New Group";
            this.toolStripButton1.Click += new System.EventHandler(this.toolAddNew_Click);
            // 
            // toolStripButton2
            // 
            this.toolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton2.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButton2.Image")));
            this.toolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripButton2.Name = "toolStripButton2";
            this.toolStripButton2.Size = new System.Drawing.Size(23, 22);
            this.toolStripButton2.Text = "Rename";
            this.toolStripButton2.Click += new System.EventHandler(this.toolRename_Click);
            // 
            // toolStripButton3
            // 
            this.toolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton3.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButton3.Image")));
            this.toolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripButton3.Name = "toolStripButton3";
            this.toolStripButton3.Size = new System.Drawing.Size(23, 22);
            this.toolStripButton3.Text = "Delete";
            this.toolStripButton3.Click += new System.EventHandler(this.toolDelete_Click);
            // 
            // toolStripSeparator62
            // 
            this.toolStripSeparator62.Name = "toolStripSeparator62";
            this.toolStripSeparator62.Size = new System.Drawing.Size(6, 25);
            // 
            // toolStripButton4
            // 
            this.toolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton4.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButton4.Image")));
            this.toolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripButton4.Name = "toolStripButton4";
            this.toolStripButton4.Size = new System.Drawing.Size(23, 22);
            this.toolStripButton4.Text = "Refresh";
            this.toolStripButton4.Click += new System.EventHandler(this.toolRefresh_Click);
            // 
            // toolStripSeparator63
            // 
            this.toolStripSeparator63.Name = "toolStripSeparator63";
            this.toolStripSeparator63.Size = new System.Drawing.Size(6, 25);
            // 
            // toolStripButton5
            // 
            this.toolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton5.Image = global::BrowseControl.Properties.Resources.find16_6;
            this.toolStripButton5.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripButton5.Name = "toolStripButton5";
            this.toolStripButton5.Size = new System.Drawing.Size(23, 22);
            this.toolStripButton5.Text = "Find";
            this.toolStripButton5.Click += new System.EventHandler(this.toolFind_Click);
            // 
            // toolStripSeparator64
            // 
            this.toolStripSeparator64.Name = "toolStripSeparator64";
            this.toolStripSeparator64.Size = new System.Drawing.Size(6, 25);
            // 
            // toolStripDropDownButton1
            // 
            this.toolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripDropDownButton1.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem33,
            this.toolStripMenuItem34});
            this.toolStripDropDownButton1.Image = ((System.Drawing.Image)(resources.GetObject("toolStripDropDownButton1.Image")));
            this.toolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripDropDownButton1.Name = "toolStripDropDownButton1";
            this.toolStripDropDownButton1.Size = new System.Drawing.Size(29, 22);
            this.toolStripDropDownButton1.Text = "Internet ON/OFF";
            this.toolStripDropDownButton1.Click += new System.EventHandler(this.toolInternet_Click);
            // 
            // toolStripMenuItem33
            // 
            this.toolStripMenuItem33.Name = "toolStripMenuItem33";
            this.toolStripMenuItem33.Size = new System.Drawing.Size(95, 22);
            this.toolStripMenuItem33.Text = "ON";
            this.toolStripMenuItem33.Click += new System.EventHandler(this.mnuToolInternetON_Click);
            // 
            // toolStripMenuItem34
            // 
            this.toolStripMenuItem34.Name = "toolStripMenuItem34";
            this.toolStripMenuItem34.Size = new System.Drawing.Size(95, 22);
            this.toolStripMenuItem34.Text = "OFF";
            this.toolStripMenuItem34.Click += new System.EventHandler(this.mnuToolInternetOFF_Click);
            // 
            // toolStripButton6
            // 
            this.toolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton6.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButton6.Image")));
            this.toolStripButton6.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripButton6.Name = "toolStripButton6";
            this.toolStripButton6.Size = new System.Drawing.Size(23, 22);
            this.toolStripButton6.Text = "Internet Scheduler";
            this.toolStripButton6.Click += new System.EventHandler(this.toolSCH_Click);
            // 
            // toolStripButton7
            // 
            this.toolStripButton7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton7.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButton7.Image")));
            this.toolStripButton7.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripButton7.Name = "toolStripButton7";
            this.toolStripButton7.Size = new System.Drawing.Size(23, 22);
            this.toolStripButton7.Text = "Timer";
            this.toolStripButton7.Click += new System.EventHandler(this.toolTimer_Click);
            // 
            // toolStripSeparator65
            // 
            this.toolStripSeparator65.Name = "toolStripSeparator65";
            this.toolStripSeparator65.Size = new System.Drawing.Size(6, 25);
            // 
            // toolStripButton8
            // 
            this.toolStripButton8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton8.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButton8.Image")));
            this.toolStripButton8.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripButton8.Name = "toolStripButton8";
            this.toolStripButton8.Size = new System.Drawing.Size(23, 22);
            this.toolStripButton8.Text = "URL Filter";
            this.toolStripButton8.Click += new System.EventHandler(this.toolURL_Click);
            // 
            // toolStripSeparator66
            // 
            this.toolStripSeparator66.Name = "toolStripSeparator66";
            this.toolStripSeparator66.Size = new System.Drawing.Size(6, 25);
            // 
            // toolStripButton9
            // 
            this.toolStripButton9.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton9.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButton9.Image")));
            this.toolStripButton9.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripButton9.Name = "toolStripButton9";
            this.toolStripButton9.Size = new System.Drawing.Size(23, 22);
            this.toolStripButton9.Text = "App Blocker";
            this.toolStripButton9.Click += new System.EventHandler(this.toolApp_Click);
            // 
            // toolStripButton10
            // 
            this.toolStripButton10.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton10.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButton10.Image")));
            this.toolStripButton10.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripButton10.Name = "toolStripButton10";
            this.toolStripButton10.Size = new System.Drawing.Size(23, 22);
            this.toolStripButton10.Text = "App Blocker Scheduler";
            this.toolStripButton10.Click += new System.EventHandler(this.toolAppSCH_Click);
            // 
            // toolStripSeparator67
            // 
            this.toolStripSeparator67.Name = "toolStripSeparator67";
            this.toolStripSeparator67.Size = new System.Drawing.Size(6, 25);
            // 
            // toolStripButton11
            // 
            this.toolStripButton11.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton11.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButton11.Image")));
            this.toolStripButton11.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripButton11.Name = "toolStripButton11";
            this.toolStripButton11.Size = new System.Drawing.Size(23, 22);
            this.toolStripButton11.Text = "Group Settings";
            this.toolStripButton11.Click += new System.EventHandler(this.toolGroupSettings_Click);
            // 
            // toolStripButton12
            // 
            this.toolStripButton12.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton12.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButton12.Image")));
            this.toolStripButton12.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripButton12.Name = "toolStripButton12";
            this.toolStripButton12.Size = new System.Drawing.Size(23, 22);
            this.toolStripButton12.Text = "Copy Group Settings";
            this.toolStripButton12.Click += new System.EventHandler(this.toolCopy_Click);
            // 
            // toolStripButton13
            // 
            this.toolStripButton13.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton13.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButton13.Image")));
            this.toolStripButton13.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripButton13.Name = "toolStripButton13";
            this.toolStripButton13.Size = new System.Drawing.Size(23, 22);
            this.toolStripButton13.Text = "toolStripButton12";
            this.toolStripButton13.ToolTipText = "Client Settings";
            this.toolStripButton13.Click += new System.EventHandler(this.toolClientSettings_Click);
            // 
            // toolStripSeparator68
            // 
            this.toolStripSeparator68.Name = "toolStripSeparator68";
            this.toolStripSeparator68.Size = new System.Drawing.Size(6, 25);
            // 
            // toolStripButton14
            // 
            this.toolStripButton14.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton14.Image = global::BrowseControl.Properties.Resources.shtScheduler161;
            this.toolStripButton14.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripButton14.Name = "toolStripButton14";
            this.toolStripButton14.Size = new System.Drawing.Size(23, 22);
            this.toolStripButton14.Text = "Shutdown Scheduler";
            this.toolStripButton14.Click += new System.EventHandler(this.toolShtSch_Click);
            // 
            // toolStripSeparator69
            // 
            this.toolStripSeparator69.Name = "toolStripSeparator69";
            this.toolStripSeparator69.Size = new System.Drawing.Size(6, 25);
            // 
            // toolStripButton15
            // 
            this.toolStripButton15.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton15.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButton15.Image")));
            this.toolStripButton15.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripButton15.Name = "toolStripButton15";
            this.toolStripButton15.Size = new System.Drawing.Size(23, 22);
            this.toolStripButton15.Text = "toolStripButton13";
            this.toolStripButton15.ToolTipText = "Properties";
            this.toolStripButton15.Click += new System.EventHandler(this.toolProperties_Click);
            // 
            // toolStripSeparator70
            // 
            this.toolStripSeparator70.Name = "toolStripSeparator70";
            this.toolStripSeparator70.Size = new System.Drawing.Size(6, 25);
            // 
            // toolStripButton16
            // 
            this.toolStripButton16.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton16.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButton16.Image")));
            this.toolStripButton16.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripButton16.Name = "toolStripButton16";
            this.toolStripButton16.Size = new System.Drawing.Size(23, 22);
            this.toolStripButton16.Text = "toolStripButton14";
            this.toolStripButton16.ToolTipText = "Options";
            this.toolStripButton16.Click += new System.EventHandler(this.toolOptions_Click);
            // 
            // toolStripSeparator71
            // 
            this.toolStripSeparator71.Name = "toolStripSeparator71";
            this.toolStripSeparator71.Size = new System.Drawing.Size(6, 25);
            // 
            // toolStripDropDownButton2
            // 
            this.toolStripDropDownButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripDropDownButton2.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem35,
            this.toolStripMenuItem36,
            this.toolStripMenuItem37,
            this.toolStripMenuItem38});
            this.toolStripDropDownButton2.Image = ((System.Drawing.Image)(resources.GetObject("toolStripDropDownButton2.Image")));
            this.toolStripDropDownButton2.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripDropDownButton2.Name = "toolStripDropDownButton2";
            this.toolStripDropDownButton2.Size = new System.Drawing.Size(29, 22);
            this.toolStripDropDownButton2.Text = "toolStripDropDownButton2";
            this.toolStripDropDownButton2.ToolTipText = "View";
            // 
            // toolStripMenuItem35
            // 
            this.toolStripMenuItem35.CheckOnClick = true;
            this.toolStripMenuItem35.Name = "toolStripMenuItem35";
            this.toolStripMenuItem35.Size = new System.Drawing.Size(134, 22);
            this.toolStripMenuItem35.Text = "Large Icons";
            this.toolStripMenuItem35.Click += new System.EventHandler(this.mnuToolLarge_Click);
            // 
            // toolStripMenuItem36
            // 
            this.toolStripMenuItem36.CheckOnClick = true;
            this.toolStripMenuItem36.Name = "toolStripMenuItem36";
            this.toolStripMenuItem36.Size = new System.Drawing.Size(134, 22);
            this.toolStripMenuItem36.Text = "Small Icons";
            this.toolStripMenuItem36.Click += new System.EventHandler(this.mnuToolSmall_Click);
            // 
            // toolStripMenuItem37
            // 
            this.toolStripMenuItem37.CheckOnClick = true;
            this.toolStripMenuItem37.Name = "toolStripMenuItem37";
            this.toolStripMenuItem37.Size = new System.Drawing.Size(134, 22);
            this.toolStripMenuItem37.Text = "List";
            this.toolStripMenuItem37.Click += new System.EventHandler(this.mnuToolList_Click);
            // 
            // toolStripMenuItem38
            // 
            this.toolStripMenuItem38.CheckOnClick = true;
            this.toolStripMenuItem38.Name = "toolStripMenuItem38";
            this.toolStripMenuItem38.Size = new System.Drawing.Size(134, 22);
            this.toolStripMenuItem38.Text = "Details";
            this.toolStripMenuItem38.Click += new System.EventHandler(this.mnuToolDetails_Click);
            // 
            // toolStripSeparator72
            // 
            this.toolStripSeparator72.Name = "toolStripSeparator72";
            this.toolStripSeparator72.Size = new System.Drawing.Size(6, 25);
            // 
            // toolStripButton17
            // 
            this.toolStripButton17.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton17.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButton17.Image")));
            this.toolStripButton17.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripButton17.Name = "toolStripButton17";
            this.toolStripButton17.Size = new System.Drawing.Size(23, 22);
            this.toolStripButton17.Text = "toolStripButton15";
            this.toolStripButton17.ToolTipText = "Logout";
            this.toolStripButton17.Click += new System.EventHandler(this.toolLogout_Click);
            // 
            // toolStripSeparator73
            // 
            this.toolStripSeparator73.Name = "toolStripSeparator73";
            this.toolStripSeparator73.Size = new System.Drawing.Size(6, 25);
            // 
            // toolStripButton18
            // 
            this.toolStripButton18.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton18.Image = global::BrowseControl.Properties.Resources.help16;
            this.toolStripButton18.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripButton18.Name = "toolStripButton18";
            this.toolStripButton18.Size = new System.Drawing.Size(23, 22);
            this.toolStripButton18.Text = "toolStripButton16";
            this.toolStripButton18.ToolTipText = "User Guide";
            this.toolStripButton18.Click += new System.EventHandler(this.toolHelp_Click);
            // 
            // statusStrip1
            // 
            this.statusStrip1.AllowItemReorder = true;
            this.statusStrip1.AllowMerge = false;
            this.statusStrip1.AutoSize = false;
            this.statusStrip1.GripMargin = new System.Windows.Forms.Padding(0);
            this.statusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripStatusLabel1,
            this.toolStripStatusLabel2,
            this.toolStripStatusLabel3,
            this.toolStripStatusLabel4,
            this.toolStripStatusLabel5,
            this.toolStripStatusLabel6});
            this.statusStrip1.Location = new System.Drawing.Point(0, 488);
            this.statusStrip1.Name = "statusStrip1";
            this.statusStrip1.Size = new System.Drawing.Size(767, 24);
            this.statusStrip1.SizingGrip = false;
            this.statusStrip1.TabIndex = 1;
            // 
            // toolStripStatusLabel1
            // 
            this.toolStripStatusLabel1.AutoSize = false;
            this.toolStripStatusLabel1.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right;
            this.toolStripStatusLabel1.Image = global::BrowseControl.Properties.Resources.computer16;
            this.toolStripStatusLabel1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.toolStripStatusLabel1.Name = "toolStripStatusLabel1";
            this.toolStripStatusLabel1.Size = new System.Drawing.Size(125, 19);
            this.toolStripStatusLabel1.Spring = true;
            // 
            // toolStripStatusLabel2
            // 
            this.toolStripStatusLabel2.AutoSize = false;
            this.toolStripStatusLabel2.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right;
            this.toolStripStatusLabel2.Image = global::BrowseControl.Properties.Resources.computerOff16;
            this.toolStripStatusLabel2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.toolStripStatusLabel2.Name = "toolStripStatusLabel2";
            this.toolStripStatusLabel2.Size = new System.Drawing.Size(125, 19);
            this.toolStripStatusLabel2.Spring = true;
            // 
            // toolStripStatusLabel3
            // 
            this.toolStripStatusLabel3.AutoSize = false;
            this.toolStripStatusLabel3.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right;
            this.toolStripStatusLabel3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.toolStripStatusLabel3.DoubleClickEnabled = true;
            this.toolStripStatusLabel3.ForeColor = System.Drawing.SystemColors.ControlText;
            this.toolStripStatusLabel3.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline;
            this.toolStripStatusLabel3.LinkColor = System.Drawing.SystemColors.ActiveCaption;
            this.toolStripStatusLabel3.Name = "toolStripStatusLabel3";
            this.toolStripStatusLabel3.Size = new System.Drawing.Size(125, 19);
            this.toolStripStatusLabel3.Spring = true;
            this.toolStripStatusLabel3.Text = "Build";
            this.toolStripStatusLabel3.DoubleClick += new System.EventHandler(this.statusBuild_DoubleClick);
            // 
            // toolStripStatusLabel4
            // 
            this.toolStripStatusLabel4.AutoSize = false;
            this.toolStripStatusLabel4.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right;
            this.toolStripStatusLabel4.DoubleClickEnabled = true;
            this.toolStripStatusLabel4.ForeColor = System.Drawing.SystemColors.ControlText;
            this.toolStripStatusLabel4.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline;
            this.toolStripStatusLabel4.LinkColor = System.Drawing.SystemColors.ActiveCaption;
            this.toolStripStatusLabel4.Name = "toolStripStatusLabel4";
            this.toolStripStatusLabel4.Size = new System.Drawing.Size(125, 19);
            this.toolStripStatusLabel4.Spring = true;
            this.toolStripStatusLabel4.Text = "www.vendor.example";
            this.toolStripStatusLabel4.ToolTipText = "www.vendor.example";
            this.toolStripStatusLabel4.DoubleClick += new System.EventHandler(this.statusWWW_DoubleClick);
            // 
            // toolStripStatusLabel5
            // 
            this.toolStripStatusLabel5.AutoSize = false;
            this.toolStripStatusLabel5.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right;
            this.toolStripStatusLabel5.DoubleClickEnabled = true;
            this.toolStripStatusLabel5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.toolStripStatusLabel5.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline;
            this.toolStripStatusLabel5.LinkColor = System.Drawing.SystemColors.ActiveCaption;
            this.toolStripStatusLabel5.Name = "toolStripStatusLabel5";
            this.toolStripStatusLabel5.Size = new System.Drawing.Size(125, 19);
            this.toolStripStatusLabel5.Spring = true;
            this.toolStripStatusLabel5.Text = "Unregistered";
            this.toolStripStatusLabel5.DoubleClick += new System.EventHandler(this.statusUnreg_DoubleClick);
            // 
            // toolStripStatusLabel6
            // 
            this.toolStripStatusLabel6.AutoSize = false;
            this.toolStripStatusLabel6.DoubleClickEnabled = true;
            this.toolStripStatusLabel6.ForeColor = System.Drawing.SystemColors.ControlText;
            this.toolStripStatusLabel6.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline;
            this.toolStripStatusLabel6.LinkColor = System.Drawing.SystemColors.ActiveCaption;
            this.toolStripStatusLabel6.Name = "toolStripStatusLabel6";
            this.toolStripStatusLabel6.Size = new System.Drawing.Size(125, 19);
            this.toolStripStatusLabel6.Spring = true;
            this.toolStripStatusLabel6.DoubleClick += new System.EventHandler(this.statusDate_DoubleClick);
            // 
            // menuStrip1
            // 
            this.menuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem39,
            this.toolStripMenuItem47,
            this.toolStripMenuItem54,
            this.toolStripMenuItem83,
            this.toolStripMenuItem88});
            this.menuStrip1.Location = new System.Drawing.Point(0, 0);
            this.menuStrip1.Name = "menuStrip1";
            this.menuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional;
            this.menuStrip1.Size = new System.Drawing.Size(767, 24);
            this.menuStrip1.TabIndex = 0;
            // 
            // toolStripMenuItem39
            // 
            this.toolStripMenuItem39.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem40,
            this.toolStripMenuItem41,
            this.toolStripMenuItem42,
            this.toolStripSeparator74,
            this.toolStripMenuItem43,
            this.toolStripSeparator75,
            this.toolStripMenuItem44,
            this.toolStripSeparator76,
            this.toolStripMenuItem45,
            this.toolStripMenuItem46});
            this.toolStripMenuItem39.Name = "toolStripMenuItem39";
            this.toolStripMenuItem39.Size = new System.Drawing.Size(37, 20);
            this.toolStripMenuItem39.Text = "&File";
            this.toolStripMenuItem39.DropDownOpening += new System.EventHandler(this.mnuFile_DropDownOpening);
            // 
            // toolStripMenuItem40
            // 
            this.toolStripMenuItem40.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem40.Image")));
            this.toolStripMenuItem40.Name = "toolStripMenuItem40";
            this.toolStripMenuItem40.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.N)));
            this.toolStripMenuItem40.Size = new System.Drawing.Size(202, 22);
            this.toolStripMenuItem40.Text = "Add New &Group";
            this.toolStripMenuItem40.Click += new System.EventHandler(this.mnuFileAddNew_Click);
            // 
            // toolStripMenuItem41
            // 
            this.toolStripMenuItem41.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem41.Image")));
            this.toolStripMenuItem41.Name = "toolStripMenuItem41";
            this.toolStripMenuItem41.ShortcutKeys = System.Windows.Forms.Keys.F2;
            this.toolStripMenuItem41.Size = new System.Drawing.Size(202, 22);
            this.toolStripMenuItem41.Text = "&Rename";
            this.toolStripMenuItem41.Click += new System.EventHandler(this.mnuFileRename_Click);
            // 
            // toolStripMenuItem42
            // 
            this.toolStripMenuItem42.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem42.Image")));
            this.toolStripMenuItem42.Name = "toolStripMenuItem42";
            this.toolStripMenuItem42.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Shift | System.Windows.Forms.Keys.Delete)));
            this.toolStripMenuItem42.Size = new System.Drawing.Size(202, 22);
            this.toolStripMenuItem42.Text = "&Delete";
            this.toolStripMenuItem42.Click += new System.EventHandler(this.mnuFileDelete_Click);
            // 
            // toolStripSeparator74
            // 
            this.toolStripSeparator74.Name = "toolStripSeparator74";
            this.toolStripSeparator74.Size = new System.Drawing.Size(199, 6);
            // 
            // toolStripMenuItem43
            // 
            this.toolStripMenuItem43.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem43.Image")));
            this.toolStripMenuItem43.Name = "toolStripMenuItem43";
            this.toolStripMenuItem43.Size = new System.Drawing.Size(202, 22);
            this.toolStripMenuItem43.Text = "Re&fresh Data to &Clients";
            this.toolStripMenuItem43.Click += new System.EventHandler(this.mnuFileRefresh_Click);
            // 
            // toolStripSeparator75
            // 
            this.toolStripSeparator75.Name = "toolStripSeparator75";
            this.toolStripSeparator75.Size = new System.Drawing.Size(199, 6);
            // 
            // toolStripMenuItem44
            // 
            this.toolStripMenuItem44.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem44.Image")));
            this.toolStripMenuItem44.Name = "toolStripMenuItem44";
            this.toolStripMenuItem44.ShortcutKeys = System.Windows.Forms.Keys.F4;
            this.toolStripMenuItem44.Size = new System.Drawing.Size(202, 22);
            this.toolStripMenuItem44.Text = "&Properties";
            this.toolStripMenuItem44.Click += new System.EventHandler(this.mnuFileProperties_Click);
            // 
            // toolStripSeparator76
            // 
            this.toolStripSeparator76.Name = "toolStripSeparator76";
            this.toolStripSeparator76.Size = new System.Drawing.Size(199, 6);
            // 
            // toolStripMenuItem45
            // 
            this.toolStripMenuItem45.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem45.Image")));
            this.toolStripMenuItem45.Name = "toolStripMenuItem45";
            this.toolStripMenuItem45.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.L)));
            this.toolStripMenuItem45.Size = new System.Drawing.Size(202, 22);
            this.toolStripMenuItem45.Text = "&Logout";
            this.toolStripMenuItem45.Click += new System.EventHandler(this.mnuFileLogout_Click);
            // 
            // toolStripMenuItem46
            // 
            this.toolStripMenuItem46.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem46.Image")));
            this.toolStripMenuItem46.Name = "toolStripMenuItem46";
            this.toolStripMenuItem46.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.E)));
            this.toolStripMenuItem46.Size = new System.Drawing.Size(202, 22);
            this.toolStripMenuItem46.Text = "E&xit";
            this.toolStripMenuItem46.Click += new System.EventHandler(this.mnuFileExit_Click);
            // 
            // toolStripMenuItem47
            // 
            this.toolStripMenuItem47.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem48,
            this.toolStripMenuItem49,
            this.toolStripMenuItem50,
            this.toolStripMenuItem51,
            this.toolStripSeparator77,
            this.toolStripMenuItem52,
            this.toolStripSeparator78,
            this.toolStripMenuItem53});
            this.toolStripMenuItem47.Name = "toolStripMenuItem47";
            this.toolStripMenuItem47.Size = new System.Drawing.Size(44, 20);
            this.toolStripMenuItem47.Text = "View";
            // 
            // toolStripMenuItem48
            // 
            this.toolStripMenuItem48.CheckOnClick = true;
            this.toolStripMenuItem48.Name = "toolStripMenuItem48";
            this.toolStripMenuItem48.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.F1)));
            this.toolStripMenuItem48.Size = new System.Drawing.Size(180, 22);
            this.toolStripMenuItem48.Text = "La&rge Icons";
            this.toolStripMenuItem48.Click += new System.EventHandler(this.mnuViewLarge_Click);
            // 
            // toolStripMenuItem49
            // 
            this.toolStripMenuItem49.CheckOnClick = true;
            this.toolStripMenuItem49.Name = "toolStripMenuItem49";
            this.toolStripMenuItem49.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.F2)));
            this.toolStripMenuItem49.Size = new System.Drawing.Size(180, 22);
            this.toolStripMenuItem49.Text = "S&mall Icons";
            this.toolStripMenuItem49.Click += new System.EventHandler(this.mnuViewSmall_Click);
            // 
            // toolStripMenuItem50
            // 
            this.toolStripMenuItem50.CheckOnClick = true;
            this.toolStripMenuItem50.Name = "toolStripMenuItem50";
            this.toolStripMenuItem50.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.F3)));
            this.toolStripMenuItem50.Size = new System.Drawing.Size(180, 22);
            this.toolStripMenuItem50.Text = "Li&st";
            this.toolStripMenuItem50.Click += new System.EventHandler(this.mnuViewList_Click);
            // 
            // toolStripMenuItem51
            // 
            this.toolStripMenuItem51.CheckOnClick = true;
            this.toolStripMenuItem51.Name = "toolStripMenuItem51";
            this.toolStripMenuItem51.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.F4)));
            this.toolStripMenuItem51.Size = new System.Drawing.Size(180, 22);
            this.toolStripMenuItem51.Text = "D&etails";
            this.toolStripMenuItem51.Click += new System.EventHandler(this.mnuViewDetails_Click);
            // 
            // toolStripSeparator77
            // 
            this.toolStripSeparator77.Name = "toolStripSeparator77";
            this.toolStripSeparator77.Size = new System.Drawing.Size(177, 6);
            // 
            // toolStripMenuItem52
            // 
            this.toolStripMenuItem52.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem52.Image")));
            this.toolStripMenuItem52.Name = "toolStripMenuItem52";
            this.toolStripMenuItem52.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.F)));
            this.toolStripMenuItem52.Size = new System.Drawing.Size(180, 22);
            this.toolStripMenuItem52.Text = "Find";
            this.toolStripMenuItem52.Click += new System.EventHandler(this.mnuViewFind_Click);
            // 
            // toolStripSeparator78
            // 
            this.toolStripSeparator78.Name = "toolStripSeparator78";
            this.toolStripSeparator78.Size = new System.Drawing.Size(177, 6);
            // 
            // toolStripMenuItem53
            // 
            this.toolStripMenuItem53.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem53.Image")));
            this.toolStripMenuItem53.Name = "toolStripMenuItem53";
            this.toolStripMenuItem53.ShortcutKeys = System.Windows.Forms.Keys.F5;
            this.toolStripMenuItem53.Size = new System.Drawing.Size(180, 22);
            this.toolStripMenuItem53.Text = "Refresh Console";
            this.toolStripMenuItem53.Click += new System.EventHandler(this.mnuViewRefresh_Click);
            // 
            // toolStripMenuItem54
            // 
            this.toolStripMenuItem54.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem55,
            this.toolStripSeparator83,
            this.toolStripMenuItem68,
            this.toolStripMenuItem71,
            this.toolStripMenuItem72,
            this.toolStripSeparator84,
            this.toolStripMenuItem73,
            this.toolStripSeparator85,
            this.toolStripMenuItem74,
            this.toolStripMenuItem75,
            this.toolStripSeparator86,
            this.toolStripMenuItem76,
            this.toolStripMenuItem77,
            this.toolStripMenuItem78,
            this.toolStripSeparator87,
            this.toolStripMenuItem79,
            this.toolStripMenuItem80,
            this.toolStripMenuItem81,
            this.toolStripSeparator88,
            this.toolStripMenuItem82});
            this.toolStripMenuItem54.Name = "toolStripMenuItem54";
            this.toolStripMenuItem54.Size = new System.Drawing.Size(48, 20);
            this.toolStripMenuItem54.Text = "Tools";
            this.toolStripMenuItem54.DropDownOpening += new System.EventHandler(this.mnuTools_DropDownOpening);
            // 
            // toolStripMenuItem55
            // 
            this.toolStripMenuItem55.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem56,
            this.toolStripSeparator79,
            this.toolStripMenuItem59,
            this.toolStripMenuItem60,
            this.toolStripMenuItem61,
            this.toolStripSeparator80,
            this.toolStripMenuItem62,
            this.toolStripSeparator81,
            this.toolStripMenuItem63,
            this.toolStripSeparator82,
            this.toolStripMenuItem64,
            this.toolStripMenuItem65,
            this.toolStripMenuItem66,
            this.toolStripMenuItem67});
            this.toolStripMenuItem55.Name = "toolStripMenuItem55";
            this.toolStripMenuItem55.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem55.Paint += new System.Windows.Forms.PaintEventHandler(this.mnuToolsName_Paint);
            this.toolStripMenuItem55.MouseEnter += new System.EventHandler(this.mnuToolsName_MouseEnter);
            // 
            // toolStripMenuItem56
            // 
            this.toolStripMenuItem56.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem57,
            this.toolStripMenuItem58});
            this.toolStripMenuItem56.Image = global::BrowseControl.Properties.Resources.services;
            this.toolStripMenuItem56.Name = "toolStripMenuItem56";
            this.toolStripMenuItem56.Size = new System.Drawing.Size(185, 22);
            this.toolStripMenuItem56.Text = "Services";
            this.toolStripMenuItem56.MouseEnter += new System.EventHandler(this.mnuToolsServices_MouseEnter);
            // 
            // toolStripMenuItem57
            // 
            this.toolStripMenuItem57.Image = global::BrowseControl.Properties.Resources.stopservice16_2;
            this.toolStripMenuItem57.Name = "toolStripMenuItem57";
            this.toolStripMenuItem57.Size = new System.Drawing.Size(138, 22);
            this.toolStripMenuItem57.Text = "Stop Service";
            this.toolStripMenuItem57.Click += new System.EventHandler(this.mnuToolsStopService_Click);
            // 
            // toolStripMenuItem58
            // 
            this.toolStripMenuItem58.Image = global::BrowseControl.Properties.Resources.uninstall16_2;
            this.toolStripMenuItem58.Name = "toolStripMenuItem58";
            this.toolStripMenuItem58.Size = new System.Drawing.Size(138, 22);
            this.toolStripMenuItem58.Text = "UnInstall";
            this.toolStripMenuItem58.Click += new System.EventHandler(this.mnuToolsUnInstall_Click);
            // 
            // toolStripSeparator79
            // 
            this.toolStripSeparator79.Name = "toolStripSeparator79";
            this.toolStripSeparator79.Size = new System.Drawing.Size(182, 6);
            // 
            // toolStripMenuItem59
            // 
            this.toolStripMenuItem59.Image = global::BrowseControl.Properties.Resources.shutdown16;
            this.toolStripMenuItem59.Name = "toolStripMenuItem59";
            this.toolStripMenuItem59.Size = new System.Drawing.Size(185, 22);
            this.toolStripMenuItem59.Text = "Shutdown Computer";
            this.toolStripMenuItem59.Click += new System.EventHandler(this.mnuToolsShutdown_Click);
            // 
            // toolStripMenuItem60
            // 
            this.toolStripMenuItem60.Image = global::BrowseControl.Properties.Resources.restart16;
            this.toolStripMenuItem60.Name = "toolStripMenuItem60";
            this.toolStripMenuItem60.Size = new System.Drawing.Size(185, 22);
            this.toolStripMenuItem60.Text = "Restart Computer";
            this.toolStripMenuItem60.Click += new System.EventHandler(this.mnuToolsRestart_Click);
            // 
            // toolStripMenuItem61
            // 
            this.toolStripMenuItem61.Image = global::BrowseControl.Properties.Resources.boot16;
            this.toolStripMenuItem61.Name = "toolStripMenuItem61";
            this.toolStripMenuItem61.Size = new System.Drawing.Size(185, 22);
            this.toolStripMenuItem61.Text = "Boot Computer";
            this.toolStripMenuItem61.Click += new System.EventHandler(this.mnuToolsBoot_Click);
            // 
            // toolStripSeparator80
            // 
            this.toolStripSeparator80.Name = "toolStripSeparator80";
            this.toolStripSeparator80.Size = new System.Drawing.Size(182, 6);
            // 
            // toolStripMenuItem62
            // 
            this.toolStripMenuItem62.Image = global::BrowseControl.Properties.Resources.shtScheduler16;
            this.toolStripMenuItem62.Name = "toolStripMenuItem62";
            this.toolStripMenuItem62.Size = new System.Drawing.Size(185, 22);
            this.toolStripMenuItem62.Text = "Shutdown Scheduler";
            this.toolStripMenuItem62.Click += new System.EventHandler(this.mnuToolsShtSch_Click);
            // 
            // toolStripSeparator81
            // 
            this.toolStripSeparator81.Name = "toolStripSeparator81";
            this.toolStripSeparator81.Size = new System.Drawing.Size(182, 6);
            // 
            // toolStripMenuItem63
            // 
            this.toolStripMenuItem63.Image = global::BrowseControl.Properties.Resources.getsystemInfo16;
            this.toolStripMenuItem63.Name = "toolStripMenuItem63";
            this.toolStripMenuItem63.Size = new System.Drawing.Size(185, 22);
            this.toolStripMenuItem63.Text = "Get System Info";
            this.toolStripMenuItem63.Click += new System.EventHandler(this.mnuToolsGSI_Click);
            // 
            // toolStripSeparator82
            // 
            this.toolStripSeparator82.Name = "toolStripSeparator82";
            this.toolStripSeparator82.Size = new System.Drawing.Size(182, 6);
            // 
            // toolStripMenuItem64
            // 
            this.toolStripMenuItem64.Image = global::BrowseControl.Properties.Resources.floppydrive161;
            this.toolStripMenuItem64.Name = "toolStripMenuItem64";
            this.toolStripMenuItem64.Size = new System.Drawing.Size(185, 22);
            this.toolStripMenuItem64.Text = "Block Floppy Drive";
            this.toolStripMenuItem64.Click += new System.EventHandler(this.mnuToolsBlockFloppy_Click);
            // 
            // toolStripMenuItem65
            // 
            this.toolStripMenuItem65.Image = global::BrowseControl.Properties.Resources.cddrive16;
            this.toolStripMenuItem65.Name = "toolStripMenuItem65";
            this.toolStripMenuItem65.Size = new System.Drawing.Size(185, 22);
            this.toolStripMenuItem65.Text = "Block CD Drive";
            this.toolStripMenuItem65.Click += new System.EventHandler(this.mnuToolsBlockCD_Click);
            // 
            // toolStripMenuItem66
            // 
            this.toolStripMenuItem66.Image = global::BrowseControl.Properties.Resources.usbdrive16;
            this.toolStripMenuItem66.Name = "toolStripMenuItem66";
            this.toolStripMenuItem66.Size = new System.Drawing.Size(185, 22);
            this.toolStripMenuItem66.Text = "Block USB drive";
            this.toolStripMenuItem66.Click += new System.EventHandler(this.mnuToolsBlockUSB_Click);
            // 
            // toolStripMenuItem67
            // 
            this.toolStripMenuItem67.Image = global::BrowseControl.Properties.Resources.lock16;
            this.toolStripMenuItem67.Name = "toolStripMenuItem67";
            this.toolStripMenuItem67.Size = new System.Drawing.Size(185, 22);
            this.toolStripMenuItem67.Text = "Lock Computer";
            this.toolStripMenuItem67.Click += new System.EventHandler(this.mnuToolsLock_Click);
            // 
            // toolStripSeparator83
            // 
            this.toolStripSeparator83.Name = "toolStripSeparator83";
            this.toolStripSeparator83.Size = new System.Drawing.Size(244, 6);
            // 
            // toolStripMenuItem68
            // 
            this.toolStripMenuItem68.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem69,
            this.toolStripMenuItem70});
            this.toolStripMenuItem68.Name = "toolStripMenuItem68";
            this.toolStripMenuItem68.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem68.Text = "&Internet";
            this.toolStripMenuItem68.MouseEnter += new System.EventHandler(this.mnuToolsInternet_MouseEnter);
            // 
            // toolStripMenuItem69
            // 
            this.toolStripMenuItem69.Name = "toolStripMenuItem69";
            this.toolStripMenuItem69.Size = new System.Drawing.Size(95, 22);
            this.toolStripMenuItem69.Text = "ON";
            this.toolStripMenuItem69.Click += new System.EventHandler(this.mnuToolsInternetON_Click);
            // 
            // toolStripMenuItem70
            // 
            this.toolStripMenuItem70.Name = "toolStripMenuItem70";
            this.toolStripMenuItem70.Size = new System.Drawing.Size(95, 22);
            this.toolStripMenuItem70.Text = "OFF";
            this.toolStripMenuItem70.Click += new System.EventHandler(this.mnuToolsInternetOFF_Click);
            // 
            // toolStripMenuItem71
            // 
            this.toolStripMenuItem71.Name = "toolStripMenuItem71";
            this.toolStripMenuItem71.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.S)));
            this.toolStripMenuItem71.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem71.Text = "Internet &Scheduler";
            this.toolStripMenuItem71.Click += new System.EventHandler(this.mnuToolsInternetSch_Click);
            // 
            // toolStripMenuItem72
            // 
            this.toolStripMenuItem72.Name = "toolStripMenuItem72";
            this.toolStripMenuItem72.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.T)));
            this.toolStripMenuItem72.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem72.Text = "&Timer";
            this.toolStripMenuItem72.Click += new System.EventHandler(this.mnuToolsTimer_Click);
            // 
            // toolStripSeparator84
            // 
            this.toolStripSeparator84.Name = "toolStripSeparator84";
            this.toolStripSeparator84.Size = new System.Drawing.Size(244, 6);
            // 
            // toolStripMenuItem73
            // 
            this.toolStripMenuItem73.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem73.Image")));
            this.toolStripMenuItem73.Name = "toolStripMenuItem73";
            this.toolStripMenuItem73.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.U)));
            this.toolStripMenuItem73.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem73.Text = "URL &Filter";
            this.toolStripMenuItem73.Click += new System.EventHandler(this.mnuToolsURLfilter_Click);
            // 
            // toolStripSeparator85
            // 
            this.toolStripSeparator85.Name = "toolStripSeparator85";
            this.toolStripSeparator85.Size = new System.Drawing.Size(244, 6);
            // 
            // toolStripMenuItem74
            // 
            this.toolStripMenuItem74.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem74.Image")));
            this.toolStripMenuItem74.Name = "toolStripMenuItem74";
            this.toolStripMenuItem74.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.B)));
            this.toolStripMenuItem74.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem74.Text = "App &Blocker";
            this.toolStripMenuItem74.Click += new System.EventHandler(this.mnuToolsApp_Click);
            // 
            // toolStripMenuItem75
            // 
            this.toolStripMenuItem75.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem75.Image")));
            this.toolStripMenuItem75.Name = "toolStripMenuItem75";
            this.toolStripMenuItem75.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.K)));
            this.toolStripMenuItem75.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem75.Text = "App Bloc&ker Scheduler";
            this.toolStripMenuItem75.Click += new System.EventHandler(this.mnuToolsAppSCH_Click);
            // 
            // toolStripSeparator86
            // 
            this.toolStripSeparator86.Name = "toolStripSeparator86";
            this.toolStripSeparator86.Size = new System.Drawing.Size(244, 6);
            // 
            // toolStripMenuItem76
            // 
            this.toolStripMenuItem76.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem76.Image")));
            this.toolStripMenuItem76.Name = "toolStripMenuItem76";
            this.toolStripMenuItem76.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem76.Text = "&Apply Internet Settings to Clients";
            this.toolStripMenuItem76.Click += new System.EventHandler(this.mnuToolsApply_Click);
            // 
            // toolStripMenuItem77
            // 
            this.toolStripMenuItem77.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem77.Image")));
            this.toolStripMenuItem77.Name = "toolStripMenuItem77";
            this.toolStripMenuItem77.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem77.Text = "In&herit Parent Internet Settings";
            this.toolStripMenuItem77.Click += new System.EventHandler(this.mnuToolsInherit_Click);
            // 
            // toolStripMenuItem78
            // 
            this.toolStripMenuItem78.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem78.Image")));
            this.toolStripMenuItem78.Name = "toolStripMenuItem78";
            this.toolStripMenuItem78.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem78.Text = "Clea&r Internet Settings";
            this.toolStripMenuItem78.Click += new System.EventHandler(this.mnuToolsClear_Click);
            // 
            // toolStripSeparator87
            // 
            this.toolStripSeparator87.Name = "toolStripSeparator87";
            this.toolStripSeparator87.Size = new System.Drawing.Size(244, 6);
            // 
            // toolStripMenuItem79
            // 
            this.toolStripMenuItem79.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem79.Image")));
            this.toolStripMenuItem79.Name = "toolStripMenuItem79";
            this.toolStripMenuItem79.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.G)));
            this.toolStripMenuItem79.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem79.Text = "&Group Settings";
            this.toolStripMenuItem79.Click += new System.EventHandler(this.mnuToolsGroupSettings_Click);
            // 
            // toolStripMenuItem80
            // 
            this.toolStripMenuItem80.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem80.Image")));
            this.toolStripMenuItem80.Name = "toolStripMenuItem80";
            this.toolStripMenuItem80.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Y)));
            this.toolStripMenuItem80.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem80.Text = "Co&py Group Settings";
            this.toolStripMenuItem80.Click += new System.EventHandler(this.mnuToolsCopy_Click);
            // 
            // toolStripMenuItem81
            // 
            this.toolStripMenuItem81.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem81.Image")));
            this.toolStripMenuItem81.Name = "toolStripMenuItem81";
            this.toolStripMenuItem81.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.C)));
            this.toolStripMenuItem81.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem81.Text = "&Client Settings";
            this.toolStripMenuItem81.Click += new System.EventHandler(this.mnuToolsClientSettings_Click);
            // 
            // toolStripSeparator88
            // 
            this.toolStripSeparator88.Name = "toolStripSeparator88";
            this.toolStripSeparator88.Size = new System.Drawing.Size(244, 6);
            // 
            // toolStripMenuItem82
            // 
            this.toolStripMenuItem82.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem82.Image")));
            this.toolStripMenuItem82.Name = "toolStripMenuItem82";
            this.toolStripMenuItem82.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.O)));
            this.toolStripMenuItem82.Size = new System.Drawing.Size(247, 22);
            this.toolStripMenuItem82.Text = "&Options";
            this.toolStripMenuItem82.Click += new System.EventHandler(this.mnuToolsOptions_Click);
            // 
            // toolStripMenuItem83
            // 
            this.toolStripMenuItem83.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem84,
            this.toolStripSeparator89,
            this.toolStripMenuItem85,
            this.toolStripSeparator90,
            this.toolStripMenuItem86,
            this.toolStripSeparator91,
            this.toolStripMenuItem87});
            this.toolStripMenuItem83.Name = "toolStripMenuItem83";
            this.toolStripMenuItem83.Size = new System.Drawing.Size(72, 20);
            this.toolStripMenuItem83.Text = "Advanced";
            this.toolStripMenuItem83.DropDownOpening += new System.EventHandler(this.mnuAdv_DropDownOpening);
            // 
            // toolStripMenuItem84
            // 
            this.toolStripMenuItem84.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem84.Image")));
            this.toolStripMenuItem84.Name = "toolStripMenuItem84";
            this.toolStripMenuItem84.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.P)));
            this.toolStripMenuItem84.Size = new System.Drawing.Size(220, 22);
            this.toolStripMenuItem84.Text = "&Operators";
            this.toolStripMenuItem84.Click += new System.EventHandler(this.mnuAdvUsers_Click);
            // 
            // toolStripSeparator89
            // 
            this.toolStripSeparator89.Name = "toolStripSeparator89";
            this.toolStripSeparator89.Size = new System.Drawing.Size(217, 6);
            // 
            // toolStripMenuItem85
            // 
            this.toolStripMenuItem85.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem85.Image")));
            this.toolStripMenuItem85.Name = "toolStripMenuItem85";
            this.toolStripMenuItem85.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.I)));
            this.toolStripMenuItem85.Size = new System.Drawing.Size(220, 22);
            this.toolStripMenuItem85.Text = "Remote Client Install";
            this.toolStripMenuItem85.Click += new System.EventHandler(this.mnuAdvRemote_Click);
            // 
            // toolStripSeparator90
            // 
            this.toolStripSeparator90.Name = "toolStripSeparator90";
            this.toolStripSeparator90.Size = new System.Drawing.Size(217, 6);
            // 
            // toolStripMenuItem86
            // 
            this.toolStripMenuItem86.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem86.Image")));
            this.toolStripMenuItem86.Name = "toolStripMenuItem86";
            this.toolStripMenuItem86.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.R)));
            this.toolStripMenuItem86.Size = new System.Drawing.Size(220, 22);
            this.toolStripMenuItem86.Text = "&Redirect Clients";
            this.toolStripMenuItem86.Click += new System.EventHandler(this.mnuGetClients_Click);
            // 
            // toolStripSeparator91
            // 
            this.toolStripSeparator91.Name = "toolStripSeparator91";
            this.toolStripSeparator91.Size = new System.Drawing.Size(217, 6);
            // 
            // toolStripMenuItem87
            // 
            this.toolStripMenuItem87.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem87.Image")));
            this.toolStripMenuItem87.Name = "toolStripMenuItem87";
            this.toolStripMenuItem87.ShortcutKeys = ((System.Windows.Forms.Keys)(((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Shift)
                        | System.Windows.Forms.Keys.U)));
            this.toolStripMenuItem87.Size = new System.Drawing.Size(220, 22);
            this.toolStripMenuItem87.Text = "Import &Users";
            this.toolStripMenuItem87.Click += new System.EventHandler(this.mnuToolsImport_Click);
            // 
            // toolStripMenuItem88
            // 
            this.toolStripMenuItem88.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem89,
            this.toolStripMenuItem90,
            this.toolStripMenuItem91,
            this.toolStripSeparator92,
            this.toolStripMenuItem92,
            this.toolStripMenuItem93,
            this.toolStripMenuItem94,
            this.toolStripSeparator93,
            this.toolStripMenuItem95});
            this.toolStripMenuItem88.Name = "toolStripMenuItem88";
            this.toolStripMenuItem88.Size = new System.Drawing.Size(44, 20);
            this.toolStripMenuItem88.Text = "Help";
            // 
            // toolStripMenuItem89
            // 
            this.toolStripMenuItem89.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem89.Image")));
            this.toolStripMenuItem89.Name = "toolStripMenuItem89";
            this.toolStripMenuItem89.ShortcutKeys = System.Windows.Forms.Keys.F1;
            this.toolStripMenuItem89.Size = new System.Drawing.Size(221, 22);
            this.toolStripMenuItem89.Text = "&Help Contents";
            this.toolStripMenuItem89.Click += new System.EventHandler(this.mnuHelpContents_Click);
            // 
            // toolStripMenuItem90
            // 
            this.toolStripMenuItem90.Image = global::BrowseControl.Properties.Resources.help16;
            this.toolStripMenuItem90.Name = "toolStripMenuItem90";
            this.toolStripMenuItem90.Size = new System.Drawing.Size(221, 22);
            this.toolStripMenuItem90.Text = "&User Guide";
            this.toolStripMenuItem90.Click += new System.EventHandler(this.mnuHelpUserGuide_Click);
            // 
            // toolStripMenuItem91
            // 
            this.toolStripMenuItem91.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem91.Image")));
            this.toolStripMenuItem91.Name = "toolStripMenuItem91";
            this.toolStripMenuItem91.Size = new System.Drawing.Size(221, 22);
            this.toolStripMenuItem91.Text = "&Registration";
            this.toolStripMenuItem91.Click += new System.EventHandler(this.mnuHelpReg_Click);
            // 
            // toolStripSeparator92
            // 
            this.toolStripSeparator92.Name = "toolStripSeparator92";
            this.toolStripSeparator92.Size = new System.Drawing.Size(218, 6);
            // 
            // toolStripMenuItem92
            // 
            this.toolStripMenuItem92.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem92.Image")));
            this.toolStripMenuItem92.Name = "toolStripMenuItem92";
            this.toolStripMenuItem92.Size = new System.Drawing.Size(221, 22);
            this.toolStripMenuItem92.Text = "BrowseControl &Online";
            this.toolStripMenuItem92.Click += new System.EventHandler(this.mnuHelpBCOnline_Click);
            // 
            // toolStripMenuItem93
            // 
            this.toolStripMenuItem93.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem93.Image")));
            this.toolStripMenuItem93.Name = "toolStripMenuItem93";
            this.toolStripMenuItem93.Size = new System.Drawing.Size(221, 22);
            this.toolStripMenuItem93.Text = "&Pricing and Ordering";
            this.toolStripMenuItem93.Click += new System.EventHandler(this.mnuHelpPricing_Click);
            // 
            // toolStripMenuItem94
            // 
            this.toolStripMenuItem94.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem94.Image")));
            this.toolStripMenuItem94.Name = "toolStripMenuItem94";
            this.toolStripMenuItem94.Size = new System.Drawing.Size(221, 22);
            this.toolStripMenuItem94.Text = "&Frequently Asked Questions";
            this.toolStripMenuItem94.Click += new System.EventHandler(this.mnuHelpFAQ_Click);
            // 
            // toolStripSeparator93
            // 
            this.toolStripSeparator93.Name = "toolStripSeparator93";
            this.toolStripSeparator93.Size = new System.Drawing.Size(218, 6);
            // 
            // toolStripMenuItem95
            // 
            this.toolStripMenuItem95.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem95.Image")));
            this.toolStripMenuItem95.Name = "toolStripMenuItem95";
            this.toolStripMenuItem95.ShortcutKeys = ((System.Windows.Forms.Keys)(((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.Shift)
                        | System.Windows.Forms.Keys.A)));
            this.toolStripMenuItem95.Size = new System.Drawing.Size(221, 22);
            this.toolStripMenuItem95.Text = "&About";
            this.toolStripMenuItem95.Click += new System.EventHandler(this.mnuHelpAbout_Click);
            // 
            // frmBrowseControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(767, 512);
            this.Controls.Add(this.lvwBC);
            this.Controls.Add(this.splitter1);
            this.Controls.Add(this.tvwBC);
            this.Controls.Add(this.toolBC);
            this.Controls.Add(this.statusBC);
            this.Controls.Add(this.mnuMain);
            this.DoubleBuffered = true;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "frmBrowseControl";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "BrowseControl";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.Load += new System.EventHandler(this.frmBrowseControl_Load);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmBrowseControl_FormClosed);
            this.Move += new System.EventHandler(this.frmBrowseControl_Move);
            this.Resize += new System.EventHandler(this.frmBrowseControl_Resize);
            this.mnuMain.ResumeLayout(false);
            this.mnuMain.PerformLayout();
            this.statusBC.ResumeLayout(false);
            this.statusBC.PerformLayout();
            this.toolBC.ResumeLayout(false);
            this.toolBC.PerformLayout();
            this.cmnuContext.ResumeLayout(false);
            this.cmnuTree.ResumeLayout(false);
            this.cmnuLvw.ResumeLayout(false);
            this.contextMenuStrip1.ResumeLayout(false);
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.statusStrip1.ResumeLayout(false);
            this.statusStrip1.PerformLayout();
            this.menuStrip1.ResumeLayout(false);
            this.menuStrip1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}
