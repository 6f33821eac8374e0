/*
 * The main form's own start, layout and closing handlers and the actions its menus, toolbar and
 * context menus call by name. Each action picks its target as the other actions do: the focused
 * list item when the list has focus, otherwise the selected tree node. It then hands the work to
 * the helper that already does it (func, objNode, showGroupSystem, the tree delete helpers).
 * Errors are logged and rethrown, so the calling handler shows them.
 */
namespace BrowseControl
{
    using BrowseControl.cls;
    using BrowseControl.comn;
    using System;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;

    public partial class frmBrowseControl : Form
    {
        /// <summary>
        /// The form's active control as its list-or-tree choices read it: under Mono a click on a row or node can
        /// leave the focus on the list's item area or on a label editor (children of lvwBC or tvwBC), which then
        /// count as their list or tree.
        /// </summary>
        public new Control ActiveControl
        {
            get
            {
                Control ctl = base.ActiveControl;
                return ctl != null && lvwBC.Contains(ctl) ? lvwBC : ctl != null && tvwBC.Contains(ctl) ? tvwBC : ctl;
            }
            set { base.ActiveControl = value; }
        }

        /// <summary>
        /// Builds the tree, creates the list's column sorter on the saved sort column (FillList takes it from
        /// lvwBC.ListViewItemSorter) and selects the operator's last node, or the root, which
        /// fills the list through AfterSelect.
        /// </summary>
        private void frmBrowseControl_Load(object sender, EventArgs e)
        {
            try
            {
                m_lvwColumnSorter = new cls.ListViewColumnSorter();
                m_lvwColumnSorter.SortColumn = intListSort;
                lvwBC.ListViewItemSorter = m_lvwColumnSorter;

                // In user mode the leaves are users, drawn from the user image lists.
                if (config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                {
                    tvwBC.ImageList = ilsUser;
                    lvwBC.SmallImageList = ilsUserSmall;
                    lvwBC.LargeImageList = ilsUserLarge;
                }

                if (objNode.checkRootOK())
                {
                    if (config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                        objNode.getTreeDetails(ref tvwBC, blnTreeSort, config.g_INTOPERATOR);
                    else
                        objNode.getTreeDetails(ref tvwBC, blnTreeSort);
                }

                if (tvwBC.Nodes.Count > 0)
                {
                    if (config.g_INTUSERROLE != -1)
                        GetSelTreeNode(config.g_INTOPERATOR);
                    if (tvwBC.SelectedNode == null)
                        tvwBC.SelectedNode = tvwBC.Nodes[0];
                }
                setStatusBarClientCounts();
                initViewState();

                statusBuild.Text = "Build " + func.getBuildNo();
                int intDays = config.g_objReg.evalOrRegd();
                statusUnreg.Text = intDays == 9999 ? "Registered" : "Evaluation Version (" + intDays + " Days Left)";
                tmrStatus_Tick(tmrStatus, EventArgs.Empty);
                tmrStatus.Enabled = true;

                m_WndLeft = this.RestoreBounds.Left;
                m_WndTop = this.RestoreBounds.Top;
                m_WndWidth = this.RestoreBounds.Width;
                m_WndHeight = this.RestoreBounds.Height;
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Move and Resize keep the last normal window bounds, which FormClosed saves.
        /// </summary>
        private void frmBrowseControl_Move(object sender, EventArgs e)
        {
            if (this.WindowState == FormWindowState.Normal)
            {
                m_WndLeft = this.Left;
                m_WndTop = this.Top;
            }
        }

        private void frmBrowseControl_Resize(object sender, EventArgs e)
        {
            if (this.WindowState == FormWindowState.Normal)
            {
                m_WndWidth = this.Width;
                m_WndHeight = this.Height;
            }
        }

        /// <summary>
        /// Saves the logged-in operator's layout, then closes the console socket with
        /// g_blndisConnect set first, so the closing socket does not take the fatal branch of
        /// socketDispose.
        /// </summary>
        private void frmBrowseControl_FormClosed(object sender, FormClosedEventArgs e)
        {
            try
            {
                if (config.g_INTUSERROLE != -1 && config.g_INTOPERATOR > 0)
                {
                    TreeNode objSel = tvwBC.SelectedNode != null ? tvwBC.SelectedNode : (tvwBC.Nodes.Count > 0 ? tvwBC.Nodes[0] : null);
                    g_objOptions.updateOpSettings(config.g_INTOPERATOR, (int)this.WindowState, m_WndLeft, m_WndTop, m_WndWidth, m_WndHeight, tvwBC.Width,
                        lvwBC.Columns[0].Width, lvwBC.Columns[1].Width, lvwBC.Columns[2].Width, lvwBC.Columns[3].Width, lvwBC.Columns[4].Width, lvwBC.Columns[5].Width,
                        objSel == null ? 0 : Convert.ToInt32(objSel.Tag), (short)(objSel == null ? 0 : objSel.ImageIndex), (int)lvwBC.View,
                        (short)(blnTreeSort ? 1 : 0), (short)m_lvwColumnSorter.SortColumn, (short)m_lvwColumnSorter.Order);
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
            }
            try
            {
                config.g_blndisConnect = true;
                try
                {
                    if (config.g_sktConsole != null && config.g_sktConsole.Connected)
                        config.g_sktConsole.Shutdown(System.Net.Sockets.SocketShutdown.Both);
                }
                finally
                {
                    if (config.g_sktConsole != null)
                        config.g_sktConsole.Close();
                    func.closeDB();
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
            }
        }

        /// <summary>
        /// Bound to config.g_stopDel; socketDispose calls it from a socket thread when the
        /// connection to the server is lost, just before the console quits.
        /// </summary>
        public static void showMsg()
        {
            MessageBox.Show("The connection to the BrowseControl Server is lost. The console is going to quit...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        /// <summary>
        /// Closes every open dialog and then the main form; called when the operator no longer
        /// exists, just before the process exits.
        /// </summary>
        public void closeAll()
        {
            Form[] arrForms = new Form[Application.OpenForms.Count];
            ((System.Collections.ICollection)Application.OpenForms).CopyTo(arrForms, 0);
            foreach (Form frm in arrForms)
            {
                if (frm != this)
                    frm.Close();
            }
            this.Close();
        }

        /// <summary>
        /// Gives the tag, text and image of the target: the focused list item (cut to one
        /// selection) when the list has focus, otherwise the selected tree node. Returns false
        /// when there is none.
        /// </summary>
        private bool getTarget(ref string strTag, ref string strName, ref int intImage)
        {
            if (this.ActiveControl != null && this.ActiveControl.Name == "lvwBC")
            {
                if (lvwBC.FocusedItem == null)
                    return false;
                AvoidListMultipleSelection();
                strTag = lvwBC.FocusedItem.Tag.ToString();
                strName = lvwBC.FocusedItem.Text;
                intImage = lvwBC.FocusedItem.ImageIndex;
                return true;
            }
            if (tvwBC.SelectedNode == null)
                return false;
            strTag = tvwBC.SelectedNode.Tag.ToString();
            strName = tvwBC.SelectedNode.Text;
            // The root (image 0) counts as a group, as in the tree branch of getSettings.
            intImage = tvwBC.SelectedNode.ImageIndex == 0 ? 1 : tvwBC.SelectedNode.ImageIndex;
            return true;
        }

        /// <summary>
        /// Adds a group under the selected tree node, a group or the root; the list shows that
        /// node's children, so the parent is the same from either view. The new node opens for
        /// label edit, and AfterLabelEdit saves the name.
        /// </summary>
        private void addNewGroup()
        {
            try
            {
                if (tvwBC.SelectedNode != null && (tvwBC.SelectedNode.ImageIndex == 0 || tvwBC.SelectedNode.ImageIndex == 1))
                {
                    objNode.insertNewGroup(tvwBC.SelectedNode, blnTreeSort);
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw;
            }
        }

        /// <summary>
        /// Opens the target's label for editing; the label-edit handlers check and save it.
        /// </summary>
        private void editAGroup()
        {
            try
            {
                if (this.ActiveControl != null && this.ActiveControl.Name == "lvwBC")
                {
                    if (lvwBC.FocusedItem != null)
                        lvwBC.FocusedItem.BeginEdit();
                }
                else if (tvwBC.SelectedNode != null)
                {
                    tvwBC.SelectedNode.BeginEdit();
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw;
            }
        }

        /// <summary>
        /// After a confirmation, deletes the target group (not the root), or the target computer or
        /// user when it is not connected (image 4), and removes it from both views.
        /// </summary>
        private void delAGroup()
        {
            string strTag = null, strName = null;
            int intImage = -1;
            try
            {
                bool blnList = this.ActiveControl != null && this.ActiveControl.Name == "lvwBC";
                if (!getTarget(ref strTag, ref strName, ref intImage))
                    return;
                // The root and connected computers/users (image 3) are never deleted.
                if ((!blnList && tvwBC.SelectedNode.ImageIndex == 0) || (intImage != 1 && intImage != 4))
                    return;
                if (MessageBox.Show("Are you sure you want to delete " + strName + "?", config.g_cSTRMSGTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) != DialogResult.Yes)
                    return;

                if (intImage == 1)
                {
                    // deleteGroup shows its own refusal message.
                    if (!objNode.deleteGroup(strTag, strName))
                        return;
                    TreeGroupDelete(tvwBC.Nodes[0], strTag);
                }
                else
                {
                    bool blnDeleted = config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode ? objNode.deleteUser(strTag) : objNode.deleteSystem(strTag);
                    if (!blnDeleted)
                    {
                        MessageBox.Show("Cannot delete " + strName + "...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        return;
                    }
                    TreeSystemDelete(tvwBC.Nodes[0], strTag);
                    setStatusBarClientCounts();
                }
                if (blnList && lvwBC.FocusedItem != null)
                    lvwBC.FocusedItem.Remove();
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw;
            }
        }

        /// <summary>
        /// Shows the properties of the target group or computer/user.
        /// </summary>
        private void getProperties()
        {
            string strTag = null, strName = null;
            int intImage = -1;
            if (getTarget(ref strTag, ref strName, ref intImage))
                showGroupSystem(intImage == 1, !(this.ActiveControl != null && this.ActiveControl.Name == "lvwBC"));
        }

        private void getLogout()
        {
            new func().getLogout();
        }

        /// <summary>
        /// The group openers below act on group targets only, as getSettings does.
        /// </summary>
        private void getScheduler()
        {
            string strTag = null, strName = null;
            int intImage = -1;
            if (getTarget(ref strTag, ref strName, ref intImage) && intImage == 1)
                func.showScheduler(Convert.ToInt32(strTag), strName, 0);
        }

        private void getAppScheduler()
        {
            string strTag = null, strName = null;
            int intImage = -1;
            if (getTarget(ref strTag, ref strName, ref intImage) && intImage == 1)
                func.showScheduler(Convert.ToInt32(strTag), strName, 1);
        }

        private void getShtScheduler()
        {
            string strTag = null, strName = null;
            int intImage = -1;
            if (getTarget(ref strTag, ref strName, ref intImage) && intImage == 1)
                func.showShtScheduler(Convert.ToInt32(strTag), strName);
        }

        private void getURLfilter()
        {
            string strTag = null, strName = null;
            int intImage = -1;
            bool blnChange = false;
            if (getTarget(ref strTag, ref strName, ref intImage) && intImage == 1)
                func.showURLfilter(strTag, strName, false, 0, ref blnChange);
        }

        private void getAppBlocker()
        {
            string strTag = null, strName = null;
            int intImage = -1;
            if (getTarget(ref strTag, ref strName, ref intImage) && intImage == 1)
                func.showAppBlocker(strTag, strName);
        }

        private void getOptions()
        {
            new func().getOptions();
        }

        private void getHelp()
        {
            getHelpContents();
        }

        private void getAppBC(string strURL)
        {
            frmInstLast.getAppBC(strURL);
        }

        /// <summary>
        /// The operators dialog; it clears config.g_frmUser itself when it closes.
        /// </summary>
        private void showUser()
        {
            try
            {
                config.g_frmUser = new frmUsers();
                config.g_frmUser.ShowDialog();
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw;
            }
        }

        /// <summary>
        /// The domain users import; it clears config.frmDomain itself when it closes.
        /// </summary>
        private void showDomain()
        {
            try
            {
                config.frmDomain = new frmDomainUsers();
                config.frmDomain.ShowDialog();
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw;
            }
        }
    }
}
