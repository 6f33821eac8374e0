/*
 * Builds the operator-permissions dialog for the account in m_intUserId and saves the
 * administrator's choices. On load, the operations tree is built from a per-position string of
 * '0'/'1' flags, and cls.operations fills the groups tree; only then is Apply disabled, so filling
 * does not count as a change. After that, any allowed check change in either tree enables Apply,
 * and the enabled state of Apply is the only record of unsaved changes. Check handlers lock some
 * nodes and keep the URL and application filter parents in step with their children. Apply, OK,
 * Cancel, Escape and closing the window all use that flag.
 */
using System;
using System.Windows.Forms;
using BrowseControl.comn;

namespace BrowseControl
{
    public partial class frmOperations : Form
    {
        public frmOperations()
        {
            InitializeComponent();
        }
        /// <summary>
        /// Set by the caller before the form is shown, because Load reads it to fetch this
        /// operator's flags and groups, and Apply saves under it.
        /// </summary>
        public int m_intUserId;
        /// <summary>
        /// Appended to the title on load when it is not null; otherwise the title stays as
        /// designed.
        /// </summary>
        public string m_strUserName;
        /// <summary>
        /// Created just before each call to cls.operations and set back to null right after, so no
        /// instance is kept between calls.
        /// </summary>
        private cls.operations m_objOp;

        private void frmOperations_Load(object sender, EventArgs e)
        {
            try
            {
                if ((m_strUserName != null))
                {
                   this.Text = this.Text + " - " + m_strUserName;
                }
                // The operations tree is filled first, so an error there skips the groups tree and
                // leaves Apply in its designer state.
                LoadOperationsTree();
                m_objOp = new cls.operations();
                m_objOp.GetTreeGroups(ref this.tvwGroups, 0, m_intUserId);
                // Apply is disabled only after both trees are filled, so any check events raised
                // while filling are not taken as pending changes.
                this.btnApply.Enabled = false;
                m_objOp = null;
                this.tvwGroups.Focus();
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning, System.Windows.Forms.MessageBoxDefaultButton.Button1);
            }
            finally
            {
                m_objOp = null;
            }
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Apply runs only when changes are pending, and btnApply_Click disables Apply only
            // when saving succeeds.
            if ((this.btnApply.Enabled))
            {
                this.btnApply_Click(sender, e);
            }
            // If saving failed, Apply is still enabled, so the dialog stays open and the edits are
            // kept; with nothing pending, OK just closes.
            if ((!this.btnApply.Enabled))
            {
                this.Close();
            }
        }


