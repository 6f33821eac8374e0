/*
 * Handles the console's actions on whatever the user has picked. It checks which control has
 * focus: the list lvwBC or the tree tvwBC. It then reads the picked entry's image index to tell a
 * group-level target (tree image 0 or 1, list image 1) from a computer-level target (image 3 or 4,
 * whose tree parent is its group). With that it opens a dialog through func, writes a setting
 * through objSHset, or sends data built by dataProcess over config.g_sktConsole. Recursive tree
 * helpers find, rename and delete nodes by their Tag string, passing results back through the
 * shared fields myCurnode and childFlag. Errors are logged through clsLogToFile with their HRESULT
 * and rethrown, except when opening help, where they are shown to the user instead.
 */
namespace BrowseControl
{
    using BrowseControl.cls;
    using BrowseControl.comn;
    using FirebirdSql.Data.FirebirdClient;
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;
    using System;
    using System.Diagnostics;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;

    public partial class frmBrowseControl : Form
    {
        /// <summary>
        /// Runs the four-page install wizard as nested loops. OK moves to the next page, Retry goes
        /// back one page, and any other result ends the wizard. Trace: first OK, second OK, third
        /// Retry shows the second page again; then second Retry shows the first page again.
        /// </summary>
        private void getRemoteInstall()
        {
            try
            {
                // Blanks the shared values the wizard works with, so a new run does not start from
                // what an earlier run left behind.
                config.g_strServer = "";
                config.g_strPass = "";
                config.g_strOldClientPass = "";
                do
                {
                    // Each page is created only when its field is null and is then reused. A form
                    // closed from ShowDialog is hidden, not disposed, so going back shows the same
                    // page with the user's earlier entries still in it.
                    if (config.g_frmFirst == null)
                    {
                        config.g_frmFirst = new frmInstFirst();
                    }
                    // Anything but OK on the first page leaves at once; the finally block still
                    // closes the pages.
                    if (config.g_frmFirst.ShowDialog() != DialogResult.OK)
                    {
                        return;
                    }
                    // A second-page result other than OK breaks out to the do-while test. There,
                    // Retry reshows the first page and every other result ends the loop.
                    while (true)
                    {
                        if (config.g_frmSecond == null)
                        {
                            config.g_frmSecond = new frmInstSecond();
                        }
                        if (config.g_frmSecond.ShowDialog() != DialogResult.OK)
                        {
                            break;
                        }
                        // A third-page result other than OK breaks out to the check after this
                        // loop, which decides between going back to the second page and quitting.
                        while (true)
                        {
                            if (config.g_frmThird == null)
                            {
                                config.g_frmThird = new frmInstThird();
                            }
                            if (config.g_frmThird.ShowDialog() != DialogResult.OK)
                            {
                                break;
                            }
                            if (config.g_frmLast == null)
                            {
                                config.g_frmLast = new frmInstLast();
                            }
                            // OK on the last page completes the wizard.
                            if (config.g_frmLast.ShowDialog() == DialogResult.OK)
                            {
                                return;
                            }
                            // A last-page Retry leaves this test false, so the loop shows the
                            // third page again; every other result returns.
                            if ((config.g_frmThird == null) || (config.g_frmLast.DialogResult != DialogResult.Retry))
                            {
                                return;
                            }
                        }
                        // Reached after the third page broke out of its loop: Retry there repeats
                        // the second-page loop, and any other result returns.
                        if ((config.g_frmSecond == null) || (config.g_frmThird.DialogResult != DialogResult.Retry))
                        {
                            return;
                        }
                    }
                }
                while ((config.g_frmSecond != null) && (config.g_frmSecond.DialogResult == DialogResult.Retry));
            }
            catch (Exception ex)
            {
                // SetProjectError/ClearProjectError keep the Visual Basic Err object in step. The
                // log line holds the HRESULT, message and stack trace, and the bare throw passes
                // the original exception on to the caller.
                ProjectData.SetProjectError(ex);
                clsLogToFile.WriteFile(Conversions.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                ProjectData.ClearProjectError();
                throw;
            }
            finally
            {
                // Runs on every exit path, including a thrown exception. It closes and clears all
                // four cached pages so the next wizard run builds new ones with empty fields.
                if (config.g_frmFirst != null)
                {
                    config.g_frmFirst.Close();
                    config.g_frmFirst = null;
                }
                if (config.g_frmSecond != null)
                {
                    config.g_frmSecond.Close();
                    config.g_frmSecond = null;
                }
                if (config.g_frmThird != null)
                {
                    config.g_frmThird.Close();
                    config.g_frmThird = null;
                }
                if (config.g_frmLast != null)
                {
                    config.g_frmLast.Close();
                    config.g_frmLast = null;
                }
            }
        }

        /// <summary>
        /// Opens the timer dialog for the focused list item or the selected tree node. For a group
        /// only the group's tag and text go to func.showTimer; for a computer the parent group's
        /// tag and text go first, followed by the computer's tag and text.
        /// </summary>
        private void getTimer()
        {
            try
            {
                // Which control has focus decides the source; with focus anywhere else nothing
                // happens. The comparison is a binary Visual Basic string compare, so the names
                // must match exactly.
                if (Operators.CompareString(this.ActiveControl.Name, "lvwBC", false) == 0)
                {
                    if (this.lvwBC.FocusedItem != null)
                    {
                        // A group row: the selection is cut down to the focused row, and "0" and
                        // "" fill the computer slots.
                        if (this.lvwBC.FocusedItem.ImageIndex == 1)
                        {
                            this.AvoidListMultipleSelection();
                            func.showTimer(this.lvwBC.FocusedItem.Tag.ToString(), this.lvwBC.FocusedItem.Text, "0", "");
                        }
                        else if ((this.lvwBC.FocusedItem.ImageIndex == 3) || (this.lvwBC.FocusedItem.ImageIndex == 4))
                        {
                            // A computer row keeps the multi-selection. Group rows (image 1)
                            // are unselected, so the list handed on below holds only the
                            // selected computers.
                            foreach (ListViewItem item in this.lvwBC.SelectedItems)
                            {
                                if (item.ImageIndex == 1)
                                {
                                    item.Selected = false;
                                }
                            }
                            // Finds the computer's tree node by its tag, starting from the first
                            // root, to reach its parent group. If no computer node has that tag
                            // the result is null, the Parent access throws, and the exception goes
                            // to the catch below.
                            TreeNode treenodeComputer = GetTreenodeComputer(this.tvwBC.Nodes[0], this.lvwBC.FocusedItem.Tag.ToString());
                            // This overload also receives lvwBC by reference, so it gets the list
                            // with its current selection rather than only one item.
                            func.showTimer(treenodeComputer.Parent.Tag.ToString(), treenodeComputer.Parent.Text, this.lvwBC.FocusedItem.Tag.ToString(), this.lvwBC.FocusedItem.Text, ref this.lvwBC);
                        }
                    }
                }
                else if ((Operators.CompareString(this.ActiveControl.Name, "tvwBC", false) == 0) && (this.tvwBC.SelectedNode != null))
                {
                    // In the tree, images 0 and 1 both count as group level, unlike the list,
                    // where only image 1 does.
                    if ((this.tvwBC.SelectedNode.ImageIndex == 1) || (this.tvwBC.SelectedNode.ImageIndex == 0))
                    {
                        func.showTimer(this.tvwBC.SelectedNode.Tag.ToString(), this.tvwBC.SelectedNode.Text, "0", "");
                    }
                    else if ((this.tvwBC.SelectedNode.ImageIndex == 3) || (this.tvwBC.SelectedNode.ImageIndex == 4))
                    {
                        // A computer node's parent supplies the group tag and text, as the list
                        // branch does through GetTreenodeComputer.
                        func.showTimer(this.tvwBC.SelectedNode.Parent.Tag.ToString(), this.tvwBC.SelectedNode.Parent.Text, this.tvwBC.SelectedNode.Tag.ToString(), this.tvwBC.SelectedNode.Text);
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                clsLogToFile.WriteFile(Conversions.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                ProjectData.ClearProjectError();
                throw;
            }
        }

        /// <summary>
        /// Opens the settings dialog for group-level targets only; computer entries are ignored.
        /// The Tag must convert to an Int32, or Convert.ToInt32 throws and the error is logged and
        /// rethrown.
        /// </summary>
        private void getSettings()
        {
            try
            {
                if (Operators.CompareString(this.ActiveControl.Name, "lvwBC", false) == 0)
                {
                    if ((this.lvwBC.FocusedItem != null) && (this.lvwBC.FocusedItem.ImageIndex == 1))
                    {
                        this.AvoidListMultipleSelection();
                        func.showSettings(Convert.ToInt32(this.lvwBC.FocusedItem.Tag), this.lvwBC.FocusedItem.Text);
                    }
                }
                else if ((Operators.CompareString(this.ActiveControl.Name, "tvwBC", false) == 0) && (this.tvwBC.SelectedNode != null) && ((this.tvwBC.SelectedNode.ImageIndex == 1) || (this.tvwBC.SelectedNode.ImageIndex == 0)))
                {
                    func.showSettings(Convert.ToInt32(this.tvwBC.SelectedNode.Tag), this.tvwBC.SelectedNode.Text);
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                clsLogToFile.WriteFile(Conversions.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                ProjectData.ClearProjectError();
                throw;
            }
        }

        /// <summary>
        /// Picks the same group-level targets as getSettings, but hands the tag on as a string
        /// instead of converting it to an integer.
        /// </summary>
        private void getClientSettings()
        {
            try
            {
                if (Operators.CompareString(this.ActiveControl.Name, "lvwBC", false) == 0)
                {
                    if ((this.lvwBC.FocusedItem != null) && (this.lvwBC.FocusedItem.ImageIndex == 1))
                    {
                        this.AvoidListMultipleSelection();
                        func.showClientSettings(this.lvwBC.FocusedItem.Tag.ToString(), this.lvwBC.FocusedItem.Text);
                    }
                }
                else if ((Operators.CompareString(this.ActiveControl.Name, "tvwBC", false) == 0) && (this.tvwBC.SelectedNode != null) && ((this.tvwBC.SelectedNode.ImageIndex == 1) || (this.tvwBC.SelectedNode.ImageIndex == 0)))
                {
                    func.showClientSettings(this.tvwBC.SelectedNode.Tag.ToString(), this.tvwBC.SelectedNode.Text);
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                clsLogToFile.WriteFile(Conversions.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                ProjectData.ClearProjectError();
                throw;
            }
        }

        /// <summary>
        /// Looks for an open top-level window whose title is exactly "BrowseControl Help". A null
        /// class name lets FindWindow match a window of any class.
        /// </summary>
        private void getHelpContents()
        {
            try
            {
                IntPtr handle = FindWindow(null, "BrowseControl Help");
                if (handle.Equals(IntPtr.Zero))
                {
                    // With no such window, it hands BCHelp.chm from the application folder, quoted
                    // as one argument, to explorer.exe, which opens it with the viewer registered for
                    // .chm files.
                    getAppBC("\"" + Application.StartupPath + @"\BCHelp.chm" + "\"");
                }
                else
                {
                    this.ShowPreviousInstance(handle);
                }
            }
            catch (Exception ex)
            {
                // Unlike the other handlers, this catch does not rethrow. The error is logged and
                // shown in a message box, so a help file that is missing or cannot open does not
                // reach the caller.
                ProjectData.SetProjectError(ex);
                clsLogToFile.WriteFile(Conversions.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                Interaction.MsgBox(Conversions.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message, MsgBoxStyle.OkOnly | MsgBoxStyle.Critical, config.g_cSTRMSGTITLE);
                ProjectData.ClearProjectError();
            }
        }

        private bool ShowPreviousInstance(IntPtr handle)
        {
            return false;
        }

        /// <summary>
        /// Leaves only the focused row selected. FocusedItem must not be null, which every caller
        /// checks before calling.
        /// </summary>
        private void AvoidListMultipleSelection()
        {
            try
            {
                this.lvwBC.SelectedItems.Clear();
                this.lvwBC.FocusedItem.Selected = true;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                clsLogToFile.WriteFile(Conversions.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                ProjectData.ClearProjectError();
                throw;
            }
        }

        /// <summary>
        /// Writes the group name into column 2 of every row that has more than three subitems, not
        /// only the selected rows. For example, a row with four subitems gets SubItems[2] replaced,
        /// while a row with exactly three is left unchanged.
        /// </summary>
        private void editListGroupName(string strGpName)
        {
            try
            {
                foreach (ListViewItem item in this.lvwBC.Items)
                {
                    if (item.SubItems.Count > 3)
                    {
                        item.SubItems[2].Text = strGpName;
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                clsLogToFile.WriteFile(Conversions.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                ProjectData.ClearProjectError();
                throw;
            }
        }

        /// <summary>
        /// Refills the list for the chosen tree node. A computer node passes its parent group's tag
        /// and its own tag to objNode.FillList; any other node passes only its own tag. The node's
        /// Tag must not be null.
        /// </summary>
        private void selectedView(TreeNode selNode)
        {
            try
            {
                if ((selNode.ImageIndex == 3) || (selNode.ImageIndex == 4))
                {
                    objNode.FillList(this.lvwBC, selNode.Parent.Tag.ToString(), selNode.Tag.ToString());
                }
                else
                {
                    objNode.FillList(this.lvwBC, selNode.Tag.ToString());
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                clsLogToFile.WriteFile(Conversions.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                ProjectData.ClearProjectError();
                throw;
            }
        }

        /// <summary>
        /// Depth-first rename of group nodes (image 0 or 1) whose Tag matches tagname exactly, case
        /// included. Returning after a rename skips that node's subtree, but siblings are still
        /// visited, so every matching group elsewhere in the tree is renamed too. An empty name or
        /// tagname does nothing.
        /// </summary>
        private static void TreeGroupEdit(TreeNode curNode, string name, string tagname)
        {
            if ((tagname != "") && (name != ""))
            {
                try
                {
                    // A node whose Tag matches but whose image is not a group image gets no
                    // rename; the search goes on into its children.
                    if (Operators.CompareString(curNode.Tag.ToString(), tagname, false) == 0)
                    {
                        if ((curNode.ImageIndex == 0) || (curNode.ImageIndex == 1))
                        {
                            curNode.Text = name;
                            return;
                        }
                    }
                    foreach (TreeNode childNode in curNode.Nodes)
                    {
                        TreeGroupEdit(childNode, name, tagname);
                    }
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    clsLogToFile.WriteFile(Conversions.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    ProjectData.ClearProjectError();
                    throw;
                }
            }
        }

        /// <summary>
        /// Searches for a computer node (image 3 or 4) by its text, ignoring case through ToUpper;
        /// for example, "pc01" matches a node titled "PC01". Being static, it reaches the tree
        /// through config.g_frmBC. The first hit is focused, selected and scrolled into view.
        /// blnFind is shared across the recursion and is also the result, so callers must pass it
        /// in as false.
        /// </summary>
        public static bool TreeNodeFind(TreeNode curNode, string strName, ref bool blnFind)
        {
            try
            {
                if (Operators.CompareString(strName, "", false) != 0)
                {
                    // A group node whose text matches does not count as a hit; the search
                    // continues beneath it instead.
                    if ((Operators.CompareString(curNode.Text.ToUpper(), strName.ToUpper(), false) == 0) && ((curNode.ImageIndex == 3) || (curNode.ImageIndex == 4)))
                    {
                        config.g_frmBC.tvwBC.Focus();
                        config.g_frmBC.tvwBC.SelectedNode = curNode;
                        config.g_frmBC.tvwBC.SelectedNode.EnsureVisible();
                        blnFind = true;
                    }
                    else
                    {
                        foreach (TreeNode childNode in curNode.Nodes)
                        {
                            // The flag is tested before each child, so once any descendant
                            // matches, the remaining siblings at every level are skipped.
                            if (blnFind)
                            {
                                break;
                            }
                            TreeNodeFind(childNode, strName, ref blnFind);
                        }
                    }
                }
                else
                {
                    // An empty search string, or a null one (which CompareString treats as empty),
                    // reports not found without visiting any node.
                    blnFind = false;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                clsLogToFile.WriteFile(Conversions.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                ProjectData.ClearProjectError();
                throw;
            }
            return blnFind;
        }

        /// <summary>
        /// Works like TreeGroupEdit but renames only computer nodes (image 3 or 4) whose Tag
        /// matches exactly. Every matching computer is renamed, and the search does not descend
        /// below one it has renamed.
        /// </summary>
        private static void TreeSystemEdit(TreeNode curNode, string name, string tagname)
        {
            if ((tagname != "") && (name != ""))
            {
                try
                {
                    if (Operators.CompareString(curNode.Tag.ToString(), tagname, false) == 0)
                    {
                        if ((curNode.ImageIndex == 3) || (curNode.ImageIndex == 4))
                        {
                            curNode.Text = name;
                            return;
                        }
                    }
                    foreach (TreeNode childNode in curNode.Nodes)
                    {
                        TreeSystemEdit(childNode, name, tagname);
                    }
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    clsLogToFile.WriteFile(Conversions.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    ProjectData.ClearProjectError();
                    throw;
                }
            }
        }

        /// <summary>
        /// Removes the first node on each branch whose Tag matches TagName and whose image fits the
        /// test below. Remove takes the whole subtree with it, so the search returns rather than
        /// going into that node's children. An empty TagName does nothing.
        /// </summary>
        private void TreeGroupDelete(TreeNode NodetoDEL, string TagName)
        {
            try
            {
                if (Operators.CompareString(TagName, "", false) != 0)
                {
                    if (Operators.CompareString(NodetoDEL.Tag.ToString(), TagName, false) == 0)
                    {
                        if ((NodetoDEL.ImageIndex == 0) || (NodetoDEL.ImageIndex == 1))
                        {
                            NodetoDEL.Remove();
                            return;
                        }
                    }
                    foreach (TreeNode childNode in NodetoDEL.Nodes)
                    {
                        this.TreeGroupDelete(childNode, TagName);
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                clsLogToFile.WriteFile(Conversions.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                ProjectData.ClearProjectError();
                throw;
            }
        }

        /// <summary>
        /// Removes computer nodes (image 3 or 4) whose Tag matches exactly, along with their
        /// subtrees; a matching group node is kept and searched below. An empty TagName removes
        /// nothing.
        /// </summary>
        private void TreeSystemDelete(TreeNode NodetoDEL, string TagName)
        {
            try
            {
                if (Operators.CompareString(TagName, "", false) != 0)
                {
                    if (Operators.CompareString(NodetoDEL.Tag.ToString(), TagName, false) == 0)
                    {
                        if ((NodetoDEL.ImageIndex == 3) || (NodetoDEL.ImageIndex == 4))
                        {
                            NodetoDEL.Remove();
                            return;
                        }
                    }
                    foreach (TreeNode childNode in NodetoDEL.Nodes)
                    {
                        this.TreeSystemDelete(childNode, TagName);
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                clsLogToFile.WriteFile(Conversions.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                ProjectData.ClearProjectError();
                throw;
            }
        }

        /// <summary>
        /// Returns the first computer node (image 3 or 4), in depth-first order, whose Tag equals
        /// tagName, or null. The result travels through the static field myCurnode, which
        /// GetTreenodeGroup also writes, rather than through the return values of the recursive
        /// calls.
        /// </summary>
        public static TreeNode GetTreenodeComputer(TreeNode curNode, string tagName)
        {
            try
            {
                if (Operators.CompareString(curNode.Tag.ToString(), tagName, false) == 0)
                {
                    if ((curNode.ImageIndex == 3) || (curNode.ImageIndex == 4))
                    {
                        myCurnode = curNode;
                        return myCurnode;
                    }
                }
                // Cleared before the children are searched, so a result left by an earlier call
                // cannot pass for a hit. Trace: under a group root, a computer child with tag "12"
                // sets myCurnode, its parent's loop sees it as non-null, breaks, and returns that
                // node.
                myCurnode = null;
                foreach (TreeNode childNode in curNode.Nodes)
                {
                    GetTreenodeComputer(childNode, tagName);
                    if (myCurnode != null)
                    {
                        break;
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                clsLogToFile.WriteFile(Conversions.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                ProjectData.ClearProjectError();
                throw;
            }
            return myCurnode;
        }

        /// <summary>
        /// The group twin of GetTreenodeComputer. It finds the first node with image 0 or 1 whose
        /// Tag matches, using the same shared myCurnode field and the same reset-then-search order.
        /// </summary>
        public static TreeNode GetTreenodeGroup(TreeNode curNode, string tagName)
        {
            try
            {
                if (Operators.CompareString(curNode.Tag.ToString(), tagName, false) == 0)
                {
                    if ((curNode.ImageIndex == 0) || (curNode.ImageIndex == 1))
                    {
                        myCurnode = curNode;
                        return myCurnode;
                    }
                }
                myCurnode = null;
                foreach (TreeNode childNode in curNode.Nodes)
                {
                    GetTreenodeGroup(childNode, tagName);
                    if (myCurnode != null)
                    {
                        break;
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                clsLogToFile.WriteFile(Conversions.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                ProjectData.ClearProjectError();
                throw;
            }
            return myCurnode;
        }

        /// <summary>
        /// Returns true when nodTargetNode is nodDropNode itself or any node below it. The answer
        /// is carried through the instance field childFlag, which is reset before each subtree is
        /// searched and stops the loop as soon as a call sets it.
        /// </summary>
        private bool CheckChild(TreeNode nodDropNode, TreeNode nodTargetNode)
        {
            try
            {
                if (nodDropNode == nodTargetNode)
                {
                    this.childFlag = true;
                    return this.childFlag;
                }
                this.childFlag = false;
                foreach (TreeNode childNode in nodDropNode.Nodes)
                {
                    this.CheckChild(childNode, nodTargetNode);
                    if (this.childFlag)
                    {
                        break;
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                clsLogToFile.WriteFile(Conversions.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                ProjectData.ClearProjectError();
                throw;
            }
            return this.childFlag;
        }

        private void showGroupSystem(bool GroupShow, bool controlTreeview)
        {
            FbDataReader reader = null;
            try
            {
                // The new properties form is kept in config.g_frmProp while the dialog is open,
                // and the finally block clears the field again on every exit path.
                config.g_frmProp = new frmProperties();
                string strName = null;
                string strTag = null;
                // controlTreeview chooses the source: the tree's selected node or the list's
                // focused item. Whichever it is must not be null.
                if (controlTreeview)
                {
                    strName = this.tvwBC.SelectedNode.Text;
                    strTag = this.tvwBC.SelectedNode.Tag.ToString();
                }
                else
                {
                    strName = this.lvwBC.FocusedItem.Text;
                    strTag = this.lvwBC.FocusedItem.Tag.ToString();
                }
                if (GroupShow)
                {
                    config.g_frmProp.GroupName = strName;
                    // The group page shows the number of children that objNode.GetChildItemCount
                    // reports for the group's tag.
                    config.g_frmProp.childSystemno = objNode.GetChildItemCount(strTag).ToString();
                    config.g_frmProp.TagName = strTag;
                    config.g_frmProp.GroupToShow(true);
                    config.g_frmProp.ShowDialog();
                }
                else
                {
                    config.g_frmProp.GroupToShow(false);
                    // When config.g_INTBCMODE is 1, the record comes from GetOneUser, with
                    // different column names. In that case SystemTag is the passed tag itself;
                    // otherwise it is read from COMPUTER_ID.
                    if (config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                    {
                        reader = objNode.GetOneUser(strTag);
                        // With several rows the last one's values win. With no rows the fields
                        // stay unset, and the dialog is still shown.
                        while (reader.Read())
                        {
                            config.g_frmProp.SystemAlias = reader["USER_NAME"].ToString();
                            config.g_frmProp.SystemName = reader["COMPUTER_NAMES"].ToString();
                            config.g_frmProp.SystemTag = strTag;
                            config.g_frmProp.GroupNameVal = reader["GROUPNAME"].ToString();
                            config.g_frmProp.IPaddress = reader["IPADDRESSES"].ToString();
                            config.g_frmProp.ConnectionStat = reader["LOGIN_DESCRIPTION"].ToString();
                            config.g_frmProp.InternetStat = reader["INTERNET_STATUS"].ToString();
                        }
                    }
                    else
                    {
                        reader = objNode.GetOneSystem(strTag);
                        while (reader.Read())
                        {
                            config.g_frmProp.SystemAlias = reader["ALIAS"].ToString();
                            config.g_frmProp.SystemName = reader["COMPUTER_NAME"].ToString();
                            config.g_frmProp.SystemTag = reader["COMPUTER_ID"].ToString();
                            config.g_frmProp.GroupNameVal = reader["GROUPNAME"].ToString();
                            config.g_frmProp.IPaddress = reader["IP_ADDRESS"].ToString();
                            config.g_frmProp.ConnectionStat = reader["CONNECTIONSTATUS"].ToString();
                            config.g_frmProp.InternetStat = reader["INTERNET_STATUS"].ToString();
                        }
                    }
                    // The reader is closed before the modal dialog opens, so the database result
                    // is not kept open while the user has the dialog on screen.
                    reader.Close();
                    reader = null;
                    config.g_frmProp.ShowDialog();
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                // Closes a reader that was still open when the exception struck, before the error
                // is logged and rethrown.
                if ((reader != null) && !reader.IsClosed)
                {
                    reader.Close();
                }
                clsLogToFile.WriteFile(Conversions.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                ProjectData.ClearProjectError();
                throw;
            }
            finally
            {
                config.g_frmProp = null;
            }
        }

        /// <summary>
        /// Switches internet access on (1) or off (0) for the target, then sends it the schedule.
        /// Groups pass their id as the first argument and 0 as the second; computers do the
        /// reverse. The same order holds for the string pair passed to getScheduleData.
        /// </summary>
        private void internetON(bool OnOff)
        {
            int intStatus = 0;
            if (OnOff)
            {
                intStatus = 1;
            }
            else
            {
                intStatus = 0;
            }
            try
            {
                if (Operators.CompareString(this.ActiveControl.Name, "lvwBC", false) == 0)
                {
                    if (this.lvwBC.FocusedItem != null)
                    {
                        // Cuts the list down to the focused row before either branch acts.
                        this.AvoidListMultipleSelection();
                        if (this.lvwBC.FocusedItem.ImageIndex == 1)
                        {
                            // The setting is written through objSHset first; only then is the
                            // schedule data built and sent over config.g_sktConsole.
                            // Convert.ToInt32 needs a numeric Tag.
                            this.objSHset.InternetOnOff(Convert.ToInt32(this.lvwBC.FocusedItem.Tag), 0, intStatus);
                            func.Send(config.g_sktConsole, dataProcess.getScheduleData(this.lvwBC.FocusedItem.Tag.ToString(), "0"));
                        }
                        else if ((this.lvwBC.FocusedItem.ImageIndex == 3) || (this.lvwBC.FocusedItem.ImageIndex == 4))
                        {
                            // Computer row: 0 fills the group slot and the computer's tag fills
                            // the second slot.
                            this.objSHset.InternetOnOff(0, Convert.ToInt32(this.lvwBC.FocusedItem.Tag), intStatus);
                            func.Send(config.g_sktConsole, dataProcess.getScheduleData("0", this.lvwBC.FocusedItem.Tag.ToString()));
                        }
                    }
                }
                else if (Operators.CompareString(this.ActiveControl.Name, "tvwBC", false) == 0)
                {
                    // The tree branch treats images 0 and 1 as group level and 3 or 4 as computer
                    // level. It reads SelectedNode without first checking it for null.
                    if ((this.tvwBC.SelectedNode.ImageIndex == 0) || (this.tvwBC.SelectedNode.ImageIndex == 1))
                    {
                        this.objSHset.InternetOnOff(Convert.ToInt32(this.tvwBC.SelectedNode.Tag), 0, intStatus);
                        func.Send(config.g_sktConsole, dataProcess.getScheduleData(this.tvwBC.SelectedNode.Tag.ToString(), "0"));
                    }
                    else if ((this.tvwBC.SelectedNode.ImageIndex == 3) || (this.tvwBC.SelectedNode.ImageIndex == 4))
                    {
                        this.objSHset.InternetOnOff(0, Convert.ToInt32(this.tvwBC.SelectedNode.Tag), intStatus);
                        func.Send(config.g_sktConsole, dataProcess.getScheduleData("0", this.tvwBC.SelectedNode.Tag.ToString()));
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                clsLogToFile.WriteFile(Conversions.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                ProjectData.ClearProjectError();
                throw;
            }
        }

        /// <summary>
        /// Sends a plain command. The empty strVisCommand makes the overload below take the
        /// getCommandData path.
        /// </summary>
        private void sendCommanddata(string strCommand)
        {
            this.sendCommanddata(strCommand, "");
        }

        /// <summary>
        /// Sends strCommand to the focused list item or selected tree node, filling the group and
        /// computer id slots the same way internetON does. A non-empty strVisCommand is converted
        /// to an Int32 and sent through getVisCommandData; a non-numeric value throws, and the
        /// error is logged and rethrown. The list selection is not reduced here, because only the
        /// focused item is addressed.
        /// </summary>
        private void sendCommanddata(string strCommand, string strVisCommand)
        {
            try
            {
                if (Operators.CompareString(this.ActiveControl.Name, "lvwBC", false) == 0)
                {
                    if (this.lvwBC.FocusedItem != null)
                    {
                        if (this.lvwBC.FocusedItem.ImageIndex == 1)
                        {
                            if (Operators.CompareString(strVisCommand, "", false) != 0)
                            {
                                func.Send(config.g_sktConsole, dataProcess.getVisCommandData(this.lvwBC.FocusedItem.Tag.ToString(), "0", strCommand, Convert.ToInt32(strVisCommand)));
                            }
                            else
                            {
                                func.Send(config.g_sktConsole, dataProcess.getCommandData(this.lvwBC.FocusedItem.Tag.ToString(), "0", strCommand));
                            }
                        }
                        else if ((this.lvwBC.FocusedItem.ImageIndex == 3) || (this.lvwBC.FocusedItem.ImageIndex == 4))
                        {
                            if (Operators.CompareString(strVisCommand, "", false) != 0)
                            {
                                func.Send(config.g_sktConsole, dataProcess.getVisCommandData("0", this.lvwBC.FocusedItem.Tag.ToString(), strCommand, Convert.ToInt32(strVisCommand)));
                            }
                            else
                            {
                                func.Send(config.g_sktConsole, dataProcess.getCommandData("0", this.lvwBC.FocusedItem.Tag.ToString(), strCommand));
                            }
                        }
                    }
                }
                else if (Operators.CompareString(this.ActiveControl.Name, "tvwBC", false) == 0)
                {
                    // In the tree, a node with image 0 or 1 goes out as a group target with "0" in
                    // the computer slot.
                    if ((this.tvwBC.SelectedNode.ImageIndex == 1) || (this.tvwBC.SelectedNode.ImageIndex == 0))
                    {
                        if (Operators.CompareString(strVisCommand, "", false) != 0)
                        {
                            func.Send(config.g_sktConsole, dataProcess.getVisCommandData(this.tvwBC.SelectedNode.Tag.ToString(), "0", strCommand, Convert.ToInt32(strVisCommand)));
                        }
                        else
                        {
                            func.Send(config.g_sktConsole, dataProcess.getCommandData(this.tvwBC.SelectedNode.Tag.ToString(), "0", strCommand));
                        }
                    }
                    else if ((this.tvwBC.SelectedNode.ImageIndex == 3) || (this.tvwBC.SelectedNode.ImageIndex == 4))
                    {
                        // A node with image 3 or 4 goes out as a computer target with "0" in the
                        // group slot. Nodes with any other image send nothing.
                        if (Operators.CompareString(strVisCommand, "", false) != 0)
                        {
                            func.Send(config.g_sktConsole, dataProcess.getVisCommandData("0", this.tvwBC.SelectedNode.Tag.ToString(), strCommand, Convert.ToInt32(strVisCommand)));
                        }
                        else
                        {
                            func.Send(config.g_sktConsole, dataProcess.getCommandData("0", this.tvwBC.SelectedNode.Tag.ToString(), strCommand));
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                clsLogToFile.WriteFile(Conversions.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                ProjectData.ClearProjectError();
                throw;
            }
        }
    }
}
