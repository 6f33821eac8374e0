/*
 * Lets the administrator copy chosen setting categories from one source group to any number of
 * destination groups. On load it fills three list views. The first is a fixed list of six setting
 * categories, whose Tag values 1 to 6 pick the copy and notification branch. The other two list
 * the same groups from the database, with each Tag holding the group id. The enabled state of the
 * Copy button doubles as a pending-changes flag: check and selection handlers turn it on, a
 * finished copy turns it off, and the OK and closing handlers read it. The copy runs on the UI
 * thread and pumps input between steps so the progress panel repaints.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Data.Common;

namespace BrowseControl
{
	public partial class frmCopy : System.Windows.Forms.Form
    {
        /// <summary>
        /// Win32 GetInputState returns nonzero when mouse or keyboard input is waiting in the
        /// calling thread's queue.
        /// </summary>
        [DllImport("user32", CharSet = System.Runtime.InteropServices.CharSet.Ansi, SetLastError = true, ExactSpelling = true)]
        private static extern int GetInputState();

        /// <summary>
        /// Calls Application.DoEvents only when input is pending and reports whether it did; the
        /// copy loop calls this between steps so the window keeps responding. Errors are logged and
        /// then rethrown to the caller.
        /// </summary>
        public bool checkInput()
        {
            try
            {
		        if (GetInputState() != 0) 
                {
			        Application.DoEvents();
			        return true;
		        }
		        else
                {
		        return false;
                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile((Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace), comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }		            
        
        /// <summary>
        /// Group id to preselect as the source. It must be set before the form loads, because the
        /// load path reads it to pick the source row and to precheck URL Filter. Zero means no
        /// preselection.
        /// </summary>
        public int m_intSourceGroup = 0;

		public frmCopy()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Load errors are logged and shown rather than rethrown, so the dialog still opens with
		/// whatever lists were filled.
		/// </summary>
		private void frmCopy_Load(System.Object sender, System.EventArgs e)
		{
            try
            {
                fillSetting();

                // Role 1 sees only the groups returned for the current operator; any other role
                // sees every group.
                if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                {
                    fillSourceAndDestinationOfUser(1);
                }
                else
                {
                    fillSourceAndDestination();
                }

                // Disabled after the lists are filled, which undoes any enabling raised by
                // selection or check events during filling. An untouched dialog then closes
                // without the confirmation prompt.
                this.btnCopy.Enabled = false;
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile((Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace), comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }        
		}

        /// <summary>
        /// Builds the fixed category list. Each item's Tag is the category code that btnCopy_Click
        /// branches on, and the second constructor argument is an index into the shared image list.
        /// </summary>
        private void fillSetting()
        {
            System.Windows.Forms.ListViewItem oListItem = null;

            try
            {
                oListItem = new System.Windows.Forms.ListViewItem("Internet Settings", 3);
                oListItem.Tag = 1;
                this.lvwSetting.Items.Add(oListItem);

                oListItem = new System.Windows.Forms.ListViewItem("URL Filter", 5);
                oListItem.Tag = 2;
                // With a preselected source group, URL Filter starts checked.
                if (m_intSourceGroup > 0)
                    oListItem.Checked = true;
                this.lvwSetting.Items.Add(oListItem);

                oListItem = new System.Windows.Forms.ListViewItem("App Blocker", 6);
                oListItem.Tag = 3;
                this.lvwSetting.Items.Add(oListItem);

                oListItem = new System.Windows.Forms.ListViewItem("Group Settings", 7);
                oListItem.Tag = 4;
                this.lvwSetting.Items.Add(oListItem);

                oListItem = new System.Windows.Forms.ListViewItem("Client Settings", 8);
                oListItem.Tag = 5;
                this.lvwSetting.Items.Add(oListItem);

                oListItem = new System.Windows.Forms.ListViewItem("Lock Settings", 4);
                oListItem.Tag = 6;
                this.lvwSetting.Items.Add(oListItem);
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile((Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace), comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }

        /// <summary>
        /// Reads all groups once and adds a separate ListViewItem per row to both the source and
        /// destination lists, because one ListViewItem can belong to only one ListView.
        /// </summary>
        private void fillSourceAndDestination()
        {
            FirebirdSql.Data.FirebirdClient.FbDataReader fbmydb = null;
            System.Windows.Forms.ListViewItem oListItem1 = null;
            System.Windows.Forms.ListViewItem oListItem2 = null;
            try
            {
                fbmydb = comn.config.g_objOptions.getGroups();

                while (fbmydb.Read())
                {
                    int intCurrentGroup = System.Convert.ToInt32(fbmydb["GROUP_ID"]);
                    string strCurrentGroup = fbmydb["GROUP_NAME"].ToString();

                    // Group 1 uses image 11, which the image list names root16.png; every other
                    // group uses image 2.
                    if (intCurrentGroup == 1)
                    {
                        oListItem1 = new System.Windows.Forms.ListViewItem(strCurrentGroup, 11);
                    }
                    else
                    {
                        oListItem1 = new System.Windows.Forms.ListViewItem(strCurrentGroup, 2);
                    }
                    oListItem1.Tag = intCurrentGroup;

                    // Preselects the row matching m_intSourceGroup and focuses the source list so
                    // the highlight shows. No row is preselected when the field is zero or no id
                    // matches.
                    if (m_intSourceGroup > 0)
                    {
                        if (intCurrentGroup == m_intSourceGroup)
                        {
                            oListItem1.Selected = true;
                            oListItem1.Focused = true;
                            this.lvwSource.Select();
                        }
                    }
                    this.lvwSource.Items.Add(oListItem1);

                    if (intCurrentGroup == 1)
                    {
                        oListItem2 = new System.Windows.Forms.ListViewItem(strCurrentGroup, 11);
                    }
                    else
                    {
                        oListItem2 = new System.Windows.Forms.ListViewItem(strCurrentGroup, 2);
                    }
                    oListItem2.Tag = intCurrentGroup;
                    this.lvwDest.Items.Add(oListItem2);
                }
                // Closes the reader as soon as all rows are read; the catch block also closes it,
                // if still open, before rethrowing.
                fbmydb.Close();
                fbmydb = null;
                // Re-sorts by item text; both group lists are set to ascending order in the
                // designer.
                lvwSource.Sort();
                lvwDest.Sort();

                // Narrows the single column from its designed width of 204 to 187 once more than
                // eight groups are listed.
                if (lvwSource.Items.Count > 8)
                    lvwSource.Columns[0].Width = 187;

                if (lvwDest.Items.Count > 8)
                    lvwDest.Columns[0].Width = 187;
            }
            catch (Exception ex)
            {
                // Closes the reader only if it was created and is still open, then logs and
                // rethrows so the Load handler reports the error.
                if (fbmydb != null)
                {
                    if (!fbmydb.IsClosed)
                    {
                        fbmydb.Close();
                    }
                    fbmydb = null;
                }
                comn.clsLogToFile.WriteFile((Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace), comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }

        /// <summary>
        /// Fills the lists the same way as fillSourceAndDestination, but takes its rows from
        /// getGroupsOfUser for the given group and comn.config.g_INTOPERATOR. The Load handler
        /// passes 1. Rows are added only while the parameter is positive, so zero or a negative
        /// value leaves both lists empty.
        /// </summary>
        private void fillSourceAndDestinationOfUser(int intCurrentGroup)
        {
            FirebirdSql.Data.FirebirdClient.FbDataReader fbmydb = null;
            System.Windows.Forms.ListViewItem oListItem1 = null;
            System.Windows.Forms.ListViewItem oListItem2 = null;
            try
            {
                fbmydb = comn.config.g_objOptions.getGroupsOfUser(intCurrentGroup, comn.config.g_INTOPERATOR);

                while (fbmydb.Read())
                {
                    int intGroup = System.Convert.ToInt32(fbmydb["GROUP_ID"]);
                    string strGroup = fbmydb["GROUP_NAME"].ToString();

                    if (intCurrentGroup > 0)
                    {
                        if (intGroup == 1)
                        {
                            oListItem1 = new System.Windows.Forms.ListViewItem(strGroup, 11);
                        }
                        else
                        {
                            oListItem1 = new System.Windows.Forms.ListViewItem(strGroup, 2);
                        }
                        oListItem1.Tag = intGroup;

                        if (m_intSourceGroup > 0)
                        {
                            if (intGroup == m_intSourceGroup)
                            {
                                oListItem1.Selected = true;
                                oListItem1.Focused = true;
                                this.lvwSource.Select();
                            }
                        }
                        this.lvwSource.Items.Add(oListItem1);                        
                        
                        if (intGroup == 1)
                        {
                            oListItem2 = new System.Windows.Forms.ListViewItem(strGroup, 11);
                        }
                        else
                        {
                            oListItem2 = new System.Windows.Forms.ListViewItem(strGroup, 2);
                        }
                        oListItem2.Tag = intGroup;
                        this.lvwDest.Items.Add(oListItem2);
                    }
                }
                fbmydb.Close();
                fbmydb = null;
                lvwSource.Sort();
                lvwDest.Sort();

                if (lvwSource.Items.Count > 8)
                    lvwSource.Columns[0].Width = 187;

                if (lvwDest.Items.Count > 8)
                    lvwDest.Columns[0].Width = 187;
            }
            catch (Exception ex)
            {
                if (fbmydb != null)
                {
                    if (!fbmydb.IsClosed)
                    {
                        fbmydb.Close();
                    }
                    fbmydb = null;
                }
                comn.clsLogToFile.WriteFile((Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace), comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }

		/// <summary>
		/// Runs only after FormClosing has not cancelled, so the global is cleared only when the
		/// form really closes.
		/// </summary>
		private void frmCopy_FormClosed(System.Object sender, System.Windows.Forms.FormClosedEventArgs e)
		{
            comn.config.g_frmC = null;
		}

		/// <summary>
		/// Errors here are logged and shown; the close then goes ahead unless it was already
		/// cancelled.
		/// </summary>
		private void frmCopy_FormClosing(System.Object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
            try
            {
                // A still-enabled Copy button means selections changed after the last successful
                // copy; answering No cancels the close. Closing through OK after a successful copy
                // skips this prompt, because the copy disables the button.
                if (this.btnCopy.Enabled)
                {
                    System.Windows.Forms.DialogResult x = MessageBox.Show("Are you sure you want to quit without copying the settings?", "BrowseControl", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                    if (x == System.Windows.Forms.DialogResult.No)
                    {
                        e.Cancel = true;
                    }
                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile((Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace), comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
            }
		}

		/// <summary>
		/// Checks the three selections first. Then, for every checked destination, it copies each
		/// checked category from the source and sends the matching notification through
		/// comn.config.g_sktConsole. The progress bar advances once per destination. Copies already
		/// made for earlier destinations stay in place if a later step throws. The catch restores
		/// the panels but leaves Copy enabled, so OK will not close the dialog.
		/// </summary>
		private void btnCopy_Click(System.Object sender, System.EventArgs e)
		{
            cls.settings oSetting = new cls.settings();
            int intSourceGroup = 0;

            try
            {
                // Each failed check shows a message, focuses the list to correct and returns with
                // Copy still enabled.
                if (this.lvwSource.SelectedItems.Count == 0)
                {
                    MessageBox.Show("Please select the source group...!", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                    this.lvwSource.Focus();
                    return;
                }

                if (this.lvwSetting.CheckedItems.Count == 0)
                {
                    MessageBox.Show("Please select the setting to copy...!", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                    this.lvwSetting.Focus();
                    return;
                }

                if (this.lvwDest.CheckedItems.Count == 0)
                {
                    MessageBox.Show("Please select the destination group/groups...!", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                    this.lvwDest.Focus();
                    return;
                }

                // Disabling the main panel stops its buttons and lists from starting another copy
                // while checkInput pumps messages.
                this.pnlCopy.Enabled = false;
                this.pnlLoading.Visible = true;

                // The loop runs on the UI thread, so Update makes these controls paint now instead
                // of after the handler returns.
                this.pbrCopy.Update();
                this.lblValue.Update();
                this.lblCopying.Update();
                this.pnlLoading.Update();

                // There is one progress step per destination, whatever the number of categories.
                // The validation above keeps Maximum at least 1, so the percentage division below
                // never divides by zero.
                this.pbrCopy.Minimum = 0;
                this.pbrCopy.Maximum = this.lvwDest.CheckedItems.Count;
                this.pbrCopy.Value = this.pbrCopy.Minimum;

                // MultiSelect is off for the source list, so the first selected item is the only
                // one.
                intSourceGroup = Convert.ToInt32(this.lvwSource.SelectedItems[0].Tag);

                foreach (System.Windows.Forms.ListViewItem t in this.lvwDest.CheckedItems)
                {
                    foreach (System.Windows.Forms.ListViewItem lvItem in this.lvwSetting.CheckedItems)
                    {

                        // Arguments are the category code, the source group id and the destination
                        // group id. The notification below is sent only after this call returns;
                        // if it throws, nothing is sent for this pair.
                        oSetting.CopySetting(Convert.ToInt32(lvItem.Tag), intSourceGroup, Convert.ToInt32(t.Tag));

                        // Each category code picks which data builder feeds the notification,
                        // always for the destination group id. Code 3 sends two messages, the
                        // blocked program list and its schedule.
                        if (Convert.ToInt32(lvItem.Tag) == 1)
                        {
                            comn.func.Send(comn.config.g_sktConsole, cls.dataProcess.getScheduleData(t.Tag.ToString(), "0"));
                        }
                        else if (Convert.ToInt32(lvItem.Tag) == 2)
                        {
                            comn.func.Send(comn.config.g_sktConsole, cls.dataProcess.getCommandData(t.Tag.ToString(), "0", "URL"));
                        }
                        else if (Convert.ToInt32(lvItem.Tag) == 3)
                        {
                            comn.func.Send(comn.config.g_sktConsole, cls.dataProcess.getBlockedProgramListData(t.Tag.ToString(), "0"));
                            comn.func.Send(comn.config.g_sktConsole, cls.dataProcess.getAppScheduleData(t.Tag.ToString(), 0));
                        }
                        else if (Convert.ToInt32(lvItem.Tag) == 4)
                        {
                            comn.func.Send(comn.config.g_sktConsole, cls.dataProcess.getSettingsData(t.Tag.ToString(), "0"));
                        }
                        else if (Convert.ToInt32(lvItem.Tag) == 5)
                        {
                            comn.func.Send(comn.config.g_sktConsole, cls.dataProcess.getClientSettingsData(t.Tag.ToString(), "0", ""));
                        }
                        else if (Convert.ToInt32(lvItem.Tag) == 6)
                        {
                            comn.func.Send(comn.config.g_sktConsole, cls.dataProcess.getLockData("LCK", t.Tag.ToString(), "0"));
                        }
                        // Handles pending input after every category, so clicks and repaints are
                        // processed during long copies.
                        checkInput();
                    }


                    this.pbrCopy.Value = this.pbrCopy.Value + 1;
                    // Integer percentage of destinations done; with 3 destinations the label reads
                    // 33%, 66% and then 100%.
                    this.lblValue.Text = Convert.ToInt32((this.pbrCopy.Value * 100) / this.pbrCopy.Maximum) + "%";
                    this.lblCopying.Update();
                    this.pbrCopy.Update();
                    this.lblValue.Update();

                    checkInput();
                }

                this.pbrCopy.Value = this.pbrCopy.Maximum;
                MessageBox.Show("Settings successfully copied.", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);

                this.pnlLoading.Visible = false;
                this.pnlCopy.Enabled = true;
                // Disabling Copy marks the copy as done, so OK closes without copying again and
                // closing no longer prompts.
                this.btnCopy.Enabled = false;
            }
            catch (Exception ex)
            {
                // Restores the dialog for another attempt; Copy stays enabled.
                this.pnlLoading.Visible = false;
                this.pnlCopy.Enabled = true;
                comn.clsLogToFile.WriteFile((Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace), comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
            }
            finally
            {
                if (oSetting != null)
                    oSetting = null;
            }
		}

        /// <summary>
        /// Gives the newly selected source a distinct icon, removes it from the checked
        /// destinations and enables Copy. Nothing happens while the selection is empty, for example
        /// when the previous item is deselected.
        /// </summary>
        private void lvwSource_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            try
            {
                if (lvwSource.SelectedItems.Count > 0)
                {
                    // Resets every group except group 1 to image 2, so only one row shows image 9;
                    // group 1 keeps its own icon even when selected.
                    foreach (ListViewItem t in this.lvwSource.Items)
                    {
                        if (Convert.ToInt32(t.Tag) != 1)
                        {
                            t.ImageIndex = 2;
                        }
                    }

                    if (Convert.ToInt32(this.lvwSource.SelectedItems[0].Tag) != 1)
                    {
                        this.lvwSource.SelectedItems[0].ImageIndex = 9;
                    }

                    int intGroup = Convert.ToInt32(this.lvwSource.SelectedItems[0].Tag);

                    // Unchecking here raises lvwDest_ItemCheck, which also clears the "Select all
                    // groups" box.
                    foreach (ListViewItem t in this.lvwDest.CheckedItems)
                    {
                        if (Convert.ToInt32(t.Tag) == intGroup)
                        {
                            t.Checked = false;
                        }
                    }

                    // Choosing a source alone counts as a pending change.
                    this.btnCopy.Enabled = true;
                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile((Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace), comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Forces the new value to Unchecked for the row matching the selected source, so a group
        /// is never its own destination while a source is selected. Unchecking any row clears
        /// "Select all groups". Copy is enabled only when a source is selected and the row is not
        /// that source.
        /// </summary>
        private void lvwDest_ItemCheck(object sender, System.Windows.Forms.ItemCheckEventArgs e)
        {
            try
            {
                // CheckState.Unchecked has the value 0.
                if (Convert.ToInt32(e.NewValue) == 0)
                {
                    this.chKAll.Checked = false;
                }

                if (this.lvwSource.SelectedItems.Count > 0)
                {
                    if (Convert.ToInt32(this.lvwDest.Items[e.Index].Tag) == Convert.ToInt32(this.lvwSource.SelectedItems[0].Tag))
                    {
                        e.NewValue = System.Windows.Forms.CheckState.Unchecked;
                    }
                    else
                    {
                        this.btnCopy.Enabled = true;
                    }
                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile((Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace), comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
            }
        }

        private void ChkAllSettings_CheckedChanged(object sender, System.EventArgs e)
        {
        }

        /// <summary>
        /// Positions the help using the form's top-left corner plus the link's offset, 30 pixels
        /// lower.
        /// </summary>
        private void lnkHelp_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            System.Drawing.Point p = this.Location;
            comn.func.showHelp(p.X + this.lnkHelp.Location.X, this.Location.Y + this.lnkHelp.Location.Y + 30, this);
        }

        /// <summary>
        /// If changes are pending, runs the copy first. The dialog closes only when Copy ends up
        /// disabled, so failed validation or a thrown copy keeps it open. With nothing pending it
        /// closes directly.
        /// </summary>
        private void btnOK_Click(object sender, System.EventArgs e)
        {
            if (this.btnCopy.Enabled)
            {
                btnCopy_Click(sender, e);
            }

            if (this.btnCopy.Enabled == false)            
                this.Close();
        }
        
        /// <summary>
        /// Any category check change enables Copy, even with no source selected; btnCopy_Click then
        /// checks the selections. Unchecking a category clears "Select all settings".
        /// </summary>
        private void lvwSetting_ItemCheck(object sender, ItemCheckEventArgs e)
        {
                if (Convert.ToInt32(e.NewValue) == 0)
                {
                    this.ChkAllSettings.Checked = false;
                }

                this.btnCopy.Enabled = true;
        }

        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// KeyPreview is set in the designer, so Escape reaches the form even when a child control
        /// has focus. Close still goes through the FormClosing prompt.
        /// </summary>
        private void frmCopy_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                this.Close();
            }
        }

        /// <summary>
        /// Applies the box's state to every category item. This is done on key and mouse release
        /// rather than in the empty CheckedChanged handler. That way, when lvwSetting_ItemCheck
        /// clears the box in code, the items are not all cleared with it.
        /// </summary>
        private void ChkAllSettings_KeyUp(object sender, KeyEventArgs e)
        {
            try
            {
                // Key value 9 is Keys.Tab. Tabbing onto the box raises KeyUp on it, and skipping
                // Tab keeps that from reapplying the box's state to the items.
                if (e.KeyValue != 9)
                {
                    if (this.ChkAllSettings.Checked)
                    {
                        foreach (ListViewItem t in this.lvwSetting.Items)
                        {
                            t.Checked = true;
                        }
                    }
                    else
                    {
                        foreach (ListViewItem t in this.lvwSetting.Items)
                        {
                            t.Checked = false;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile((Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace), comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// By the time MouseUp fires, the click has already toggled Checked, so the items get the
        /// box's new state. Each item change raises lvwSetting_ItemCheck, which enables Copy.
        /// </summary>
        private void ChkAllSettings_MouseUp(object sender, MouseEventArgs e)
        {
            try
            {
                if (this.ChkAllSettings.Checked)
                {
                    foreach (ListViewItem t in this.lvwSetting.Items)
                    {
                        t.Checked = true;
                    }
                }
                else
                {
                    foreach (ListViewItem t in this.lvwSetting.Items)
                    {
                        t.Checked = false;
                    }
                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile((Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace), comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Same pattern for the destination groups. Each item change runs lvwDest_ItemCheck, so
        /// checking all still leaves the selected source group unchecked.
        /// </summary>
        private void chKAll_KeyUp(object sender, KeyEventArgs e)
        {
            try
            {
                if (e.KeyValue != 9)
                {
                    if (this.chKAll.Checked)
                    {
                        foreach (ListViewItem t in this.lvwDest.Items)
                        {
                            t.Checked = true;
                        }
                    }
                    else
                    {
                        foreach (ListViewItem t in this.lvwDest.Items)
                        {
                            t.Checked = false;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile((Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace), comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Mouse counterpart of chKAll_KeyUp; it reads Checked after the click has toggled it.
        /// </summary>
        private void chKAll_MouseUp(object sender, MouseEventArgs e)
        {
            try
            {
                if (this.chKAll.Checked)
                {
                    foreach (ListViewItem t in this.lvwDest.Items)
                    {
                        t.Checked = true;
                    }
                }
                else
                {
                    foreach (ListViewItem t in this.lvwDest.Items)
                    {
                        t.Checked = false;
                    }
                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile((Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace), comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        private void chKAll_CheckedChanged(object sender, System.EventArgs e)
        {
        }
    }
}
