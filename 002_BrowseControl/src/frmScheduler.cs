/*
 * Edits the time-window schedules of one group for either the internet scheduler (m_intSchFor 1)
 * or the app blocker scheduler (m_intSchFor 2), keeping a list view, the server store behind
 * schSettings and a collapsible add/edit panel in step. The caller must set m_intSchFor and
 * m_intSchGroup before the form loads, because Load reads them to shape the columns, fetch rows
 * through Schedules and set the scheduler button through scheduleButton. Each list row carries its
 * server id in Tag, its day or month bit mask in SubItems[3].Tag and a 1/0 custom-list flag in
 * SubItems[4].Tag, and the add, edit, delete, overlap and click handlers all read those tags.
 * Button captions act as state: btnSchedule, btnAddSchedule and btnEdit are tested by their exact
 * text, and btnApply.Enabled marks stored changes not yet sent to clients, which OK and closing
 * both check.
 */
using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using BrowseControl.comn;
using BrowseControl.cls;

namespace BrowseControl
{
    public partial class frmScheduler : Form
    {

        /// <summary>
        /// Every schedule read and write in this form goes through this one schSettings instance,
        /// including the daily, weekly and monthly type constants compared against database values.
        /// </summary>
        public schSettings m_objSch = new schSettings();

        /// <summary>
        /// Read by nearly every handler, so it must be set before the form is shown: Load uses it
        /// to fold away the fifth column and hide the type panel for the app scheduler.
        /// </summary>
        public short m_intSchFor;

        /// <summary>
        /// Group id passed to every schSettings call, to the URL filter dialog and to the data
        /// built on Apply.
        /// </summary>
        public int m_intSchGroup;
        /// <summary>
        /// Vertical distance that the bottom buttons and the form height move when the add panel
        /// collapses or opens. It keeps 238 for the internet scheduler; Load sets 235 and
        /// btnAdd_Click later 200 for the app scheduler, so there the panel opens 35 pixels shorter
        /// than it closed: btnOK starts at Y 479, sits at 479-235-3=241 after Load and 241+200=441
        /// once opened.
        /// </summary>
        public short m_intButtonPositionY = 238;
        /// <summary>
        /// Server id of the row last loaded into the editor when that row uses the custom allowed
        /// list, else 0; lvwSchedule_Click sets it and lvwSchedule_MouseUp hands it to the URL
        /// filter dialog.
        /// </summary>
        public int m_intSelectedCustomId;

        /// <summary>
        /// Row count from which the widest column gives up intColumnWidthDiff pixels; below it they
        /// are given back. Internet mode: column 0 goes from 100 to 83, since 83+17=100. App mode:
        /// Load merges column 4 into column 3, 262+125=387, and 387-17=370.
        /// </summary>
        int intSCHlimit = 5;
        //if this exceeds the column width should be adjusted

        int intColumnWidthLimitApp = 370;
        //if this exceeds the column width should be adjusted-- when it is app scheduler

        int intColumnWidthLimitSCH =83;
        //if this exceeds the column width should be adjusted- when it is internet scheduler

        int intColumnWidthDiff = 17;
        //This is to  set the column width as per scrollbar visible ot not
        #region Event handling

        #region Form events
        public frmScheduler()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Runs its steps in the order later code needs: column layout, pickers, list rows,
        /// scheduler button, then the collapsed add panel and raised buttons.
        /// </summary>
        private void frmScheduler_Load(object sender, EventArgs e)
        {
            try
            {
                // The app scheduler has no schedule type, so the type column's width is folded
                // into the days column and the column removed; rows still carry a fifth subitem,
                // which is simply not shown.
                if (m_intSchFor == 2)
                {
                    m_intButtonPositionY = 235;
                    //since type is grayed out, panel should be raised, size is chagned
                    lvwSchedule.Columns[3].Width += lvwSchedule.Columns[4].Width;
                    lvwSchedule.Columns.RemoveAt(4);
                }
				// Both pickers show only the time of day in the shared custom hour format, the
				// same format used to write list times and to parse them back.
				DTPStart.CustomFormat = config.g_strCustomHourFormat;
				DTPStop.CustomFormat = config.g_strCustomHourFormat;

				DTPStart.Value = func.getCurDate();
				DTPStop.Value = func.getCurDate();

				DTPStart.Text = Strings.Format(func.getCurDate(), config.g_strCustomHourFormat);
				DTPStop.Text = Strings.Format(func.getCurDate(), config.g_strCustomHourFormat);
				


                // Rows must be loaded before scheduleButton and the width checks below, since both
                // depend on the item count.
                Schedules();
                scheduleButton();
                if (lvwSchedule.Items.Count == 0)
                {
                    btnSchedule.Enabled = false;
                }

                // With five or more rows the widest column shrinks by 17 pixels so the header fits
                // beside the scroll bar.
                if (m_intSchFor == 1)
                {
                    if (lvwSchedule.Items.Count >= intSCHlimit)
                    {
                        lvwSchedule.Columns[0].Width = intColumnWidthLimitSCH;
                    }
                }
                else
                {
                    if (lvwSchedule.Items.Count >= intSCHlimit)
                    {
                        lvwSchedule.Columns[3].Width = intColumnWidthLimitApp;
                    }
                }
                // Setting the combo fires cmbSchedule_SelectedIndexChanged, which shows the daily
                // group box.
                cmbSchedule.SelectedItem = "Daily";               
                // The add panel starts collapsed at zero height and disabled; btnAdd_Click opens
                // it to 251.
                PanelAdd.Height = 0;
                PanelAdd.Enabled = false;

                if (m_intSchFor == 2)
                {
                    pnlType.Visible = false;
                }
                else
                {
                    pnlType.Visible = true;
                }
                //since the button for the App blocker shceduler is different
                AdjustButton(btnClear);
                AdjustButton(btnOK);
                AdjustButton(btnCancel);
                AdjustButton(btnApply);
                AdjustButton(btnSchedule);
                AdjustButton(lnkHelp);
                // The form shrinks by the same amount the buttons moved up so they stay at the
                // bottom edge; btnAdd_Click reverses both moves.
                Height = Height - m_intButtonPositionY;
                btnAdd.Focus();
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                // An exception with this HRESULT is treated as the group or computer being gone:
                // the user is told to refresh and the form closes.
                if (Marshal.GetHRForException(ex) == -2147467262)
                {
                    MessageBox.Show("The group/computer you are trying to access is removed...! " +
                          "Please refresh the console.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    this.Close();
                }
                else
                {
                    MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Stop);
                }
            }
        }

