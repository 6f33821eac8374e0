/*
 * Loads the timer for the group and computer given in m_intTimerGroup and m_intTimerSystem, shows
 * it in the radio buttons and the picker, and lets the user set a new on/off switch with a period
 * in hours and minutes. Loading presets the controls and then disables Apply. Any later change to
 * those controls enables Apply again, so Apply's enabled state is the "unsaved changes" flag that
 * OK, Apply and closing all check. Apply writes the timer for each selected computer, or for the
 * single one, and sends its schedule over the console socket. The caller must set the public
 * fields before the form loads.
 */
using System;
using System.Windows.Forms;
using BrowseControl.comn;
using BrowseControl.cls;
using bcData = BrowseControl.cls.dataProcess;
using FirebirdSql.Data.FirebirdClient;


namespace BrowseControl
{
    public partial class frmTimer : Form
    {

        /// <summary>
        /// Reads and writes the timer rows, both when the form loads and when Apply writes.
        /// </summary>
        private cls.timer m_objTimer = new cls.timer();
        /// <summary>
        /// One-based collection of ListViewItems whose Tag holds a computer id. When it has more
        /// than one item, Apply writes to each of them instead of to m_intTimerSystem.
        /// </summary>
        public Microsoft.VisualBasic.Collection m_computerCollection = new Microsoft.VisualBasic.Collection();
        /// <summary>
        /// Group and computer ids whose timer is read on load, and written on Apply when the
        /// collection has at most one item.
        /// </summary>
        public int m_intTimerGroup = 0;
        public int m_intTimerSystem = 0;

        public frmTimer()
        {
            InitializeComponent();
        }

        private void frmTimer_Load(object sender, EventArgs e)
        {
            try
            {
                CurrentTimerStat();
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);

                // One HRESULT value is taken to mean the group or computer is gone, so the form
                // closes instead of staying open with unset controls.
                if (System.Runtime.InteropServices.Marshal.GetHRForException(ex) == -2147467262)
                {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Please refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    this.Close();
                }
                else
                {
                    MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
        }

        /// <summary>
        /// Sets the controls from every timer row the reader returns, so with several rows the last
        /// one wins. Each branch checks one radio button and disables the other, so only one switch
        /// is offered. Setting Checked or Value fires the change handlers, which enable Apply.
        /// </summary>
        private void CurrentTimerStat()
        {
            FbDataReader tmpdatareader = null;

            int intTimerType = 0;

            try
            {
                // User mode reads through getUserTimer and the other modes through getTimer. Both
                // return a reader that this method must close.
                if (comn.config.g_INTBCMODE == (int)bcData.bcMode.bcUserMode)
                {
                    tmpdatareader = m_objTimer.getUserTimer(m_intTimerGroup, m_intTimerSystem);
                }
                else
                {
                    tmpdatareader = m_objTimer.getTimer(m_intTimerGroup, m_intTimerSystem);
                }

                while (tmpdatareader.Read())
                {
                    // SCHEDULE_TYPE picks one of three cases. A value that matches none of them
                    // leaves the controls as the designer set them.
                    intTimerType = System.Convert.ToInt32(tmpdatareader["SCHEDULE_TYPE"]);

                    if (intTimerType == (int)cls.timer.timerType.tmrNormal)
                    {
                        // ON_INTERNET 1 offers only an OFF timer. Any other value offers only ON.
                        if (System.Convert.ToInt32(tmpdatareader["ON_INTERNET"]) == 1)
                        {
                            rboON.Enabled = false;
                            this.rboOFF.Checked = true;
                        }
                        else
                        {
                            rboOFF.Enabled = false;
                            this.rboON.Checked = true;
                        }

                        // MinDate formats as "00:00", which Apply refuses, so the user has to pick
                        // a period before saving.
                        this.DTPTimer.Value = this.DTPTimer.MinDate;
                    }
                    else if (intTimerType == (int)cls.timer.timerType.tmrScheduler)
                    {
                        this.DTPTimer.Value = this.DTPTimer.MinDate;

                        schSettings objSchedule = new schSettings();
                        // For a schedule, the scheduler's current status for the group picks the
                        // offered switch: schON offers OFF, any other status offers ON.
                        if (objSchedule.checkCurScheduleStatus(m_intTimerGroup) == (int)cls.schSettings.schedulerType.schON)
                        {
                            rboON.Enabled = false;
                            this.rboOFF.Checked = true;
                        }
                        else
                        {
                            rboOFF.Enabled = false;
                            this.rboON.Checked = true;
                        }

                        objSchedule = null;
                    }
                    else if (intTimerType == (int)cls.timer.timerType.tmrXTender)
                    {
                        // For this timer type the stored mode is shown as it is: tmrOff checks
                        // OFF, any other mode checks ON.
                        if (System.Convert.ToInt32(tmpdatareader["TIMER_TYPE"]) == (int)cls.timer.timerMode.tmrOff)
                        {
                            this.rboOFF.Checked = true;
                            rboON.Enabled = false;
                        }
                        else
                        {
                            rboOFF.Enabled = false;
                            this.rboON.Checked = true;
                        }

                        // A null TIMER_PERIOD falls back to MinDate, which shows as 00:00.
                        if (tmpdatareader["TIMER_PERIOD"] == System.DBNull.Value)
                        {
                            this.DTPTimer.Value = this.DTPTimer.MinDate;
                        }
                        else
                        {
                            this.DTPTimer.Value = System.Convert.ToDateTime(tmpdatareader["TIMER_PERIOD"]);
                        }
                    }
                } // end while loop.

                tmpdatareader.Close();
                // The presets above have already enabled Apply through the change handlers.
                // Disabling it here marks the loaded values as unchanged, so it must come after
                // the loop.
                this.btnApply.Enabled = false;

                this.btnOK.Focus();

            }
            catch (Exception ex)
            {
                // Closes the reader on failure, then logs the error and rethrows it so
                // frmTimer_Load shows the message.
                if (tmpdatareader != null)
                {
                    if (tmpdatareader.IsClosed == false)
                    {
                        tmpdatareader.Close();
                    }

                    tmpdatareader = null;
                }

                clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);

                throw ex;
            }
            finally
            {
                tmpdatareader = null;
            }

        }
        /// <summary>
        /// Runs Apply first if there are changes. Apply returns still enabled when it refuses a
        /// 00:00 period or a write fails, and in that case the form stays open. Otherwise it closes.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            if (this.btnApply.Enabled)
            {
                this.btnApply_Click(sender, e);
            }