        private void frmOperations_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Clears the shared reference in config so that it no longer points at this closed
            // form.
            config.g_frmOp = null;
        }

        private void frmOperations_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                // Every close path reaches this check: OK, Cancel, Escape and the window's close
                // box. Unsaved changes trigger a prompt first.
                if ((this.btnApply.Enabled))
                {
                    System.Windows.Forms.DialogResult UserReply;
                    UserReply = System.Windows.Forms.MessageBox.Show("Are you sure you want to quit without applying the changes?", config.g_cSTRMSGTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                    if (UserReply == System.Windows.Forms.DialogResult.No)
                    {
                        // Answering No keeps the form open with the edits unchanged; Yes lets it
                        // close without saving.
                        e.Cancel = true;
                    }
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning, System.Windows.Forms.MessageBoxDefaultButton.Button1);
            }
        }

        private void btnApply_Click(object sender, EventArgs e)
        {
            try
            {
                m_objOp = new cls.operations();
                // Both trees are handed over in their current check state, so the saved
                // permissions are exactly what is shown.
                m_objOp.applyOperations(ref (this.tvwGroups), this.tvwOperations, m_intUserId);
                m_objOp = null;
                // Disabling Apply marks the changes as saved, which lets OK and FormClosing close
                // without a prompt.
                btnApply.Enabled = false;
                btnOK.Focus();
            }
            catch (Exception ex)
            {
                // Apply stays enabled on failure, so the changes still count as unsaved.
                m_objOp = null;
                clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning, System.Windows.Forms.MessageBoxDefaultButton.Button1);
            }
        }

        private void tvwOperations_BeforeCheck(object sender, TreeViewCancelEventArgs e)
        {
            try
            {
                // Blocks checking a node whose tag is ROOT, GENERALSETTINGS, REGISTRATION,
                // USERMANAGEMENT, 26 or 0 while it is unchecked, so such a node can be unchecked
                // but never checked again here. The operators are the non-short-circuit & and |,
                // so every Convert.ToInt32(e.Node.Tag) is evaluated. For example, an unchecked
                // "Enable root access" node is cancelled, but a checked one may be cleared.
                if (((Convert.ToInt32(e.Node.Tag) == (int)cls.operations.UserOperation.ROOT)
                       & e.Node.Checked == false)
                      | ((Convert.ToInt32(e.Node.Tag) == (int)cls.operations.UserOperation.GENERALSETTINGS)
                       & e.Node.Checked == false)
                      | ((Convert.ToInt32(e.Node.Tag) == (int)cls.operations.UserOperation.REGISTRATION)
                       & e.Node.Checked == false)
                      | ((Convert.ToInt32(e.Node.Tag) == (int)cls.operations.UserOperation.USERMANAGEMENT)
                       & e.Node.Checked == false)
                      | ((Convert.ToInt32(e.Node.Tag) == 26)
                       & e.Node.Checked == false)
                      | (Convert.ToInt32(e.Node.Tag) == 0
                       & e.Node.Checked == false))
                {
                    e.Cancel = true;
                }
                else
                {
                    // Any check change that is not cancelled counts as unsaved, including ones set
                    // from code by tvwOperations_AfterCheck.
                    this.btnApply.Enabled = true;
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning, System.Windows.Forms.MessageBoxDefaultButton.Button1);
            }
        }

        private void LoadOperationsTree()
        {
            string strUserOpt= null;
            // Keeps a reference to the live root collection, so nodes added through it show up in
            // tvwOperations.Nodes directly.
            TreeNodeCollection ROOTCollection = this.tvwOperations.Nodes;

            try
            {
                this.tvwOperations.CollapseAll();
                m_objOp = new cls.operations();
                // Each character of the returned string is one operation's flag, picked by
                // position below. The string must be at least 32 characters long, because index 31
                // is read.
                strUserOpt = m_objOp.getUserOperations(m_intUserId);
                m_objOp = null;

                // The root nodes are added in a fixed order, and the child lists below locate
                // their parents by that order.
                formTreeNode(ref ROOTCollection, "Enable create/edit/delete operations for group", 0, strUserOpt[0], true);
                formTreeNode(ref ROOTCollection, "Enable client service control operations", (int)cls.operations.UserOperation.SERVICECONTROL, strUserOpt[1]);
                formTreeNode(ref ROOTCollection, "Enable internet operations", (int)cls.operations.UserOperation.INTERNETOPERATION, strUserOpt[3]);
                formTreeNode(ref ROOTCollection, "Enable system start/shutdown operations", (int)cls.operations.UserOperation.SYSTEMSTARTSHUTDOWN, strUserOpt[4]);
                formTreeNode(ref ROOTCollection, "Enable shutdown scheduler", (int)cls.operations.UserOperation.SHUTDOWN, strUserOpt[31]);
                formTreeNode(ref ROOTCollection, "Enable system lock operations", (int)cls.operations.UserOperation.SYSTEMLOCK, strUserOpt[5]);
                formTreeNode(ref ROOTCollection, "Enable drag and drop operations", (int)cls.operations.UserOperation.DROPFILES, strUserOpt[2]);
                formTreeNode(ref ROOTCollection, "Enable root access", (int)cls.operations.UserOperation.ROOT, strUserOpt[6], true);
                formTreeNode(ref ROOTCollection, "Enable general settings", (int)cls.operations.UserOperation.GENERALSETTINGS, strUserOpt[7], true);
                formTreeNode(ref ROOTCollection, "Enable registration option", (int)cls.operations.UserOperation.REGISTRATION, strUserOpt[8], true);
                formTreeNode(ref ROOTCollection, "Enable operator management", (int)cls.operations.UserOperation.USERMANAGEMENT, strUserOpt[9], true);
                formTreeNode(ref ROOTCollection, "Enable changing passwords", (int)cls.operations.UserOperation.EDITOWNPASSWORD, strUserOpt[30]);
                formTreeNode(ref ROOTCollection, "Enable URL filter", (int)cls.operations.UserOperation.URLFILTER, strUserOpt[10]);

//Url filter category list
                TreeNodeCollection URLFILTERCOLLECTION = this.tvwOperations.Nodes[12].Nodes;
                formTreeNode(ref URLFILTERCOLLECTION, "Enable add", (int)cls.operations.UserOperation.URLLIST_ADD, strUserOpt[11]);
                formTreeNode(ref URLFILTERCOLLECTION, "Enable remove", (int)cls.operations.UserOperation.URLLIST_DELETE, strUserOpt[12]);
                formTreeNode(ref URLFILTERCOLLECTION, "Enable import", (int)cls.operations.UserOperation.URLLIST_IMPORT, strUserOpt[13]);
                formTreeNode(ref URLFILTERCOLLECTION, "Enable export", (int)cls.operations.UserOperation.URLLIST_EXPORT, strUserOpt[14]);

                formTreeNode(ref ROOTCollection, "Enable app blocker", (int)cls.operations.UserOperation.APPFILTER, strUserOpt[16]);
                
//Application filter category list                
                TreeNodeCollection APPFILTERCOLLECTION = this.tvwOperations.Nodes[13].Nodes;
                formTreeNode(ref APPFILTERCOLLECTION, "Enable add", (int)cls.operations.UserOperation.APPLIST_ADD, strUserOpt[17]);
                formTreeNode(ref APPFILTERCOLLECTION, "Enable remove", (int)cls.operations.UserOperation.APPLIST_DELETE, strUserOpt[18]);
                formTreeNode(ref APPFILTERCOLLECTION, "Enable import", (int)cls.operations.UserOperation.APPLIST_IMPORT, strUserOpt[19]);
                formTreeNode(ref APPFILTERCOLLECTION, "Enable export", (int)cls.operations.UserOperation.APPLIST_EXPORT, strUserOpt[20]);
                formTreeNode(ref APPFILTERCOLLECTION, "Enable application scheduler", (int)cls.operations.UserOperation.APPSCHEDULER, strUserOpt[22]);

                formTreeNode(ref ROOTCollection, "Enable group settings", (int)cls.operations.UserOperation.GROUPSETTINGS, strUserOpt[23]);
                formTreeNode(ref ROOTCollection, "Enable client settings", (int)cls.operations.UserOperation.CLIENTSETTINGS, strUserOpt[24]);
                formTreeNode(ref ROOTCollection, "Enable copying settings", (int)cls.operations.UserOperation.INHERITSETTINGS, strUserOpt[25]);
                formTreeNode(ref ROOTCollection, "Enable import users", (int)cls.operations.UserOperation.IMPORTUSERS, strUserOpt[27]);
                formTreeNode(ref ROOTCollection, "Enable remote client install", (int)cls.operations.UserOperation.REMOTEINSTALL, strUserOpt[28]);
                formTreeNode(ref ROOTCollection, "Enable redirect clients", (int)cls.operations.UserOperation.REDIRECTUSER, strUserOpt[29]);

                // Expanding everything shows the filter child lists; scrolling to node 0 then
                // brings the first root back into view.
                this.tvwOperations.ExpandAll();
                this.tvwOperations.Nodes[0].EnsureVisible();

            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                // Load catches this rethrown error and shows its message, so one failure is logged
                // twice.
                throw ex;
            }
            finally
            {
                m_objOp = null;
            }
        }

        /// <summary>
        /// Adds a node that is not greyed out.
        /// </summary>
        private void formTreeNode(ref TreeNodeCollection TNCollection, string strNodeName, int intTag, char chrCheck)
        {
            formTreeNode(ref TNCollection, strNodeName, intTag, chrCheck, false);
        }
        private void formTreeNode(ref TreeNodeCollection TNCollection, string strNodeName, int intTag, char chrCheck, bool blnDisabled)
        {
            TreeNode TN = null;
            try
            {
                TN = new TreeNode(strNodeName);
                TN.Tag =intTag;
                // Only the character '1' checks the node, and any other character leaves it
                // unchecked.
                if ((chrCheck == '1'))
                {
                    TN.Checked = true;
                }
                if ((blnDisabled))
                {
                    // The grey text is only a visual cue; checking is actually blocked in
                    // tvwOperations_BeforeCheck.
                    TN.ForeColor = System.Drawing.SystemColors.GrayText;
                }
                TNCollection.Add(TN);
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            finally
            {
                TN = null;
            }
        }

        /// <summary>
        /// Needs KeyPreview, which the designer sets, so Escape is seen even when a tree has focus;
        /// it then goes through the FormClosing prompt.
        /// </summary>
        private void frmOperations_KeyDown(object sender, KeyEventArgs e)
        {
            if ((e.KeyCode == System.Windows.Forms.Keys.Escape))
            {
                this.Close();
            }
        }

        private void lnkHelp_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            System.Drawing.Point formLocation = this.Location;
            // Positions the help relative to the form's screen location, offset by the link's
            // place within the form.
            func.showHelp(formLocation.X + lnkHelp.Location.X + 7, this.Location.Y + lnkHelp.Location.Y + 34, this);
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }


        /// <summary>
        /// Keeps the URL and application filter parents and their child operations consistent.
        /// Setting Checked from code here raises BeforeCheck and AfterCheck again for the changed
        /// node, so each change below runs back through this handler.
        /// </summary>
        private void tvwOperations_AfterCheck(object sender, TreeViewEventArgs e)
        {
            try
            {
                int x = 0;
                bool isAnyChecked = false;
                bool isAnyUnChecked = false;
                try
                {
                    // Since | binds tighter than &&, this reads as (URL filter or app filter) and
                    // now unchecked. All children are then cleared. GetNodeCount(true) counts all
                    // descendants, which equals the child count only because these children have
                    // no children of their own.
                    if ((Convert.ToInt32(e.Node.Tag)) == (int)cls.operations.UserOperation.URLFILTER | (Convert.ToInt32(e.Node.Tag)) == (int)cls.operations.UserOperation.APPFILTER && e.Node.Checked == false)
                    {
                        int intCount = e.Node.GetNodeCount(true);
                        for (x = 0; x < intCount; x++)
                        {
                            e.Node.Nodes[x].Checked = false;
                        }
                    }
                    else if ((Convert.ToInt32(e.Node.Tag)) == (int)cls.operations.UserOperation.URLFILTER | (Convert.ToInt32(e.Node.Tag)) == (int)cls.operations.UserOperation.APPFILTER && e.Node.Checked == true)
                    {


                        //if any child node has been checked then the each child node will not be change

                        int intCount = e.Node.GetNodeCount(true);
                        // Records whether at least one child is already checked. If one is, the
                        // children are left alone, so re-checking a parent keeps the earlier
                        // choice of children.
                        for (x = 0; x < intCount; x++)
                        {
                            if (e.Node.Nodes[x].Checked == false)
                            {

                                if (isAnyChecked == false)
                                {
                                    isAnyChecked = false;
                                }
                            }
                            else
                            {
                                isAnyChecked = true;
                            }
                        }

                        // If no child was checked, all of them are checked. For example, checking
                        // "Enable URL filter" with all four children clear checks add, remove,
                        // import and export.
                        if (isAnyChecked == false)
                        {
                            int intChildCount = e.Node.GetNodeCount(true);
                            for (x = 0; x < intChildCount; x++)
                            {
                                e.Node.Nodes[x].Checked = true;
                            }
                        }
                    }
                    else if ((e.Node.Parent != null) && ((Convert.ToInt32(e.Node.Parent.Tag)) == (int)cls.operations.UserOperation.URLFILTER | (Convert.ToInt32(e.Node.Parent.Tag)) == (int)cls.operations.UserOperation.APPFILTER))
                    {

                        if (e.Node.Checked == true)
                        {
                            // Checking a child also checks its parent. The parent's own handler
                            // then finds this child checked and leaves the other children as they
                            // were.
                            e.Node.Parent.Checked = true;
                        }
                        else
                        {
       //only if none of the other child node is selected then pls remove the tick on the parent node.                     
                            int intChildCount = e.Node.Parent.GetNodeCount(true);
                            // Looks for any sibling that is still checked; despite its name,
                            // isAnyUnChecked turns true when a checked child is found.
                            for (x = 0; x < intChildCount; x++)
                            {
                                if (e.Node.Parent.Nodes[x].Checked == false)
                                {
                                    if (isAnyUnChecked == false)
                                    {
                                        isAnyUnChecked = false;
                                    }
                                }
                                else
                                {
                                    isAnyUnChecked = true;
                                }
                            }

                            // The parent is cleared only when no child remains checked and it is
                            // still checked. That test stops the cascade when a parent being
                            // cleared clears its children one by one.
                            if (isAnyUnChecked == false & e.Node.Parent.Checked == true)
                            {
                                e.Node.Parent.Checked = false;
                            }

                        }

                    }
                }
                catch (Exception ex)
                {
                    clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    System.Windows.Forms.MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning, System.Windows.Forms.MessageBoxDefaultButton.Button1);
                }
            }
            catch (Exception)
            {
            }
        }

        private void tvwGroups_AfterCheck(object sender, TreeViewEventArgs e)
        {
            // Every check change in the groups tree counts as unsaved, because only first root
            // changes are cancelled below.
            btnApply.Enabled = true;
        }

        private void tvwGroups_BeforeCheck(object sender, TreeViewCancelEventArgs e)
        {
            // Nodes[0] is the first root, whatever the scroll position. Checking or unchecking
            // that node is cancelled.
            if ((e.Node == tvwGroups.Nodes[0]))
            {
                e.Cancel = true;
            }
        }
    }
}
