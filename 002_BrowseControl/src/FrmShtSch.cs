/*
 * Reads one group's stored schedules into the list view on load and lets the user add, remove or
 * clear daily and weekly shutdown and boot entries in that list only. Nothing reaches the store
 * until Apply, which hands the whole list view to m_objSch.ApplyScheduler and, when the scheduler
 * is on, sends the refreshed schedule data to the console socket; the enable button separately
 * flips the stored scheduler state. Weekday sets travel as a seven-bit mask, Sunday 1 through
 * Saturday 64, kept in each item's Tag, and the caption of btnEnable doubles as the form's record
 * of whether the scheduler is on. The add panel starts collapsed, with the bottom buttons and form
 * height shifted by a fixed offset until btnAdd opens it.
 */
using System.Windows.Forms;
using System;
using System.Runtime.InteropServices;
using BrowseControl.comn;
using BrowseControl.cls;
using Microsoft.VisualBasic;
using System.Drawing;
using System.Data.Common;
using FirebirdSql.Data.FirebirdClient;
///-----------------------------------------------------------------------------
///<Description>
///	This form is for Scheduling the Machine Shutdown
///</Description>

namespace BrowseControl
{
    public partial class frmShtSch : Form
    {
        /// <summary>
        /// Width of the days column once more than five items are listed; 17 pixels narrower than
        /// m_lstNorColnWidth.
        /// </summary>
        public int m_lstAdjColnWidth = 299;   //-- Column width when more than 5 schedules are there
        /// <summary>
        /// Days column width used with few items and after Clear; it equals the width set in the
        /// designer.
        /// </summary>
        public int m_lstNorColnWidth = 316;

        /// <summary>
        /// Group whose schedules are shown; Load, Apply and Enable all pass it to m_objSch and to
        /// the console messages, so it has to hold the target group before the form loads.
        /// </summary>
        public int m_intSchGroup = 0;
        /// <summary>
        /// Store accessor for schedules and scheduler state; it also supplies the daily and weekly
        /// code constants that Schedules compares each row against.
        /// </summary>
        public BrowseControl.cls.schShtSettings m_objSch = new BrowseControl.cls.schShtSettings();
        /// <summary>
        /// Vertical shift in pixels for the bottom buttons and the form height when the add panel
        /// is collapsed or opened; every AdjustButton must be matched by exactly one ClearPosButton
        /// or the buttons drift by this amount.
        /// </summary>
        public short m_intButtonPositionY = 120;
        /// <summary>
        /// Holds the culture's short time pattern, used both to display times and to build the
        /// strings the duplicate check compares.
        /// </summary>
        private string m_strLocalDateFormat = null;
        /// <summary>
        /// Set after the first activation so that btnAdd receives focus only once.
        /// </summary>
        private bool blnAct;

        public frmShtSch()
        {
            InitializeComponent();
        }

