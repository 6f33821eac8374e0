/*
 * Turns operator actions on the computer tree (tvwBC) and list (lvwBC) into command strings
 * written through comn.func.Send to comn.config.g_sktConsole, and applies client replies back onto
 * both views. The send methods act on whichever view is active, use the focused item's or selected
 * node's Tag as the target id, and choose that id's slot in the message from the entry's image
 * index. refreshConsole reads a reply field by field and runs view updates on the form's thread
 * through Invoke, under a shared lock. updateView either restyles a computer already in the tree,
 * or adds a newly seen computer under its group. Per-operator settings read from the database
 * restore the selected node and the sort flags.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using BrowseControl.cls;
using FirebirdSql.Data.FirebirdClient;


namespace BrowseControl
{
    public partial class frmBrowseControl : System.Windows.Forms.Form
    {
        //BrowseControl main form functions/methods..

        
        #region "Application Schedule"
        
        /// <summary>
        /// 
        /// send gsiData command to computers 
        /// </summary>
        /// <remarks></remarks>
        private void sendCommanddataGSI()
        {
            // The active control decides the target: the list when lvwBC has focus, the tree when
            // tvwBC has focus. Any other active control sends nothing.
            try
            {
                if (ActiveControl.Name == "lvwBC")
                {
                    if (lvwBC.FocusedItem != null)
                    {
                        // Only the focused item is sent, not every selected item.
                        // AvoidListMultipleSelection runs before its image index is read.
                        AvoidListMultipleSelection();
                        // Image index 3 or 4 marks a computer entry, because updateView sets 3
                        // when CONNECTION_STATUS is 1 and 4 otherwise. The request therefore goes
                        // to connected and disconnected computers alike and is skipped for any
                        // other entry. The single | evaluates both comparisons and gives the same
                        // result as ||.
                        if (lvwBC.FocusedItem.ImageIndex == 3 | lvwBC.FocusedItem.ImageIndex == 4)
                        {
                            // The Tag carries the computer id. getGSIData builds the message from
                            // it and Send writes it to the console socket.
                            comn.func.Send(comn.config.g_sktConsole, cls.dataProcess.getGSIData(lvwBC.FocusedItem.Tag.ToString()));
                        }
                    }
                }
                else if (ActiveControl.Name == "tvwBC")
                {
                    // The same computer-only filter is applied to the tree's selected node.
                    if (tvwBC.SelectedNode.ImageIndex == 3 | tvwBC.SelectedNode.ImageIndex == 4)
                    {
                        comn.func.Send(comn.config.g_sktConsole, cls.dataProcess.getGSIData(tvwBC.SelectedNode.Tag.ToString()));
                    }
                }
            }
            catch (Exception ex)
            {
                // Every method here writes the HRESULT, message and stack trace to the error log
                // and then rethrows, so the caller still sees the failure.
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }
        	
        
        #endregion
        	
        /// <summary>
        /// 
        /// Send the message to shut down to the TVW/COMPUTER/WORKSTATION branch of the tree
        /// </summary>
        /// <remarks></remarks>
        private void sendShutDownData(string strCommand, int intShutdownType)
        {
            // Stays null when the target matches no branch, and in that case nothing is sent.
            string strData = null;

            try
            {
                if (ActiveControl.Name == "lvwBC")
                {
                    if (lvwBC.FocusedItem != null)
                    {
                        AvoidListMultipleSelection();
                        // Entries with image index 1 or 0 put their Tag in the first id argument
                        // of getShutdownData, with "0" in the second. Computer entries (3 or 4)
                        // swap the two, so one builder serves both kinds of target. Any other
                        // image index sends nothing.
                        if (lvwBC.FocusedItem.ImageIndex == 1 | lvwBC.FocusedItem.ImageIndex == 0)
                        {
                            strData = cls.dataProcess.getShutdownData(lvwBC.FocusedItem.Tag.ToString(), "0", strCommand, intShutdownType);
                            comn.func.Send(comn.config.g_sktConsole, strData);
                        }
                        else if (lvwBC.FocusedItem.ImageIndex == 3 | lvwBC.FocusedItem.ImageIndex == 4)
                        {
                            // Example: a disconnected computer whose Tag is 42 produces
                            // getShutdownData("0", "42", strCommand, intShutdownType).
                            strData = cls.dataProcess.getShutdownData("0", lvwBC.FocusedItem.Tag.ToString(), strCommand, intShutdownType);
                            comn.func.Send(comn.config.g_sktConsole, strData);
                        }
                    }
                }
                else if (ActiveControl.Name == "tvwBC")
                {
                    // The tree path applies the same image-index split to the selected node. It
                    // has no focus check and makes no AvoidListMultipleSelection call.
                    if (tvwBC.SelectedNode.ImageIndex == 1 | tvwBC.SelectedNode.ImageIndex == 0)
                    {
                        strData = cls.dataProcess.getShutdownData(tvwBC.SelectedNode.Tag.ToString(), "0", strCommand, intShutdownType);
                        comn.func.Send(comn.config.g_sktConsole, strData);
                    }
                    else if (tvwBC.SelectedNode.ImageIndex == 3 | tvwBC.SelectedNode.ImageIndex == 4)
                    {
                        strData = cls.dataProcess.getShutdownData("0", tvwBC.SelectedNode.Tag.ToString(), strCommand, intShutdownType);
                        comn.func.Send(comn.config.g_sktConsole, strData);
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
        /// 
        /// Send UNI (Unistall/reinstall) data to computers..
        /// </summary>
        /// <param name="strCommand"></param>
        /// <param name="blnReboot"></param>
        /// <remarks></remarks>
        private void sendUNIData(string strCommand, bool blnReboot)
        {
            string strData = null;
            // getUNIData takes the reboot flag as an integer, so true becomes 1 and false stays 0.
            int intReboot = 0;

            try
            {
                if (blnReboot)
                {
                    intReboot = 1;
                }
                if (ActiveControl.Name == "lvwBC")
                {
                    if (lvwBC.FocusedItem != null)
                    {
                        AvoidListMultipleSelection();
                        // The id slots follow the sendShutDownData rule: image 1 or 0 fills the
                        // first argument, image 3 or 4 fills the second, and "0" fills whichever
                        // slot is unused.
                        if (lvwBC.FocusedItem.ImageIndex == 1 | lvwBC.FocusedItem.ImageIndex == 0)
                        {
                            strData = cls.dataProcess.getUNIData(lvwBC.FocusedItem.Tag.ToString(), "0", strCommand, intReboot);
                            comn.func.Send(comn.config.g_sktConsole, strData);
                        }
                        else if (lvwBC.FocusedItem.ImageIndex == 3 | lvwBC.FocusedItem.ImageIndex == 4)
                        {
                            strData = cls.dataProcess.getUNIData("0", lvwBC.FocusedItem.Tag.ToString(), strCommand, intReboot);
                            comn.func.Send(comn.config.g_sktConsole, strData);
                        }
                    }
                }
                else if (ActiveControl.Name == "tvwBC")
                {
                    // The tree branch uses the same image-index choice, based on the selected node
                    // instead of the focused list item.
                    if (tvwBC.SelectedNode.ImageIndex == 1 | tvwBC.SelectedNode.ImageIndex == 0)
                    {
                        strData = cls.dataProcess.getUNIData(tvwBC.SelectedNode.Tag.ToString(), "0", strCommand, intReboot);
                        comn.func.Send(comn.config.g_sktConsole, strData);
                    }
                    else if (tvwBC.SelectedNode.ImageIndex == 3 | tvwBC.SelectedNode.ImageIndex == 4)
                    {
                        strData = cls.dataProcess.getUNIData("0", tvwBC.SelectedNode.Tag.ToString(), strCommand, intReboot);
                        comn.func.Send(comn.config.g_sktConsole, strData);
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
        /// 
        /// Construct the REFRESH data.
        /// </summary>
        /// <param name="GroupId"></param>
        /// <param name="SystemId"></param>
        /// <param name="refreshLevel"></param>
        /// <returns></returns>
        /// <remarks></remarks>
        public string getRefreshData(string GroupId, string SystemId, cls.dataProcess.g_BCrefreshType refreshLevel)
        {
            string getRefreshData = null;

            try
            {
                // g_Chr separates the fields and also opens and closes the string. The enum
                // refreshLevel is concatenated through its ToString, which gives its member name.
                // Example: GroupId "7" and SystemId "0" give g_Chr REF g_Chr 7 g_Chr 0 g_Chr, then
                // the level name, then a closing g_Chr.
                getRefreshData = comn.config.g_Chr + "REF" + comn.config.g_Chr + GroupId + comn.config.g_Chr + SystemId + comn.config.g_Chr + refreshLevel + comn.config.g_Chr;
                return getRefreshData;
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }

        /// <summary>
        /// 
        /// Check or uncheck the application schedule menu items.
        /// </summary>
        /// <param name="intValue"></param>
        /// <remarks></remarks>
        private void checkAppSch(int intValue)
        {
            try
            {
                int intonoff = intValue;
                // A value of 0 always clears both ticks. A value of 1 sets both only while
                // mnuAppSCH is enabled. Any other value changes nothing, so the main-menu item and
                // the Tools-menu item always stay in step.
                switch (intonoff)
                {
                    case 0:
                        mnuAppSCH.Checked = false;
                        mnuToolsAppSCH.Checked = false;
                        break;
                    case 1:
                        if (mnuAppSCH.Enabled == true)
                        {
                            mnuAppSCH.Checked = true;
                            mnuToolsAppSCH.Checked = true;
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }

        /// <summary>
        /// 
        /// Check the operator's options against the actual nodes 
        /// and re-position the treeview to the last node the operator selected.
        /// </summary>
        /// <remarks></remarks>
        private void GetSelTreeNode(int intOpearatorId)
        {
            FbDataReader objReader = default(FbDataReader);
            try
            {
                // getOpSettings returns the operator's settings rows. Each row re-selects a node,
                // so when there are several rows the last one wins.
                objReader = g_objOptions.getOpSettings(intOpearatorId);
                while (objReader.Read())
                {
                    TreeNode objNode = null;
                    // A SELECTED_TREE_ITEM of 0 makes the saved SELECTED_TREE_NODE key be looked
                    // up as a group node; any other value looks it up as a computer node. Both
                    // searches start at the root tvwBC.Nodes[0].
                    if (Convert.ToInt32(objReader["SELECTED_TREE_ITEM"]) == 0)
                    {
                        objNode = GetTreenodeGroup(tvwBC.Nodes[0], objReader["SELECTED_TREE_NODE"].ToString());
                    }
                    else
                    {
                        objNode = GetTreenodeComputer(tvwBC.Nodes[0], objReader["SELECTED_TREE_NODE"].ToString());
                    }
                    // When the lookup finds nothing, objNode is null, and assigning it clears the
                    // tree's selection instead of keeping the previous one.
                    tvwBC.SelectedNode = objNode;
                }
                // The reader is closed on the normal path here and on the error path below.
                objReader.Close();
                objReader = null;
            }
            catch (Exception ex)
            {
                // IsClosed is checked first, so a reader that was already closed is not closed
                // again.
                if (objReader != null)
                {
                    if (objReader.IsClosed == false)
                    {
                        objReader.Close();
                    }
                }
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }

        /// <summary>
        /// 
        /// Get set the tree to sort.
        /// </summary>
        /// <param name="intOperatorId"></param>
        /// <remarks></remarks>
        private bool GetTreeSort(int intOperatorId)
        {
            FbDataReader objReader = default(FbDataReader);
            bool blnTreeSort = false;
            try
            {
                // With no settings row this returns false. With several rows, the TREE_SORT of the
                // last row is returned.
                objReader = g_objOptions.getOpSettings(intOperatorId);
                while (objReader.Read())
                {
                    // Convert.ToBoolean maps a numeric column value to true when it is non-zero.
                    blnTreeSort = Convert.ToBoolean(objReader["TREE_SORT"]);
                }
                objReader.Close();
                objReader = null;
                return blnTreeSort;
            }
            catch (Exception ex)
            {
                if (objReader != null)
                {
                    if (objReader.IsClosed == false)
                    {
                        objReader.Close();
                    }
                }
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }

        /// <summary>
        /// 
        /// Get set the list to sort.
        /// </summary>
        /// <param name="intOperatorId"></param>
        /// <remarks></remarks>
        private bool GetListSort(int intOperatorId)
        {
            FbDataReader objReader = default(FbDataReader);
            bool blnListSort = false;
            try
            {
                // Works like GetTreeSort but reads LIST_SORT: false when there are no rows,
                // otherwise the last row's value.
                objReader = g_objOptions.getOpSettings(intOperatorId);
                while (objReader.Read())
                {
                    blnListSort = Convert.ToBoolean(objReader["LIST_SORT"]);
                }
                objReader.Close();
                objReader = null;
                return blnListSort;
            }
            catch (Exception ex)
            {
                if (objReader != null)
                {
                    if (objReader.IsClosed == false)
                    {
                        objReader.Close();
                    }
                }
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }

        
        public static void menuRefresh()
        {
            // The parameterless form rebuilds the tree without sorting.
            menuRefresh(false);
        }
        
        public static void menuRefresh(bool blnSort)
        {
            // The method is static and reaches the form only through comn.config.g_frmBC.
            
            try
            {
                //create a BC Computer node for tvwBC
                if (comn.config.g_frmBC.tvwBC.Nodes.Count > 0)
                {
                    comn.config.g_frmBC.tvwBC.Nodes[0].Remove();
                }

                // The root node is rebuilt only when checkRootOK returns true. When g_INTUSERROLE
                // is 1, getTreeDetails also receives g_INTOPERATOR; for any other role it is
                // called without an operator id.
                if (objNode.checkRootOK() == true)
                {
                    if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                    {
                        objNode.getTreeDetails(ref comn.config.g_frmBC.tvwBC, blnSort, comn.config.g_INTOPERATOR);
                    }
                    else
                    {
                        objNode.getTreeDetails(ref comn.config.g_frmBC.tvwBC, blnSort);
                    }
                }

                // After the rebuild the selection moves to the first root node.
                if (comn.config.g_frmBC.tvwBC.Nodes.Count > 0)
                {
                    comn.config.g_frmBC.tvwBC.SelectedNode = comn.config.g_frmBC.tvwBC.Nodes[0];
                }

                // Status-bar counts are recomputed after the tree has been rebuilt.
                setStatusBarClientCounts();
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }
        
        public static void refreshConsole(string strdata)
        {
            
            try
            {
                string strLevel = null;
                string strReplyComputerId = null;
                int intComputerId = 0;
                string strData = null;					//'the command
                int intUserId = 0;
                FbDataReader objComputer = default(FbDataReader);

                // Field 1 of the reply is its kind, and the later fields are its arguments, all
                // read by position through getDataAt.
                strData = BrowseControl.cls.dataProcess.getDataAt(strdata, 1);

                // For sta, field 2 is the computer id and field 3 is the text passed to
                // delUpdateInternet.
                if (strData == "sta")
                {
                    intComputerId = Convert.ToInt32(BrowseControl.cls.dataProcess.getDataAt(strdata, 2));        //id 
                    strReplyComputerId = BrowseControl.cls.dataProcess.getDataAt(strdata, 3);

                    // Invoke runs the delegate on the form's thread and blocks until it returns,
                    // which lets this handler be called from another thread. The lock on g_frmBC
                    // keeps two such calls from overlapping.
                    lock (comn.config.g_frmBC)
                    {
                        comn.config.g_frmBC.Invoke(delUpdateInternet, intComputerId, strReplyComputerId);
                    }

                }
                else if (strData == "CON")
                {
                    // For CON, field 2 is the refresh level and field 3 the computer id. The id is
                    // converted before the level is checked, so a non-numeric id is logged and
                    // rethrown even when the level is empty.
                    strLevel = BrowseControl.cls.dataProcess.getDataAt(strdata, 2);
                    strReplyComputerId = BrowseControl.cls.dataProcess.getDataAt(strdata, 3);

                    intComputerId = Convert.ToInt32(strReplyComputerId);
                    if (strLevel != "")
                    {
                        // Refresh updates a single entry: delUpdateViewUser handles it when
                        // g_INTBCMODE is 1, and delUpdateView handles it in any other mode.
                        if (strLevel == "Refresh")
                        {
                            // Every view update in this method shares the lock on
                            // typeof(refreshDelegate), so refreshes triggered by different replies
                            // run one at a time.
                            lock (typeof(refreshDelegate))
                            {
                                if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                                {
                                    comn.config.g_frmBC.Invoke(delUpdateViewUser, intComputerId);
                                }
                                else
                                {
                                    comn.config.g_frmBC.Invoke(delUpdateView, intComputerId);
                                }
                            }
                        }
                        else if (strLevel == "Computer")
                        {
                            lock (typeof(refreshDelegate))
                            {
                                // In mode 1 a Computer refresh fans out to users. Each USER_ID
                                // returned by getComputerUsersDisconnected for this computer gets
                                // its own Invoke of delUpdateViewUser. In other modes only the
                                // computer id is refreshed.
                                if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                                {
                                    //get users from the computer and refresh each of them..
                                    objComputer = objNode.getComputerUsersDisconnected(intComputerId);
                                    while (objComputer.Read())
                                    {
                                        intUserId = Convert.ToInt32(objComputer["USER_ID"]);
                                        comn.config.g_frmBC.Invoke(delUpdateViewUser, intUserId);
                                    }
                                    objComputer.Close();
                                    objComputer = null;
                                }
                                else
                                {
                                    comn.config.g_frmBC.Invoke(delUpdateView, intComputerId);
                                }
                            }
                        }
                    }
                }
                else if (strData == "UNI")
                {
                    // For UNI, field 2 is the computer id, and an id of 0 is ignored. Mode 1 uses
                    // delUpdateViewUser; other modes use uniUpdateView instead of delUpdateView.
                    intComputerId = Convert.ToInt32(BrowseControl.cls.dataProcess.getDataAt(strdata, 2));

                    if (intComputerId != 0)
                    {
                        lock (typeof(refreshDelegate))
                        {
                            if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                            {
                                comn.config.g_frmBC.Invoke(delUpdateViewUser, intComputerId);
                            }
                            else
                            {
                                comn.config.g_frmBC.Invoke(uniUpdateView, intComputerId);
                            }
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
        
        /// <summary>
        /// 
        /// Update the internet status of a connected computer in lvwBC
        /// </summary>
        /// <param name="intComputer"></param>
        /// <param name="strMsg"></param>
        /// <remarks></remarks>
        private static void updateLvwInternetStat(int intComputer, string strMsg)
        {
            try
            {
                // The search stops at the first row whose Tag converts to the id and whose image
                // index is 3. A row showing image 4 keeps its text. Convert.ToInt32 accepts a Tag
                // stored as an int or as a numeric string, and updateView stores list Tags as
                // strings.
                if (comn.config.g_frmBC.lvwBC != null)
                {
                    foreach (ListViewItem objLvItem in comn.config.g_frmBC.lvwBC.Items)
                    {
                        if (objLvItem.Tag != null && Convert.ToInt32(objLvItem.Tag) == intComputer && objLvItem.ImageIndex == 3)
                        {
                            // Column 5 is the INTERNET_STATUS column when updateView adds a row. A
                            // matching row with fewer sub items is left unchanged but still ends
                            // the search.
                            if (objLvItem.SubItems.Count > 5)
                            {
                                objLvItem.SubItems[5].Text = strMsg;
                            }
                            return;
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
        
        
        /// <summary>
        /// There are two cases. A computer that already has a tree node is restyled, together with
        /// its list row, from its database record. A computer without a node may be added under the
        /// group named by the connection settings.
        /// </summary>
        private static void updateView(ref int computerId)
        {
            TreeNode objConNode = null;
            FbDataReader objGroupReader = default(FbDataReader);
            FbDataReader objSystemReader = default(FbDataReader);
            string strComputerName = null;
            string strGroupName = null;
            TreeNode objGroupNode = null;
            int intConnectionStatus = 0;
            string strConnectionStatus = null;
            string strIP = null;

            try
            {
                // The computer is looked up by id across the whole tree, starting at the root.
                objConNode = GetTreenodeComputer(comn.config.g_frmBC.tvwBC.Nodes[0], computerId.ToString());
                if (objConNode != null)
                {
                    // If GetOneSystem returns several rows, the values of the last one are used.
                    // If it returns none, intConnectionStatus stays 0 and the computer is shown as
                    // disconnected.
                    objSystemReader = objNode.GetOneSystem(computerId.ToString());
                    while (objSystemReader.Read())
                    {
                        intConnectionStatus = Convert.ToInt32(objSystemReader["CONNECTION_STATUS"]);
                        strConnectionStatus = objSystemReader["CONNECTIONSTATUS"].ToString();
                        strIP = objSystemReader["IP_ADDRESS"].ToString();
                    }
                   
                    objSystemReader.Close();

                    // Connection status 1 gives image 3 and keeps the IP. Any other status gives
                    // image 4 and clears the IP, so the list shows no address for a disconnected
                    // computer.
                    if (intConnectionStatus == 1)
                    {
                        objConNode.ImageIndex = 3;
                        objConNode.SelectedImageIndex = 3;
                        setStatusBarClientCounts();
                    }
                    else
                    {
                        strIP = "";
                        objConNode.ImageIndex = 4;
                        objConNode.SelectedImageIndex = 4;
                        setStatusBarClientCounts();
                    }

                    // The list row must match the id and also show image 3 or 4, so a row of
                    // another kind with the same numeric Tag is skipped. Only the first matching
                    // row is updated.
                    foreach (ListViewItem item in comn.config.g_frmBC.lvwBC.Items)
                    {
                        if (Convert.ToInt32(item.Tag) == computerId)
                        {
                            if (item.ImageIndex == 3 || item.ImageIndex == 4)
                            {
                                // In the column layout, 3 is the IP, 4 the connection-status text
                                // and 5 the internet status. A disconnect blanks columns 3 and 5,
                                // and column 4 always receives the new text.
                                if(intConnectionStatus == 1)
                                {
                                    item.ImageIndex = 3;
                                    item.SubItems[3].Text = strIP;
                                }
                                else
                                {
                                    item.ImageIndex = 4;
                                    item.SubItems[3].Text = "";
                                    item.SubItems[5].Text = "";
                                }
                                
                                item.SubItems[4].Text = strConnectionStatus;
                                break;
                            }
                        }
                    }
                    
                }
                else
                {
                    // ADDTOGROUP from getConn names the group that receives newly seen computers.
                    // With several rows the last one wins; with none, strGroupName stays null.
                    objGroupReader = g_objOptions.getConn();

                    while (objGroupReader.Read())
                    {
                        strGroupName = objGroupReader["ADDTOGROUP"].ToString();
                    }
                    
                    objGroupReader.Close();

                    // A new node is created only when the computer's group id, converted to a
                    // string, equals ADDTOGROUP. A computer in any other group is not added here.
                    operations objOps;

                   
                    //if computer group is restricted and user is not admin do not allow adding new computer...
                    if (strGroupName == Convert.ToString(getGroupIDofComputer(computerId)))
                    {
                        strComputerName = objNode.GetComputerName(computerId.ToString());

                        // A null or empty name from GetComputerName stops the add.
                        if (strComputerName != null && strComputerName != "")
                        {
                            // A new node starts with image 3 for both states and holds the id as
                            // an int Tag.
                            objConNode = new TreeNode(strComputerName, 3, 3);

                            setStatusBarClientCounts();

                            objConNode.Tag = computerId;
                            var objLvItem = new ListViewItem(strComputerName, 1);

                            if (strGroupName != "")
                            {
                                // The parent is found by the ADDTOGROUP value. If the tree has no
                                // such group, nothing is inserted.
                                objGroupNode = GetTreenodeGroup(comn.config.g_frmBC.tvwBC.Nodes[0], strGroupName);
                                if (objGroupNode != null)
                                {
                                    // When the group node's Tag is 1 and g_INTUSERROLE is 1, the
                                    // operator must pass both allowOperation with code 6 and
                                    // UserExists. If either check fails, the method returns
                                    // without adding the node.
                                    if (Convert.ToInt32(objGroupNode.Tag) == 1 && comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                                    {
                                        objOps = new cls.operations();

                                        if (objOps.allowOperation(comn.config.g_INTOPERATOR, (int)cls.operations.OPERATIONS.OP_ALL) == false)
                                        {
                                            return;
                                        }
                                            
                                        if (objOps.UserExists(comn.config.g_INTOPERATOR) == false)
                                        {
                                            return;
                                        }
                                            
                                        objOps = null;
                                    }


                                    //add the node to the structure...
                                    if (comn.config.g_frmBC.blnTreeSort)
                                    {
                                        // With tree sorting on, getSortedIndex gives the name's
                                        // position among the group's children and the node is
                                        // inserted there. Otherwise the node is appended at the
                                        // end. Both paths run through tvwBC.Invoke.
                                        int index = 0;
                                        //get index
                                        index = objNode.getSortedIndex(objGroupNode, strComputerName, true);

                                        // The delegate is bound to objGroupNode.Nodes.Insert and
                                        // receives the index and the node as its argument array.
                                        var insertDel = new insertDelegate(objGroupNode.Nodes.Insert);
                                        comn.config.g_frmBC.tvwBC.Invoke(insertDel, new object[] { index, objConNode });
                                    }
                                    else
                                    {
                                        var addDel = new addDelegate(objGroupNode.Nodes.Add);
                                        comn.config.g_frmBC.tvwBC.Invoke(addDel, new object[] { objConNode });
                                    }
                                    // When a computer is added directly under the root, the root
                                    // is expanded so the new node is visible.
                                    if ((comn.config.g_frmBC.tvwBC.Nodes[0] == objGroupNode))
                                    {
                                        comn.config.g_frmBC.tvwBC.Nodes[0].Expand();
                                    }
                                    // A list row is added only when the receiving group is the
                                    // node currently selected.
                                    if (comn.config.g_frmBC.tvwBC.SelectedNode == objGroupNode)
                                    {
                                        ListViewItem LvItem = null;
                                        int imageIndex = 0;

                                        // Image 3 or 4 follows CONNECTION_STATUS here, the same
                                        // way as for existing nodes.
                                        objSystemReader = objNode.GetOneSystem(computerId.ToString());
                                        while (objSystemReader.Read())
                                        {
                                            if (Convert.ToInt32(objSystemReader["CONNECTION_STATUS"]) == 1)
                                            {
                                                imageIndex = 3;
                                            }
                                            else
                                            {
                                                imageIndex=4;
                                            }
                                            // The row's text is ALIAS. The sub items are then
                                            // COMPUTER_NAME (1), GROUPNAME (2), IP_ADDRESS (3),
                                            // CONNECTIONSTATUS (4) and INTERNET_STATUS (5), the
                                            // indices that updateView and updateLvwInternetStat
                                            // write to later.
                                            LvItem = comn.config.g_frmBC.lvwBC.Items.Add(objSystemReader["ALIAS"].ToString(), imageIndex);
                                            // This Tag is a string while tree-node Tags are ints.
                                            // The lookups go through Convert.ToInt32, so both
                                            // kinds compare equal to the id.
                                            LvItem.Tag=objSystemReader["COMPUTER_ID"].ToString();
                                            LvItem.SubItems.Add(objSystemReader["COMPUTER_NAME"].ToString());

                                            LvItem.SubItems.Add(objSystemReader["GROUPNAME"].ToString());
                                            LvItem.SubItems.Add(objSystemReader["IP_ADDRESS"].ToString());
                                            LvItem.SubItems.Add(objSystemReader["CONNECTIONSTATUS"].ToString());
                                            LvItem.SubItems.Add(objSystemReader["INTERNET_STATUS"].ToString());  
                                        }
                                        objSystemReader.Close();
                                        objSystemReader = null;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // On any failure, each reader still open is closed before the error is logged and
                // rethrown.
                if (objGroupReader != null)
                {
                    if (objGroupReader.IsClosed == false)
                    {
                        objGroupReader.Close();
                    }
                    objGroupReader = null;
                }
                if (objSystemReader != null)
                {
                    if (objSystemReader.IsClosed == false)
                    {
                        objSystemReader.Close();
                    }
                    objSystemReader = null;
                }
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }
    }
}