            if (this.btnApply.Enabled == false)
            {
                this.Close();
            }
        }

        /// <summary>
        /// A change to either radio button or to the picker marks the form as changed by enabling
        /// Apply.
        /// </summary>
        private void rboON_CheckedChanged(object sender, EventArgs e)
        {
            this.btnApply.Enabled = true;
        }

        private void rboOFF_CheckedChanged(object sender, EventArgs e)
        {
            this.btnApply.Enabled = true;
        }

        private void DTPTimer_ValueChanged(object sender, EventArgs e)
        {
            this.btnApply.Enabled = true;
        }

        private void btnApply_Click(object sender, EventArgs e)
        {
            int i = 1;
            ListViewItem lst = null;
            string strTimerPeriod = null;

            try
            {
                // Keeps only the time of day: a value of 1 h 30 min gives "01:30". "00:00", which
                // is also what load shows when no period is set, is refused.
                strTimerPeriod = this.DTPTimer.Value.ToString("HH:mm").ToString();
                if (strTimerPeriod.Trim() == "00:00")
                {
                    MessageBox.Show("Enter a valid timer period!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }

                // Cleared before any write starts. An ordinary write error below marks the
                // changes as pending again.
                this.btnApply.Enabled = false;

                int intTimerOnOff = 0;

                // Stored as 0 for an OFF timer and 1 for an ON timer.
                if (this.rboOFF.Checked)
                {
                    intTimerOnOff = 0;
                }
                else
                {
                    intTimerOnOff = 1;
                }

                // The VB collection is one-based, so the loop runs from 1 to Count. Each item's
                // Tag gives the computer id. Each computer is written, and its schedule sent, in
                // turn. A single item or an empty collection uses m_intTimerSystem instead.
                if (m_computerCollection.Count > 1)
                {
                    int totalColl = m_computerCollection.Count;
                    for (i = 1; i <= totalColl; ++i)
                    {
                        lst = (ListViewItem)m_computerCollection[i];
                        m_objTimer.updateTimer(m_intTimerGroup, Convert.ToInt32(lst.Tag), intTimerOnOff, strTimerPeriod);
                        // Sends the group/computer schedule data over the console socket right
                        // after that computer's row is updated.
                        comn.func.Send(comn.config.g_sktConsole, bcData.getScheduleData(m_intTimerGroup.ToString(), lst.Tag.ToString()));
                    }
                }
                else
                {
                    m_objTimer.updateTimer(m_intTimerGroup, m_intTimerSystem, intTimerOnOff, strTimerPeriod);
                    comn.func.Send(comn.config.g_sktConsole, bcData.getScheduleData(m_intTimerGroup.ToString(), m_intTimerSystem.ToString()));
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);

                // Two HRESULT values are taken to mean the target was removed. Any other value
                // shows its HRESULT together with the message.
                if (System.Runtime.InteropServices.Marshal.GetHRForException(ex) == -2147467262 || System.Runtime.InteropServices.Marshal.GetHRForException(ex) == -2147024809)
                {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Please refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    this.Close();
                }
                else
                {
                    this.btnApply.Enabled = true;
                    MessageBox.Show(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            finally
            {
                this.btnOK.Focus();
            }

        }

        private void frmTimer_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                // Asks for confirmation only while Apply is enabled; answering No cancels the
                // close. This check runs for every close, whether from Escape, Cancel or OK.
                if (this.btnApply.Enabled == true)
                {
                    DialogResult iReply = MessageBox.Show("Are you sure you want to quit without applying the changes?", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                    if (iReply == DialogResult.No)
                    {
                        e.Cancel = true;
                    }
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void frmTimer_KeyDown(object sender, KeyEventArgs e)
        {
            // KeyPreview is on, so Escape closes the form from any focused control and still goes
            // through the FormClosing check.
            if (e.KeyCode == Keys.Escape)
            {
                this.Close();
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void frmTimer_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Clears the global reference to this dialog once it has closed.
            config.g_frmTimer = null;
        }

    }
}