        private void frmShtSch_Load(object sender, System.EventArgs e)
        {
            // Failures from Schedules and scheduleButton are rethrown by them and handled in the
            // catch below.
            try
            {
                //--- Call the function to get the Date Time format as set in the Control panel --------
                m_strLocalDateFormat = config.g_cLOCALCULTURE.DateTimeFormat.ShortTimePattern;

                //Populate schedules if there.
                Schedules();
                //Set the apply button and enable button state 
                scheduleButton();
                //Disable the Shutdown scheduler enable button if no schedule set.
                if (lvwSchedule.Items.Count == 0)
                {
                    btnEnable.Enabled = false;
                }
                if (lvwSchedule.Items.Count > 5)
                {
                    // Example: six stored schedules narrow the days column from 316 to 299 pixels.
                    lvwSchedule.Columns[3].Width = m_lstAdjColnWidth;
                }
                // Selecting Daily raises cmbSchedule_SelectedIndexChanged, which shows the daily
                // info box and hides the weekday check boxes.
                cmbSchedule.SelectedItem = "Daily";
                cmbType.SelectedItem = "Shutdown";
                dtpTime.CustomFormat = m_strLocalDateFormat;
                // The picker shows only the time portion because its custom format is set to the
                // short time pattern just above.
                dtpTime.Value = DateTime.Now;
                // Collapses the add panel; together with the button shifts and the height
                // reduction below, this hides the editor area until btnAdd reopens it.
                PanelAdd.Height = 0;
                PanelAdd.Enabled = false;

                AdjustButton(btnOK);
                AdjustButton(btnCancel);
                AdjustButton(btnApply);
                AdjustButton(btnEnable);
                AdjustButton(lnkHelp);
                // Shrinks the form by the same amount the buttons moved up, so they keep their
                // distance from the bottom edge.
                this.Height = this.Height - m_intButtonPositionY;

            }
            catch (Exception exp)
            {
                ///To get the hrCode associated with the exception.
                comn.clsLogToFile.WriteFile("" + Marshal.GetHRForException(exp) + ": " + exp.Message + System.Environment.NewLine + exp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);

                // This HRESULT is the one the code treats as the group having been removed
                // elsewhere; the form then closes instead of showing the raw message.
                if (Marshal.GetHRForException(exp) == -2147467262)
                {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Please refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    this.Close();
                }
                else
                {
                    MessageBox.Show(exp.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
        }

        /// <summary>
        /// Control event handler for OK button
        /// Start by applying the settings, followed by closing the form
        /// </summary>
        private void btnOK_Click(object sender, System.EventArgs e)
        {

            // Apply disables btnApply as its first step and re-enables it when the apply fails,
            // so the test below closes the form only after a successful apply.
            if (btnApply.Enabled == true)
            {
                btnApply_Click(sender, e);
            }
            if (btnApply.Enabled == false)
            {
                this.Close();
            }
        }

        /// <summary>
        /// Tasks to be done:
        /// Enable (or disable) the Shutdown Scheduler button
        /// Set the Shutdown Scheduler Enabled button caption based on the scheduler state
        /// </summary>
        private void scheduleButton()
        {
            // Derives btnEnable's caption and enabled state from the stored scheduler state and
            // the current list count. btnApply_Click and btnEnable_Click compare that caption as
            // the on/off flag, so the exact strings must stay the same across these methods. When
            // the scheduler is off the caption reads Enable, even when the list is empty.
            try
            {
                //If Shutdown scheduler enabled
                if (m_objSch.getShtSchedulerState(m_intSchGroup))
                {
                    // With the scheduler on, the caption reads Disable even when the list is
                    // empty; the button is then greyed out instead.
                    btnEnable.Text = "Disable Sched&uler";
                    if (lvwSchedule.Items.Count == 0)
                    {
                        btnEnable.Enabled = false;
                    }
                    else
                    {
                        btnEnable.Enabled = true;
                    }
                }
                else
                {

                    if (lvwSchedule.Items.Count == 0)
                    {
                        btnEnable.Enabled = false;
                        btnEnable.Text = "Enable Sched&uler";
                    }
                    else
                    {
                        btnEnable.Enabled = true;
                        btnEnable.Text = "Enable Sched&uler";
                    }
                }
            }
            catch (Exception exp)
            {
                ///To get the hrCode associated with the exception.
                comn.clsLogToFile.WriteFile("" + Marshal.GetHRForException(exp) + ": " + exp.Message + System.Environment.NewLine + exp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                // Rethrown so the calling handler decides between the removed-group message and a
                // plain error.
                throw exp;
            }
        }

        //Adjust the button to upward
        public void AdjustButton(Control But)
        {
            Point objPoint = new Point();
            try
            {
                // Moves the control up by m_intButtonPositionY; used on load to pull the bottom
                // row into the space left by the collapsed add panel.
                objPoint = new Point(But.Location.X, (But.Location.Y - m_intButtonPositionY));
                But.Location = objPoint;
            }
            catch (Exception exp)
            {
                ///To get the hrCode associated with the exception.
                comn.clsLogToFile.WriteFile("" + Marshal.GetHRForException(exp) + ": " + exp.Message + System.Environment.NewLine + exp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw exp;
            }
        }

        //Re-adjust the button position
        public void ClearPosButton(Control But)
        {
            Point objPoint = new Point();
            try
            {
                // Reverse of AdjustButton: moves the control down by the same amount when the add
                // panel is reopened.
                objPoint = new Point(But.Location.X, (But.Location.Y + m_intButtonPositionY));
                But.Location = objPoint;
            }
            catch (Exception exp)
            {
                ///To get the hrCode associated with the exception.
                comn.clsLogToFile.WriteFile("" + Marshal.GetHRForException(exp) + ": " + exp.Message + System.Environment.NewLine + exp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw exp;
            }
        }

        private string getWeekDays(int WeeKDaysNo)
        {

            // Turns a weekday mask into day abbreviations, Sunday first, each followed by one
            // space; for example 42 (2 + 8 + 32) gives "Mon Wed Fri ", and 0 gives an empty
            // string. lvwSchedules_Click splits this text back in four-character chunks, so each
            // entry must stay three letters plus a space.
            string structWeekdaysInTextFormat = "";
            try
            {
                // The first test assigns rather than appends because the string is still empty at
                // this point.
                if (Convert.ToBoolean(1 & WeeKDaysNo)) structWeekdaysInTextFormat = "Sun ";
                if (Convert.ToBoolean(2 & WeeKDaysNo)) structWeekdaysInTextFormat += "Mon ";
                if (Convert.ToBoolean(4 & WeeKDaysNo)) structWeekdaysInTextFormat += "Tue ";
                if (Convert.ToBoolean(8 & WeeKDaysNo)) structWeekdaysInTextFormat += "Wed ";
                if (Convert.ToBoolean(16 & WeeKDaysNo)) structWeekdaysInTextFormat += "Thu ";
                if (Convert.ToBoolean(32 & WeeKDaysNo)) structWeekdaysInTextFormat += "Fri ";
                if (Convert.ToBoolean(64 & WeeKDaysNo)) structWeekdaysInTextFormat += "Sat ";
            }
            catch (Exception exp)
            {
                ///To get the hrCode associated with the exception.
                comn.clsLogToFile.WriteFile("" + Marshal.GetHRForException(exp) + ": " + exp.Message + System.Environment.NewLine + exp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw exp;
            }

            return structWeekdaysInTextFormat;
        }

        //Load the schedules for this particular group.
        private void Schedules()
        {
            // Reads the group's stored rows through the reader returned by
            // m_objSch.getShtSchedules and appends one list item per row in reader order. Each
            // item carries the weekday mask in its Tag and sub-items for type, formatted time and
            // day names, the same layout btnAddSchedule_Click builds for new entries.
            FbDataReader objSch = null;
            ListViewItem objItem = null;
            string strType = null;
            string strSchedule = null;
            DateTime objTime = DateTime.MinValue;
            int intDaysofWeek = 0;
            int intSchedule = 0;
            try
            {
                objSch = m_objSch.getShtSchedules(m_intSchGroup);
                while (objSch.Read())
                {
                    //Get the schedule details.
                    if (Convert.ToInt32(objSch["DAILY_WEEKLY"]) == m_objSch.m_cINTDAILYSCH)
                    {
                        strType = "Daily";
                        strSchedule = "";
                        intDaysofWeek = 0;
                    }
                    else if (Convert.ToInt32(objSch["DAILY_WEEKLY"]) == m_objSch.m_cINTWEEKLYSCH)
                    {
                        strType = "Weekly";
                        strSchedule = "";
                        // WEEKDAYS is read only for weekly rows; daily rows carry mask 0, and the
                        // duplicate check does not need it since a daily entry conflicts with any
                        // entry at the same time.
                        intDaysofWeek = Convert.ToInt32(objSch["WEEKDAYS"]);
                        strSchedule = getWeekDays(intDaysofWeek);
                    }
                    // SCHEDULER_TYPE is turned into the Shutdown or Boot text through GetSchType.
                    intSchedule = Convert.ToInt32(objSch["SCHEDULER_TYPE"]);
                    objTime = Convert.ToDateTime(objSch["SCH_TIME"]);
                    //Populate the list view with schedules.
                    objItem = lvwSchedule.Items.Add(strType);
                    objItem.Tag = intDaysofWeek;
                    objItem.SubItems.Add(GetSchType(intSchedule));
                    // The time is kept as text in the short time pattern; IsTimeValid and
                    // lvwSchedules_Click parse it back, so both depend on this same format.
                    objItem.SubItems.Add(Strings.Format(objTime, m_strLocalDateFormat).ToString());
                    objItem.SubItems.Add(strSchedule);
                }
                // The reader is closed here on the normal path and in the catch below on failure.
                objSch.Close();
            }
            catch (Exception exp)
            {
                // Closes the reader if it is still open before the error is logged and rethrown to
                // frmShtSch_Load.
                if ((objSch != null))
                {
                    if ((objSch.IsClosed == false))
                    {
                        objSch.Close();
                    }
                    objSch = null;
                }
                ///To get the hrCode associated with the exception.
                comn.clsLogToFile.WriteFile("" + Marshal.GetHRForException(exp) + ": " + exp.Message + System.Environment.NewLine + exp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw exp;
            }
            finally
            {
                objSch = null;
            }
        }

        //Return the Type of schedule
        private static string GetSchType(int intType)
        {
            // Only code 1 is Shutdown; every other value, including 0, is shown as Boot.
            if (intType == 1)
            {
                return "Shutdown";
            }
            else
            {
                return "Boot";
            }
        }

        ///<Summary>
        ///	Deletes all the records from the Schedule List View
        ///</Summary>
        ///<param name="None">None</param>
        ///<Return>
        ///	None
        ///</Return>
        private void btnClear_Click(System.Object sender, System.EventArgs e)
        {
            DialogResult objResult = default(DialogResult);
            try
            {
                //Clear only if there is something to clear
                if (lvwSchedule.Items.Count > 0)
                {
                    objResult = MessageBox.Show("Are you sure you want to clear all the schedule(s)?", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                    if (objResult == DialogResult.Yes)
                    {
                        // Empties only the list view; the stored schedules change when Apply runs,
                        // which is why Apply is enabled here.
                        lvwSchedule.Items.Clear();
                        dtpTime.Value = DateTime.Now;
                        btnApply.Enabled = true;
                        // With nothing listed there is no scheduler to enable.
                        btnEnable.Enabled = false;
                        // The width is reset only once the list has been cleared.
                        lvwSchedule.Columns[3].Width = m_lstNorColnWidth;
                    }
                }
            }
            catch (Exception exp)
            {
                ///To get the hrCode associated with the exception.
                comn.clsLogToFile.WriteFile("" + Marshal.GetHRForException(exp) + ": " + exp.Message + System.Environment.NewLine + exp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(exp.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        ///<Summary>
        ///	Sends the schedule settings for processing
        ///</Summary>
        ///<param name="None">None</param>
        ///<Return>
        ///	None
        ///</Return>
        private void btnApply_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                // Disabled before the store call; an ordinary failure re-enables it in the catch
                // below, so the changes stay marked as unapplied.
                btnApply.Enabled = false;
                // Hands the whole list view, including each item's Tag mask, to the store for this
                // group.
                m_objSch.ApplyScheduler(lvwSchedule, m_intSchGroup);
                // Only when the caption reads Disable, meaning the scheduler is on, is anything
                // sent to the console, and an empty list first turns the stored scheduler off.
                // Example: scheduler on and list cleared to zero items, so Apply stores the empty
                // list, writes state 0 and sends the schedule data; with the scheduler off nothing
                // is sent.
                if (lvwSchedule.Items.Count == 0 | btnEnable.Text == "Disable Sched&uler")
                {
                    //Check whether the Shutdown scheduler is changing
                    if (btnEnable.Text == "Disable Sched&uler")
                    {
                        if (lvwSchedule.Items.Count == 0)
                        {
                            //Disable the Shutdown Scheduler
                            m_objSch.updateShtScheduler(m_intSchGroup, 0);
                        }
                        //Send the shutdown settings for processing
                        comn.func.Send(comn.config.g_sktConsole, dataProcess.getShtScheduleData(m_intSchGroup.ToString()));
                    }
                }
                //Set the apply button and enable button state based on settings
                scheduleButton();
            }
            catch (Exception exp)
            {
                ///To get the hrCode associated with the exception.
                comn.clsLogToFile.WriteFile("" + Marshal.GetHRForException(exp) + ": " + exp.Message + System.Environment.NewLine + exp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);

                // Same removed-group HRESULT test as in frmShtSch_Load.
                if (Marshal.GetHRForException(exp) == -2147467262)
                {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Please refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    this.Close();
                }
                else
                {
                    btnApply.Enabled = true;
                    MessageBox.Show(exp.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            finally
            {
                // Focus moves to btnEnable whether or not the apply succeeded.
                btnEnable.Focus();
            }
        }

        ///<Summary>
        ///	Sends the schedule apply information for processing
        ///</Summary>
        ///<param name="None">None</param>
        ///<Return>
        ///	None
        ///</Return>
        private void btnEnable_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                // The caption is the only on/off indicator read here; the stored state is not
                // queried again.
                if (btnEnable.Text == "Disable Sched&uler")
                {
                    DialogResult objResult = default(DialogResult);
                    objResult = MessageBox.Show("Are you sure you want to disable the Shutdown scheduler?", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                    if ((objResult == DialogResult.Yes))
                    {
                        //Disable the Shutdown Scheduler
                        m_objSch.updateShtScheduler(m_intSchGroup, 0);
                        //Send the shutdown settings for processing
                        comn.func.Send(comn.config.g_sktConsole, dataProcess.getShtScheduleData(m_intSchGroup.ToString()));
                    }
                    else
                        return;
                    // Reached only after a Yes answer, because No returns above; the finally block
                    // still runs on that return.
                    btnEnable.Text = "Enable Sched&uler";
                }
                else
                {
                    DialogResult objResult = default(DialogResult);
                    objResult = MessageBox.Show("Are you sure you want to enable the Shutdown scheduler?", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                    if (objResult == DialogResult.Yes)
                    {
                        //Enable the Shutdown Scheduler
                        m_objSch.updateShtScheduler(m_intSchGroup, 1);
                        //Send the shutdown settings for processing
                        comn.func.Send(comn.config.g_sktConsole, dataProcess.getShtScheduleData(m_intSchGroup.ToString()));

                        // The caption flips only on Yes, so a No leaves the form's view of the
                        // state unchanged.
                        btnEnable.Text = "Disable Sched&uler";
                    }
                }
            }
            catch (Exception exp)
            {
                ///To get the hrCode associated with the exception.
                comn.clsLogToFile.WriteFile("" + Marshal.GetHRForException(exp) + ": " + exp.Message + System.Environment.NewLine + exp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);

                // A second HRESULT is accepted here besides the one tested elsewhere, and both
                // lead to the removed-group message.
                if (Marshal.GetHRForException(exp) == -2147467262 | Marshal.GetHRForException(exp) == -2147024809)
                {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Please refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    this.Close();
                }
                else
                {
                    // This handler's error message also carries the HRESULT in front of the text.
                    MessageBox.Show("" + Marshal.GetHRForException(exp) + ": " + exp.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            finally
            {
                btnOK.Focus();
            }
        }

        ///<Summary>
        ///	Shows the add panel for adding the schedule settings. Alse hides the other controls, and readjust position
        ///</Summary>
        ///<param name="None">None</param>
        ///<Return>
        ///	None
        ///</Return>
        private void btnAdd_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                // Disabled so the panel can be opened only once; a second run would shift the
                // buttons down again with no matching AdjustButton.
                btnAdd.Enabled = false;
                //Adjust the dialog
                this.Height = this.Height + m_intButtonPositionY;
                PanelAdd.Visible = true;
                PanelAdd.Enabled = true;
                // Restores the designer height of the panel, which Load set to 0.
                PanelAdd.Height = (123);
                ClearPosButton(btnOK);
                ClearPosButton(btnCancel);
                ClearPosButton(btnApply);
                ClearPosButton(btnEnable);
                ClearPosButton(lnkHelp);
            }
            catch (Exception exp)
            {
                ///To get the hrCode associated with the exception.
                comn.clsLogToFile.WriteFile("" + Marshal.GetHRForException(exp) + ": " + exp.Message + System.Environment.NewLine + exp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(exp.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        ///<Summary>
        ///	Deletes the select schedule from the Schedule List
        ///</Summary>
        ///<param name="None">None</param>
        ///<Return>
        ///	None
        ///</Return>
        private void btnDelete_Click(System.Object sender, System.EventArgs e)
        {
            DialogResult objResult = default(DialogResult);
            try
            {
                // Works on every selected item, so Ctrl+A followed by Remove deletes the whole
                // list.
                if (lvwSchedule.SelectedItems.Count == 0)
                {
                    MessageBox.Show("Please select the schedule to be removed...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    lvwSchedule.Focus();
                }
                else
                {
                    objResult = MessageBox.Show("Are you sure you want to remove the schedule(s)?", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                    if (objResult == DialogResult.Yes)
                    {
                        foreach (ListViewItem objItem in lvwSchedule.SelectedItems)
                        {
                            objItem.Remove();
                        }
                        // Clears the weekday boxes so a removed weekly entry's days are not left
                        // checked for the next add.
                        clearAllDays();
                        dtpTime.Value = DateTime.Now;
                        // Only the list changed; Apply must run to store the removal.
                        btnApply.Enabled = true;
                        // Example: removing one of six items leaves five, and the days column
                        // returns to 316 pixels at this threshold.
                        if (lvwSchedule.Items.Count < 6)
                        {
                            lvwSchedule.Columns[3].Width = m_lstNorColnWidth;
                        }
                        if (lvwSchedule.Items.Count == 0)
                        {
                            this.btnEnable.Enabled = false;
                        }
                    }
                }
            }
            catch (Exception exp)
            {
                ///To get the hrCode associated with the exception.
                comn.clsLogToFile.WriteFile("" + Marshal.GetHRForException(exp) + ": " + exp.Message + System.Environment.NewLine + exp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(exp.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        ///<Summary>
        ///	Gets the schedule selected and loads the information to edit
        ///</Summary>
        ///<param name="None">None</param>
        ///<Return>
        ///	None
        ///</Return>
        private void lvwSchedules_Click(System.Object sender, System.EventArgs e)
        {
            // Copies the focused item back into the editors so it can serve as a template for a
            // new entry; the list item itself is not changed.
            ListViewItem objItem = null;
            string strDateTile = null;
            string strDays = null;
            string strCheckboxValue = null;

            //Get the schedule fields.
            try
            {
                // Day boxes are cleared first so a daily item, or a weekly one with fewer days,
                // does not inherit checks from the previous selection.
                clearAllDays();
                if (lvwSchedule.FocusedItem != null)
                {
                    objItem = lvwSchedule.FocusedItem;
                    if (objItem != null)
                    {
                        strDays = objItem.SubItems[3].Text;
                        // Sub-item 1 holds Shutdown or Boot, which match the type combo's items
                        // exactly.
                        cmbType.SelectedItem = (objItem.SubItems[1].Text);
                        if ((objItem.Text == "Daily"))
                        {
                            cmbSchedule.SelectedItem = ("Daily");
                        }
                        else if ((objItem.Text == "Weekly"))
                        {
                            // Selecting Weekly first makes GBweekly visible through the combo's
                            // change handler; checkBoxByName ignores names while that box is
                            // hidden, so this order is required.
                            cmbSchedule.SelectedItem = ("Weekly");
                            // Consumes the day string four characters at a time; for "Mon Wed Fri
                            // " the chunks are "Mon ", "Wed " and "Fri ", and the loop ends when
                            // the string is empty.
                            while (strDays != "")
                            {
                                if (strDays.Length > 0 && strDays.IndexOf(" ") > 0 && strDays.Length >= 4)
                                {
                                    strCheckboxValue = strDays.Substring(0, 4);
                                    checkBoxByName(strCheckboxValue);
                                    strDays = strDays.Remove(0, 4);
                                }
                            }
                        }
                        // Builds today's date plus the stored time text so Convert.ToDateTime
                        // yields a full value the picker accepts; only its time portion is
                        // displayed.
                        strDateTile = (DateTime.Now).ToShortDateString() + " " + (objItem.SubItems[2].Text).Trim();
                        dtpTime.Value = (Convert.ToDateTime(strDateTile));
                    }
                }
            }
            catch (Exception exp)
            {
                ///To get the hrCode associated with the exception.
                comn.clsLogToFile.WriteFile("" + Marshal.GetHRForException(exp) + ": " + exp.Message + System.Environment.NewLine + exp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(exp.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        ///<Summary>
        ///	Checks the week day check box for the given day name
        ///</Summary>
        ///<param name="None">None</param>
        ///<Return>
        ///	None
        ///</Return>
        private void checkBoxByName(string strName)
        {
            try
            {
                // Does nothing while the weekday box is hidden, so daily selections never check
                // days.
                if (GBweekly.Visible)
                {
                    // Trim drops the space that getWeekDays appends, so "Mon " matches "Mon";
                    // unknown names are ignored.
                    switch (strName.Trim())
                    {
                        case "Sun":
                            this.chkSun.Checked = true;
                            break;
                        case "Mon":
                            chkMon.Checked = true;
                            break;
                        case "Tue":
                            chkTue.Checked = true;
                            break;
                        case "Wed":
                            chkWed.Checked = true;
                            break;
                        case "Thu":
                            chkThu.Checked = true;
                            break;
                        case "Fri":
                            chkFri.Checked = true;
                            break;
                        case "Sat":
                            chkSat.Checked = true;
                            break;
                    }
                }
            }
            catch (Exception exp)
            {
                ///To get the hrCode associated with the exception.
                comn.clsLogToFile.WriteFile("" + Marshal.GetHRForException(exp) + ": " + exp.Message + System.Environment.NewLine + exp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw exp;
            }
        }

        ///<Summary>
        ///	Clears all the day selection and set to False, used while editting
        ///</Summary>
        ///<param name="None">None</param>
        ///<Return>
        ///	None
        ///</Return>
        private void clearAllDays()
        {
            try
            {
                // Unchecks every weekday box; called before loading an item into the editors and
                // after removing items.
                chkSun.Checked = false;
                chkMon.Checked = false;
                chkTue.Checked = false;
                chkWed.Checked = false;
                chkThu.Checked = false;
                chkFri.Checked = false;
                chkSat.Checked = false;
            }
            catch (Exception exp)
            {
                ///To get the hrCode associated with the exception.
                comn.clsLogToFile.WriteFile("" + Marshal.GetHRForException(exp) + ": " + exp.Message + System.Environment.NewLine + exp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw exp;
            }
        }

        ///<Summary>
        ///	Selects all items in the Schedule list view while pressing the key Ctrl+A
        ///</Summary>
        ///<param name="None">None</param>
        ///<Return>
        ///	None
        ///</Return>
        private void lvwSchedules_KeyDown(System.Object sender, System.Windows.Forms.KeyEventArgs e)
        {
            try
            {
                // Matches only Ctrl alone with A, because Modifiers must equal Control exactly;
                // Ctrl+Shift+A does not select all.
                if (e.Modifiers == Keys.Control & e.KeyCode == Keys.A)
                {
                    //Select all the items in the list
                    foreach (ListViewItem objItem in lvwSchedule.Items)
                    {
                        objItem.Selected = true;
                    }
                }
            }
            catch (Exception exp)
            {
                ///To get the hrCode associated with the exception.
                comn.clsLogToFile.WriteFile("" + Marshal.GetHRForException(exp) + ": " + exp.Message + System.Environment.NewLine + exp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(exp.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        ///<Summary>
        ///	Uses the Click event of the List, when we use keyboard to change item selection
        ///</Summary>
        ///<param name="None">None</param>
        ///<Return>
        ///	None
        ///</Return>
        private void lvwSchedules_KeyUp(System.Object sender, System.Windows.Forms.KeyEventArgs e)
        {
            System.EventArgs objEventArgs = null;
            try
            {
                // Lets arrow-key moves refresh the editors as a click would; the click handler
                // never reads its EventArgs, so null is passed.
                lvwSchedules_Click(sender, objEventArgs);
            }
            catch (Exception exp)
            {
                ///To get the hrCode associated with the exception.
                comn.clsLogToFile.WriteFile("" + Marshal.GetHRForException(exp) + ": " + exp.Message + System.Environment.NewLine + exp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(exp.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        ///<Summary>
        ///	Prompts to ensure if needs to exit without saving schedule
        ///</Summary>
        ///<param name="None">None</param>
        ///<Return>
        ///	None
        ///</Return>
        private void frmShtSch_FormClosing(object sender, FormClosingEventArgs e)
        {
            DialogResult objResult = default(DialogResult);
            try
            {
                // btnApply being enabled is the form's marker of unapplied list changes; Add,
                // Remove and Clear set it.
                if (btnApply.Enabled == true)
                {
                    objResult = MessageBox.Show("Are you sure you want to quit without applying the changes?", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                    if (objResult == DialogResult.No)
                    {
                        // Cancelling keeps the form open, which also stops Escape and Cancel from
                        // closing it.
                        e.Cancel = true;
                    }
                }
            }
            catch (Exception exp)
            {
                ///To get the hrCode associated with the exception.
                comn.clsLogToFile.WriteFile("" + Marshal.GetHRForException(exp) + ": " + exp.Message + System.Environment.NewLine + exp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(exp.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        ///<Summary>
        ///	Event when we press the Escape key , the schdule Entry form gets closed
        ///</Summary>
        ///<param name="None">None</param>
        ///<Return>
        ///	None
        ///</Return>
        private void frmShtSch_KeyDown(System.Object sender, System.Windows.Forms.KeyEventArgs e)
        {
            // Works from any focused control because the form has KeyPreview set and sees keys
            // before its children.
            if (e.KeyCode == Keys.Escape)
            {
                this.Close();
            }
        }

        /// <summary>
        /// Right-clicking an item attaches the Remove menu; clicking empty space drops focus from
        /// the focused item, so a following Click finds no FocusedItem and only clears the day
        /// boxes.
        /// </summary>
        private void lvwSchedules_MouseUp(System.Object sender, System.Windows.Forms.MouseEventArgs e)
        {
            try
            {
                System.Windows.Forms.ListView objLvw = (System.Windows.Forms.ListView)sender;
                Point objMousePos = new Point(e.X, e.Y);
                ListViewItem objHitTest = objLvw.GetItemAt(objMousePos.X, objMousePos.Y);
                if (objHitTest == null)
                {
                    objLvw.ContextMenuStrip = null;
                    if (objLvw.FocusedItem != null)
                    {
                        objLvw.FocusedItem.Focused = false;
                    }
                }
                else if ((e.Button == MouseButtons.Right))
                {
                    objLvw.ContextMenuStrip = cMnuList;
                }
            }
            catch (Exception exp)
            {
                ///To get the hrCode associated with the exception.
                comn.clsLogToFile.WriteFile("" + Marshal.GetHRForException(exp) + ": " + exp.Message + System.Environment.NewLine + exp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(exp.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// The context menu's Remove runs the same confirmation and cleanup as the Remove button.
        /// </summary>
        private void mnuRemove_Click(System.Object sender, System.EventArgs e)
        {
            //remove the selected list.
            btnDelete_Click(sender, e);
        }

        ///<Summary>
        ///	Shows the help for Schedules
        ///</Summary>
        ///<param name="None">None</param>
        ///<Return>
        ///	None
        ///</Return>
        private void lnkHelp_LinkClicked(System.Object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
        {
            System.Drawing.Point objPoint = new System.Drawing.Point();
            objPoint = this.Location;
            // Places the help near the link by adding the link's position and fixed offsets to the
            // form's screen location.
            comn.func.showHelp(objPoint.X + lnkHelp.Location.X + 7, this.Location.Y + lnkHelp.Location.Y + 34, this);
        }

        ///<Summary>
        ///	Event when Cancel button is pressed. Closes the Form
        ///</Summary>
        ///<param name="None">None</param>
        ///<Return>
        ///	None
        ///</Return>
        private void btnCancel_Click(System.Object sender, System.EventArgs e)
        {
            this.Close();
        }

        ///<Summary>
        ///	Makes a week day bit mask for the checked days
        ///</Summary>
        ///<param name="None">None</param>
        ///<Return>
        ///	None
        ///</Return>
        private short GetWeekDaysNo()
        {
            // Sums one bit per checked box, Sunday 1 through Saturday 64, giving 0 to 127; for
            // example Monday and Friday give 2 + 32 = 34. It is the inverse of getWeekDays, and
            // the result goes into the new item's Tag.
            short structWeekDaysNumber = 0;
            int structWeekday = 0;
            try
            {
                if (chkSun.Checked)
                {
                    structWeekday = 1;
                    structWeekDaysNumber += Convert.ToInt16(structWeekday);
                }
                if (chkMon.Checked)
                {
                    structWeekday = 2;
                    structWeekDaysNumber += Convert.ToInt16(structWeekday);
                }
                if (chkTue.Checked)
                {
                    structWeekday = 4;
                    structWeekDaysNumber += Convert.ToInt16(structWeekday);

                }
                if (chkWed.Checked)
                {
                    structWeekday = 8;
                    structWeekDaysNumber += Convert.ToInt16(structWeekday);
                }
                if (chkThu.Checked)
                {
                    structWeekday = 16;
                    structWeekDaysNumber += Convert.ToInt16(structWeekday);

                }
                if (chkFri.Checked)
                {
                    structWeekday = 32;
                    structWeekDaysNumber += Convert.ToInt16(structWeekday);

                }
                if (chkSat.Checked)
                {
                    structWeekday = 64;
                    structWeekDaysNumber += Convert.ToInt16(structWeekday);
                }
            }
            catch (Exception exp)
            {
                ///To get the hrCode associated with the exception.
                comn.clsLogToFile.WriteFile("" + Marshal.GetHRForException(exp) + ": " + exp.Message + System.Environment.NewLine + exp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw exp;
            }
            return structWeekDaysNumber;
        }

        private void frmShtSch_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Clears the shared form reference in config when the dialog closes, so that reference
            // never points at a closed form.
            comn.config.g_frmShtSched = null;
        }

        /// <summary>
        /// Returns true when both time strings parse to the same value, meaning a schedule already
        /// exists at that time. A string holding only a time parses to that time on today's date,
        /// so the comparison is on the time of day at the precision the short time pattern keeps; a
        /// string that fails to parse is logged and rethrown.
        /// </summary>
        public bool IsTimeValid(string sStartTime, string sListStartTime)
        {
            DateTime objSchTime;
            DateTime objListSchTime;
            //variable for keeping the adding status
            bool blnTimeExists = false;
            try
            {
                objSchTime = Convert.ToDateTime(sStartTime);
                //Now check whether adding can take place
                objListSchTime = Convert.ToDateTime(sListStartTime);
                //Compare the time part.. Compare the date also
                if ((objSchTime != objListSchTime))
                {
                    blnTimeExists = false;
                }
                else
                {
                    blnTimeExists = true;
                }
            }
            catch (Exception exp)
            {
                blnTimeExists = false;
                ///To get the hrCode associated with the exception.
                comn.clsLogToFile.WriteFile("" + Marshal.GetHRForException(exp) + ": " + exp.Message + System.Environment.NewLine + exp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw exp;
            }
            return blnTimeExists;
        }

        /// <summary>
        /// Returns true only when both entries are weekly and their masks share no day, in which
        /// case the two may share a time; any daily entry on either side returns false, as do
        /// overlapping weekly masks. Example: Mon (2) against Tue (4) gives 2 &amp; 4 = 0 and
        /// returns true, while Mon Wed (10) against Wed (8) gives 8 and returns false.
        /// </summary>
        public bool IsDayWeekValid(string sScheduleType, string sListScheduleType, int nDayWeekNumber, int nListDayWeekNumber)
        {
            try
            {
                //Let us check whether the entered value is conflicting with some previous schedule in the list
                if (sScheduleType == "Weekly" & sListScheduleType == "Weekly")
                {
                    if (!Convert.ToBoolean(nDayWeekNumber & nListDayWeekNumber))
                    {
                        return true;
                    }
                    return false;
                }
                return false;
            }
            catch (Exception exp)
            {
                ///To get the hrCode associated with the exception.
                comn.clsLogToFile.WriteFile("" + Marshal.GetHRForException(exp) + ": " + exp.Message + System.Environment.NewLine + exp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw exp;
            }
        }

        /// <summary>
        /// Validates the editor values and appends a new list item; nothing is stored until Apply.
        /// </summary>
        private void btnAddSchedule_Click(object sender, EventArgs e)
        {
            string strStartDateTime = null;
            string strSchedulingType = null;
            string strDaysofWeek = null;
            short intDayOfWeekVal = 0;
            int nWeekValue = 0;
            ListViewItem objItem = null;

            try
            {
                // Caps the list at 20 entries.
                if (this.lvwSchedule.Items.Count < 20)
                {
                    if (cmbSchedule.SelectedItem == "Daily")
                    {
                        //Reset days
                        strDaysofWeek = "";
                        nWeekValue = 0;
                        //No need to check for days.
                    }
                    else if (cmbSchedule.SelectedItem == "Weekly")
                    {
                        //Weekly, we need at least one day
                        intDayOfWeekVal = GetWeekDaysNo();
                        //Check whether we are entered at least one day
                        if (intDayOfWeekVal == 0)
                        {
                            // A weekly entry with no days checked is refused.
                            MessageBox.Show("Please select weekdays!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            return;
                        }
                        nWeekValue = intDayOfWeekVal;
                        strDaysofWeek = getWeekDays(intDayOfWeekVal);
                    }
                    //---- Assign the local date format with the datepicker's date-----------------
                    strStartDateTime = Strings.Format(dtpTime.Value, m_strLocalDateFormat);

                    //Duplicate checking
                    foreach (ListViewItem objSchedule in lvwSchedule.Items)
                    {
                        //Code for time checking
                        if (IsTimeValid(strStartDateTime, objSchedule.SubItems[2].Text) & !IsDayWeekValid(cmbSchedule.SelectedItem.ToString(), Convert.ToString(objSchedule.SubItems[0].Text), nWeekValue, Convert.ToInt16(objSchedule.Tag)))
                        {
                            // An entry is rejected when an existing item has the same time and
                            // IsDayWeekValid reports overlapping days; Shutdown and Boot are not
                            // distinguished, so a boot and a shutdown at the same time also
                            // collide. Example: weekly Mon at 08:00 beside an existing daily 08:00
                            // is rejected, while weekly Mon beside weekly Tue at 08:00 is added.
                            MessageBox.Show("Schedule time already exists...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            return;
                        }
                    }
                    //Add the schedule to the list
                    strSchedulingType = cmbSchedule.SelectedItem.ToString();
                    objItem = lvwSchedule.Items.Add(strSchedulingType);
                    // Tag carries the mask, 0 for daily, that later duplicate checks read back
                    // with Convert.ToInt16.
                    objItem.Tag = nWeekValue;
                    objItem.SubItems.Add(cmbType.SelectedItem.ToString());
                    objItem.SubItems.Add(strStartDateTime);
                    objItem.SubItems.Add(strDaysofWeek);
                    objItem.EnsureVisible();
                    // Marks unapplied changes for OK and the closing prompt.
                    btnApply.Enabled = true;
                    // Resets the picker so the next entry does not start from the time just added.
                    dtpTime.Value = DateTime.Now;
                    //Align the respective Items
                    if (lvwSchedule.Items.Count > 5)
                    {
                        lvwSchedule.Columns[3].Width = m_lstAdjColnWidth;
                    }
                }
                else
                {
                    MessageBox.Show("Maximum no. of schedules allowed is 20...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
            }
            catch (Exception exp)
            {
                ///To get the hrCode associated with the exception.
                comn.clsLogToFile.WriteFile("" + Marshal.GetHRForException(exp) + ": " + exp.Message + System.Environment.NewLine + exp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(exp.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Shows the weekday check boxes for Weekly and the help text for Daily; both boxes sit at
        /// the same location, so exactly one is visible.
        /// </summary>
        private void cmbSchedule_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            //If selected Daily or Weekly schedule to be done then show the respective groupboxes
            try
            {
                if (cmbSchedule.SelectedItem.ToString() == "Daily")
                {
                    GBweekly.Visible = false;
                    GBdaily.Visible = true;

                }
                else if (cmbSchedule.SelectedItem.ToString() == "Weekly")
                {
                    GBdaily.Visible = false;
                    GBweekly.Visible = true;
                }
            }
            catch (Exception exp)
            {
                ///To get the hrCode associated with the exception.
                comn.clsLogToFile.WriteFile("" + Marshal.GetHRForException(exp) + ": " + exp.Message + System.Environment.NewLine + exp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(exp.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Repeats the schedule combo's visibility logic when the type changes; the chosen type
        /// itself has no effect on which box shows.
        /// </summary>
        private void cmbType_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            //If selected Daily or Weekly schedule to be done then show the respective groupboxes
            try
            {
                if (cmbSchedule.SelectedItem.ToString() == "Daily")
                {
                    GBweekly.Visible = false;
                    GBdaily.Visible = true;
                }
                else if (cmbSchedule.SelectedItem.ToString() == "Weekly")
                {
                    GBdaily.Visible = false;
                    GBweekly.Visible = true;
                }
            }
            catch (Exception exp)
            {
                ///To get the hrCode associated with the exception.
                comn.clsLogToFile.WriteFile("" + Marshal.GetHRForException(exp) + ": " + exp.Message + System.Environment.NewLine + exp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(exp.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }
        
        /// <summary>
        /// Runs on every activation, but the flag limits the focus move to the first one.
        /// </summary>
        private void frmShtSch_Activated(object sender, EventArgs e)
        {
            if (!this.blnAct)
            {
                //This has been added because, if the frame loses focus and get it back,
                //the focus does not go to the control set in the tabindex
                btnAdd.Focus();
                this.blnAct = true;
            }
        }
     }
}
