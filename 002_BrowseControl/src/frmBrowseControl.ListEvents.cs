/*
 * Handles the browse console's list pane: in-place renames, keyboard shortcuts, column sorting,
 * opening a group, dragging items onto a group, context menus, view modes, and the rename and
 * add-group commands. A list drag starts in lvwBC_ItemDrag, which packs the selection into a
 * ListViewItem array under the format name "System.Windows.Forms.ListViewItem()" and builds the
 * Cur2 cursor. lvwBC_DragEnter and lvwBC_DragOver then set the effect and highlight targets, using
 * the shared myitem field to remember the last hovered item, and lvwBC_GiveFeedback shows Cur2.
 * lvwBC_DragDrop destroys the cursors, moves each item through objNode.DragNode and mirrors each
 * move in tvwBC. Permission checks go through cls.operations.allowOperation for g_INTOPERATOR, and
 * failures are logged with their HRESULT before being shown.
 */
#pragma warning disable 612, 618
#pragma warning disable 436
namespace BrowseControl
{
    partial class frmBrowseControl
    {
        /// <summary>
        /// Cancels an in-place rename before it starts when the item cannot be edited in the
        /// current mode or the operator lacks modify rights; otherwise the edit goes ahead.
        /// </summary>
        private void lvwBC_BeforeLabelEdit(object sender, System.Windows.Forms.LabelEditEventArgs e)
        {
            try
            {
                // e.Item is an index into lvwBC.Items, so the item itself is looked up here.
                var lvw = lvwBC.Items[e.Item];
                // In mode 1, items with image index 3 or 4 can never be renamed, whatever the
                // operator's role.
                if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                {
                    if (lvw.ImageIndex == 3 | lvw.ImageIndex == 4)
                    {
                        e.CancelEdit = true;
                        return;
                    }
                }
                // Roles 0 and -1 skip the permission lookup, so they may always rename; any other
                // role needs the modify operation allowed for g_INTOPERATOR.
                if (comn.config.g_INTUSERROLE != (int)cls.operations.USERROLE.ADMINISTRAOR & comn.config.g_INTUSERROLE != -1)
                {
                    // A new cls.operations is created for each check and dropped right after it.
                    var objOps = new cls.operations();
                    if (!objOps.allowOperation(comn.config.g_INTOPERATOR, cls.operations.g_BConsoleOps.isModify))
                        e.CancelEdit = true;
                    objOps = null;
                }
            }

            catch (System.Exception ex)
            {
                // If this throws, CancelEdit keeps its default of false, so the edit still
                // proceeds after the error is logged and shown.
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Lets the keyboard open a group by treating Enter as a double click on the list.
        /// </summary>
        private void lvwBC_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            try
            {
                // Character 13 is the carriage return that the Enter key produces.
                if (e.KeyChar == Microsoft.VisualBasic.Strings.ChrW(13))
                    lvwBC_DoubleClick(sender, e);
            }
            catch (System.Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                // This one HRESULT is reported as the group or computer having been removed, and
                // menuRefresh reloads the console; any other error only shows its message. Because
                // lvwBC_DoubleClick catches and logs its own errors, this block only sees
                // exceptions that escape that handler.
                if (System.Runtime.InteropServices.Marshal.GetHRForException(ex) == -2147467262)
                {
                    System.Windows.Forms.MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                    menuRefresh();
                }
                else
                    System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Ctrl+A selects every list item; setting Handled keeps the key from getting the control's
        /// default handling.
        /// </summary>
        private void lvwBC_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            // The loop touches each item, so on a long list every selection change raises the
            // list's selection events.
            if (e.Control == true && e.KeyCode == System.Windows.Forms.Keys.A)
            {
                e.Handled = true;
                foreach (System.Windows.Forms.ListViewItem item in lvwBC.Items)
                    item.Selected = true;
            }
        }

        /// <summary>
        /// Clicking the current sort column flips its order, and clicking any other column makes
        /// that column the sort column in ascending order. Example: sorted ascending on column 2, a
        /// click on column 2 gives descending, another click gives ascending, and a click on column
        /// 0 gives column 0 ascending.
        /// </summary>
        private void lvwBC_ColumnClick(object sender, System.Windows.Forms.ColumnClickEventArgs e)
        {
            // The sender is cast instead of using lvwBC, so this handler sorts whichever ListView
            // raised the event.
            System.Windows.Forms.ListView lvw = (System.Windows.Forms.ListView)sender;
            try
            {

                // m_lvwColumnSorter holds the sort column and order that lvw.Sort() uses below.
                if (e.Column == m_lvwColumnSorter.SortColumn)
                {
                    // Reverse the current sort direction for this column.
                    if (m_lvwColumnSorter.Order == System.Windows.Forms.SortOrder.Ascending)
                        m_lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Descending;
                    else
                        m_lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending;
                }
                else
                {
                    // Set the column number that is to be sorted; default to ascending.
                    m_lvwColumnSorter.SortColumn = e.Column;
                    m_lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending;
                }
                // Perform the sort with these new sort options.
                lvw.Sort();
            }
            catch (System.Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Opens a group from the list: the Tag of the selected group item holds the ID that
        /// refills the list and selects the matching tree node.
        /// </summary>
        private void lvwBC_DoubleClick(object sender, System.EventArgs e)
        {
            string strID;

            try
            {
                // Only SelectedItems[0] counts. If several items are selected the rest are
                // ignored, and if the first one does not have image index 1 nothing happens.
                if (lvwBC.SelectedItems.Count > 0 && lvwBC.SelectedItems[0].ImageIndex == 1)
                {
                    strID = lvwBC.SelectedItems[0].Tag.ToString();
                    // The list is refilled before the tree selection changes; GetTreenodeGroup
                    // searches from the root node tvwBC.Nodes[0].
                    objNode.FillList(lvwBC, strID);
                    // Keyboard focus moves to the tree once the group is selected there.
                    tvwBC.SelectedNode = GetTreenodeGroup(tvwBC.Nodes[0], strID);
                    tvwBC.Focus();
                }
            }
            catch (System.Exception ex)
            {
                // Errors are logged and shown, and a removed group or computer prompts a refresh.
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                if (System.Runtime.InteropServices.Marshal.GetHRForException(ex) == -2147467262)
                {
                    System.Windows.Forms.MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                    menuRefresh();
                }
                else
                    System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Completes a drop on the list. It first ends the drag state, then moves each dragged list
        /// item into the target group through objNode.DragNode and repeats each accepted move in
        /// the tree.
        /// </summary>
        private void lvwBC_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
        {
            try
            {
                // blnDrag is cleared and the cursors are destroyed before any early return, so
                // every drop ends the drag state, whether it is accepted or not.
                blnDrag = false;
                // Destroy cursor
                if (Cur != null)
                {
                    // DestroyIcon frees the native handle behind each drag cursor, and the field
                    // is nulled so a later drop does not free the same handle again.
                    DestroyIcon(Cur.Handle);
                    Cur = null;
                }
                if (Cur2 != null)
                {
                    DestroyIcon(Cur2.Handle);
                    Cur2 = null;
                }
                // Only the two formats this form produces are accepted: a TreeNode from the tree,
                // or the ListViewItem array placed by lvwBC_ItemDrag.
                if (!((e.Data.GetDataPresent("System.Windows.Forms.TreeNode", true) | e.Data.GetDataPresent("System.Windows.Forms.ListViewItem()", true))))
                    return;
                var lvw = (System.Windows.Forms.ListView)sender;
                // e.X and e.Y are screen coordinates, so they are converted to client coordinates
                // before the hit test.
                var p = lvw.PointToClient(new System.Drawing.Point(e.X, e.Y));
                System.Windows.Forms.ListViewItem item;
                // GetItemAt returns null when the drop lands on empty space.
                item = lvw.GetItemAt(p.X, p.Y);
                if (item != null)
                {
                    item.Selected = true;
                    item.Focused = true;
                    // A drop on an item with image index 1 moves items into that group. Only
                    // ListViewItem array data is moved, so a TreeNode dropped on a group changes
                    // nothing.
                    if (item.ImageIndex == 1)
                    {
                        if (e.Data.GetDataPresent("System.Windows.Forms.ListViewItem()", true))
                        {
                            System.Windows.Forms.ListViewItem[] dragged = (System.Windows.Forms.ListViewItem[])e.Data.GetData("System.Windows.Forms.ListViewItem()");
                            foreach (System.Windows.Forms.ListViewItem lsv in dragged)
                            {
                                {
                                    bool blnIsGroup;
                                    // The dragged item's own image index tells DragNode whether it
                                    // is moved as a group (index 1) or as any other kind of item.
                                    if (lsv.ImageIndex == 1)
                                        blnIsGroup = true;
                                    else
                                        blnIsGroup = false;
                                    // The target is skipped when it is one of the dragged items,
                                    // so a group in the selection is never moved into itself.
                                    if (!item.Equals(lsv))
                                    {
                                        // The list and tree change only after DragNode returns
                                        // true. A false result returns at once, so later items
                                        // stay where they are and earlier ones stay moved.
                                        if (objNode.DragNode(lsv.Tag.ToString(), item.Tag.ToString(), blnIsGroup))
                                        {
                                            // The moved item leaves the list, and its tree node is
                                            // found by Tag as a group or a computer. The node is
                                            // detached from its old parent and added under the
                                            // target group's node.
                                            lvw.Items.Remove(lsv);
                                            System.Windows.Forms.TreeNode objTreenode;
                                            if (blnIsGroup)
                                                objTreenode = GetTreenodeGroup(tvwBC.Nodes[0], lsv.Tag.ToString());
                                            else
                                                objTreenode = GetTreenodeComputer(tvwBC.Nodes[0], lsv.Tag.ToString());
                                            objTreenode.Remove();
                                            System.Windows.Forms.TreeNode objNew = GetTreenodeGroup(tvwBC.Nodes[0], item.Tag.ToString());
                                            objNew.Nodes.Add(objTreenode);
                                            // For nodes with image index 3 or 4, a refresh message
                                            // is sent over g_sktConsole. getRefreshData builds it
                                            // from the new parent's Tag and the moved node's Tag.
                                            if ((objTreenode.ImageIndex == 3 | objTreenode.ImageIndex == 4))
                                                comn.func.Send(comn.config.g_sktConsole, getRefreshData(objNew.Tag.ToString(), objTreenode.Tag.ToString(), cls.dataProcess.g_BCrefreshType.Normal));
                                        }
                                        else
                                            return;
                                    }
                                }
                            }
                        }
                    }
                    else if (!(item.ImageIndex == 0))
                    {
                        // A TreeNode dropped on an item whose image index is neither 0 nor 1 only
                        // calls activeSystemMenuToolbar. A TreeNode dropped on empty space calls
                        // inactiveMenuToolbar, and nothing is moved in either case.
                        if (e.Data.GetDataPresent("System.Windows.Forms.TreeNode", true))
                            activeSystemMenuToolbar();
                    }
                }
                else if (e.Data.GetDataPresent("System.Windows.Forms.TreeNode", true))
                    inactiveMenuToolbar();
            }

            catch (System.Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                if (System.Runtime.InteropServices.Marshal.GetHRForException(ex) == -2147467262)
                {
                    System.Windows.Forms.MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                    menuRefresh();
                }
                else
                    System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Decides on entry whether the list accepts the drag. An operator whose role is not 0 or
        /// -1 and who lacks the move operation gets None, and lvwBC_DragOver keeps that effect, so
        /// no drop happens.
        /// </summary>
        private void lvwBC_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
        {
            try
            {
                // Select() gives the list focus as soon as a drag enters it.
                lvwBC.Select();
                if (comn.config.g_INTUSERROLE != (int)cls.operations.USERROLE.ADMINISTRAOR & comn.config.g_INTUSERROLE != -1)
                {
                    var objOps = new cls.operations();
                    // On refusal this returns before objOps is dropped, leaving it for garbage
                    // collection.
                    if (!objOps.allowOperation(comn.config.g_INTOPERATOR, cls.operations.g_BConsoleOps.isMove))
                    {
                        e.Effect = System.Windows.Forms.DragDropEffects.None;
                        return;
                    }
                    objOps = null;
                }
                // Both accepted formats map to Move; any other data gets None.
                if (e.Data.GetDataPresent("System.Windows.Forms.TreeNode", true))
                    e.Effect = System.Windows.Forms.DragDropEffects.Move;
                else if (e.Data.GetDataPresent("System.Windows.Forms.ListViewItem()", true))
                    e.Effect = System.Windows.Forms.DragDropEffects.Move;
                else
                    e.Effect = System.Windows.Forms.DragDropEffects.None;
            }
            catch (System.Exception ex)
            {
                // Failures are only logged, and e.Effect keeps whatever value it had.
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
            }
        }

        /// <summary>
        /// Tracks the hover target during a drag. For a list payload it highlights a group under
        /// the pointer and clears the highlight on items the pointer leaves, keeping the last
        /// hovered item in myitem between calls.
        /// </summary>
        private void lvwBC_DragOver(object sender, System.Windows.Forms.DragEventArgs e)
        {
            try
            {
                // A None effect set by lvwBC_DragEnter is final, so refused drags get no hover
                // highlighting.
                if (e.Effect == System.Windows.Forms.DragDropEffects.None)
                    return;
                if (!((e.Data.GetDataPresent("System.Windows.Forms.TreeNode", true) | e.Data.GetDataPresent("System.Windows.Forms.ListViewItem()", true))))
                    return;
                var lvw = (System.Windows.Forms.ListView)sender;
                var p = lvw.PointToClient(new System.Drawing.Point(e.X, e.Y));
                System.Windows.Forms.ListViewItem item;
                item = lvw.GetItemAt(p.X, p.Y);
                // TreeNode payloads always keep Move over the list, and the hovered item is just
                // deselected.
                if (e.Data.GetDataPresent("System.Windows.Forms.TreeNode", true))
                {
                    e.Effect = System.Windows.Forms.DragDropEffects.Move;
                    if (item != null)
                        item.Selected = false;
                }
                else
                {
                    // The dragged array is read on every call so dragged items can be told apart
                    // from hover targets.
                    System.Windows.Forms.ListViewItem[] dragged = (System.Windows.Forms.ListViewItem[])e.Data.GetData("System.Windows.Forms.ListViewItem()");
                    // Over empty space only myitem's highlight is cleared, and myitem itself is
                    // not reset.
                    if (item != null)
                    {
                        // A hovered group is selected to mark it as the drop target. Any other
                        // hovered item is deselected unless it is being dragged, because dragged
                        // items must keep their selection.
                        if (item.ImageIndex == 1)
                            item.Selected = true;
                        else if (ListViewArrayContains(dragged, item) == -1)
                            item.Selected = false;
                        // When the pointer reaches a new item, the previous one is deselected
                        // unless it is dragged, and then myitem holds the new item. Example:
                        // dragging A over group G and then over computer C selects G, then clears
                        // both G and C once the pointer is on C.
                        if (myitem != item)
                        {
                            if (myitem != null && ListViewArrayContains(dragged, myitem) == -1)
                                myitem.Selected = false;
                            myitem = item;
                        }
                    }
                    else if (myitem != null && ListViewArrayContains(dragged, myitem) == -1)
                        myitem.Selected = false;
                }
            }

            catch (System.Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Returns 1 when myItem appears in lstItems by reference and -1 otherwise. The result is
        /// not an index, so callers only compare it with -1. An empty array gives -1, and a null
        /// array throws inside the try, is logged, and also gives -1.
        /// </summary>
        private int ListViewArrayContains(System.Windows.Forms.ListViewItem[] lstItems, System.Windows.Forms.ListViewItem myItem)
        {
            int i = 0;
            int reti = -1;

            try
            {
                // The loop stops at the first match, so duplicates in the array make no
                // difference.
                for (i = 0; i <= lstItems.Length - 1; i++)
                {
                    if (lstItems[i] == myItem)
                    {
                        reti = 1;
                        break;
                    }
                }
            }

            catch (System.Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
            }
            return reti;
        }

        /// <summary>
        /// While the effect is Move, the drag shows Cur2, the cursor built from the dragged item's
        /// image in lvwBC_ItemDrag; any other effect falls back to the system cursors.
        /// </summary>
        private void lvwBC_GiveFeedback(object sender, System.Windows.Forms.GiveFeedbackEventArgs e)
        {
            try
            {
                if (e.Effect == System.Windows.Forms.DragDropEffects.Move)
                {
                    e.UseDefaultCursors = false;
                    System.Windows.Forms.Cursor.Current = Cur2;
                }
                else
                    e.UseDefaultCursors = true;
            }
            catch (System.Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
            }
        }

        /// <summary>
        /// Chooses the list's menu for a right click as lvwBC_MouseUp does (a row: cmnuContext, empty space:
        /// cmnuLvw), before the menu opens: Mono shows ContextMenuStrip before it raises MouseUp.
        /// </summary>
        private void lvwBC_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            if (e.Button == System.Windows.Forms.MouseButtons.Right && ActiveControl == lvwBC)
                lvwBC.ContextMenuStrip = lvwBC.GetItemAt(e.X, e.Y) != null ? cmnuContext : cmnuLvw;
        }

        /// <summary>
        /// Keeps focus in line with the selection after a click, so context menus and commands act
        /// on a selected item. The finally block calls showToolbarItems after every click, even one
        /// that failed.
        /// </summary>
        private void lvwBC_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            try
            {
                // Nothing is done unless lvwBC is the form's active control.
                if (ActiveControl.Name == "lvwBC")
                {
                    var lvwSender = (System.Windows.Forms.ListView)sender;

                    // e.X and e.Y are already client coordinates here, so unlike in the drag
                    // handlers no conversion is needed.
                    var p = new System.Drawing.Point(e.X, e.Y);
                    System.Windows.Forms.ListViewItem myItem;
                    myItem = lvwSender.GetItemAt(p.X, p.Y);

                    if (e.Button == System.Windows.Forms.MouseButtons.Right)
                    {
                        // A right click on an item selects and focuses it, refreshes the toolbar
                        // and attaches cmnuContext. DoEvents lets pending messages run before the
                        // menu is attached.
                        if (myItem != null)
                        {
                            myItem.Selected = true;
                            myItem.Focused = true;
                            showToolbarItems();
                            System.Windows.Forms.Application.DoEvents();
                            lvwBC.ContextMenuStrip = cmnuContext;
                        }
                        else if (lvwBC.SelectedItems.Count > 0)
                        {
                            // A right click on empty space with a selection moves focus to the
                            // first selected item when the focused item is missing or not
                            // selected. cmnuContext is then shown at that item's label, and
                            // ContextMenuStrip is cleared, so the menu appears only through this
                            // explicit call.
                            if (lvwBC.FocusedItem == null)
                                lvwBC.SelectedItems[0].Focused = true;
                            else if (!(lvwBC.SelectedItems.Contains(lvwBC.FocusedItem)))
                                lvwBC.SelectedItems[0].Focused = true;
                            cmnuContext.Show(lvwBC, lvwBC.FocusedItem.GetBounds(System.Windows.Forms.ItemBoundsPortion.Label).Location);
                            lvwBC.ContextMenuStrip = null;
                        }
                        else
                        {
                            // A right click on empty space with nothing selected clears focus and
                            // attaches cmnuLvw instead of the item menu.
                            if (lvwBC.FocusedItem != null)
                                lvwBC.FocusedItem.Focused = false;
                            if (lvwBC.SelectedItems.Count > 0)
                                lvwBC.SelectedItems.Clear();
                            lvwBC.ContextMenuStrip = cmnuLvw;
                        }
                    }
                    else if (e.Button == System.Windows.Forms.MouseButtons.Left)
                    {
                        // A left click keeps the focused item inside the selection. If items are
                        // selected and focus is missing or outside them, the first selected item
                        // takes focus; a click on empty space with nothing selected removes focus.
                        if (myItem == null)
                        {
                            if (lvwBC.SelectedItems.Count > 0)
                            {
                                if (lvwBC.FocusedItem == null)
                                    lvwBC.SelectedItems[0].Focused = true;
                                else if (!(lvwBC.SelectedItems.Contains(lvwBC.FocusedItem)))
                                    lvwBC.SelectedItems[0].Focused = true;
                            }
                            else if (lvwBC.FocusedItem != null)
                                lvwBC.FocusedItem.Focused = false;
                        }
                        else if (lvwBC.SelectedItems.Count > 0)
                        {
                            if (lvwBC.FocusedItem == null)
                                lvwBC.SelectedItems[0].Focused = true;
                            else if (!(lvwBC.SelectedItems.Contains(lvwBC.FocusedItem)))
                                lvwBC.SelectedItems[0].Focused = true;
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                if (System.Runtime.InteropServices.Marshal.GetHRForException(ex) == -2147467262)
                {
                    System.Windows.Forms.MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                    menuRefresh();
                }
                else
                    System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
            finally
            {
                // The toolbar is refreshed here even when an error was shown, so its state follows
                // the final selection.
                try
                {
                    showToolbarItems();
                }
                catch (System.Exception ex)
                {
                    comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                }
            }
        }

        /// <summary>
        /// Starts a list drag. It builds a cursor from the dragged item's image, checks the move
        /// permission for role 1, then calls DoDragDrop, which returns only after the drop or a
        /// cancel.
        /// </summary>
        private void lvwBC_ItemDrag(object sender, System.Windows.Forms.ItemDragEventArgs e)
        {
            cls.operations objOps = null;
            try
            {
                var item = (System.Windows.Forms.ListViewItem)e.Item;
                // The whole selection is dragged, not only e.Item; e.Item only supplies the cursor
                // image.
                var selItems = new System.Windows.Forms.ListViewItem[lvwBC.SelectedItems.Count];
                int i = 0;
                foreach (System.Windows.Forms.ListViewItem selItem in lvwBC.SelectedItems)
                {
                    selItems[i] = selItem;
                    i += 1;
                }

                System.Windows.Forms.ImageList ils;
                {
                    // The image list follows the current view and mode, so the cursor shows the
                    // same picture as the item: large images for LargeIcon and small images for
                    // every other view.
                    if (lvwBC.View == System.Windows.Forms.View.LargeIcon)
                    {
                        if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                            ils = ilsUserLarge;
                        else
                            ils = ilsLvwLarge;
                    }
                    else if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                        ils = ilsUserSmall;
                    else
                        ils = ilsLvwSmall;

                    // The image becomes an icon handle and then the Cur2 cursor that
                    // lvwBC_GiveFeedback shows. lvwBC_DragDrop destroys Cur2's handle when the
                    // drop completes.
                    var bmp = (System.Drawing.Bitmap)ils.Images[item.ImageIndex];
                    var icon = System.Drawing.Icon.FromHandle(bmp.GetHicon());
                    Cur2 = new System.Windows.Forms.Cursor(icon.Handle);
                    icon = null;
                    // Only role 1 needs the move operation here. Returning before DoDragDrop means
                    // no drag starts, though Cur2 has already been built.
                    if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                    {
                        objOps = new cls.operations();
                        if (!objOps.allowOperation(comn.config.g_INTOPERATOR, cls.operations.g_BConsoleOps.isMove))
                            return;
                    }
                    // The data object carries the selected items under the custom format name that
                    // lvwBC_DragEnter, lvwBC_DragOver and lvwBC_DragDrop test for.
                    lvwBC.DoDragDrop(new System.Windows.Forms.DataObject("System.Windows.Forms.ListViewItem()", selItems), System.Windows.Forms.DragDropEffects.Move);
                }
            }

            catch (System.Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
            finally
            {
                objOps = null;
                // The drag has ended here, so a cursor handle still held for it is freed.
                if (Cur2 != null)
                {
                    DestroyIcon(Cur2.Handle);
                    Cur2 = null;
                }
            }
        }

        /// <summary>
        /// Each view command clears the other three modes in the View menu, the toolbar and the
        /// list menu, then checks its own three entries and sets lvwBC.View. The four view handlers
        /// together keep exactly one trio checked.
        /// </summary>
        public void mnuViewLarge_Click(object sender, System.EventArgs e)
        {
            mnuViewSmall.Checked = false;
            mnuToolSmall.Checked = false;
            mnuListSmall.Checked = false;
            mnuViewList.Checked = false;
            mnuListList.Checked = false;
            mnuToolList.Checked = false;
            mnuViewDetails.Checked = false;
            mnuListDetails.Checked = false;
            mnuToolDetails.Checked = false;
            mnuViewLarge.Checked = true;
            mnuListLarge.Checked = true;
            mnuToolLarge.Checked = true;
            lvwBC.View = System.Windows.Forms.View.LargeIcon;
        }

        public void mnuViewSmall_Click(object sender, System.EventArgs e)
        {
            mnuViewLarge.Checked = false;
            mnuToolLarge.Checked = false;
            mnuListLarge.Checked = false;
            mnuViewList.Checked = false;
            mnuToolList.Checked = false;
            mnuListList.Checked = false;
            mnuViewDetails.Checked = false;
            mnuToolDetails.Checked = false;
            mnuListDetails.Checked = false;
            mnuViewSmall.Checked = true;
            mnuToolSmall.Checked = true;
            mnuListSmall.Checked = true;
            lvwBC.View = System.Windows.Forms.View.SmallIcon;
        }

        public void mnuViewList_Click(object sender, System.EventArgs e)
        {
            mnuViewSmall.Checked = false;
            mnuToolSmall.Checked = false;
            mnuListSmall.Checked = false;
            mnuViewDetails.Checked = false;
            mnuToolDetails.Checked = false;
            mnuListDetails.Checked = false;
            mnuViewLarge.Checked = false;
            mnuToolLarge.Checked = false;
            mnuListLarge.Checked = false;
            mnuViewList.Checked = true;
            mnuToolList.Checked = true;
            mnuListList.Checked = true;
            lvwBC.View = System.Windows.Forms.View.List;
        }

        public void mnuViewDetails_Click(object sender, System.EventArgs e)
        {
            mnuViewSmall.Checked = false;
            mnuToolSmall.Checked = false;
            mnuListSmall.Checked = false;
            mnuViewLarge.Checked = false;
            mnuToolLarge.Checked = false;
            mnuListLarge.Checked = false;
            mnuViewList.Checked = false;
            mnuToolList.Checked = false;
            mnuListList.Checked = false;
            mnuViewDetails.Checked = true;
            mnuToolDetails.Checked = true;
            mnuListDetails.Checked = true;
            lvwBC.View = System.Windows.Forms.View.Details;
        }

        /// <summary>
        /// The toolbar view buttons reuse the View menu handlers, so all three sets of check marks
        /// stay in step.
        /// </summary>
        private void mnuToolLarge_Click(object sender, System.EventArgs e)
        {
            mnuViewLarge_Click(sender, e);
        }

        private void mnuToolSmall_Click(object sender, System.EventArgs e)
        {
            mnuViewSmall_Click(sender, e);
        }

        private void mnuToolList_Click(object sender, System.EventArgs e)
        {
            mnuViewList_Click(sender, e);
        }

        private void mnuToolDetails_Click(object sender, System.EventArgs e)
        {
            mnuViewDetails_Click(sender, e);
        }

        #region "Rename"

        /// <summary>
        /// The rename commands from the File menu, the toolbar and the context menu all run
        /// editAGroup with the same error handling, including the removed-object prompt that calls
        /// menuRefresh.
        /// </summary>
        private void mnuFileRename_Click(object sender, System.EventArgs e)
        {
            try
            {
                editAGroup();
            }
            catch (System.Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                if (System.Runtime.InteropServices.Marshal.GetHRForException(ex) == -2147467262)
                {
                    System.Windows.Forms.MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                    menuRefresh();
                }
                else
                    System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        private void toolRename_Click(object sender, System.EventArgs e)
        {
            try
            {
                editAGroup();
            }
            catch (System.Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                if (System.Runtime.InteropServices.Marshal.GetHRForException(ex) == -2147467262)
                {
                    System.Windows.Forms.MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                    menuRefresh();
                }
                else
                    System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        private void mnuRename_Click(object sender, System.EventArgs e)
        {
            try
            {
                editAGroup();
            }
            catch (System.Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                if (System.Runtime.InteropServices.Marshal.GetHRForException(ex) == -2147467262)
                {
                    System.Windows.Forms.MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                    menuRefresh();
                }
                else
                    System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        #endregion

        #region "Add New Group"

        /// <summary>
        /// Every add-group command runs addNewGroup. The context menu and File menu versions show
        /// errors with a warning icon; the toolbar and tree-menu versions use an error icon.
        /// </summary>
        private void mnuAdd_Click(object sender, System.EventArgs e)
        {
            try
            {
                addNewGroup();
            }
            catch (System.Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
            }
        }

        private void mnuFileAddNew_Click(object sender, System.EventArgs e)
        {
            try
            {
                addNewGroup();
            }
            catch (System.Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
            }
        }

        private void toolAddNew_Click(object sender, System.EventArgs e)
        {
            try
            {
                addNewGroup();
            }
            catch (System.Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        private void mnuTreeAddNew_Click(object sender, System.EventArgs e)
        {
            try
            {
                addNewGroup();
            }
            catch (System.Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        #endregion
    }
}
#pragma warning restore 436
#pragma warning restore 612, 618
