/*
 * Drives the console's toolbar and menus from whatever group or computer is selected in the tree
 * (tvwBC) or list (lvwBC), gated by the operator's rights when comn.config.g_INTUSERROLE is 1, and
 * opens the version, about, clients, find and Windows date dialogs. showToolbarItems is the hub:
 * it reads the selection, enables buttons, asks getSchedule for the internet state to check the
 * ON/OFF menu items, then applies a rights pass that can only disable. lvwBC_KeyUp always ends by
 * calling it, so keyboard navigation keeps the toolbar in step. Helpers log and rethrow failures,
 * while event handlers log and show them in a message box.
 */
#region Using namespaces
using System;
using System.Diagnostics;
using System.Drawing;
using System.Net.NetworkInformation;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using FirebirdSql.Data.FirebirdClient;
using BrowseControl.cls;
using BrowseControl.comn;
using Microsoft.VisualBasic;
using System.Management;
using System.ServiceProcess; 
#endregion

namespace BrowseControl
{
    public partial class frmBrowseControl : System.Windows.Forms.Form
    {
        #region "User Defined Functions"

        /// <summary>
        /// Works out whether a group (intGroup) or a computer (intSystem) is selected in the active
        /// control, and enables the toolbar from that. It then sets the internet ON/OFF check marks
        /// from getSchedule and, for role 1 users, switches off every button the operator lacks
        /// rights for. Exceptions are logged and rethrown to the caller.
        /// </summary>
        private void showToolbarItems()
        {
            // intGroup and intSystem stay 0 unless a matching selection is found, and at most one
            // of them ends up non-zero. That is what picks the group branch or the computer branch
            // further down.
            int intGroup = 0, intSystem = 0, intInternet = 0;
            bool blnChk = false;
            // objOpn is created only for role 1 users, so every use of it below sits behind a
            // g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR check that runs first.
            BrowseControl.cls.operations objOpn = null;
            string strOperations = "";

            try
            {

                // The operator's operation list is fetched once here and passed by ref to every
                // allowedOperation call below, so later checks need no second lookup.
                if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                {
                    objOpn = new operations();
                    strOperations = objOpn.getUserOperations(comn.config.g_INTOPERATOR);
                }

                
                // When no control has focus, both selection branches are skipped and the toolbar
                // keeps its state, except for the rights pass at the end.
                if (this.ActiveControl != null)
                {
                    // The active control is told apart by its Name string, so renaming lvwBC or
                    // tvwBC in the designer would silently skip these branches.
                    if (this.ActiveControl.Name.ToString() == "lvwBC")
                    {
                        // With no focused list item, every toolbar button is switched off and both
                        // ids stay 0.
                        if (lvwBC.FocusedItem != null)
                        {
                            // Image index 1 marks a group row in the list, and its Tag holds the
                            // group id. If Tag is null, Convert.ToInt32 returns 0 and no branch
                            // below runs.
                            if (lvwBC.FocusedItem.ImageIndex.ToString() == "1")
                            {
                                intGroup = Convert.ToInt32(lvwBC.FocusedItem.Tag);
                                intSystem = 0;

                                // Role 1 users get Delete only if allowedOperation agrees. Every
                                // other role always gets it for a group.
                                if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                                    toolDelete.Enabled = objOpn.allowedOperation(ref strOperations, 0);
                                else
                                    toolDelete.Enabled = true;
                            }
                            else if (lvwBC.FocusedItem.ImageIndex.ToString() == "3" || lvwBC.FocusedItem.ImageIndex.ToString() == "4")
                            {
                                // Image indexes 3 and 4 mark computer rows, and only the computer
                                // id is kept.
                                intGroup = 0;
                                intSystem = Convert.ToInt32(lvwBC.FocusedItem.Tag);

                                // Index 3 sets blnChk, which later disables Delete for that
                                // computer. Index 4 leaves it false, so Delete is enabled.
                                if (lvwBC.FocusedItem.ImageIndex.ToString() == "3")
                                {
                                    blnChk = true;
                                }
                            }
                        }
                        else
                        {
                            // A list with no focused item leaves intGroup and intSystem at 0, so
                            // nothing below turns these buttons back on.
                            toolAddNew.Enabled = false;
                            toolRename.Enabled = false;
                            toolDelete.Enabled = false;
                            toolInternet.Enabled = false;
                            toolSCH.Enabled = false;
                            toolTimer.Enabled = false;
                            toolURL.Enabled = false;
                            toolApp.Enabled = false;
                            toolAppSCH.Enabled = false;
                            toolGroupSettings.Enabled = false;
                            toolCopy.Enabled = false;
                            toolClientSettings.Enabled = false;
                            toolShtSch.Enabled = false;
                            toolProperties.Enabled = false;
                        }
                    }

                    else if (this.ActiveControl.Name.ToString() == "tvwBC")
                    {
                        // Unlike the list branch, a tree with no selected node leaves the toolbar
                        // exactly as it was.
                        if (tvwBC.SelectedNode != null)
                        {
                            // In the tree, image indexes 0 and 1 are both treated as groups, and
                            // the node's Tag gives the group id.
                            if (tvwBC.SelectedNode.ImageIndex.ToString() == "1" || tvwBC.SelectedNode.ImageIndex.ToString() == "0")
                            {
                                // A role 1 operator without the add-group right on an index 0 node
                                // gets inactiveMenuToolbar and an early return. This skips the
                                // schedule lookup and the rights pass. The && order matters:
                                // objOpn is null for other roles, and the role test stops the call
                                // before it is reached.
                                if (tvwBC.SelectedNode.ImageIndex.ToString() == "0" && comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR && !objOpn.allowOperation(comn.config.g_INTOPERATOR, (int)operations.operationList.opnBrowseControlAddGroup))
                                {
                                    inactiveMenuToolbar();
                                    return;
                                }

                                intGroup = Convert.ToInt32(tvwBC.SelectedNode.Tag);
                                intSystem = 0;

                                // Delete is never offered on an index 0 node, whatever the user's
                                // role.
                                if (tvwBC.SelectedNode.ImageIndex.ToString() == "0")
                                {
                                    toolDelete.Enabled = false;
                                }
                                else
                                {
                                    if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                                        toolDelete.Enabled = objOpn.allowedOperation(ref strOperations, 0);
                                    else
                                        toolDelete.Enabled = true;
                                }
                            }
                            else if (tvwBC.SelectedNode.ImageIndex.ToString() == "3" || tvwBC.SelectedNode.ImageIndex.ToString() == "4")
                            {
                                // Tree computer nodes use the same 3/4 image convention as the
                                // list, with index 3 setting blnChk.
                                intGroup = 0;
                                intSystem = Convert.ToInt32(tvwBC.SelectedNode.Tag);

                                if (tvwBC.SelectedNode.ImageIndex.ToString() == "3")
                                {
                                    blnChk = true;
                                }
                            }
                            else
                            {
                                // Any other image index in the tree, such as 2, is not a group or
                                // a computer, so every button is disabled and both ids stay 0.
                                toolAddNew.Enabled = false;
                                toolRename.Enabled = false;
                                toolDelete.Enabled = false;
                                toolInternet.Enabled = false;
                                toolSCH.Enabled = false;
                                toolTimer.Enabled = false;
                                toolURL.Enabled = false;
                                toolApp.Enabled = false;
                                toolAppSCH.Enabled = false;
                                toolGroupSettings.Enabled = false;
                                toolCopy.Enabled = false;
                                toolClientSettings.Enabled = false;
                                toolShtSch.Enabled = false;
                                toolProperties.Enabled = false;
                            }
                        }
                    }

                    // Group selected: all group tools are enabled. Add and Rename follow the
                    // rights check for role 1 users, and the rights pass below may still switch
                    // off the rest.
                    if (intGroup != 0)
                    {
                        if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                        {
                            toolAddNew.Enabled = objOpn.allowedOperation(ref strOperations, 0);
                            toolRename.Enabled = objOpn.allowedOperation(ref strOperations, 0);
                        }
                        else
                        {
                            toolAddNew.Enabled = true;
                            toolRename.Enabled = true;
                        }
                       
                        // These are switched on without regard to rights. The role 1 checks after
                        // the selection handling take away any the operator may not use.
                        toolInternet.Enabled = true;
                        toolSCH.Enabled = true;
                        toolTimer.Enabled = true;
                        toolURL.Enabled = true;
                        toolApp.Enabled = true;
                        toolAppSCH.Enabled = true;
                        toolGroupSettings.Enabled = true;
                        toolCopy.Enabled = true;
                        toolClientSettings.Enabled = true;
                        toolShtSch.Enabled = true;
                        toolProperties.Enabled = true;

                        // getSchedule is called with intSystem still 0, so the group's active
                        // schedule decides the check marks.
                        intInternet = getSchedule(intGroup, intSystem);
                        // Schedule value to check marks: 0 checks OFF, 1 checks ON, 2 clears both,
                        // and any other value falls back to OFF checked.
                        if (intInternet == 0)
                        {
                            mnuToolInternetON.Checked = false;
                            mnuToolInternetOFF.Checked = true;
                        }
                        else if (intInternet == 1)
                        {
                            mnuToolInternetON.Checked = true;
                            mnuToolInternetOFF.Checked = false;
                        }
                        else if (intInternet == 2)
                        {
                            mnuToolInternetON.Checked = false;
                            mnuToolInternetOFF.Checked = false;
                        }
                        else
                        {
                            mnuToolInternetON.Checked = false;
                            mnuToolInternetOFF.Checked = true;
                        }

                    }
                    else if (intSystem != 0)
                    {
                        // Computer selected: adding is never allowed, and only the internet, timer
                        // and properties tools are turned on.
                        toolAddNew.Enabled = false;

                        // In mode 1 only Rename is disabled here. In other modes Delete is set
                        // from the rights check, but blnChk below overrides whichever value Delete
                        // got.
                        if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                        {
                            toolRename.Enabled = false;
                        }
                        else
                        {
                            if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                                toolDelete.Enabled = !objOpn.allowedOperation(ref strOperations, 0);
                            else
                                toolDelete.Enabled = true;
                        }

                        // The group-only tools (SCH, URL, App, AppSCH, group and client settings,
                        // Copy, shutdown schedule) are off for a single computer.
                        toolInternet.Enabled = true;
                        toolSCH.Enabled = false;
                        toolTimer.Enabled = true;
                        toolURL.Enabled = false;
                        toolApp.Enabled = false;
                        toolAppSCH.Enabled = false;
                        toolGroupSettings.Enabled = false;
                        toolCopy.Enabled = false;
                        toolClientSettings.Enabled = false;
                        toolShtSch.Enabled = false;
                        toolProperties.Enabled = true;

                        // Here intGroup is 0, so the computer's own active schedule sets the same
                        // ON/OFF mapping as for groups.
                        intInternet = getSchedule(intGroup, intSystem);
                        if (intInternet == 0)
                        {
                            mnuToolInternetON.Checked = false;
                            mnuToolInternetOFF.Checked = true;
                        }
                        else if (intInternet == 1)
                        {
                            mnuToolInternetON.Checked = true;
                            mnuToolInternetOFF.Checked = false;
                        }
                        else if (intInternet == 2)
                        {
                            mnuToolInternetON.Checked = false;
                            mnuToolInternetOFF.Checked = false;
                        }
                        else
                        {
                            mnuToolInternetON.Checked = false;
                            mnuToolInternetOFF.Checked = true;
                        }                       

                        // Last word on Delete for a computer: image 4 (blnChk false) enables it
                        // and image 3 disables it.
                        if (!blnChk)
                        {
                            toolDelete.Enabled = true;
                        }
                        else
                        {
                            toolDelete.Enabled = false;
                        }
                    }
                }

                //user rights                    
                if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                {
                    // This rights pass runs even when nothing was selected. It only ever disables,
                    // so a button turned off above stays off. One right, the internet scheduler,
                    // covers three buttons: Internet, SCH and Timer.
                    if (!objOpn.allowedOperation(ref strOperations, (int)operations.operationList.opnBrowseControlInternetScheduler))
                    {
                        toolInternet.Enabled = false;
                        toolSCH.Enabled = false;
                        toolTimer.Enabled = false;
                    }

                    if (!objOpn.allowedOperation(ref strOperations, (int)operations.operationList.opnBrowseControlOptions))
                    {
                        toolURL.Enabled = false;
                    }

                    if (!objOpn.allowedOperation(ref strOperations,(int) operations.operationList.opnBrowseControlAppBlock))
                    {
                        toolApp.Enabled = false;
                    }

                    if (!objOpn.allowedOperation(ref strOperations,(int) operations.operationList.opnBrowseControlAppScheduler))
                    {
                        toolAppSCH.Enabled = false;
                    }

                    if (!objOpn.allowedOperation(ref strOperations,(int) operations.operationList.opnBrowseControlGroupSettings))
                    {
                        toolGroupSettings.Enabled = false;
                    }

                    if (!objOpn.allowedOperation(ref strOperations,(int) operations.operationList.opnBrowseControlClientSettings))
                    {
                        toolClientSettings.Enabled = false;
                    }

                    if (!objOpn.allowedOperation(ref strOperations,(int) operations.operationList.opnBrowseControlCopy))
                    {
                        toolCopy.Enabled = false;
                    }

                    if (!objOpn.allowedOperation(ref strOperations,(int) operations.operationList.opnBrowseControlShutdownScheduler))
                    {
                        toolShtSch.Enabled = false;
                    }
                }

            }
            catch (Exception ex)
            {
                // The HRESULT, message and stack trace are logged before rethrowing, so the
                // calling event handler can show the error as well.
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            finally
            {
                objOpn = null;
            }
        }

        /// <summary>
        /// Returns the RET_VAL of the active schedule for either a group (intSystem 0) or a
        /// computer (intGroup 0). If the reader returns no rows, the result is 0, which
        /// showToolbarItems turns into OFF checked.
        /// </summary>
        private int getSchedule(int intGroup, int intSystem)
        {
            int intRet = 0;
            FbDataReader fbdrBC = null;
            try
            {
                //get active settings 
                if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                    fbdrBC = objSHset.ActiveScheduleUser(intGroup, intSystem);
                else
                    fbdrBC = objSHset.ActiveSchedule(intGroup, intSystem);




                // Every row overwrites intRet, so with several rows the last one read wins.
                while (fbdrBC.Read())
                {
                    intRet = Convert.ToInt32(fbdrBC["RET_VAL"]);
                }

                // The reader is closed only on the success path, after all rows are read.
                fbdrBC.Close();
                fbdrBC = null;

            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            return intRet;
        }

        /// <summary>
        /// Creates a fresh schSettings for each call and returns its app scheduler state for the
        /// given group. Exceptions are logged and rethrown.
        /// </summary>
        private int getAppBlockerState(int intGroup)
        {
            int intRet = 0;
            BrowseControl.cls.schSettings objSchSet = null;

            try
            {
                objSchSet = new schSettings();
                intRet = objSchSet.getAppSchedulerState(intGroup);
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            finally
            {
                objSchSet = null;
            }

            return intRet;
        }

        #endregion

        #region "User Defined Events"

        /// <summary>
        /// Refreshes the internet ON/OFF check marks for the current selection before the drop-down
        /// is used. It uses the same selection rules and value mapping as showToolbarItems, but
        /// without the role 1 rights checks.
        /// </summary>
        private void toolInternet_Click(object sender, System.EventArgs e)
        {
            try
            {
                int intChk;
                int intGroup = 0, intSystem = 0;
                if (this.ActiveControl != null)
                {
                    if (this.ActiveControl.Name.ToString() == "lvwBC")
                    {
                        if (lvwBC.FocusedItem != null)
                        {
                            // The list is tested on the integer ImageIndex here, while the tree
                            // below compares its string form; both give the same group/computer
                            // split.
                            if (lvwBC.FocusedItem.ImageIndex == 1)
                            {
                                intGroup = Convert.ToInt32(lvwBC.FocusedItem.Tag);
                                intSystem = 0;

                            }
                            else if (lvwBC.FocusedItem.ImageIndex == 3 || lvwBC.FocusedItem.ImageIndex == 4)
                            {
                                intGroup = 0;
                                intSystem = Convert.ToInt32(lvwBC.FocusedItem.Tag);
                            }
                        }
                    }

                    else if (this.ActiveControl.Name.ToString() == "tvwBC")
                    {
                        if (tvwBC.SelectedNode != null)
                        {
                            if (tvwBC.SelectedNode.ImageIndex.ToString() == "1" || tvwBC.SelectedNode.ImageIndex.ToString() == "0")
                            {
                                intGroup = Convert.ToInt32(tvwBC.SelectedNode.Tag);
                                intSystem = 0;

                                // This Delete setting ignores the operator's rights; the next
                                // showToolbarItems call applies them again.
                                if (tvwBC.SelectedNode.ImageIndex.ToString() == "0")
                                {
                                    toolDelete.Enabled = false;
                                }
                                else
                                {
                                    toolDelete.Enabled = true;
                                }
                            }
                            else if (tvwBC.SelectedNode.ImageIndex.ToString() == "3" || tvwBC.SelectedNode.ImageIndex.ToString() == "4")
                            {
                                intGroup = 0;
                                intSystem = Convert.ToInt32(tvwBC.SelectedNode.Tag);
                            }
                        }
                    }

                    // Schedule value 0 or any unknown value checks OFF, 1 checks ON, and 2 clears
                    // both, the same as in showToolbarItems.
                    if (intGroup != 0)
                    {
                        intChk = getSchedule(intGroup, intSystem);
                        if (intChk == 0)
                        {
                            mnuToolInternetON.Checked = false;
                            mnuToolInternetOFF.Checked = true;
                        }
                        else if (intChk == 1)
                        {
                            mnuToolInternetON.Checked = true;
                            mnuToolInternetOFF.Checked = false;
                        }
                        else if (intChk == 2)
                        {
                            mnuToolInternetON.Checked = false;
                            mnuToolInternetOFF.Checked = false;
                        }
                        else
                        {
                            mnuToolInternetON.Checked = false;
                            mnuToolInternetOFF.Checked = true;
                        }
                    }
                    else if (intSystem != 0)
                    {

                        intChk = getSchedule(intGroup, intSystem);
                        if (intChk == 0)
                        {
                            mnuToolInternetON.Checked = false;
                            mnuToolInternetOFF.Checked = true;
                        }
                        else if (intChk == 1)
                        {
                            mnuToolInternetON.Checked = true;
                            mnuToolInternetOFF.Checked = false;
                        }
                        else if (intChk == 2)
                        {
                            mnuToolInternetON.Checked = false;
                            mnuToolInternetOFF.Checked = false;
                        }
                        else
                        {
                            mnuToolInternetON.Checked = false;
                            mnuToolInternetOFF.Checked = true;
                        }


                    }

                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// After each key release, keeps the focused list row selected, opens the item context menu
        /// for the Apps (menu) key, then always refreshes the toolbar in finally.
        /// </summary>
        private void lvwBC_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            try
            {
                // Selecting the focused item makes arrow-key moves change the selection, so
                // showToolbarItems reads the row the user is on.
                if (lvwBC.FocusedItem != null)
                {
                    lvwBC.FocusedItem.Selected = true;
                }

                if (e.KeyCode == Keys.Apps)
                {
                    if (lvwBC.SelectedItems.Count > 0)
                    {
                        // If the focused item is missing or not among the selected ones, focus
                        // moves to the first selected item, so the menu opens over a selected row.
                        if (lvwBC.FocusedItem == null)
                        {
                            lvwBC.SelectedItems[0].Focused = true;
                        }
                        else
                        {
                            if (!lvwBC.SelectedItems.Contains(lvwBC.FocusedItem))
                            {
                                lvwBC.SelectedItems[0].Focused = true;
                            }
                        }

                        if ((e.KeyCode == Keys.Apps) && (lvwBC.FocusedItem != null))
                        {
                            // The menu is placed at the right edge and bottom of the focused
                            // item's icon, not at the mouse position, because the key is used
                            // rather than a click.
                            cmnuContext.Show(lvwBC, new Point(lvwBC.FocusedItem.GetBounds(ItemBoundsPortion.Icon).Right, lvwBC.FocusedItem.GetBounds(ItemBoundsPortion.Icon).Y + lvwBC.FocusedItem.GetBounds(ItemBoundsPortion.Icon).Height));
                            // The list's own menu is cleared once the item menu has been shown.
                            lvwBC.ContextMenuStrip = null;
                        }
                    }
                    else
                    {
                        // With nothing selected, cmnuLvw is attached as the list's menu instead of
                        // the item menu.
                        lvwBC.ContextMenuStrip = cmnuLvw;
                    }
                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                // Only this one HRESULT is taken to mean the item was removed. The user is told,
                // and menuRefresh reloads the console; any other error just shows its message.
                if (Marshal.GetHRForException(ex) == -2147467262)
                {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    menuRefresh();
                }
                else
                    MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                // Runs whether or not an exception occurred, so the toolbar always matches the row
                // reached by the key.
                try
                {
                    showToolbarItems();
                }
                catch (Exception ex)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
        }

        /// <summary>
        /// A new version splash is made on each call and kept in the shared comn.config field, and
        /// ShowDialog blocks until it closes.
        /// </summary>
        public void getVersion()
        {
            try
            {
                comn.config.g_frmVesrion = new frmVersionSplash();
                comn.config.g_frmVesrion.ShowDialog();
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Opens the Windows Date and Time control panel through rundll32 and shell32's
        /// Control_RunDLL. Start failures are logged and shown, not rethrown.
        /// </summary>
        private void getSystemDatePanel()
        {
            ProcessStartInfo info = null;
            try
            {
                info = new ProcessStartInfo("rundll32.exe");
                info.WindowStyle = ProcessWindowStyle.Normal;
                info.Arguments = "shell32.dll , Control_RunDLL timedate.cpl";
                info.UseShellExecute = true;
                Process.Start(info);
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                info = null;
            }
        }

        /// <summary>
        /// A new about form is made on each call and kept in comn.config.g_frmAbt, then shown
        /// modally.
        /// </summary>
        public void getAbout()
        {
            try
            {
                comn.config.g_frmAbt = new frmAbout();
                comn.config.g_frmAbt.ShowDialog();
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// A new clients form goes into comn.config.frmClients and is shown modally, so the console
        /// waits until it closes.
        /// </summary>
        public void getClients()
        {
            try
            {
                comn.config.frmClients = new frmGetClients();
                comn.config.frmClients.ShowDialog();
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Opens the find window modelessly, only when none is held in comn.config.g_frmFind. A
        /// second call while that field is set does nothing.
        /// </summary>
        public void getFind()
        {
            try
            {
                if (comn.config.g_frmFind == null)
                {
                    comn.config.g_frmFind = new frmFind();
                    comn.config.g_frmFind.Owner = this;
                    // Starts 120 px right of and 150 px below the owner's top-left corner.
                    int intX = comn.config.g_frmFind.Owner.Location.X + 120;
                    int intY = comn.config.g_frmFind.Owner.Location.Y + 150;


                    // Clamps to the primary screen. Example: owner X = -200 gives -80, clamped to
                    // 0. Owner X = 900 with a 1024 px wide screen and a 400 px wide find form
                    // gives 1020, clamped to 624.
                    intX = intX < 0 ? 0 : intX > (Screen.PrimaryScreen.Bounds.Width - comn.config.g_frmFind.Width) ? (Screen.PrimaryScreen.Bounds.Width - comn.config.g_frmFind.Width) : intX;
                    intY = intY < 0 ? 0 : intY > (Screen.PrimaryScreen.Bounds.Height - comn.config.g_frmFind.Height) ? (Screen.PrimaryScreen.Bounds.Height - comn.config.g_frmFind.Height) : intY;
                    comn.config.g_frmFind.Location = new Point(intX, intY);
                    // Show(this) makes the console the owner, so the find window stays above it
                    // without blocking it.
                    comn.config.g_frmFind.Show(this);

                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void statusBuild_DoubleClick(object sender, System.EventArgs e)
        {
            try
            {
                getVersion();
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void statusWWW_DoubleClick(object sender, System.EventArgs e)
        {
            try
            {
                // Passes a fixed web address to getAppBC when the status bar panel is
                // double-clicked.
                getAppBC("http://www.vendor.example");
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void statusUnreg_DoubleClick(object sender, System.EventArgs e)
        {
            try
            {
                getAbout();
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// The date and time status panels both open the same Windows date panel.
        /// </summary>
        private void statusDate_DoubleClick(object sender, System.EventArgs e)
        {
            try
            {
                getSystemDatePanel();
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void statusTime_DoubleClick(object sender, System.EventArgs e)
        {
            try
            {
                getSystemDatePanel();
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// These context-menu items forward to the View menu handlers, so both menus change the
        /// list the same way.
        /// </summary>
        private void mnuListLarge_Click(object sender, System.EventArgs e)
        {
            mnuViewLarge_Click(sender, e);
        }

        private void mnuListSmall_Click(object sender, System.EventArgs e)
        {
            mnuViewSmall_Click(sender, e);
        }

        private void mnuListList_Click(object sender, System.EventArgs e)
        {
            mnuViewList_Click(sender, e);
        }

        private void mnuListDetails_Click(object sender, System.EventArgs e)
        {
            mnuViewDetails_Click(sender, e);
        }

        private void mnuListRefresh_Click(object sender, System.EventArgs e)
        {
            try
            {
                menuRefresh();
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Asks for confirmation, then passes "TER" to sendCommanddata. No is the default button,
        /// so pressing Enter does not stop anything.
        /// </summary>
        private void mnuStopService_Click(object sender, System.EventArgs e)
        {
            try
            {
                DialogResult sure;
                // The list needs a focused item and goes through AvoidListMultipleSelection before
                // asking. Any other active control goes straight to the question.
                if (this.ActiveControl.Name.ToString() == "lvwBC")
                {
                    if (lvwBC.FocusedItem != null)
                    {
                        AvoidListMultipleSelection();
                        sure = MessageBox.Show("Are you sure you want to stop the service of the selected Client(s)?", "BrowseControl", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2);
                        if (sure == DialogResult.Yes)
                        {
                            sendCommanddata("TER");
                        }
                    }
                }
                else
                {
                    sure = MessageBox.Show("Are you sure you want to stop the service of the selected Client(s)?", "BrowseControl", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2);
                    if (sure == DialogResult.Yes)
                    {
                        sendCommanddata("TER");
                    }
                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(Marshal.GetHRForException(ex) + ": " + ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// The Tools menu entry reuses the context-menu handler, so both follow the same rules.
        /// </summary>
        private void mnuToolsStopService_Click(object sender, System.EventArgs e)
        {
            mnuStopService_Click(sender, e);
        }

        private void mnuToolsUnInstall_Click(object sender, System.EventArgs e)
        {
            mnuUninstall_Click(sender, e);
        }

        /// <summary>
        /// Asks through frmMsgChk, which returns both the answer and the reboot choice by ref, then
        /// passes "UNI" and that choice to sendUNIData.
        /// </summary>
        private void mnuUninstall_Click(object sender, System.EventArgs e)
        {
            // Both flags start false, so if the dialog never sets blnSure nothing is sent.
            bool blnSure = false, blnReboot = false;
            frmMsgChk objfrm = new frmMsgChk();
            try
            {
                // As with stopping the service, only the list needs a focused item and
                // AvoidListMultipleSelection first. Other controls go straight to the dialog.
                if (this.ActiveControl.Name.ToString() == "lvwBC")
                {
                    if (lvwBC.FocusedItem != null)
                    {
                        AvoidListMultipleSelection();
                        objfrm.getMsgShow("Are you sure you want to uninstall the selected Client(s)?", "Reboot client computer automatically after un-installation.", MessageBoxButtons.YesNo, MessageBoxIcon.Question, ref blnSure, ref blnReboot);
                        if (blnSure)
                        {
                            sendUNIData("UNI", blnReboot);
                        }
                    }
                }
                else
                {
                    objfrm.getMsgShow("Are you sure you want to uninstall the selected Client(s)?", "Reboot client computer automatically after un-installation.", MessageBoxButtons.YesNo, MessageBoxIcon.Question, ref blnSure, ref blnReboot);
                    if (blnSure)
                    {
                        sendUNIData("UNI", blnReboot);
                    }
                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(Marshal.GetHRForException(ex) + ": " + ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                objfrm = null;
            }
        }

        #endregion

    }

}