        /// <summary>
        /// return true if scheduler is on ie.either with Allowed list or Internet on
        /// </summary>
        /// <returns></returns>
        /// <remarks></remarks>
        private bool getScheduleNow()
        {
            int intResult = 0;
            FirebirdSql.Data.FirebirdClient.FbDataReader dr = null;
            bool blSchedulerOn = false;
            //this should be false initially

            try
            {
                // Any m_intSchFor other than 1 or 2 skips both branches and reports off. In mode
                // 1, g_INTBCMODE 1 reads the state through ActiveScheduleUser and any other mode
                // through ActiveSchedule.
                if (m_intSchFor == 1)
                {
                    // for internet scheduler

					if (config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
					{
						dr = m_objSch.ActiveScheduleUser(m_intSchGroup, 0);
					}
					else
					{
						dr = m_objSch.ActiveSchedule(m_intSchGroup, 0);
					}
                    // Each row overwrites intResult, so the last row's RET_VAL wins; an empty
                    // result leaves 0 and reports off.
                    while ((dr.Read()))
                    {
                        intResult = Convert.ToInt32(dr["RET_VAL"]);
                    }
                    dr.Close();

                    //1 = internet ON / 0 = internet OFF / 2=scheduler ON
                    if (intResult == 2)
                    {
                        // Only RET_VAL 2 counts as on; 1 and 0 both report off here.
                        blSchedulerOn = true;
                    }
                    //If the Scheduler set ON or Custom List Allowed
                    else
                    {
                        blSchedulerOn = false;
                    }
                }
                else if (m_intSchFor == 2)
                {
                    // for appblocker scheduler

                    intResult = m_objSch.getAppSchedulerState(m_intSchGroup);
                    // For the app blocker the state value 1 means on; anything else is off.
                    if (intResult == 1)
                    {
                        blSchedulerOn = true;
                    }
                    else
                    {
                        blSchedulerOn = false;
                    }
                }
            }
            catch (Exception ex)
            {
                // The reader is closed here and in the success path; the finally block below only
                // drops the reference.
                if (dr != null)
                {
                    if (!dr.IsClosed)
                    {
                        dr.Close();
                    }
                    dr = null;
                }
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            finally
            {
                dr = null;
            }
            return blSchedulerOn;
        }

        /// <summary>
        /// Sets btnSchedule's caption and enabled state from the server state and the row count:
        /// the caption reads Disable only when the scheduler is on and rows exist, and the button
        /// is disabled whenever the list is empty. btnSchedule_Click, btnDelete_Click and
        /// btnAddSchedule_Click compare these exact captions, ampersand included, so a change must
        /// be made in all of them.
        /// </summary>
        private void scheduleButton()
        {
            try
            {
                if (getScheduleNow())
                {
                    btnSchedule.Text = "Disable Sched&uler";
                    // Even with the scheduler on, an empty list shows Enable on a disabled button,
                    // leaving nothing to toggle.
                    if (lvwSchedule.Items.Count == 0)
                    {
                        btnSchedule.Enabled = false;
                        btnSchedule.Text = "Enable Sched&uler";
                    }
                    else
                    {
                        btnSchedule.Enabled = true;
                    }
                }
                else
                {
                    if (lvwSchedule.Items.Count == 0)
                    {
                        btnSchedule.Enabled = false;
                        btnSchedule.Text = "Enable Sched&uler";
                    }
                    else
                    {
                        btnSchedule.Enabled = true;
                        btnSchedule.Text = "Enable Sched&uler";
                    }
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }

        /// <summary>
        /// Moves a control up by m_intButtonPositionY plus 3 pixels. ClearPosButton moves it back
        /// down by m_intButtonPositionY only, so a collapse followed by an open leaves a net 3
        /// pixels up: btnOK goes 479, 238, 476 in internet mode.
        /// </summary>
        public void AdjustButton(Control But)
        {
            Point P = new Point();
            try
            {
                P = new Point(But.Location.X, But.Location.Y - m_intButtonPositionY - 3);
                But.Location = P;
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }

        /// <summary>
        /// Undoes AdjustButton when the add panel opens, using whatever m_intButtonPositionY holds
        /// at that moment, which btnAdd_Click may have just changed.
        /// </summary>
        public void ClearPosButton(Control But)
        {
            Point P = new Point();
            try
            {
                P = new Point(But.Location.X, But.Location.Y + m_intButtonPositionY);
                But.Location = P;
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }

        /// <summary>
        /// gets all the schedules from the server
        /// </summary>
        private void Schedules()
        {
            FirebirdSql.Data.FirebirdClient.FbDataReader dsSchedule = null;
            ListViewItem Item = null;
            string strDayorMonth = null;
            string strDM = null;
            DateTime dtmStarttime = default(DateTime);
            DateTime dtmStoptime = default(DateTime);

            int intWeekDaysMonth = 0;
            try
            {
                // Rows for this group and scheduler kind are appended without clearing the list;
                // Load is the only caller.
                dsSchedule = m_objSch.getSchedules(this.m_intSchGroup, this.m_intSchFor);
                while ((dsSchedule.Read()))
                {
                    // Any DAILY_WEEKLY_MONTHLY value that is neither the daily nor the weekly
                    // constant is shown as Monthly, and its MONTHS column is read.
                    if (Convert.ToInt32(dsSchedule["DAILY_WEEKLY_MONTHLY"]) == m_objSch.m_cINTDAILYSCH)
                    {
                        strDayorMonth = "Daily";
                        strDM = "";
                        intWeekDaysMonth = 0;
                    }
                    else if (Convert.ToInt32(dsSchedule["DAILY_WEEKLY_MONTHLY"]) == m_objSch.m_cINTWEEKLYSCH)
                    {
                        strDayorMonth = "Weekly";
                        strDM = "";
                        intWeekDaysMonth = Convert.ToInt32(dsSchedule["WEEKDAYS"]);
                        strDM = getWeekDays(intWeekDaysMonth);
                    }
                    else
                    {
                        // monthly
                        strDayorMonth = "Monthly";
                        strDM = "";
                        intWeekDaysMonth = Convert.ToInt32(dsSchedule["MONTHS"]);
                        strDM = GetMonths(intWeekDaysMonth);
                    }

                    Item = new ListViewItem(strDayorMonth);
                    Item.UseItemStyleForSubItems = false; //since the client type will be a link and the link should be applied only for that subitem.
                    // The server id in Tag is what removeSchedule and updateSchedule receive
                    // later; the visible text never identifies the row.
                    Item.Tag = Convert.ToInt32(dsSchedule["GROUP_SCHEDULER_ID"]);
                    //group scheduler Id is stored in the tag column

                    dtmStarttime = (DateTime)dsSchedule["START_TIME"];
                    //This is the correct way to access the date column from firebird
                    Item.SubItems.Add(Strings.Format(dtmStarttime, config.g_strCustomHourFormat).ToString());
                    dtmStoptime = (DateTime)dsSchedule["STOP_TIME"];
                    //This is the correct way to access the date column from firebird
                    Item.SubItems.Add(Strings.Format(dtmStoptime, config.g_strCustomHourFormat).ToString());

                    // The bit mask goes into SubItems[3].Tag so the overlap check in
                    // btnAddSchedule_Click can AND masks without parsing the day names; daily rows
                    // store 0.
                    Item.SubItems.Add(strDM);
                    Item.SubItems[3].Tag = intWeekDaysMonth;

                    // CUSTOM_SCHEDULE 1 makes the type cell look like a link. SubItems[4].Tag 1 is
                    // what lvwSchedule_MouseMove and lvwSchedule_MouseUp test before showing a
                    // hand cursor or opening the URL filter.
                    if (Convert.ToInt32(dsSchedule["CUSTOM_SCHEDULE"]) == 1)
                    {
                        Item.SubItems.Add("Custom Allowed List ON");
                        Item.SubItems[4].Tag = 1;
                        Item.SubItems[4].ForeColor = SystemColors.HotTrack;               
                        Item.SubItems[4].Font = new Font(SystemFonts.DefaultFont, FontStyle.Underline);
                    }
                    else
                    {
                        Item.SubItems.Add("Internet ON");
                        Item.SubItems[4].Tag = 0;
                    }
                    lvwSchedule.Items.Add(Item);
                }
                dsSchedule.Close();
            }
            catch (Exception ex)
            {
                if (dsSchedule != null)
                {
                    if (!dsSchedule.IsClosed)
                    {
                        dsSchedule.Close();
                    }
                    dsSchedule = null;
                }
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            finally
            {
                dsSchedule = null;
                Item = null;
            }
        }

        /// <summary>
        /// returns the week days stored as numbers
        /// adds day based on the no and returns it
        /// Example you get weekdaNo=00001111 - bit wise combination of week days
        /// so output will be "Mon Tue Wed Sun"
        /// </summary>
        /// <param name='WeeKDaysNo'></param>
        /// <returns></returns>
        /// <remarks></remarks>
        private string getWeekDays(int WeeKDaysNo)
        {
            // Bit 1 is Sunday and bits 2 to 64 run Monday to Saturday, but Sunday is appended
            // last. Each name takes exactly four characters, name plus space, which the parser in
            // lvwSchedule_Click depends on. Example: 35 = 1+2+32 gives "Mon Fri Sun ", and 0 gives
            // an empty string.
            string strResult = "";
            try
            {
                if (Convert.ToBoolean(WeeKDaysNo & 2))
                {
                    strResult = "Mon ";
                }
                if (Convert.ToBoolean(WeeKDaysNo & 4))
                {
                    strResult = strResult + "Tue ";
                }
                if (Convert.ToBoolean(WeeKDaysNo & 8))
                {
                    strResult = strResult + "Wed ";
                }
                if (Convert.ToBoolean(WeeKDaysNo & 16))
                {
                    strResult = strResult + "Thu ";
                }
                if (Convert.ToBoolean(WeeKDaysNo & 32))
                {
                    strResult = strResult + "Fri ";
                }
                if (Convert.ToBoolean(WeeKDaysNo & 64))
                {
                    strResult = strResult + "Sat ";
                }
                if (Convert.ToBoolean(WeeKDaysNo & 1))
                {
                    strResult = strResult + "Sun ";
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            return strResult;
        }

        private string GetMonths(int monthsNo)
        {
            // Bits 1 through 2048 map January to December in order, each as a three-letter name
            // plus a space; higher bits are ignored. Example: 2053 = 1+4+2048 gives "Jan Mar Dec
            // ".
            string strResult = "";
            try
            {
                if (Convert.ToBoolean(monthsNo & 1))
                {
                    strResult = "Jan ";
                }
                if (Convert.ToBoolean(monthsNo & 2))
                {
                    strResult = strResult + "Feb ";
                }
                if (Convert.ToBoolean(monthsNo & 4))
                {
                    strResult = strResult + "Mar ";
                }
                if (Convert.ToBoolean(monthsNo & 8))
                {
                    strResult = strResult + "Apr ";
                }
                if (Convert.ToBoolean(monthsNo & 16))
                {
                    strResult = strResult + "May ";
                }
                if (Convert.ToBoolean(monthsNo & 32))
                {
                    strResult = strResult + "Jun ";
                }
                if (Convert.ToBoolean(monthsNo & 64))
                {
                    strResult = strResult + "Jul ";
                }
                if (Convert.ToBoolean(monthsNo & 128))
                {
                    strResult = strResult + "Aug ";
                }
                if (Convert.ToBoolean(monthsNo & 256))
                {
                    strResult = strResult + "Sep ";
                }
                if (Convert.ToBoolean(monthsNo & 512))
                {
                    strResult = strResult + "Oct ";
                }
                if (Convert.ToBoolean(monthsNo & 1024))
                {
                    strResult = strResult + "Nov ";
                }
                if (Convert.ToBoolean(monthsNo & 2048))
                {
                    strResult = strResult + "Dec ";
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            return strResult;
        }

        /// <summary>
        /// finds the selected check boxes for weekdays and returns
        /// the value as a combination of all weeks days available
        /// </summary>
        /// <returns></returns>
        /// <remarks></remarks>
        private short GetWeekDaysNo()
        {
            // Builds the mask that getWeekDays reads back, Sunday 1 through Saturday 64, so the
            // largest value is 127. With all boxes clear the result is 0, which
            // btnAddSchedule_Click rejects.
            short shrResult = 0;
            try
            {
                if (chkSun.Checked)
                {
                    shrResult = (short) (shrResult | 1);
                }
                if (chkMon.Checked)
                {
                    shrResult = (short) (shrResult | 2);
                }
                if (chkTue.Checked)
                {
                    shrResult = (short) (shrResult | 4);
                }
                if (chkWed.Checked)
                {
                    shrResult = (short) (shrResult | 8);
                }
                if (chkThu.Checked)
                {
                    shrResult = (short) (shrResult | 16);
                }
                if (chkFri.Checked)
                {
                    shrResult = (short) (shrResult | 32);
                }
                if (chkSat.Checked)
                {
                    shrResult = (short) (shrResult | 64);
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            return shrResult;
        }

        /// <summary>
        /// finds the selected check boxes for months and returns
        /// the value as a combination of all months available
        /// </summary>
        /// <returns></returns>
        /// <remarks></remarks>
        private short GetMonthsNo()
        {
            // Same scheme for months, January 1 through December 2048, so the largest value is
            // 4095, which fits in a short; 0 means nothing is ticked.
            short shrResult = 0;
            try
            {
                if (chkJan.Checked)
                {
                    shrResult = (short) (shrResult | 1);
                }
                if (chkFeb.Checked)
                {
                    shrResult = (short) (shrResult | 2);
                }
                if (chkMar.Checked)
                {
                    shrResult = (short) (shrResult | 4);
                }
                if (chkApr.Checked)
                {
                    shrResult = (short) (shrResult | 8);
                }
                if (chkMay.Checked)
                {
                    shrResult = (short) (shrResult | 16);
                }
                if (chkJun.Checked)
                {
                    shrResult = (short) (shrResult | 32);
                }
                if (chkJul.Checked)
                {
                    shrResult = (short) (shrResult | 64);
                }
                if (chkAug.Checked)
                {
                    shrResult = (short) (shrResult | 128);
                }
                if (chkSep.Checked)
                {
                    shrResult = (short) (shrResult | 256);
                }
                if (chkOct.Checked)
                {
                    shrResult = (short) (shrResult | 512);
                }
                if (chkNov.Checked)
                {
                    shrResult = (short) (shrResult | 1024);
                }
                if (chkDec.Checked)
                {
                    shrResult = (short) (shrResult | 2048);
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            return shrResult;
        }

        private void btnClear_Click(object sender, EventArgs e)
        {
            try
            {
                if (lvwSchedule.Items.Count > 0)
                {
                    DialogResult dlgResult = MessageBox.Show("Are you sure you want to clear all the schedule(s)?", config.g_cSTRMSGTITLE,
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                    if (dlgResult == DialogResult.Yes)
                    {
                        foreach (ListViewItem objListView in new System.Collections.ArrayList(lvwSchedule.Items))
                        {
                            // Each row is removed from the server first; a row whose
                            // removeSchedule returns false stays in the list.
                            if (m_objSch.removeSchedule(Convert.ToInt32(objListView.Tag), this.m_intSchGroup, this.m_intSchFor))
                            {
                                objListView.Remove();
                            }
                        }

                        //if list is empty show current date and time
                        DTPStart.Value = func.getCurDate();
                        DTPStop.Value = func.getCurDate();

                        DTPStart.Text = Strings.Format(func.getCurDate(), config.g_strCustomHourFormat);
                        DTPStop.Text = Strings.Format(func.getCurDate(), config.g_strCustomHourFormat);

                        // The editor is emptied because it may still hold the values of a row that
                        // is now gone.
                        clearAllDays();
                        clearAllMonths();
                        // The server copy changed, so Apply is turned on to mark data not yet sent
                        // to clients.
                        btnApply.Enabled = true;

                        if (m_intSchFor == 1)
                        {
                            if (lvwSchedule.Items.Count < intSCHlimit)
                            {
                                // Below five rows there is no scroll bar, so the 17 pixels are
                                // given back: 83+17=100 here, 370+17=387 in the app branch.
                                lvwSchedule.Columns[0].Width = intColumnWidthLimitSCH + intColumnWidthDiff;
                            }
                        }
                        else
                        {
                            if (lvwSchedule.Items.Count < intSCHlimit)
                            {
                                lvwSchedule.Columns[3].Width = intColumnWidthLimitApp + intColumnWidthDiff;
                            }
                        }
                        // Recomputed after removal; with no rows left the scheduler button becomes
                        // a disabled Enable.
                        scheduleButton();

                    }
                }

            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            finally
            {
                // Runs even when the user answers No, so any edit in progress is cancelled through
                // the captions that btnAddSchedule_Click and btnEdit_Click test.
                btnAddSchedule.Text = "Add &Schedule";
                btnEdit.Text = "&Edit";
                lvwSchedule.Focus();
            }
        }

        private void btnApply_Click(object sender, EventArgs e)
        {
            try
            {
                // The internet scheduler payload comes from dataProcess.getScheduleData and the
                // app scheduler one from getAppScheduleData; both go out on config.g_sktConsole
                // for this group.
                if (m_intSchFor == 1)
                {
                    //internet scheduler
                    func.Send(config.g_sktConsole,
                        dataProcess.getScheduleData(m_intSchGroup.ToString(), "0"));
                    //scheduledata is sent individually
                }
                else if (m_intSchFor == 2)
                {
                    // app scheduler

                    func.Send(config.g_sktConsole,
                        dataProcess.getAppScheduleData(m_intSchGroup.ToString(), 0));
                }
                // Reached only if the send did not throw; btnOK_Click relies on Apply turning off
                // here to decide whether to close.
                btnApply.Enabled = false;
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                if (Marshal.GetHRForException(ex) == -2147467262)
                {
                    MessageBox.Show("The group/computer you are trying to access is removed...! " +
                          "Please refresh the console.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    this.Close();
                }
                else
                {
                    MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Stop);
                }
            }
        }

        /// <summary>
        /// to dsable or enable the scheduler
        /// </summary>
        /// <param name='sender'></param>
        /// <param name='e'></param>
        /// <remarks></remarks>
        private void btnSchedule_Click(object sender, EventArgs e)
        {
            try
            {
                // The caption written by scheduleButton is the only record of the current state,
                // so this test must match it exactly.
                if (btnSchedule.Text == "Disable Sched&uler")
                {
                    // Turning the internet scheduler off writes type 0 with no prompt; turning the
                    // app blocker off asks first.
                    if (m_intSchFor == 1)
                    {
                        //Internet scheduler
                        m_objSch.UpdateSchedulerType(m_intSchGroup.ToString(), 0);
                    }
                    else if (m_intSchFor == 2)
                    {
                        //update app scheduler. 0 - change to Off

                        DialogResult dlgResult = MessageBox.Show("Are you sure you want to disable the app blocker scheduler?", config.g_cSTRMSGTITLE,
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                        if (dlgResult == DialogResult.Yes)
                        {
                            m_objSch.UpdateAppScheduler(m_intSchGroup, 0);
                        }
                        else
                        {
                            // Returning here still runs the finally block, so Apply is turned on
                            // even though nothing changed.
                            return;
                        }
                    }
                  
                    btnSchedule.Text = "Enable Sched&uler";
                }
                else
                {
                    if (m_intSchFor == 1)
                    {
                        //Internet scheduler
                        DialogResult dlgResult2 = MessageBox.Show("The current internet setting will be set to OFF." + Environment.NewLine + "Internet" +
                            " will be ON or in 'Custom Allowed List' mode during the scheduled periods." + Environment.NewLine + "Are you sure you want to continue?", config.g_cSTRMSGTITLE,
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                        if (dlgResult2 == DialogResult.Yes)
                        {
                            // Type 2 is the same value that getScheduleNow treats as scheduler on;
                            // the caption changes only after the user agrees.
                            m_objSch.UpdateSchedulerType(m_intSchGroup.ToString(), 2);
                            btnSchedule.Text = "Disable Sched&uler";
                        }
                    }
                    else if (m_intSchFor == 2)
                    {
                        //update app scheduler. 1 - change to On
                        DialogResult dlgResult3 = MessageBox.Show("Are you sure you want to enable the app blocker scheduler?", config.g_cSTRMSGTITLE,
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                        if (dlgResult3 == DialogResult.Yes)
                        {
                            // App scheduler state 1 is the value getScheduleNow reports as on.
                            m_objSch.UpdateAppScheduler(m_intSchGroup, 1);
                            btnSchedule.Text = "Disable Sched&uler";
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // After logging, two HRESULT values lead to the group-removed message and closing
                // the form; any other error shows its HRESULT along with its message.
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                //if no computer or group available in the system
                if (Marshal.GetHRForException(ex) == -2147467262 ||
                    Marshal.GetHRForException(ex) == -2147024809)
                {
                    MessageBox.Show("The group/computer you are trying to access is removed...! " +
                          "Please refresh the console.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    this.Close();
                }
                else
                {
                    MessageBox.Show(Marshal.GetHRForException(ex) + ": " + ex.Message, config.g_cSTRMSGTITLE,
                        MessageBoxButtons.OK, MessageBoxIcon.Stop);
                }
            }
            finally
            {
                // Any toggle, whether confirmed or declined and even after an error, marks changes
                // as pending and moves focus to Apply.
                btnApply.Enabled = true;
                btnApply.Focus();
            }
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            try
            {
                // For the app scheduler the frequency panel moves up into the hidden type row's
                // place, from Y 79 to 43, 36 pixels, and the group box shrinks by the same 36. The
                // shift is lowered to 200 before the form grows.
                if (m_intSchFor == 2)
                {
                    //no schedule type for the app blocker scheduler, so the add panel is smaller
                    m_intButtonPositionY = 200;
                    pnlType.Visible = false;
                    pnlAddSch.Top = pnlType.Top;
                    GBAdd.Height -= 36;
                }
                // Disabling Add makes this run at most once per form, which matters because the
                // resize and the GBAdd shrink would repeat on a second run; btnEdit_Click checks
                // this flag before calling here.
                btnAdd.Enabled = false;
                // The form grows by the current shift and the buttons move back down by it,
                // reversing the collapse done in Load.
                Height = Height + m_intButtonPositionY;
                PanelAdd.Visible = true;
                PanelAdd.Enabled = true;
                PanelAdd.Height = 251;

                ClearPosButton(btnClear);
                ClearPosButton(btnOK);
                ClearPosButton(btnCancel);
                ClearPosButton(btnApply);
                ClearPosButton(btnSchedule);
                ClearPosButton(lnkHelp);
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Removes the selected rows after one confirmation; mnuRemove_Click calls this too, so a
        /// context-menu remove follows the same path.
        /// </summary>
        private void btnDelete_Click(object sender, EventArgs e)
        {
            try
            {
                if (lvwSchedule.SelectedItems.Count == 0)
                {
                    MessageBox.Show("Please select the schedule to be removed...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    lvwSchedule.Focus();
                    return;
                }
                DialogResult dlgResult = MessageBox.Show("Are you sure you want to remove the schedule(s)?", config.g_cSTRMSGTITLE,
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                if (dlgResult == DialogResult.Yes)
                {
                    foreach (ListViewItem objListView in lvwSchedule.SelectedItems)
                    {
                        // Only rows whose server removal succeeds leave the list.
                        if (m_objSch.removeSchedule(Convert.ToInt32(objListView.Tag), this.m_intSchGroup, this.m_intSchFor))
                        {
                            objListView.Remove();
                        }
                    }

                    //if list is empty show current date and time
                    DTPStart.Value = func.getCurDate();
                    DTPStop.Value = func.getCurDate();

                    DTPStart.Text = Strings.Format(func.getCurDate(), config.g_strCustomHourFormat);
                    DTPStop.Text = Strings.Format(func.getCurDate(), config.g_strCustomHourFormat);

                    // The editor is emptied because it may have held one of the removed rows.
                    clearAllDays();
                    clearAllMonths();
                    if (m_intSchFor == 1)
                    {
                        if (lvwSchedule.Items.Count < intSCHlimit)
                        {
                            lvwSchedule.Columns[0].Width = intColumnWidthLimitSCH + intColumnWidthDiff;
                        }
                    }
                    else
                    {
                        if (lvwSchedule.Items.Count < intSCHlimit)
                        {
                            lvwSchedule.Columns[3].Width = intColumnWidthLimitApp + intColumnWidthDiff;
                        }
                    }

                    scheduleButton();
                    // If rows remain but the scheduler is off, focus goes to the Enable button and
                    // Apply is left as it was; otherwise Apply is turned on and focused.
                    if (btnSchedule.Enabled && btnSchedule.Text == "Enable Sched&uler")
                    {
                        btnSchedule.Focus();
                    }
                    else
                    {
                        btnApply.Enabled = true;
                        btnApply.Focus();
                    }

                }

                
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            finally
            {
                // Leaves edit mode in every case, including a declined confirmation or an error.
                btnAddSchedule.Text = "Add &Schedule";
                btnEdit.Text = "&Edit";
            }
        }

        /// <summary>
        /// function to populate data to edit the Schedule
        /// </summary>
        /// <param name='sender'></param>
        /// <param name='e'></param>
        /// <remarks></remarks>
        private void lvwSchedule_Click(object sender, EventArgs e)
        {
            ListViewItem Itm = null;
            string strStartTime = null;
            string strStopTime = null;
            string strDayorMonth = null;
            string strDM = null;
            try
            {
                // All ticks are cleared first so values from a previously shown row don't add to
                // this one. The method reads no event data, so lvwSchedule_KeyUp can call it with
                // null and btnEdit_Click with its own arguments.
                clearAllDays();
                clearAllMonths();
                //if the control is double clicked twice the list would be cleared
                if (lvwSchedule.FocusedItem != null)
                {
                    //If item was double clicked
                    Itm = lvwSchedule.FocusedItem;
                    if (Itm != null)
                    {
                        //If the item is selected 
                        strDM = Itm.SubItems[3].Text;

                        if (Itm.Text == "Daily")
                        {
                            // Setting SelectedItem fires cmbSchedule_SelectedIndexChanged, which
                            // must make the matching group box visible before checkBoxByName tests
                            // it.
                            cmbSchedule.SelectedItem = "Daily";
                        }
                        else if (Itm.Text == "Weekly")
                        {
                            cmbSchedule.SelectedItem = "Weekly";
                            // SubItems[3] holds text built by getWeekDays, four characters per
                            // name, so the loop peels off one name at a time: "Mon Fri Sun "
                            // becomes "Mon ", "Fri " and "Sun ", each trimmed by checkBoxByName.
                            while (!(strDM == ""))
                            {
                                if (strDM.Length > 0 && strDM.IndexOf(" ") > 0 && strDM.Length >= 4)
                                {
                                    strDayorMonth = strDM.Substring(0, 4);
                                    checkBoxByName(strDayorMonth);
                                    strDM = strDM.Remove(0, 4);
                                }
                            }
                        }
                        else if (Itm.Text == "Monthly")
                        {
                            cmbSchedule.SelectedItem = "Monthly";
                            // Same four-character walk over text built by GetMonths; "Jan Mar "
                            // ticks January and March.
                            while (!(strDM == ""))
                            {
                                if (strDM.Length > 0 && strDM.IndexOf(" ") > 0 && strDM.Length >= 4)
                                {
                                    strDayorMonth = strDM.Substring(0, 4);
                                    checkBoxByName(strDayorMonth);
                                    strDM = strDM.Remove(0, 4);
                                }
                            }
                        }


                        // The row stores only time text, so today's date is put in front to give
                        // Convert.ToDateTime a full value; the date part has no effect because
                        // both pickers show time only.
                        strStartTime = DateTime.Now.ToShortDateString() + " " + Itm.SubItems[1].Text.Trim();
                        strStopTime = DateTime.Now.ToShortDateString() + " " + Itm.SubItems[2].Text.Trim();

                        DTPStart.Value = Convert.ToDateTime(strStartTime);
                        DTPStop.Value = Convert.ToDateTime(strStopTime);

                        // The custom flag in SubItems[4].Tag, not the cell text, picks the radio
                        // button, and the row's server id is kept in m_intSelectedCustomId for the
                        // URL filter.
                        if (Convert.ToInt32(Itm.SubItems[4].Tag) == 1)
                        {
                            m_intSelectedCustomId = Convert.ToInt32(Itm.Tag);
                            rbCustomAllowed.Checked = true;
                        }
                        else
                        {
                            m_intSelectedCustomId = 0;
                            rbON.Checked = true;
                        }


                    }
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// checks the check box of the given day or month
        /// </summary>
        /// <param name='strName'></param>
        /// <remarks></remarks>

        private void checkBoxByName(string strName)
        {
            // Decides between day and month names by group box visibility. Visible also reads
            // false while a parent is hidden, so nothing is ticked until btnAdd_Click has shown
            // PanelAdd, and btnEdit_Click calls btnAdd_Click before lvwSchedule_Click to keep that
            // order. Names that match no case are ignored.
            try
            {
                //only one group box for each schedule will be visible
                //so if weekly is visible it is a weekly schedule
                if (GBweekly.Visible)
                {
                    switch (strName.Trim())
                    {
                        case "Sun":
                            chkSun.Checked = true;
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

                else if (GBMonthly.Visible)
                {
                    switch (strName.Trim())
                    {
                        case "Jan":
                            chkJan.Checked = true;
                            break;
                        case "Feb":
                            chkFeb.Checked = true;
                            break;
                        case "Mar":
                            chkMar.Checked = true;
                            break;
                        case "Apr":
                            chkApr.Checked = true;
                            break;
                        case "May":
                            chkMay.Checked = true;
                            break;
                        case "Jun":
                            chkJun.Checked = true;
                            break;
                        case "Jul":
                            chkJul.Checked = true;
                            break;
                        case "Aug":
                            chkAug.Checked = true;
                            break;
                        case "Sep":
                            chkSep.Checked = true;
                            break;
                        case "Oct":
                            chkOct.Checked = true;
                            break;
                        case "Nov":
                            chkNov.Checked = true;
                            break;
                        case "Dec":
                            chkDec.Checked = true;
                            break;
                    }
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }

        /// <summary>
        /// clears all the check boxes in weeks
        /// </summary>
        /// <remarks></remarks>
        private void clearAllDays()
        {
            try
            {
                chkSun.Checked = false;
                chkMon.Checked = false;
                chkTue.Checked = false;
                chkWed.Checked = false;
                chkThu.Checked = false;
                chkFri.Checked = false;
                chkSat.Checked = false;
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }

        /// <summary>
        /// clears all the check boxes in month
        /// </summary>
        /// <remarks></remarks>
        private void clearAllMonths()
        {
            try
            {
                chkJan.Checked = false;
                chkFeb.Checked = false;
                chkMar.Checked = false;
                chkApr.Checked = false;
                chkMay.Checked = false;
                chkJun.Checked = false;
                chkJul.Checked = false;
                chkAug.Checked = false;
                chkSep.Checked = false;
                chkOct.Checked = false;
                chkNov.Checked = false;
                chkDec.Checked = false;
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }

        /// <summary>
        /// shortcut key to select all the schedules 
        /// </summary>
        /// <param name='sender'></param>
        /// <param name='e'></param>
        /// <remarks></remarks>
        private void lvwSchedule_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                // Requires Ctrl alone; with Shift or Alt also held, Modifiers differs and nothing
                // is selected.
                if (e.Modifiers == Keys.Control && e.KeyCode == Keys.A)
                {
                    foreach (ListViewItem Itm in lvwSchedule.Items)
                    {
                        Itm.Selected = true;
                    }
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }
        private void lvwSchedule_KeyUp(object sender, KeyEventArgs e)
        {
            EventArgs myArgs = null;
            try
            {
                // Any key release, including arrow keys that move the focus, reloads the editor
                // from the newly focused row; null is passed because lvwSchedule_Click ignores its
                // event argument.
                lvwSchedule_Click(sender, myArgs);
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }
        #endregion

        private void frmScheduler_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                // An enabled Apply means stored changes have not been sent; answering No cancels
                // the close.
                if (btnApply.Enabled)
                {
                    DialogResult dlgResult = MessageBox.Show("Are you sure you want to quit without applying the changes to the clients?", config.g_cSTRMSGTITLE,
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                    if (dlgResult == DialogResult.No)
                    {
                        e.Cancel = true;
                    }
                }
                else
                {
                    // With nothing pending, the internet scheduler still asks when
                    // getCustomSchedulCount reports 0 for the group.
                    if (m_intSchFor == 1)
                    {
                        if (m_objSch.getCustomSchedulCount(this.m_intSchGroup) == 0)
                        {
                            DialogResult dlgResult = MessageBox.Show("Custom Allowed List is empty for one or more schedules. \n Are you sure you want to quit without applying the changes?", config.g_cSTRMSGTITLE,
                                MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                            if (dlgResult == DialogResult.No)
                            {
                                e.Cancel = true;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // An error here is shown but does not cancel, so the form still closes.
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void frmScheduler_KeyDown(object sender, KeyEventArgs e)
        {
            // KeyPreview is on in the designer, so Escape reaches the form from any focused
            // control; Close still passes through the FormClosing prompts.
            if (e.KeyCode == Keys.Escape)
            {
                this.Close();
            }
        }
        #endregion


        private void lvwSchedule_MouseUp(object sender, MouseEventArgs e)
        {
            Point ItemPosition = new Point();
            int ItemIndex = 0;
            bool blApplyBtnEnabled = false;

            try
            {
                // HitTest gives the clicked cell's column index; it stays 0 when no row is hit and
                // is used below to spot a click in the type column.
                ListViewHitTestInfo info = lvwSchedule.HitTest(e.Location);
                if (info.Item != null)
                {
                    ItemIndex = info.Item.SubItems.IndexOf(info.SubItem);
                }

                var objListView = (ListView)sender;
                ItemPosition = new Point(e.X, e.Y);
                var objListItem = objListView.GetItemAt(ItemPosition.X, ItemPosition.Y);
                if (objListItem == null)
                {
                    // A click on empty space clears ContextMenu and ContextMenuStrip and takes the
                    // focus mark off the previously focused row.
                    objListView.ContextMenu = null;
                    objListView.ContextMenuStrip = null;

                    if (objListView.FocusedItem != null)
                    {
                        // Ensure Default         
                        objListView.FocusedItem.Focused = false;
                    }
                }
                else if (e.Button == MouseButtons.Right)
                {
                    // A right click on a row attaches cMnuList, whose only item removes the
                    // selection through btnDelete_Click.
                    objListView.ContextMenuStrip = cMnuList;
                }
                else if (ItemIndex == 4)
                {
                    // Any other click on a type cell flagged 1 opens the URL filter for the
                    // schedule id that lvwSchedule_Click stored. Apply's state is passed by ref so
                    // the dialog can turn it on, and is then copied back.
                    if (Convert.ToInt32(info.SubItem.Tag) == 1)
                    {
                        blApplyBtnEnabled = btnApply.Enabled;
                        func.showURLfilter(this.m_intSchGroup.ToString(), "", true, this.m_intSelectedCustomId, ref blApplyBtnEnabled);
                        btnApply.Enabled = blApplyBtnEnabled;
                    }
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void mnuRemove_Click(object sender, EventArgs e)
        {
            btnDelete_Click(sender, e);
        }

        private void lnkHelp_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            Point objPoint = this.Location;
            // The help popup is placed relative to the link: a form at (100, 200) with the link at
            // (4, 245) gives (111, 375), 7 pixels right of and 70 pixels above the link's corner.
            func.showHelp(objPoint.X + lnkHelp.Location.X + 7, this.Location.Y + lnkHelp.Location.Y - 70, this);
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            // Closing runs the FormClosing prompts, so Cancel with pending changes still asks.
            this.Close();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Sends pending changes first and closes only if Apply ends up disabled, which means
            // the send succeeded; after other failures the form stays open with the error shown,
            // and the group-removed case is closed by btnApply_Click itself.
            if (btnApply.Enabled)
            {
                btnApply_Click(sender, e);
            }
            if (btnApply.Enabled == false)
            {
                this.Close();
            }
        }

        private void frmScheduler_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Clears the shared reference in config to this form once it has closed.
            config.g_frmSched = null;
        }

        /// <summary>
        /// compares the start and stop time with list of scheduled timing
        /// for no conflict
        /// </summary>
        /// <param name='sStartTime'></param>
        /// <param name='sEndTime'></param>
        /// <param name='sListStartTime'></param>
        /// <param name='sListEndTime'></param>
        /// <returns></returns>
        /// <remarks></remarks>
        public bool IsTimeValid(string sStartTime, string sEndTime, string sListStartTime, string sListEndTime)
        {
            DateTime dtmStartTime;
            DateTime dtmEndTime;
            DateTime dtmListStartTime;
            DateTime dtmListEndTime;
            bool bValid = false;

            try
            {
                // Each string is parsed on its own; time-only text gets today's date, so all four
                // values compare as times on the same day.
                dtmStartTime = Convert.ToDateTime(sStartTime);
                dtmListStartTime = Convert.ToDateTime(sListStartTime);
                dtmEndTime = Convert.ToDateTime(sEndTime);
                dtmListEndTime = Convert.ToDateTime(sListEndTime);

                // The windows overlap if the new start or end lies inside the listed window, ends
                // included, or if the new window strictly encloses it. Example: new 09:00-10:00
                // against listed 10:00-11:00 shares 10:00 and returns false, while 08:00-09:00
                // returns true. The non-short-circuit & and | give the same result as && and || on
                // these bools.
                if ((((dtmStartTime >= dtmListStartTime & dtmStartTime <= dtmListEndTime) | (dtmEndTime >= dtmListStartTime & dtmEndTime <= dtmListEndTime)) | (dtmStartTime < dtmListStartTime & dtmEndTime > dtmListEndTime)))
                {
                    bValid = false;
                }
                else
                {
                    bValid = true;
                }
            }
            catch (Exception ex)
            {
                bValid = false;
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            return bValid;
        }

        /// <summary>
        /// checks for any conflicting schedule 
        /// </summary>
        /// <param name='sScheduleType'></param>
        /// <param name='sListScheduleType'></param>
        /// <param name='nMonthDayWeek'></param>
        /// <param name='nListMonthDayWeek'></param>
        /// <returns></returns>
        /// <remarks></remarks>
        public bool IsDayWeekMonthValid(string sScheduleType, string sListScheduleType, int nMonthDayWeek, int nListMonthDayWeek)
        {
            try
            {
                // A listed daily row runs every day, so it always conflicts and returns false; so
                // does a new daily row, or a weekly row against a monthly one. A listed weekly or
                // monthly row of the same type conflicts only when the masks share a bit: new
                // Mon+Wed = 2|8 = 10 against listed Tue 4 gives 0 and true, and against listed Wed
                // 8 gives 8 and false.
                if ((sListScheduleType == "Weekly" || sListScheduleType == "Monthly") && sScheduleType == sListScheduleType)
                {
                    if ((nMonthDayWeek & nListMonthDayWeek) == 0)
                    {
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                }
                else
                {
                    return false;
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }

        /// <summary>
        /// to add a new schedule
        /// </summary>
        /// <param name='sender'></param>
        /// <param name='e'></param>
        /// <remarks></remarks>
        private void btnAddSchedule_Click(object sender, EventArgs e)
        {
            string strStartTime = null;
            string strStopTime = null;
            string strScheduleType = null;
            string strDM = null;
            short intWeekdays = 0;
            short shrMonths = 0;
            short shrDayMonth = 0;
            short shrIsCustom = 0;
            int intGroupScheduleId = 0;
            short shrSchType = 0;
            ListViewItem lvItem = null;
            try
            {
                // The cap of 20 counts list rows and applies only when adding, since an update
                // adds no row.
                if (lvwSchedule.Items.Count >= 20 && btnAddSchedule.Text == "Add &Schedule")
                {
                    MessageBox.Show("Maximum no. of schedules allowed is 20...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
                // Both picker values are formatted to time text and parsed back, which drops their
                // dates so only the time of day is compared. Stop must be strictly later, so equal
                // times or 22:00 to 02:00 are refused and no window crosses midnight.
                if (DateTime.Compare(Convert.ToDateTime(Strings.Format(DTPStop.Value, config.g_strCustomHourFormat)), Convert.ToDateTime(Strings.Format(DTPStart.Value, config.g_strCustomHourFormat))) <= 0)
                {
                    MessageBox.Show("Stop Time should be greater than Start Time...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
                // SelectedItem is an object, so == here compares references; it matches because
                // the designer fills the combo with the same string literals, which the runtime
                // interns.
                if (cmbSchedule.SelectedItem == "Daily")
                {
                    strDM = "";
                    shrDayMonth = 0;
                    shrSchType = m_objSch.m_cINTDAILYSCH;
                }
                else if (cmbSchedule.SelectedItem == "Weekly")
                {
                    // A weekly schedule needs at least one day; the mask goes to the server as
                    // weekdays, with the month mask left 0.
                    intWeekdays = GetWeekDaysNo();
                    if (intWeekdays == 0)
                    {
                        MessageBox.Show("Please select weekdays!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        return;
                    }
                    else
                    {
                        shrDayMonth = intWeekdays;
                        strDM = getWeekDays(intWeekdays);
                        shrSchType = m_objSch.m_cINTWEEKLYSCH;
                    }
                }
                else if (cmbSchedule.SelectedItem == "Monthly")
                {
                    // Monthly is the mirror case: the month mask is sent, with the weekday mask
                    // left 0.
                    shrMonths = GetMonthsNo();
                    if (shrMonths == 0)
                    {
                        MessageBox.Show("Please select months...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        return;
                    }
                    else
                    {
                        shrDayMonth = shrMonths;
                        strDM = GetMonths(shrMonths);
                        shrSchType = m_objSch.m_cINTMONTHLYSCH;
                    }
                }

                // These strings are what the server and the list receive, in the format that
                // IsTimeValid and lvwSchedule_Click parse back.
                strStartTime = Strings.Format(DTPStart.Value, config.g_strCustomHourFormat);
                strStopTime = Strings.Format(DTPStop.Value, config.g_strCustomHourFormat);
                strScheduleType = cmbSchedule.SelectedItem.ToString();

                // A new window conflicts with a row only when both the times overlap and the days
                // overlap, as IsTimeValid and IsDayWeekMonthValid decide; the first conflict stops
                // the whole add or update.
                foreach (ListViewItem objListView in lvwSchedule.Items)
                {
                    //also checks whether the time already exists

                    if (btnAddSchedule.Text != "Add &Schedule")
                    {
                        // In update mode the focused row, the one being edited, is skipped so a
                        // row can't conflict with its own old values.
                        if (objListView != lvwSchedule.FocusedItem)
                        {
                            if (!IsTimeValid(strStartTime, strStopTime, objListView.SubItems[1].Text, objListView.SubItems[2].Text) && !IsDayWeekMonthValid(strScheduleType, Convert.ToString(objListView.SubItems[0].Text), shrDayMonth, Convert.ToInt16(objListView.SubItems[3].Tag)))
                            {
                                MessageBox.Show("The Schedule time already exists, it overlaps with an existing schedule...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                return;
                            }
                        }
                    }
                    else if (!IsTimeValid(strStartTime, strStopTime, objListView.SubItems[1].Text, objListView.SubItems[2].Text) && !IsDayWeekMonthValid(strScheduleType, Convert.ToString(objListView.SubItems[0].Text), shrDayMonth, Convert.ToInt16(objListView.SubItems[3].Tag)))
                    {
                        MessageBox.Show("The Schedule time already exists, it overlaps with an existing schedule...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        return;
                    }

                }

                // custom allowed list
                if (rbCustomAllowed.Checked)
                {
                    // 1 stores the schedule as custom allowed list and 0 as plain internet on; the
                    // same flag lands in SubItems[4].Tag.
                    shrIsCustom = 1;
                }
                // add new schedule
                if (btnAddSchedule.Text == "Add &Schedule")
                {
                    // A returned id above 0 is taken as success and becomes the row's Tag; any
                    // other value adds no row.
                    intGroupScheduleId = m_objSch.addSchedule(this.m_intSchGroup.ToString(), shrSchType, intWeekdays, shrMonths,
                        strStartTime, strStopTime, m_intSchFor,0, shrIsCustom);
                    if (intGroupScheduleId > 0)
                    {
                        lvItem = new ListViewItem(strScheduleType);
                        lvItem.Tag = intGroupScheduleId;
                        lvItem.SubItems.Add(strStartTime);
                        lvItem.SubItems.Add(strStopTime);
                        lvItem.SubItems.Add(strDM);
                        lvItem.SubItems[3].Tag = shrDayMonth;

                        if (shrIsCustom == 1)
                        {
                            lvItem.UseItemStyleForSubItems = false; //since the client type will be a link and the link should be applied only for that subitem.

                            lvItem.SubItems.Add("Custom Allowed List ON");
                            lvItem.SubItems[4].Tag = 1;

                            lvItem.SubItems[4].ForeColor = SystemColors.HotTrack;
                            //Url visited color
                            lvItem.SubItems[4].Font = new Font(SystemFonts.DefaultFont, FontStyle.Underline);
                            //underline click
                        }
                        else
                        {
                            lvItem.SubItems.Add("Internet ON");
                            lvItem.SubItems[4].Tag = 0;
                        }
                        
                        // EnsureVisible scrolls to the new row, and the width rule from Load is
                        // repeated because the count may have just reached five.
                        lvwSchedule.Items.Add(lvItem);
                        lvItem.EnsureVisible();
                        if (m_intSchFor == 1)
                        {
                            if (lvwSchedule.Items.Count >= intSCHlimit)
                            {
                                lvwSchedule.Columns[0].Width = intColumnWidthLimitSCH;
                            }
                        }
                        else
                        {
                            if (lvwSchedule.Items.Count >= intSCHlimit)
                            {
                                lvwSchedule.Columns[3].Width = intColumnWidthLimitApp;
                            }
                        }
                    }
                }
                else
                {
                    //update schedule
                    intGroupScheduleId = Convert.ToInt32(lvwSchedule.FocusedItem.Tag);
                    // Update uses the focused row's id and rewrites that row in place; the
                    // captions return to add mode only when the server update succeeds.
                    if (m_objSch.updateSchedule(intGroupScheduleId, this.m_intSchGroup, shrSchType, intWeekdays,
                        shrMonths, strStartTime, strStopTime, m_intSchFor, 0, shrIsCustom))
                    {
                        lvItem = lvwSchedule.FocusedItem;
                        lvItem.SubItems[0].Text = strScheduleType;
                        lvItem.SubItems[1].Text = strStartTime;
                        lvItem.SubItems[2].Text = strStopTime;
                        lvItem.SubItems[3].Text = strDM;
                        lvItem.SubItems[3].Tag = shrDayMonth;
                        if (shrIsCustom == 1)
                        {
                            lvItem.UseItemStyleForSubItems = false; //since the client type will be a link and the link should be applied only for that subitem.

                            lvItem.SubItems[4].Text = "Custom Allowed List ON";
                            lvItem.SubItems[4].Tag = 1;

                            lvItem.SubItems[4].ForeColor = SystemColors.HotTrack;
                            //Url visited color
                            lvItem.SubItems[4].Font = new Font(SystemFonts.DefaultFont, FontStyle.Underline);
                            //underline click
                        }
                        else
                        {
                            // Setting UseItemStyleForSubItems back to true makes the cell drop the
                            // link colour and underline left over from a custom row, because
                            // subitem styles are then ignored.
                            lvItem.UseItemStyleForSubItems = true;
                            lvItem.SubItems[4].Text = "Internet ON";
                            lvItem.SubItems[4].Tag = 0;
                        }

                        lvItem.EnsureVisible();
                        btnEdit.Text = "&Edit";
                        btnAddSchedule.Text = "Add &Schedule";
                    }
                }
                // The pickers are reset after every attempt that passed validation, whether or not
                // the server call succeeded.
                DTPStart.Value = func.getCurDate();
                DTPStop.Value = func.getCurDate();

                DTPStart.Text = Strings.Format(func.getCurDate(), config.g_strCustomHourFormat);
                DTPStop.Text = Strings.Format(func.getCurDate(), config.g_strCustomHourFormat);
              
                // Same focus rule as btnDelete_Click: a disabled scheduler draws focus to Enable;
                // otherwise Apply is turned on and focused.
                scheduleButton();
                if (btnSchedule.Enabled && btnSchedule.Text == "Enable Sched&uler")
                {
                    btnSchedule.Focus();
                }
                else
                {
                    btnApply.Enabled = true;
                    btnApply.Focus();
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// make the group boxes visible when change in combo box is invoked
        /// </summary>
        /// <param name='sender'></param>
        /// <param name='e'></param>
        /// <remarks></remarks>
        private void cmbSchedule_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // The three group boxes share one location, so exactly one is shown;
                // checkBoxByName uses this visibility to tell whether names are days or months.
                if (cmbSchedule.SelectedItem.ToString() == "Daily")
                {
                    GBMonthly.Visible = false;
                    GBweekly.Visible = false;
                    GBdaily.Visible = true;
                }
                else if (cmbSchedule.SelectedItem.ToString() == "Weekly")
                {
                    GBMonthly.Visible = false;
                    GBdaily.Visible = false;
                    GBweekly.Visible = true;
                }
                else if (cmbSchedule.SelectedItem.ToString() == "Monthly")
                {
                    GBdaily.Visible = false;
                    GBweekly.Visible = false;
                    GBMonthly.Visible = true;
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void lvwSchedule_ItemMouseHover(object sender, ListViewItemMouseHoverEventArgs e)
        {
        }

        private void lvwSchedule_MouseHover(object sender, EventArgs e)
        {
        }

        private ListViewItem.ListViewSubItem lvwSubItm;

        private void lvwSchedule_MouseMove(object sender, MouseEventArgs e)
        {
            Point ItemPos = new Point(e.X, e.Y);
            ListViewItem Item = lvwSchedule.GetItemAt(e.X, e.Y);
            if (Item != null)
            {
                // The hand cursor appears only over a type cell whose Tag is 1, the same test
                // lvwSchedule_MouseUp uses before opening the URL filter; every row built in this
                // form has five subitems, so index 4 exists.
                if (Item.SubItems[4].Bounds.Contains(ItemPos) && Convert.ToInt32(Item.SubItems[4].Tag) == 1)
                {
                    lvwSubItm = Item.SubItems[4];
                    lvwSchedule.Cursor = System.Windows.Forms.Cursors.Hand;

                }
                else
                {
                    lvwSchedule.Cursor = System.Windows.Forms.Cursors.Default;
                }

            }
            else
            {
                lvwSchedule.Cursor = System.Windows.Forms.Cursors.Default;
            }
        }

        /// <summary>
        /// edit the schedule
        /// </summary>
        /// <param name='sender'></param>
        /// <param name='e'></param>
        /// <remarks></remarks>
        private void btnEdit_Click(object sender, EventArgs e)
        {
            try
            {
                // The caption toggles between edit and cancel, and btnAddSchedule's caption
                // switches with it; btnAddSchedule_Click reads that caption to choose update over
                // add.
                if (btnEdit.Text == "&Edit")
                {
                    if (lvwSchedule.SelectedItems.Count == 0)
                    {
                        MessageBox.Show("Please select the schedule to be edited...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        lvwSchedule.Focus();
                        return;
                    }

                    // Opens the add panel first when it is not yet open, so the group boxes are
                    // visible when lvwSchedule_Click ticks the days or months.
                    if (btnAdd.Enabled)
                    {
                        btnAdd_Click(sender, e);
                    }

                    // Loads the focused row; with several rows selected, the focused one is
                    // edited, and only it is skipped in the overlap check.
                    lvwSchedule_Click(sender, e);
                    btnAddSchedule.Text = "Update &Schedule";
                    btnEdit.Text = "Cancel &Edit";

                    DTPStart.Focus();
                }
                else
                {
                    // Cancelling only restores the captions; the editor keeps the loaded values,
                    // and the next Add Schedule saves them as a new row.
                    btnAddSchedule.Text = "Add &Schedule";
                    btnEdit.Text = "&Edit";
                    lvwSchedule.Focus();
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void lvwSchedule_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // Edit and Remove need a selection; any change to it, including rows being
                // removed, updates both buttons.
                if (lvwSchedule.SelectedItems.Count > 0)
                {
                    btnEdit.Enabled = true;
                    btnDelete.Enabled = true;
                }
                else
                {
                    btnEdit.Enabled = false;
                    btnDelete.Enabled = false;
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace,
                    clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }
    }
}
