/*
 * Runs the console's options dialog. On load it reads the stored server name, the new-member group
 * and the console port, lists the groups, and shows only the tabs that the operator's role and
 * permissions allow. Every edit enables Apply, and Apply's enabled state also serves as the form's
 * dirty flag: OK, Cancel and Escape check it to decide whether to save first or ask before
 * discarding. Apply validates and saves the server name, port and group, then changes the password
 * only when a password box is filled in. It disables itself again only when both steps succeed.
 * Edits to the server or port also set conChanged, which triggers a one-time notice that the
 * console must restart.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using FirebirdSql.Data.FirebirdClient;
using BrowseControl.cls;
using BrowseControl.comn;
using Microsoft.Win32;

namespace BrowseControl
{
    public partial class frmOptions:Form
    {
        #region variable declaration

        /// <summary>
        /// Group ID read from the settings row by FillConnections. FillGroups compares each row's
        /// GROUP_ID with it to preselect the combo entry, so FillConnections must run first.
        /// </summary>
        private int m_intGroupID;

        private string m_strFlag;

        /// <summary>
        /// Set by edits to the server or port boxes. btnApply_Click uses it to show the restart
        /// notice once, then clears it.
        /// </summary>
        private bool conChanged;  
 
        #endregion
        
        #region form load

        public frmOptions()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Filling the boxes and the combo fires their change handlers, which enable Apply and set
        /// conChanged. The resets after each fill step return the form to an unmodified state. A
        /// failure is logged and shown, and the dialog stays open with whatever was filled.
        /// </summary>
        private void frmOptions_Load(object sender, EventArgs e)
        {
            try
            {
                // When g_INTBCMODE is 1 the label speaks of users, matching FillConnections, which
                // reads ADDTOGROUP_USER in that mode instead of ADDTOGROUP.
                if (config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                {
                    lblNewaddsystem.Text = "Put newly added USERS to the group:";
                }

                if ((conn.registry.serverName != null))
                {
                    txtDBserver.Text = conn.registry.serverName;
                }
                else
                {
                    txtDBserver.Text = "";
                }
               
                FillConnections();
                // Setting txtDBserver.Text above and the port box inside FillConnections both
                // fired TextChanged, so conChanged is cleared here.
                conChanged = false;
                                
                FillGroups();

                // FillGroups selecting a combo item fires CmbNew_SelectedIndexChanged, which
                // enabled Apply. Disabling it lets an untouched dialog close without the
                // unsaved-changes prompt.
                btnApply.Enabled = false;

                // The designer adds all three pages. Clearing them and re-adding lets the role
                // decide which pages appear.
                TabSettings.TabPages.Clear();

                // Role 1 gates General and Password on allowOperation for the current operator.
                // Connection is added in every branch, so TabPages[0] below always exists.
                if (config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                {
                    operations objOper = new operations();
                    if (objOper.allowOperation(config.g_INTOPERATOR, (int)cls.operations.UserOperation.GENERALSETTINGS) == true)
                    {
                        TabSettings.TabPages.Add(tabGeneral);
                    }
                    TabSettings.TabPages.Add(TabDBconnection);
                    if (objOper.allowOperation(config.g_INTOPERATOR, (int)cls.operations.UserOperation.EDITOWNPASSWORD) == true)
                    {
                        TabSettings.TabPages.Add(tabPassword);
                    }
                    objOper = null;
                }
                else if (config.g_INTUSERROLE == (int)cls.operations.USERROLE.ADMINISTRAOR)
                {
                    TabSettings.TabPages.Add(tabGeneral);
                    TabSettings.TabPages.Add(TabDBconnection);
                    TabSettings.TabPages.Add(tabPassword);
                }
                else
                {
                    TabSettings.TabPages.Add(tabGeneral);
                    TabSettings.TabPages.Add(TabDBconnection);
                }
                // Clearing the selection before choosing the first page forces a selected-index
                // change, so TabSettings_SelectedIndexChanged runs and lblCap matches the page
                // shown.
                TabSettings.SelectedTab = null;
                TabSettings.SelectedTab = TabSettings.TabPages[0];
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        #endregion

        #region general method

        /// <summary>
        /// btnApply_Click disables Apply only when settings and password both save, so the second
        /// test closes the dialog only after full success or when nothing was pending. On a
        /// validation failure the dialog stays open on the message.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            if (btnApply.Enabled == true)
            {
                btnApply_Click(sender, e);
            }
            if (btnApply.Enabled == false)
            {
                this.Close();
            }
        }
        #endregion
               
        #region textBox Change events
        /// <summary>
        /// Each edit enables Apply, which also marks unsaved changes for frmOptions_FormClosing and
        /// btnOK_Click.
        /// </summary>
        private void txtDBserver_TextChanged(object sender, EventArgs e)
        {
            btnApply.Enabled = true;
            conChanged = true;
        }

        private void txtConsolePort_TextChanged(object sender, EventArgs e)
        {
            btnApply.Enabled = true;
            conChanged = true;
        }

        /// <summary>
        /// Typing hides the success label left from a previous change. Clearing a box, as
        /// updatePass does after success, leaves the label visible but still enables Apply.
        /// </summary>
        private void txtOldPassword_TextChanged(object sender, EventArgs e)
        {
            if (txtOldPassword.Text != "")
            {
                lblMessage.Visible = false;
            }
            btnApply.Enabled = true;
        }

        private void txtNewPassword_TextChanged(object sender, EventArgs e)
        {
            if (txtNewPassword.Text != "")
            {
                lblMessage.Visible = false;
            }
            btnApply.Enabled = true;
        }

        private void txtConfirm_TextChanged(object sender, EventArgs e)
        {
            if (txtConfirm.Text != "")
            {
                lblMessage.Visible = false;
            }
            btnApply.Enabled = true;
        }
        #endregion

        #region combo Change event
        private void CmbNew_SelectedIndexChanged(object sender, EventArgs e)
        {
            btnApply.Enabled = true;
        }
        #endregion

        #region fill data methods

        /// <summary>
        /// Adds one combo entry per group row, in reader order. The first row gets a [Root] suffix,
        /// so Updatesettings handles index 0 specially instead of looking it up by name. Example:
        /// rows (1, All) and (4, Sales) with m_intGroupID 4 give the items All[Root] and Sales,
        /// with Sales selected.
        /// </summary>
        private void FillGroups()
        {
            FbDataReader colGroups = null;
            int iGrpcnt = 0;
            string groupName = null;
            try
            {
                colGroups = config.g_objOptions.getGroups();
                while (colGroups.Read())
                {
                    if (iGrpcnt == 0)
                    {
                        groupName = colGroups["GROUP_NAME"] + "[Root]";
                    }
                    else
                    {
                        groupName = colGroups["GROUP_NAME"].ToString();
                    }
                    CmbNew.Items.Add(groupName);
                    if (Convert.ToInt32(colGroups["GROUP_ID"]) == m_intGroupID)
                    {
                        CmbNew.SelectedItem = groupName;
                    }
                    iGrpcnt = iGrpcnt + 1;
                }
                colGroups.Close();
                // With no matching ID the first item is chosen. An empty reader leaves Items
                // empty, so Items[0] throws and the error reaches frmOptions_Load's handler.
                if (CmbNew.SelectedItem == null)
                {
                    CmbNew.SelectedItem = CmbNew.Items[0];
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            finally
            {
                colGroups = null;
            }
        }

        /// <summary>
        /// Reads the settings rows; if several come back, the last row's values win. The column
        /// holding the group depends on g_INTBCMODE, matching the label chosen in frmOptions_Load.
        /// </summary>
        private void FillConnections()
        {
            FbDataReader colGroups = null;
            try
            {
                colGroups = config.g_objOptions.getConn();
                while (colGroups.Read())
                {
                    if (config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                    {
                        m_intGroupID = Convert.ToInt32(colGroups["ADDTOGROUP_USER"]);
                    }
                    else
                    {
                        m_intGroupID = Convert.ToInt32(colGroups["ADDTOGROUP"]);
                    }
                    // Setting the port text fires txtConsolePort_TextChanged, which is why
                    // frmOptions_Load clears conChanged afterwards.
                    this.txtConsolePort.Text = colGroups["CONSOLE_PORT"].ToString();
                }
                colGroups.Close();
                btnApply.Enabled = false;
            }
            catch (Exception ex)
            {
                // Closes the reader if the failure happened while it was open, before logging and
                // rethrowing to frmOptions_Load.
                if (colGroups != null)
                {
                    if (colGroups.IsClosed != true)
                    {
                        colGroups.Close();
                    }
                    colGroups = null;
                }
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            finally
            {
                colGroups = null;
            }
        }
        #endregion

        #region Update data methods
        /// <summary>
        /// Validates the connection fields, resolves the group ID and saves. A validation failure
        /// shows a message, focuses the offending box and returns false, so btnApply_Click skips
        /// the password step. An exception is only reported.
        /// </summary>
        private bool Updatesettings()
        {
            int iPort = 0;
            int iAddToGrp = 0;
            bool retVal = false;
            try
            {
                if (txtDBserver.Text == "")
                {
                    MessageBox.Show("Server name cannot be empty...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    txtDBserver.Focus();
                    return retVal;
                }
                // txtDBserver_KeyPress filters typed keys only, so pasted text is checked again
                // here against g_anyOfSystemName.
                if (txtDBserver.Text.IndexOfAny(config.g_anyOfSystemName) != -1)
                {
                    MessageBox.Show("Server name contains characters which are not allowed...! Characters which are not allowed include `~!@#$%^&*()=+[]{}\\|;:'<.>/?,\" and space."
                                    , config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    txtDBserver.Focus();
                    return retVal;
                }
                if (txtConsolePort.Text == "")
                {
                    MessageBox.Show("Port Number cannot be empty...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    txtConsolePort.Focus();
                    return retVal;
                }
                else
                {
                    // MaxLength 5 keeps the value below 100000, so the conversion cannot overflow.
                    // Pasted non-digits make it throw, and the catch below reports that and
                    // returns false. Example: 70000 and 0 fail the range check, while 8080 passes.
                    iPort = Convert.ToInt32(txtConsolePort.Text.Trim());
                    if (iPort > 65535 || iPort < 1)
                    {
                        MessageBox.Show("Port Number should be in the range 1 and 65535...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        txtConsolePort.Focus();
                        return retVal;
                    }
                }
                // The first entry carries FillGroups' [Root] suffix, so it cannot be found by name
                // and maps to ID 1. Other entries are resolved by name through getGroupId.
                if (CmbNew.SelectedIndex == 0)
                {
                    iAddToGrp = 1;
                }
                else
                {
                    iAddToGrp = config.g_objOptions.getGroupId(CmbNew.SelectedItem.ToString());
                }
                // The server name goes to the registry before the port and group reach the
                // database. A failure in UpdateSettings therefore leaves the new server name saved
                // while this method returns false.
                conn.registry.setRegistryEntry("Server", txtDBserver.Text.Trim());
                config.g_objOptions.UpdateSettings(iPort, iAddToGrp);
                retVal = true;
                return retVal;
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            return false;
        }

        /// <summary>
        /// Changes the console password only when a box holds non-blank text. When all three are
        /// blank it returns true, so Apply can still complete.
        /// </summary>
        private bool updatePass()
        {
            bool retVal = false;
            try
            {
                // True when the new password is non-blank, or when either the old or the confirm
                // box is non-blank; only three blank boxes skip the block.
                if (!(txtNewPassword.Text.Trim() == "") || !((txtOldPassword.Text.Trim() == "") & (txtConfirm.Text.Trim() == "")))
                {                   
                    // Checks run in order: new password present, confirmation matches, allowed
                    // characters, then the old password through checkPassword. checkPassword is
                    // reached only after the new password passes.
                    if (txtNewPassword.Text.Trim().Length == 0)
                    {
                        MessageBox.Show("Please enter password...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        txtNewPassword.Focus();
                        txtNewPassword.SelectAll();
                        return false;
                    }

                    if (!((txtNewPassword.Text.Trim() == txtConfirm.Text.Trim())))
                    {
                        MessageBox.Show("Password mismatch...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        txtConfirm.Focus();
                        txtConfirm.SelectAll();
                        return false;
                    }
                    if (txtNewPassword.Text.Trim().IndexOfAny(config.g_anyOfpassword) != -1)
                    {
                        MessageBox.Show("New password contains characters which are not allowed...! Characters which are not allowed include `~!@#$%^&*()=+[]{}\\|;:'<>/?,_-\" and space.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        txtNewPassword.Focus();
                        txtNewPassword.SelectAll();
                        return false;
                    }
                    // The old password is passed as typed, without trimming, while the new one is
                    // saved trimmed.
                    if (config.g_objOptions.checkPassword(txtOldPassword.Text) == true)
                    {
                        config.g_objOptions.updatePassword(txtConfirm.Text.Trim());
                        lblMessage.Visible = true;
                        // Clearing the boxes fires their TextChanged handlers, which re-enable
                        // Apply; btnApply_Click disables it again after this returns true. The
                        // success label stays visible because the cleared text is empty.
                        txtOldPassword.Text = "";
                        txtNewPassword.Text = "";
                        txtConfirm.Text = "";
                        retVal = true;
                    }
                    else
                    {
                        MessageBox.Show("Invalid password...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        txtOldPassword.Focus();
                        return false;
                    }
                }
                else
                {
                    retVal = true;
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            return retVal;
        }
        #endregion

        #region apply button click
        /// <summary>
        /// Runs the two saves in order, and the password step runs only when the settings saved.
        /// Apply is disabled only when both succeed, which is how btnOK_Click and
        /// frmOptions_FormClosing learn that nothing is pending.
        /// </summary>
        private void btnApply_Click(object sender, EventArgs e)
        {
            try
            {
                if (lblMessage.Visible == true)
                {
                    lblMessage.Visible = false;
                }
                if (Updatesettings() == true)
                {
                    if (updatePass() == true)
                    {
                        btnApply.Enabled = false;
                        btnOK.Focus();
                    }

                    // The restart notice depends only on the settings save, so it appears even
                    // when the password step failed. conChanged is then cleared, so the notice
                    // shows once until the next server or port edit.
                    if (conChanged == true)
                    {
                        MessageBox.Show("Please restart BrowseControl Console for the connection changes to take effect.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
                        conChanged = false;
                    }
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            m_strFlag = "";
        }
        #endregion

        #region control enter event
        private void txtDBserver_Enter(object sender, EventArgs e)
        {
            txtDBserver.SelectAll();
        }

        private void txtConsolePort_Enter(object sender, EventArgs e)
        {
            txtConsolePort.SelectAll();
        }

        private void txtOldPassword_Enter(object sender, EventArgs e)
        {
            txtOldPassword.SelectAll();
        }

        private void txtNewPassword_Enter(object sender, EventArgs e)
        {
            txtNewPassword.SelectAll();
        }

        private void txtConfirm_Enter(object sender, EventArgs e)
        {
            txtConfirm.SelectAll();
        }
        #endregion

        #region form event
        /// <summary>
        /// An enabled Apply means unsaved edits, and answering No cancels the close. This covers
        /// Cancel, Escape and the title-bar close; OK arrives here with Apply already disabled
        /// after a successful save.
        /// </summary>
        private void frmOptions_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                if (btnApply.Enabled == true)
                {
                    DialogResult result1 = MessageBox.Show("Are you sure you want to quit without applying the changes?", config.g_cSTRMSGTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                    if (result1 == DialogResult.No)
                    {
                        e.Cancel = true;
                        return;
                    }
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// KeyPreview is on, so Escape closes the dialog from any control, still passing through
        /// the unsaved-changes prompt.
        /// </summary>
        private void frmOptions_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                this.Close();
            }

        }
        #endregion

        #region textbox keyDown event
        /// <summary>
        /// Ctrl+A selects the whole text; marking the key handled stops the box from processing it
        /// further.
        /// </summary>
        private void txtDBserver_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.Control && e.KeyCode == Keys.A)
            {
                e.Handled = true;
                txtDBserver.SelectAll();
            }
        }

        private void txtConsolePort_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.Control && e.KeyCode == Keys.A)
            {
                e.Handled = true;
                txtConsolePort.SelectAll();
            }
        }

        private void txtOldPassword_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.Control && e.KeyCode == Keys.A)
            {
                e.Handled = true;
                txtOldPassword.SelectAll();
            }
        }

        private void txtNewPassword_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.Control && e.KeyCode == Keys.A)
            {
                e.Handled = true;
                txtNewPassword.SelectAll();
            }
        }

        private void txtConfirm_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.Control && e.KeyCode == Keys.A)
            {
                e.Handled = true;
                txtConfirm.SelectAll();
            }
        }
        #endregion

        #region tab select index changed event

        /// <summary>
        /// Sets the caption above the tabs to describe the selected page. A null selection leaves
        /// the caption unchanged.
        /// </summary>
        private void TabSettings_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (TabSettings.SelectedTab == tabGeneral)
            {
                lblCap.Text = "Newly connected client computers will be added automatically to the below selected group.";
            }
            else if (TabSettings.SelectedTab == TabDBconnection)
            {
                lblCap.Text = "Connection to BrowseControl Server can be set here.";
            }
            else if (TabSettings.SelectedTab == tabPassword)
            {
                lblCap.Text = "Logged in user can change his console password here.";
            }
        }

        #endregion

        #region Button cancel click

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        #endregion

        #region form load close event
        /// <summary>
        /// Drops the reference in config.g_frmOption to this closed form.
        /// </summary>
        private void frmOptions_FormClosed(object sender, FormClosedEventArgs e)
        {
            config.g_frmOption = null;
        } 
        #endregion

        #region text box key press event

        /// <summary>
        /// Enter applies all changes directly. Otherwise only digits and control characters such as
        /// Backspace reach the box.
        /// </summary>
        private void txtConsolePort_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar == '\r')
            {
                EventArgs ev = new EventArgs();
                e.Handled = true;
                btnApply_Click(sender, ev);
            }
            else if (Char.IsDigit(e.KeyChar) || Char.IsControl(e.KeyChar))
            {
                e.Handled = false;
            }
            else
            {
                e.Handled = true;
            }
        }

        /// <summary>
        /// Typed characters are limited to letters, digits, '.', '-', '_' and control keys.
        /// Updatesettings checks the full text again on Apply.
        /// </summary>
        private void txtDBserver_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar == '\r')
            {
                EventArgs ev = new EventArgs();
                e.Handled = true;
                btnApply_Click(sender, ev);
            }
            else if (Char.IsLetterOrDigit(e.KeyChar) || e.KeyChar == '.'
                    || e.KeyChar == '-' || e.KeyChar == '_' || Char.IsControl(e.KeyChar))
            {
                e.Handled = false;
            }
            else
            {
                e.Handled = true;
            }
        }

        /// <summary>
        /// Enter in any password box applies all pending changes, not only the password.
        /// </summary>
        private void txtOldPassword_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar == '\r')
            {
                EventArgs ev = new EventArgs();
                e.Handled = true;
                btnApply_Click(sender, ev);
            }
        }

        private void txtNewPassword_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar == '\r')
            {
                EventArgs ev = new EventArgs();
                e.Handled = true;
                btnApply_Click(sender, ev);
            }
        }

        private void txtConfirm_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar == '\r')
            {
                EventArgs ev = new EventArgs();
                e.Handled = true;
                btnApply_Click(sender, ev);
            }
        } 
        #endregion
    }
}
