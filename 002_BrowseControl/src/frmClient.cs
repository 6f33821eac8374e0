/*
 * Loads one group's client options from the database into the check boxes and radio buttons, and
 * saves them back as numeric flags. The Apply button acts as a "changes pending" flag: every
 * control change sets it, while loading, a successful apply and closing clear or read it. Apply
 * writes the option flags first, then runs the optional password change, and only if that succeeds
 * sends the group's settings over the console socket. OK applies any pending changes and closes
 * only if none remain pending.
 */
using System;
using System.Diagnostics;
using BrowseControl.comn;
using BrowseControl.cls;
using FirebirdSql.Data.FirebirdClient;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace BrowseControl
{
    public partial class frmClient : Form
    {
        /// <summary>
        /// Data-access object shared by load, settings update and password update.
        /// </summary>
        cls.client m_objClIent = new cls.client();
        /// <summary>
        /// Must be set by the caller before the form is shown, because Load reads settings for this
        /// group.
        /// </summary>
        public int m_intGroupID;

        public frmClient()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Fills the controls from the group's settings row. Setting Checked fires the change
        /// handlers, which enable Apply, so the finally block turns Apply off again to show nothing
        /// is pending after loading.
        /// </summary>
        private void frmClient_Load(object sender, EventArgs e)
        {
            FbDataReader rdrClient = null;

            try
            {
                rdrClient = m_objClIent.getClientSettings(m_intGroupID);

                while (rdrClient.Read())
                {
                    if ((Convert.ToInt32(rdrClient["RUN_STARTUP"]) == 1))
                    {
                        chkRun.Checked = true;
                    }

                    if ((Convert.ToInt32(rdrClient["SHOW_SYSTEM_TRAY"]) == 1))
                    {
                        chkShowinTray.Checked = true;
                    }

                    // SET_INTERNET_ON uses 0 for no internet access, 1 for full access and 2 for
                    // applying the allowed and blocked lists, the same encoding that
                    // updateClntSettings writes.
                    if (Convert.ToInt32(rdrClient["SET_INTERNET_ON"]) == 1)
                    {
                        // Checking the box fires chkInternet_CheckedChanged, which selects
                        // rbApply; rbFull must therefore be checked after this line, or a stored 1
                        // would show as "apply lists".
                        chkInternet.Checked = true;
                        rbFull.Enabled = true;
                        rbApply.Enabled = true;
                        rbFull.Checked = true;
                    }
                    else if (Convert.ToInt32(rdrClient["SET_INTERNET_ON"]) == 2)
                    {
                        chkInternet.Checked = true;
                        rbFull.Enabled = true;
                        rbApply.Enabled = true;
                        rbApply.Checked = true;
                    }
                    else
                    {
                        chkInternet.Checked = false;
                        rbFull.Enabled = false;
                        rbApply.Enabled = false;
                    }

                    if ((Convert.ToInt32(rdrClient["ENABLE_APP_BLOCKER"]) == 1))
                    {
                        chkApp.Checked = true;
                    }

                    if ((Convert.ToInt32(rdrClient["PROTECT_CLIENT"]) == 1))
                    {
                        chkProtect.Checked = true;
                    }
                }
                rdrClient.Close();
                rdrClient = null;
            }
            catch (Exception err)
            {
                // Closes the reader on failure so the connection behind it is released before the
                // message box.
                if (rdrClient != null)
                {
                    if (!(rdrClient.IsClosed))
                    {
                        rdrClient.Close();
                    }

                    rdrClient = null;
                }
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                // This specific HRESULT is treated as the group having been removed, and the form
                // closes instead of showing the raw error.
                if (Marshal.GetHRForException(err) == -2147467262)
                {
                    MessageBox.Show(("The group/computer you are trying to access is removed...! Please refresh the console."), config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    this.Close();
                }
                else
                {
                    MessageBox.Show((Marshal.GetHRForException(err) + ": " + err.Message), config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            finally
            {
                btnApply.Enabled = false;
            }
        }

        /// <summary>
        /// Returns true when there is nothing to change or the password was saved, and false after
        /// showing a warning for empty, mismatched or disallowed input. Database errors are logged
        /// and rethrown to the caller.
        /// </summary>
        private bool updatePass()
        {
            bool phaseOneOver = false;

            try
            {
                // Both boxes blank means no password change is wanted, which still counts as
                // success so Apply can go on to send the settings.
                if (txtNewPassword.Text.Trim() == "" && txtConfirm.Text.Trim() == "")
                {
                    phaseOneOver = true;
                }
                else
                {
                    // Only the new-password box is checked for blank input; a blank new password
                    // with a filled confirm box fails here, before the mismatch check.
                    if (txtNewPassword.Text.Trim().Length == 0)
                    {
                        MessageBox.Show("Please enter password...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        txtNewPassword.Focus();
                        txtNewPassword.SelectAll();
                        return false;
                    }

                    if (txtNewPassword.Text.Trim() != txtConfirm.Text.Trim())
                    {
                        MessageBox.Show("Password mismatch...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        txtConfirm.Focus();
                        txtConfirm.SelectAll();
                        return false;
                    }

                    // The disallowed set comes from config; the apostrophe is also blocked at
                    // keypress time by the KeyPress handlers.
                    if (txtNewPassword.Text.Trim().IndexOfAny(config.g_anyOfpassword) != -1)
                    {
                        MessageBox.Show(("New password contains characters which are not allowed...! " + "Characters which are not" + " allowed include `~!@#$%^&*()=+[]{}\\|;:'<>/?,_-\"" + " and space."), config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        txtNewPassword.Focus();
                        txtNewPassword.SelectAll();
                        return false;
                    }

                    // The confirm text is stored; after the mismatch check it equals the new
                    // password.
                    m_objClIent.updateClientPassword(m_intGroupID, txtConfirm.Text.Trim());
                    lblMessage.Visible = true;
                    // Clearing the boxes fires TextChanged, which re-enables Apply; btnApply_Click
                    // turns it off again after this method returns.
                    txtNewPassword.Text = "";
                    txtConfirm.Text = "";
                    btnOk.Focus();
                    phaseOneOver = true;
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }

            return phaseOneOver;
        }

        /// <summary>
        /// Writes the options, then the password, then sends the settings. Because
        /// updateClntSettings runs first, option values are stored even when updatePass rejects the
        /// password; in that case Apply stays enabled and nothing is sent.
        /// </summary>
        private void btnApply_Click(object sender, EventArgs e)
        {
            string m_password = null;

            try
            {
                // Captured before updatePass runs, because updatePass empties the text boxes on
                // success.
                m_password = txtNewPassword.Text.Trim();
                updateClntSettings();

                if (updatePass())
                {
                    // Must come after updatePass, since clearing the password boxes there
                    // re-enabled Apply.
                    this.btnApply.Enabled = false;
                    // Sent with the password typed before clearing, or an empty string when no
                    // change was requested.
                    comn.func.Send(config.g_sktConsole, dataProcess.getClientSettingsData(m_intGroupID.ToString(), "0", m_password));
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                // Two HRESULT values are treated here as the group having been removed.
                if (Marshal.GetHRForException(err) == -2147467262 || Marshal.GetHRForException(err) == -2147024809)
                {
                    MessageBox.Show(("The group/computer you are" + " trying to access is removed...! Please refresh the console."), config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    this.Close();
                }
                else
                {
                    MessageBox.Show((Marshal.GetHRForException(err) + ": " + err.Message), config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
        }

        /// <summary>
        /// Turns each control into a 0/1 flag, or 0/1/2 for internet access, and writes all five in
        /// one call. For example, internet enabled with "apply lists" selected gives 2, and
        /// internet disabled gives 0 whichever radio button is checked.
        /// </summary>
        private void updateClntSettings()
        {
            short ifLogRun = 0;
            short ifShowSystray = 0;
            short ifInternet = 0;
            short ifApp = 0;
            short ifProtect = 0;

            try
            {
                if (chkRun.Checked)
                {
                    ifLogRun = 1;
                }
                else
                {
                    ifLogRun = 0;
                }

                if (chkShowinTray.Checked)
                {
                    ifShowSystray = 1;
                }
                else
                {
                    ifShowSystray = 0;
                }

                if (chkInternet.Checked)
                {
                    if (rbFull.Checked)
                    {
                        ifInternet = 1;
                    }
                    else
                    {
                        ifInternet = 2;
                    }
                }
                else
                {
                    ifInternet = 0;
                }

                if (chkApp.Checked)
                {
                    ifApp = 1;
                }
                else
                {
                    ifApp = 0;
                }

                if (chkProtect.Checked)
                {
                    ifProtect = 1;
                }
                else
                {
                    ifProtect = 0;
                }

                m_objClIent.updateClientSettings(m_intGroupID, ifLogRun, ifShowSystray, ifInternet, ifApp, ifProtect);
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }

        /// <summary>
        /// If Apply is still enabled after trying to apply, validation failed or an error was
        /// shown, so the form stays open for correction.
        /// </summary>
        private void btnOk_Click(object sender, EventArgs e)
        {
            if (btnApply.Enabled)
            {
                btnApply_Click(sender, e);
            }

            if (this.btnApply.Enabled == false)
            {
                this.Close();
            }
        }

        /// <summary>
        /// Asks for confirmation only while changes are pending; answering No cancels the close.
        /// </summary>
        private void frmClient_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                if (btnApply.Enabled)
                {
                    DialogResult YesNo = MessageBox.Show("Are you sure you want to quit without applying the changes?", config.g_cSTRMSGTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question);

                    if (YesNo == DialogResult.No)
                    {
                        e.Cancel = true;
                    }
                }
                // Clears the global reference to this dialog.
                config.g_frmClientSettings = null;
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show((Marshal.GetHRForException(err) + ": " + err.Message), config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Works from any control because the form has KeyPreview set; closing goes through
        /// FormClosing, so pending changes still prompt.
        /// </summary>
        private void frmClient_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                Close();
            }
        }

        /// <summary>
        /// Enter applies directly with null event args, and the apostrophe is swallowed so it never
        /// reaches the text.
        /// </summary>
        private void txtConfirm_KeyPress(object sender, KeyPressEventArgs e)
        {

            try
            {
                if (e.KeyChar == '\r')
                {
                    e.Handled = true;
                    btnApply_Click(sender, null);
                }
                else if (e.KeyChar.ToString() == "'")
                {
                    e.Handled = true;
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show((Marshal.GetHRForException(err) + ": " + err.Message), config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void txtNewPassword_KeyPress(object sender, KeyPressEventArgs e)
        {

            try
            {
                if (e.KeyChar == '\r')
                {
                    e.Handled = true;
                    btnApply_Click(sender, null);
                }
                else if (e.KeyChar.ToString() == "'")
                {
                    e.Handled = true;
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show((Marshal.GetHRForException(err) + ": " + err.Message), config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Ctrl+A selects all of the text in the box.
        /// </summary>
        private void txtNewPassword_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.Control && (e.KeyCode == Keys.A))
            {
                e.Handled = true;
                txtNewPassword.SelectAll();
            }
        }

        private void txtConfirm_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.Control && (e.KeyCode == Keys.A))
            {
                e.Handled = true;
                txtConfirm.SelectAll();
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Hides the success message once the user types again; the empty text set after a
        /// successful save leaves it showing.
        /// </summary>
        private void txtNewPassword_TextChanged(object sender, EventArgs e)
        {
            if (txtNewPassword.Text != "")
            {
                lblMessage.Visible = false;
            }

            this.btnApply.Enabled = true;
        }

        private void txtConfirm_TextChanged(object sender, EventArgs e)
        {
            if (txtConfirm.Text != "")
            {
                lblMessage.Visible = false;
            }

            this.btnApply.Enabled = true;
        }

        private void chkRun_CheckedChanged(object sender, EventArgs e)
        {
            this.btnApply.Enabled = true;
        }

        private void chkShowinTray_CheckedChanged(object sender, EventArgs e)
        {
            this.btnApply.Enabled = true;
        }

        /// <summary>
        /// Clears the global reference again once the form has actually closed.
        /// </summary>
        private void frmClient_FormClosed(object sender, FormClosedEventArgs e)
        {
            comn.config.g_frmClientSettings = null;
        }

        private void chkProtect_CheckedChanged(object sender, EventArgs e)
        {
            this.btnApply.Enabled = true;
        }

        private void chkApp_CheckedChanged(object sender, EventArgs e)
        {
            this.btnApply.Enabled = true;
        }

        private void rbApply_CheckedChanged(object sender, EventArgs e)
        {
            this.btnApply.Enabled = true;
        }

        private void rbFull_CheckedChanged(object sender, EventArgs e)
        {
            this.btnApply.Enabled = true;
        }

        /// <summary>
        /// Turning internet access on always selects "apply lists" by default; turning it off only
        /// disables the radio buttons, and the saved value becomes 0 regardless of which one is
        /// checked.
        /// </summary>
        private void chkInternet_CheckedChanged(object sender, EventArgs e)
        {
            if (chkInternet.Checked)
            {
                rbFull.Enabled = true;
                rbApply.Enabled = true;
                rbApply.Checked = true;
            }
            else
            {
                rbFull.Enabled = false;
                rbApply.Enabled = false;
            }

            this.btnApply.Enabled = true;
        }
    }
}
