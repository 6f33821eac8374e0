/*
 * Keeps the console's tree (tvwBC) and list (lvwBC) in step with the Firebird database, and sends
 * commands to clients over the shared console socket. Static helpers read user and computer rows,
 * change node and item icons and columns, and reread the connected and not connected counts shown
 * in the status bar. Instance helpers look at whichever of the two controls is active and take the
 * selected node's or focused item's Tag as an id. They then apply a schedule change through
 * objSHset and send a schedule or refresh message built by dataProcess. Image index decides how an
 * entry is handled: 3 and 4 follow the login count (3 above zero, 4 otherwise), and their id goes
 * in the second message argument. Nearly every method logs any exception with its HRESULT and
 * stack trace and rethrows it, so the menu handler is where the user finally sees the error.
 */
#region Imports


using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Management;
using System.Windows.Forms;
using System.ServiceProcess;
using System.Diagnostics;
using System.DirectoryServices;
using System.Runtime.InteropServices;


#endregion
#region NameSpace DECLARATIONS

namespace BrowseControl
{
    public partial class frmBrowseControl : Form
    {
        #region functions

              /// <summary>
              /// Brings one user's entry up to date. When GetTreenodeComputer finds a node for the
              /// id, the node icon and the matching list row are refreshed from GetOneUser.
              /// Otherwise the user is added under its group node, but only if the ADDTOGROUP_USER
              /// setting equals the user's group id. The id is passed by ref but is not changed
              /// here.
              /// </summary>
              private static void updateViewUser(ref int intUserId)
        {
            TreeNode objTret = null;
            FirebirdSql.Data.FirebirdClient.FbDataReader objFbDataReader = null;
            FirebirdSql.Data.FirebirdClient.FbDataReader objFbDR = null;
            string strAddgroup = null;
            string strValid = "";
            string strname = null;
            TreeNode objMytreeNode = null;
            int intLoginstatus = 0;
            string strLoginDesc = null;
            string strIPAddress = null;
            string strInternetStatus = null;
            int Ico = 0;
            try
            {
                // The search starts at Nodes[0], so the tree must already hold its root node.
                objTret = GetTreenodeComputer(BrowseControl.comn.config.g_frmBC.tvwBC.Nodes[0], intUserId.ToString());
                if (objTret != null)
                {
                    objFbDR = objNode.GetOneUser(intUserId.ToString());
                    // If the query returns several rows, the last one wins. With no rows the
                    // defaults stay, so a login count of 0 leads to the not-connected branch.
                    while (objFbDR.Read())
                    {
                        strValid = objFbDR["COMPUTER_NAMES"].ToString();
                        intLoginstatus = Convert.ToInt32(objFbDR["LOGIN_COUNT"]);
                        strLoginDesc = objFbDR["LOGIN_DESCRIPTION"].ToString();
                        strIPAddress = objFbDR["IPADDRESSES"].ToString();
                        strInternetStatus = objFbDR["INTERNET_STATUS"].ToString();
                    }
                    objFbDR.Close();

                    // Icon 3 means a positive login count and icon 4 means none. The status bar
                    // totals are reread in both cases, since this user's state may have changed
                    // them.
                    if (intLoginstatus > 0)
                    {
                        objTret.ImageIndex = 3;
                        objTret.SelectedImageIndex = 3;
                        setStatusBarClientCounts();
                    }
                    else
                    {
                        strValid = "";
                        strIPAddress = "";
                        objTret.ImageIndex = 4;
                        objTret.SelectedImageIndex = 4;
                        setStatusBarClientCounts();
                    }

                    // Only the first row whose Tag equals the id and whose icon is 3 or 4 is
                    // updated. Rows with other icons are left alone even when their Tag matches.
                    foreach (ListViewItem lv in comn.config.g_frmBC.lvwBC.Items)
                    {
                        if (Convert.ToInt32(lv.Tag) == intUserId)
                        {
                            if (lv.ImageIndex == 3 || lv.ImageIndex == 4)
                            {

                                if (intLoginstatus > 0)
                                {
                                    lv.ImageIndex = 3;
                                    // Columns follow the layout built further down: 1 computer
                                    // names, 2 group name, 3 IP addresses, 4 login description, 5
                                    // internet status. Column 2 is not touched here.
                                    lv.SubItems[1].Text = strValid;
                                    lv.SubItems[3].Text = strIPAddress;
                                    lv.SubItems[4].Text = strLoginDesc;
                                    lv.SubItems[5].Text = strInternetStatus;
                                }
                                else
                                {
                                    lv.ImageIndex = 4;
                                    // With no login, columns 1, 3 and 5 are blanked while column 4
                                    // still receives the login description on the next step.
                                    // Example: LOGIN_COUNT 0 shows icon 4 with empty computer,
                                    // address and status columns.
                                    lv.SubItems[1].Text = "";
                                    lv.SubItems[3].Text = "";
                                    lv.SubItems[5].Text = "";
                                }
                                lv.SubItems[4].Text = strLoginDesc;
                                break;

                            }
                        }

                    }

                }
                else
                {
                    // With no tree node, the user is not yet in the view. The ADDTOGROUP_USER
                    // value is read, and if several rows come back the last one is kept.
                    objFbDataReader = g_objOptions.getConn();
                    while (objFbDataReader.Read())
                    {
                        strAddgroup = objFbDataReader["ADDTOGROUP_USER"].ToString();
                    }
                    objFbDataReader.Close();
                    // The group id is compared as text, so an ADDTOGROUP_USER of "7" matches a
                    // user in group 7; on no match nothing is added. getGroupIDofUser opens its
                    // own connection and throws if no user row exists.
                    if (strAddgroup == Convert.ToString(getGroupIDofUser(intUserId)))
                    {
                        strname = objNode.GetUserName(intUserId.ToString());
                        // A null or empty name leaves the view unchanged.
                        if (strname != null && strname != "")
                        {
                            objFbDR = objNode.GetOneUser(intUserId.ToString());
                            while (objFbDR.Read())
                            {
                                // Same rule as above: icon 3 for a positive login count, 4
                                // otherwise, with the last row deciding. If no row comes back, Ico
                                // stays 0.
                                if (Convert.ToInt32(objFbDR["LOGIN_COUNT"]) > 0)
                                {
                                    Ico = 3;
                                    setStatusBarClientCounts();
                                }
                                else
                                {
                                    Ico = 4;
                                    setStatusBarClientCounts();
                                }
                            }
                            objFbDR.Close();
                            objFbDR = null;

                            // Tag holds the user id, which is what the lookups and the list
                            // matching compare against.
                            objMytreeNode = new TreeNode(strname, Ico, Ico);
                            objMytreeNode.Tag = intUserId;
                            ListViewItem objMyLvw = new ListViewItem(strname, 1);

                            if (strAddgroup != "")
                            {
                                // An empty ADDTOGROUP_USER skips insertion entirely. If no group
                                // node matches the value, the user is not shown either.
                                objTret = GetTreenodeGroup(comn.config.g_frmBC.tvwBC.Nodes[0], strAddgroup);
                                if (objTret != null)
                                {
                                    // Under the group node whose Tag is 1, operators whose role is
                                    // neither 0 nor -1 must pass operation 6 and must exist.
                                    // Failing either check returns without adding the node.
                                    if (Convert.ToInt32(objTret.Tag) == 1)
                                    {
                                        if (comn.config.g_INTUSERROLE != (int)cls.operations.USERROLE.ADMINISTRAOR && comn.config.g_INTUSERROLE != -1)
                                        {
                                            cls.operations objCheckOperation = new cls.operations();
                                            if (objCheckOperation.allowOperation(comn.config.g_INTOPERATOR, (int)cls.operations.OPERATIONS.OP_ALL) == false) { return; }
                                            if (objCheckOperation.UserExists(comn.config.g_INTOPERATOR) == false) { return; }
                                            objCheckOperation = null;
                                        }
                                    }
                                    // With tree sorting on, getSortedIndex gives the position of
                                    // the name among the group's children; otherwise the node is
                                    // appended. Both go through tvwBC.Invoke, which runs the
                                    // insert on the thread that owns the tree's handle.
                                    if (comn.config.g_frmBC.blnTreeSort == true)
                                    {
                                        int index = 0;
                                        index = objNode.getSortedIndex(objTret, strname, true);
                                        insertDelegate TreeInsert = new insertDelegate(objTret.Nodes.Insert);
                                        comn.config.g_frmBC.tvwBC.Invoke(TreeInsert, new Object[] { index, objMytreeNode });
                                    }
                                    else
                                    {
                                        addDelegate TreeAdd = new addDelegate(objTret.Nodes.Add);
                                        comn.config.g_frmBC.tvwBC.Invoke(TreeAdd, new Object[] { objMytreeNode });
                                    }
                                    // Expanding the root keeps a new child under it from staying
                                    // hidden in a collapsed root.
                                    if (BrowseControl.comn.config.g_frmBC.tvwBC.Nodes[0] == objTret)
                                    {
                                        BrowseControl.comn.config.g_frmBC.tvwBC.Nodes[0].Expand();
                                    }
                                    // The list shows the selected node's children, so a row is
                                    // added only when the target group is the one currently
                                    // selected.
                                    if (BrowseControl.comn.config.g_frmBC.tvwBC.SelectedNode == objTret)
                                    {
                                        ListViewItem objNLv = null;
                                        objFbDR = objNode.GetOneUser(intUserId.ToString());
                                        while (objFbDR.Read())
                                        {
                                            if (Convert.ToInt32(objFbDR["LOGIN_COUNT"]) > 0)
                                            {
                                                Ico = 3;
                                            }
                                            else
                                            {
                                                Ico = 4;
                                            }
                                            // Subitems are added in the order the update branch
                                            // above expects for columns 1 to 5.
                                            objNLv = BrowseControl.comn.config.g_frmBC.lvwBC.Items.Add(objFbDR["USER_NAME"].ToString(), Ico);
                                            objNLv.Tag = intUserId;
                                            objNLv.SubItems.Add(objFbDR["COMPUTER_NAMES"].ToString());
                                            objNLv.SubItems.Add(objFbDR["GROUPNAME"].ToString());
                                            objNLv.SubItems.Add(objFbDR["IPADDRESSES"].ToString());
                                            objNLv.SubItems.Add(objFbDR["LOGIN_DESCRIPTION"].ToString());
                                            objNLv.SubItems.Add(objFbDR["INTERNET_STATUS"].ToString());
                                        }
                                        objFbDR.Close();
                                        objFbDR = null;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Readers from either branch are closed before the error is logged and rethrown,
                // so an open reader is not left behind.
                if (objFbDataReader != null)
                {
                    if (objFbDataReader.IsClosed == false)
                        objFbDataReader.Close();
                    objFbDataReader = null;
                }

                if (objFbDR != null)
                {
                    if (objFbDR.IsClosed == false)
                        objFbDR.Close();
                    objFbDR = null;
                }
                // The log entry starts with the exception's HRESULT, the same value the menu
                // handler compares against.
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }


        /// <summary>
        /// Returns the GROUP_ID of one COMPUTER_TABLE row using a fresh connection built from
        /// bConnection.connectionString. A missing row or a null GROUP_ID makes the cast to int
        /// throw, and that error is logged and rethrown.
        /// </summary>
        private static int getGroupIDofComputer(int intcomputerID)
        {
            FirebirdSql.Data.FirebirdClient.FbConnection objConn = null;
            FirebirdSql.Data.FirebirdClient.FbCommand objCmd = null;
            int intGroupID = 0;
            try
            {
                objConn = new FirebirdSql.Data.FirebirdClient.FbConnection(BrowseControl.conn.bConnection.connectionString);
                objConn.Open();
                objCmd = new FirebirdSql.Data.FirebirdClient.FbCommand("SELECT GROUP_ID FROM COMPUTER_TABLE WHERE COMPUTER_ID = " + intcomputerID, objConn);
                objCmd.CommandType = CommandType.StoredProcedure;
                intGroupID = (int)objCmd.ExecuteScalar();
                objConn.Close();
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            finally
            {
                if (objConn != null) objConn.Dispose();
                objConn = null;
                objCmd = null;
            }
            return intGroupID;
        }

        /// <summary>
        /// Same lookup against USER_TABLE for a user id. updateViewUser compares its result with
        /// ADDTOGROUP_USER.
        /// </summary>
        private static int getGroupIDofUser(int intUserID)
        {
            FirebirdSql.Data.FirebirdClient.FbConnection objConn = null;
            FirebirdSql.Data.FirebirdClient.FbCommand objCmd = null;
            int intGroupID = 0;
            try
            {
                objConn = new FirebirdSql.Data.FirebirdClient.FbConnection(BrowseControl.conn.bConnection.connectionString);
                objConn.Open();
                objCmd = new FirebirdSql.Data.FirebirdClient.FbCommand("SELECT GROUP_ID FROM USER_TABLE WHERE USER_ID = " + intUserID, objConn);
                objCmd.CommandType = CommandType.StoredProcedure;
                intGroupID = (int)objCmd.ExecuteScalar();
                objConn.Close();
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            finally
            {
                if (objConn != null) objConn.Dispose();
                objConn = null;
                objCmd = null;
            }
            return intGroupID;
        }

        /// <summary>
        /// Rewrites the two status bar labels from the ON_COUNT and OFF_COUNT that getClientCount
        /// returns. Example: ON_COUNT 5 and OFF_COUNT 2 give "  5 Connected" and "  2 Not
        /// Connected". Errors are logged but not rethrown, so a failed count does not interrupt the
        /// caller's view update.
        /// </summary>
        private static void setStatusBarClientCounts()
        {
            FirebirdSql.Data.FirebirdClient.FbDataReader objFbDataReader = null;
            try
            {
                objFbDataReader = BrowseControl.comn.func.getClientCount();
                // With several rows the last one sets the labels; with none the old text stays.
                while (objFbDataReader.Read())
                {
                    BrowseControl.comn.config.g_frmBC.statusConnectedClients.Text = "  " + objFbDataReader["ON_COUNT"].ToString() + " Connected";
                    BrowseControl.comn.config.g_frmBC.statusDisconnectedClients.Text = "  " + objFbDataReader["OFF_COUNT"].ToString() + " Not Connected";
                }
                objFbDataReader.Close();
                objFbDataReader = null;
            }
            catch (Exception ex)
            {
                if (objFbDataReader != null)
                {
                    if (objFbDataReader.IsClosed == false)
                        objFbDataReader.Close();
                    objFbDataReader = null;
                }
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
            }
        }


        /// <summary>
        /// Removes the entry for an uninstalled id from both views and refreshes the counts.
        /// Nothing happens when GetTreenodeComputer finds no node, even if the list still has a
        /// matching row.
        /// </summary>
        private static void updateViewUninstall(ref int computerId)
        {
            TreeNode objConNode = null; ;
            try
            {
                objConNode = GetTreenodeComputer(BrowseControl.comn.config.g_frmBC.tvwBC.Nodes[0], computerId.ToString());
                if (objConNode != null)
                {
                    objConNode.Remove();
                    setStatusBarClientCounts();
                    foreach (ListViewItem lvw in comn.config.g_frmBC.lvwBC.Items)
                    {
                        // As in updateViewUser, only the first row with this Tag and icon 3 or 4
                        // is removed.
                        if (Convert.ToInt32(lvw.Tag) == computerId && (lvw.ImageIndex == 3 || lvw.ImageIndex == 4))
                        {
                            lvw.Remove();
                            break;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }


        #endregion
        #region "IRPs"

        /// <summary>
        /// Sends a Normal refresh request for the active control's entry over g_sktConsole. Icon 1
        /// in the list, or 0 or 1 in the tree, puts the Tag in the first argument of getRefreshData
        /// with "0" in the second; icons 3 and 4 swap the two. Example: a tree node with icon 4 and
        /// Tag 12 sends getRefreshData("0", "12", Normal).
        /// </summary>
        private void refreshDataToClients()
        {
            try
            {
                // Focus decides which control is read, and any other active control sends nothing.
                // With no focused item or selected node, the property access throws and the error
                // is logged and rethrown.
                if (this.ActiveControl.Name == "lvwBC")
                {
                    AvoidListMultipleSelection();
                    if (lvwBC.FocusedItem.ImageIndex == 1)
                    {
                        BrowseControl.comn.func.Send(BrowseControl.comn.config.g_sktConsole, BrowseControl.cls.dataProcess.getRefreshData(lvwBC.FocusedItem.Tag.ToString(), "0", BrowseControl.cls.dataProcess.g_BCrefreshType.Normal));
                    }
                    else if (lvwBC.FocusedItem.ImageIndex == 3 || lvwBC.FocusedItem.ImageIndex == 4)
                    {
                        BrowseControl.comn.func.Send(BrowseControl.comn.config.g_sktConsole, BrowseControl.cls.dataProcess.getRefreshData("0", lvwBC.FocusedItem.Tag.ToString(), BrowseControl.cls.dataProcess.g_BCrefreshType.Normal));
                    }
                }
                else if (this.ActiveControl.Name == "tvwBC")
                {
                    if (tvwBC.SelectedNode.ImageIndex == 0 | tvwBC.SelectedNode.ImageIndex == 1)
                    {
                        BrowseControl.comn.func.Send(BrowseControl.comn.config.g_sktConsole, BrowseControl.cls.dataProcess.getRefreshData(tvwBC.SelectedNode.Tag.ToString(), "0", BrowseControl.cls.dataProcess.g_BCrefreshType.Normal));
                    }
                    else if (tvwBC.SelectedNode.ImageIndex == 3 || tvwBC.SelectedNode.ImageIndex == 4)
                    {
                        BrowseControl.comn.func.Send(BrowseControl.comn.config.g_sktConsole, BrowseControl.cls.dataProcess.getRefreshData("0", tvwBC.SelectedNode.Tag.ToString(), BrowseControl.cls.dataProcess.g_BCrefreshType.Normal));
                    }
                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }

        /// <summary>
        /// Applies internet settings to an entry's children through setInternetSettingsToChilds,
        /// then sends schedule data with the Tag first and "0" second. Only icon 1 in the list, or
        /// icons 0 and 1 in the tree, are handled; others are ignored. The settings call runs
        /// first, so if it throws, no message is sent.
        /// </summary>
        private void setInternetSettings()
        {
            try
            {
                if (this.ActiveControl.Name == "lvwBC")
                {
                    if (lvwBC.FocusedItem.ImageIndex == 1)
                    {
                        AvoidListMultipleSelection();
                        objSHset.setInternetSettingsToChilds(Convert.ToInt32(lvwBC.FocusedItem.Tag));
                        BrowseControl.comn.func.Send(BrowseControl.comn.config.g_sktConsole, BrowseControl.cls.dataProcess.getScheduleData(lvwBC.FocusedItem.Tag.ToString(), "0"));
                    }
                }
                else if (this.ActiveControl.Name == "tvwBC")
                {
                    if (tvwBC.SelectedNode.ImageIndex == 0 | tvwBC.SelectedNode.ImageIndex == 1)
                    {
                        objSHset.setInternetSettingsToChilds(Convert.ToInt32(tvwBC.SelectedNode.Tag));
                        BrowseControl.comn.func.Send(BrowseControl.comn.config.g_sktConsole, BrowseControl.cls.dataProcess.getScheduleData(tvwBC.SelectedNode.Tag.ToString(), "0"));
                    }
                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }
        #endregion
        #region free scripts


        /// <summary>
        /// Sets the View menu check marks to match lvwBC.View, so exactly one of the four is
        /// checked. A view not listed here, such as Tile, leaves the marks as they were.
        /// </summary>
        private void initViewState()
        {
            try
            {
                if (lvwBC.View == View.Details)
                {
                    mnuViewLarge.Checked = false;
                    mnuViewSmall.Checked = false;
                    mnuViewList.Checked = false;
                    mnuViewDetails.Checked = true;
                }
                else if (lvwBC.View == View.LargeIcon)
                {
                    mnuViewLarge.Checked = true;
                    mnuViewSmall.Checked = false;
                    mnuViewList.Checked = false;
                    mnuViewDetails.Checked = false;
                }
                else if (lvwBC.View == View.List)
                {
                    mnuViewLarge.Checked = false;
                    mnuViewSmall.Checked = false;
                    mnuViewList.Checked = true;
                    mnuViewDetails.Checked = false;
                }
                else if (lvwBC.View == View.SmallIcon)
                {
                    mnuViewLarge.Checked = false;
                    mnuViewSmall.Checked = true;
                    mnuViewList.Checked = false;
                    mnuViewDetails.Checked = false;
                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }

        /// <summary>
        /// Chooses the menu and toolbar state for the entry under focus. In the list, icon 0 gets
        /// the group state and icons 1 and 2 the system state. In the tree, icon 1 gets the group
        /// state, 3 the root state, and 2 or 6 the system state. Any other icon, or no focused item
        /// or selected node, leaves the state unchanged; only focus outside both controls disables
        /// everything.
        /// </summary>
        private void evaluateMenuToolBar()
        {
            try
            {
                if (this.ActiveControl.Name == "lvwBC")
                {
                    if (lvwBC.FocusedItem != null)
                    {
                        if (lvwBC.FocusedItem.ImageIndex == 0)                   // group
                        {
                            activeGroupMenuToolbar();
                        }
                        else if (lvwBC.FocusedItem.ImageIndex == 1)
                        {
                            activeSystemMenuToolbar();
                        }
                        else if (lvwBC.FocusedItem.ImageIndex == 2)
                        {
                            activeSystemMenuToolbar();
                        }

                    }
                }
                else if (this.ActiveControl.Name == "tvwBC")
                {
                    if (tvwBC.SelectedNode != null)
                    {
                        // mnuToolsName is shown whenever a tree node is selected, before the icon
                        // check; inactiveMenuToolbar hides it again.
                        mnuToolsName.Visible = true;
                        if (tvwBC.SelectedNode.ImageIndex == 1) //group
                        {
                            activeGroupMenuToolbar();
                        }
                        else if (tvwBC.SelectedNode.ImageIndex == 3)//user
                        {
                            activeRootMenuToolbar();
                        }
                        else if (tvwBC.SelectedNode.ImageIndex == 2)
                        {
                            activeSystemMenuToolbar();
                        }
                        else if (tvwBC.SelectedNode.ImageIndex == 6)
                        {
                            activeSystemMenuToolbar();
                        }
                    }
                }
                else
                {
                    inactiveMenuToolbar();
                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }

        private void activeGroupMenuToolbar()
        {
            
        }

        private void activeRootMenuToolbar()
        {
        }

        /// <summary>
        /// Copies the text of the focused list item or the selected tree node into the given menu
        /// item. With nothing selected, or another control active, the text is left as it was.
        /// </summary>
        private void getNodeName(ToolStripMenuItem Mnu)
        {
            try
            {
                if (this.ActiveControl.Name == "lvwBC")
                {
                    if (lvwBC.FocusedItem != null)
                    {
                        Mnu.Text = lvwBC.FocusedItem.Text;
                    }
                }
                else if (this.ActiveControl.Name == "tvwBC")
                {
                    if (tvwBC.SelectedNode != null)
                    {
                        Mnu.Text = tvwBC.SelectedNode.Text;
                    }
                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }


        /// <summary>
        /// Returns the icon of the current entry: for "lvwBC", the small list image at the focused
        /// item's index; for any other name, the tree image at the selected node's index. Any
        /// exception, for example when nothing is focused or the index is outside the image list,
        /// returns null instead.
        /// </summary>
        private Image getIcon(string strControlName)
        {
            try
            {
                if (strControlName == "lvwBC")
                {
                    return new Bitmap(ilsLvwSmall.Images[lvwBC.FocusedItem.ImageIndex]);
                }
                else
                {
                    return new Bitmap(ilsBC.Images[tvwBC.SelectedNode.ImageIndex]);
                }
            }
            catch (Exception)
            {
                return null;
            }
        }

        private void activeSystemMenuToolbar()
        {
        }

        /// <summary>
        /// Disables every toolbar button and menu command and hides the context-dependent menu
        /// entries. evaluateMenuToolBar calls it when neither the tree nor the list has focus.
        /// </summary>
        private void inactiveMenuToolbar()
        {
            try
            {
                toolAddNew.Enabled = false;
                toolRename.Enabled = false;
                toolDelete.Enabled = false;
                toolProperties.Enabled = false;
                toolInternet.Enabled = false;
                toolSCH.Enabled = false;
                toolTimer.Enabled = false;
                toolAppSCH.Enabled = false;
                toolURL.Enabled = false;
                toolApp.Enabled = false;
                toolShtSch.Enabled = false;
                toolGroupSettings.Enabled = false;
                toolCopy.Enabled = false;
                mnuDelete.Enabled = false;
                mnuFileDelete.Enabled = false;
                mnuProperties.Enabled = false;
                mnuFileProperties.Enabled = false;
                mnuGroupSettings.Enabled = false;
                mnuFileRefresh.Enabled = false;
                mnuFileRename.Enabled = false;
                mnuRename.Enabled = false;
                mnuFileRefresh.Enabled = false;
                mnuToolsInternet.Enabled = false;
                mnuToolsInternetON.Enabled = false;
                mnuToolsInternetOFF.Enabled = false;
                mnuInternet.Enabled = false;
                mnuInternetON.Enabled = false;
                mnuInternetOFF.Enabled = false;
                mnuToolsTimer.Enabled = false;
                mnuTimer.Enabled = false;
                mnuToolsInternetSch.Enabled = false;
                mnuToolsInherit.Enabled = false;
                mnuToolsClear.Enabled = false;
                mnuToolsGroupSettings.Enabled = false;
                mnuToolsApp.Enabled = false;
                mnuToolsApp.Visible = false;
                mnuApp.Visible = false;
                mnuToolsURLfilter.Enabled = false;
                mnuToolsURLfilter.Visible = false;
                mnuURLfilter.Visible = false;
                mnuToolsGroupSettings.Visible = false;
                mnuGroupSettings.Visible = false;

                mnuToolsClientSettings.Visible = false;
                mnuToolsClientSettings.Enabled = false;
                mnuClientSettings.Visible = false;
                toolClientSettings.Enabled = false;

                mnuToolsName.Visible = false;
                mnuAppSCH.Visible = false;
                mnuToolsAppSCH.Enabled = false;
                mnuToolsAppSCH.Visible = false;

                mnuToolsCopy.Visible = false;
                mnuToolsCopy.Enabled = false;
                toolCopy.Enabled = false;

            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }


        /// <summary>
        /// Clears internet settings for the active entry and sends the matching schedule data. Icon
        /// 1 in the list, or 0 and 1 in the tree, passes the Tag first to both
        /// clearInternetSettings and getScheduleData, with 0 second; icons 3 and 4 pass it second.
        /// Example: a list item with icon 3 and Tag 8 calls clearInternetSettings(0, 8), then
        /// getScheduleData("0", "8").
        /// </summary>
        private void clrInternetSettings()
        {
            try
            {
                if (this.ActiveControl.Name == "lvwBC")
                {
                    // With no focused list item, nothing is done.
                    if (lvwBC.FocusedItem != null)
                    {
                        AvoidListMultipleSelection();
                        if (lvwBC.FocusedItem.ImageIndex == 1)
                        {
                            objSHset.clearInternetSettings(Convert.ToInt32(lvwBC.FocusedItem.Tag), 0);
                            BrowseControl.comn.func.Send(BrowseControl.comn.config.g_sktConsole, BrowseControl.cls.dataProcess.getScheduleData(lvwBC.FocusedItem.Tag.ToString(), "0"));
                        }
                        else if (lvwBC.FocusedItem.ImageIndex == 3 || lvwBC.FocusedItem.ImageIndex == 4)
                        {
                            objSHset.clearInternetSettings(0, Convert.ToInt32(lvwBC.FocusedItem.Tag));
                            BrowseControl.comn.func.Send(BrowseControl.comn.config.g_sktConsole, BrowseControl.cls.dataProcess.getScheduleData("0", lvwBC.FocusedItem.Tag.ToString()));
                        }
                    }
                }
                else if (this.ActiveControl.Name == "tvwBC")
                {
                    if (tvwBC.SelectedNode.ImageIndex == 0 | tvwBC.SelectedNode.ImageIndex == 1)
                    {
                        objSHset.clearInternetSettings(Convert.ToInt32(tvwBC.SelectedNode.Tag), 0);
                        BrowseControl.comn.func.Send(BrowseControl.comn.config.g_sktConsole, BrowseControl.cls.dataProcess.getScheduleData(tvwBC.SelectedNode.Tag.ToString(), "0"));
                    }
                    else if (tvwBC.SelectedNode.ImageIndex == 3 || tvwBC.SelectedNode.ImageIndex == 4)
                    {
                        objSHset.clearInternetSettings(0, Convert.ToInt32(tvwBC.SelectedNode.Tag));
                        BrowseControl.comn.func.Send(BrowseControl.comn.config.g_sktConsole, BrowseControl.cls.dataProcess.getScheduleData("0", tvwBC.SelectedNode.Tag.ToString()));
                    }
                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }

        #endregion
        #region buttons!

        #region Tools menu buttons
        //btn

        private void mnuToolsClearInternetSettings_Click(object sender, EventArgs e)
        {
            // Errors from clrInternetSettings stop here: they are logged and shown to the user
            // instead of rethrown.
            try
            {
                clrInternetSettings();
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                // One specific HRESULT gets a message that the group or computer was removed,
                // followed by menuRefresh to reload the console. Any other error is shown with its
                // HRESULT and message.
                if (Marshal.GetHRForException(ex) == -2147467262)
                {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", BrowseControl.comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    menuRefresh();
                }
                else
                    MessageBox.Show(Marshal.GetHRForException(ex) + ": " + ex.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK);
            }
        }


        #endregion
        #region operations
        /// <summary>
        /// Makes an entry with icon 3 or 4 take its parent's internet settings through
        /// inheritInternetSettings, then sends schedule data with "0" first and the Tag second.
        /// Other icons and other active controls do nothing, and errors are logged and rethrown.
        /// </summary>
        private void InheritparentInternetsettings()
        {
            try
            {
                if (this.ActiveControl.Name == "lvwBC")
                {
                    if (lvwBC.FocusedItem.ImageIndex == 3 || lvwBC.FocusedItem.ImageIndex == 4)
                    {
                        AvoidListMultipleSelection();
                        objSHset.inheritInternetSettings(Convert.ToInt32(lvwBC.FocusedItem.Tag));
                        BrowseControl.comn.func.Send(BrowseControl.comn.config.g_sktConsole, BrowseControl.cls.dataProcess.getScheduleData("0", lvwBC.FocusedItem.Tag.ToString()));
                    }
                }
                else if (this.ActiveControl.Name == "tvwBC")
                {
                    if (tvwBC.SelectedNode.ImageIndex == 3 || tvwBC.SelectedNode.ImageIndex == 4)
                    {
                        objSHset.inheritInternetSettings(Convert.ToInt32(tvwBC.SelectedNode.Tag));
                        BrowseControl.comn.func.Send(BrowseControl.comn.config.g_sktConsole, BrowseControl.cls.dataProcess.getScheduleData("0", tvwBC.SelectedNode.Tag.ToString()));
                    }
                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }
        #endregion
        #endregion
    }

    #endregion
}
