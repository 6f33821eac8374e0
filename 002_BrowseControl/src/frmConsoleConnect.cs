/*
 * Lets the user pick a server and console port after the console failed to connect, then retries
 * the connection and reports the outcome through DialogResult. The caller sets m_blnConnection and
 * m_blnVersionConflict before showing the form. The Load handler reads those flags to choose a
 * message and to decide how to prefill the fields: from the stored registry server name and a
 * default port, or from the database through FillConnections. Pressing OK, or Enter in either text
 * box, runs the same validation in btnOK_Click, which writes the server to the registry, opens the
 * database and saves the port. Every close of the form closes the database and clears the shared
 * console form reference.
 */
#region Include files
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
#endregion

namespace BrowseControl
{
    /// <summary>
    /// The class definition for the Console Server Connection
    /// </summary>
    public partial class frmConsoleConnect : Form
    {
        /// <summary>
        /// Whether the server could not be found
        /// </summary>
        public Boolean m_blnConnection;

        /// <summary>
        /// Is it version conflict
        /// </summary>
        public Boolean m_blnVersionConflict;

        /// <summary>
        /// Constructor for the Console Server Connection
        /// </summary>
        public frmConsoleConnect()
        {
            InitializeComponent();
        }

        #region Load
        /// <summary> 
        /// Load the Console Server Connection
        /// </summary>
        private void frmConsoleConnect_Load(Object sender, EventArgs e)
        {
            try
            {
                Activate();

                // When m_blnConnection is true, the fields are filled from the registry server
                // name and a fixed port, and FillConnections is not called.
                if (m_blnConnection)
                {
                    txtServer.Text = BrowseControl.conn.registry.serverName;

                    // A blank stored name gets a generic prompt and the field falls back to
                    // "LOOPBACK". A stored name such as "db01" is kept in the box and named in the
                    // message so the user can correct it.
                    if (BrowseControl.conn.registry.serverName.Trim() == "")
                    {
                        MessageBox.Show("Could not find the server. Please enter the server name and try " +
                            "again...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation);
                        txtServer.Text = "LOOPBACK";
                    }
                    else
                    {
                        MessageBox.Show("Could not find the server " + BrowseControl.conn.registry.serverName +
                            ". Change the server and try again...!", comn.config.g_cSTRMSGTITLE,
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }

                    // In this branch the port is always reset to 8998, whatever port was saved
                    // before. The server box gets focus because the server is what the user is
                    // expected to change.
                    txtConsolePort.Text = "8998";
                    txtServer.Focus();
                    txtServer.SelectAll();
                }
                else
                {
                    // Otherwise the saved server and port are loaded first, and the focus goes to
                    // the port field rather than the server field.
                    FillConnections();

                    String lcMessageText = null;
                    if (m_blnVersionConflict)
                    {
                        lcMessageText = "Version conflict. Console unable to connect to server...!";
                    }
                    else
                    {
                        lcMessageText = "Console unable to connect to server...!";                    
                    }
                    MessageBox.Show(lcMessageText, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK,
                        MessageBoxIcon.Exclamation);
                    txtConsolePort.Focus();
                    txtConsolePort.SelectAll();
                }
            }
            catch (Exception excp)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excp) + ": " + excp.Message +
                    Environment.NewLine + excp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(excp.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
            }
            finally
            {
                // The version-conflict flag is cleared after every load, whether it succeeded or
                // failed. A later showing of the same instance therefore shows the generic message
                // unless the caller sets the flag again.
                m_blnVersionConflict = false;
            }
        }
        #endregion Load

        #region FillConnections
        /// <summary>
        /// Fill the connection details from DB
        /// </summary>
        private void FillConnections()
        {
            FirebirdSql.Data.FirebirdClient.FbDataReader lclsReader = null;
            try
            {
                // Each row overwrites both fields, so if there are several rows the last row's
                // CONSOLE_PORT wins. With no rows the fields keep what they held. The server text
                // always comes from the registry, never from the reader.
                lclsReader = BrowseControl.comn.config.g_objOptions.getConn();
                while (lclsReader.Read())
                {
                    txtServer.Text = BrowseControl.conn.registry.serverName.Trim();
                    txtConsolePort.Text = lclsReader["CONSOLE_PORT"].ToString();
                }
                lclsReader.Close();
            }
            catch (Exception excp)
            {
                // If Read or the column lookup throws, the reader may still be open, so it is
                // closed here before the error is logged and shown. The error is not rethrown, so
                // Load goes on to show its own message afterwards.
                if (lclsReader != null)
                {
                    if (!lclsReader.IsClosed)
                        lclsReader.Close();
                    lclsReader = null;
                }

                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excp) + ": " + excp.Message +
                    Environment.NewLine + excp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(excp.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
            }
            finally
            {
                lclsReader = null;
            }
        }
        #endregion FillConnections

        #region Events

        #region btnOK_Click
        /// <summary>
        /// Oupon clicking the Ok button, do the db connection
        /// </summary>
        private void btnOK_Click(Object sender, EventArgs e)
        {
            Int32 liPortAddress = 0;

            try
            {
                // The checks run in order: server text, then port text, then port range. The first
                // failure shows a message, focuses the offending box and returns with the dialog
                // still open.
                if (txtServer.Text.Trim() == "")
                {
                    MessageBox.Show("Please enter the server name...!", comn.config.g_cSTRMSGTITLE,
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    txtServer.Focus();
                    return;
                }

                if (txtConsolePort.Text.Trim() == "")
                {
                    MessageBox.Show("Plese enter the console port number...!", comn.config.g_cSTRMSGTITLE, 
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    txtConsolePort.Focus();
                    return;
                }

                // The KeyPress filter and a MaxLength of 5 keep typed input to at most five
                // digits. So "0" or "70000" parses but fails the range check. Pasted text bypasses
                // KeyPress, and a failed Convert.ToInt32 lands in the catch below.
                liPortAddress = Convert.ToInt32(txtConsolePort.Text.Trim());
                if ((liPortAddress > 65535) || (liPortAddress < 1))
                {
                    MessageBox.Show("Port Number should be in the range 1 and 65535...!",
                        comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    txtConsolePort.Focus();
                    return;
                }

                // OK is disabled and the form hidden while the connection is tried.
                // txtConsolePort_TextChanged turns OK back on as soon as the port text is edited.
                btnOK.Enabled = false;
                Visible = false;
                comn.func.startConnectionProcess();
                // If the registry write reports failure, the database is not tried and the dialog
                // closes with DialogResult.No.
                if (BrowseControl.conn.registry.setRegistryEntry("Server", txtServer.Text.Trim()))
                {
                    if (BrowseControl.comn.func.openDB())
                    {
                        // The port is saved only after the database has opened.
                        comn.config.g_objOptions.UpdateConsolePort(Convert.ToInt32(txtConsolePort.Text));
                    }
                    else
                    {
                        // When the open fails, the connection process is ended, the form is shown
                        // again and OK is re-enabled. DialogResult stays unset, so the dialog
                        // stays open for another try with a different server.
                        BrowseControl.comn.func.endConnectionProcess();
                        Visible = true;
                        MessageBox.Show("Could not find the server " + BrowseControl.conn.registry.serverName +
                            ". Change the server and try again...!", comn.config.g_cSTRMSGTITLE,
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        txtServer.Focus();
                        txtServer.SelectAll();
                        btnOK.Enabled = true;
                        return;
                    }

                    // Yes is set only when both the registry write and the database open
                    // succeeded.
                    DialogResult = DialogResult.Yes;
                }
                else
                {
                    DialogResult = DialogResult.No;
                }

                // Both success and registry failure reach this point. For a modal dialog, setting
                // DialogResult already closes the form. Close also ends a non-modal showing.
                Visible = false;
                Close();
            }
            catch (Exception excp)
            {
                // Exceptions from any step, including Convert.ToInt32, are logged with their
                // HRESULT and stack trace and then shown. DialogResult is not set on this path.
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excp) + ": " + excp.Message +
                    Environment.NewLine + excp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(excp.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
            }
        }
        #endregion btnOK_Click

        #region btnCancel_Click
        /// <summary>
        /// Oupon clicking the Cancel button, close the connection and close the application
        /// </summary>
        private void btnCancel_Click(Object sender, EventArgs e)
        {
            try
            {
                Visible = false;
                Close();
                // Cancel reports No, the same result a failed registry write gives, so the two
                // outcomes are not told apart by the result.
                DialogResult = DialogResult.No;
            }
            catch (Exception excp)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excp) + ": " + excp.Message +
                    Environment.NewLine + excp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(excp.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
            }
        }
        #endregion btnCancel_Click

        #region txtConsolePort_TextChanged
        /// <summary>
        /// Enables the btnOk button when console port value is changed
        /// </summary>
        private void txtConsolePort_TextChanged(Object sender, EventArgs e)
        {
            // This is the only place OK is re-enabled outside the failed-open path in btnOK_Click.
            // Editing the port unlocks it after an attempt.
            btnOK.Enabled = true;
        }
        #endregion txtConsolePort_TextChanged

        #region txtConsolePort_Enter
        /// <summary>
        /// Select the entire text on entering the console port textbox
        /// </summary>
        private void txtConsolePort_Enter(Object sender, EventArgs e)
        {
            txtConsolePort.SelectAll();
        }
        #endregion txtConsolePort_Enter

        #region txtConsolePort_KeyPress
        /// <summary>
        /// Disallows the string in the textbox for console port
        /// </summary>
        private void txtConsolePort_KeyPress(Object sender, KeyPressEventArgs e)
        {
            EventArgs lcevent = null;
            
            try
            {
                // Enter submits through btnOK_Click, passing a null EventArgs that the handler
                // never reads. Control keys such as Backspace pass through, digits are accepted
                // and every other character is swallowed.
                if (e.KeyChar == Strings.ChrW(13))
                {
                    e.Handled = true;
                    btnOK_Click(sender, lcevent);
                }
                else if (Char.IsControl(e.KeyChar))
                {
                    e.Handled = false;
                }
                else if (Char.IsDigit(e.KeyChar))
                {
                    e.Handled = false;
                }
                else
                {
                    e.Handled = true;
                }
            }
            catch (Exception excp)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excp) + ": " + excp.Message +
                    Environment.NewLine + excp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(excp.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
            }
        }
        #endregion txtConsolePort_KeyPress

        #region frmConsoleConnect_FormClosed
        /// <summary>
        /// Destroy the form
        /// </summary>
        private void frmConsoleConnect_FormClosed(Object sender, FormClosedEventArgs e)
        {
            try
            {
                // Runs on every close, after a successful OK as well as after Cancel, so the
                // database opened in btnOK_Click is closed together with the dialog. Errors here
                // are only logged, not shown, because the form is already gone.
                BrowseControl.comn.func.closeDB();
                comn.config.g_frmConsole = null;
            }
            catch (Exception excp)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excp) + ": " + excp.Message +
                    Environment.NewLine + excp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
            }
        }
        #endregion frmConsoleConnect_FormClosed
        
        #region txtServer_KeyPress
        /// <summary>
        /// Disallows the inappropriate text in the server text box
        /// </summary>
        private void txtServer_KeyPress(Object sender, KeyPressEventArgs e)
        {
            // Enter submits as in the port box. Otherwise only letters, digits, '.', '-', '_' and
            // control keys get through. For example "srv-01.local" is accepted as typed, while a
            // space or '/' is dropped.
            if (e.KeyChar == '\r')
            {
                e.Handled = true;
                btnOK_Click(sender, new EventArgs());
            }
            else if (Char.IsLetterOrDigit(e.KeyChar) || e.KeyChar == '.' || e.KeyChar == '-' ||
                e.KeyChar == '_' || Char.IsControl(e.KeyChar))
            {
                e.Handled = false;
            }
            else
            {
                e.Handled = true;
            }
        }
        #endregion txtServer_KeyPress

        #region txtServer_Enter
        /// <summary>
        /// Select the entire text when the server text box receives the focus
        /// </summary>
        private void txtServer_Enter(Object sender, EventArgs e)
        {
            txtServer.SelectAll();
        }
        #endregion txtServer_Enter

        #region txtServer_KeyDown
        /// <summary>
        /// Select the entire text on CTRL+A in the server textbox
        /// </summary>
        private void txtServer_KeyDown(Object sender, KeyEventArgs e)
        {
            // Marking the key as handled stops further processing of Ctrl+A after the whole server
            // text is selected.
            if (e.Control && e.KeyCode == Keys.A)
            {
                e.Handled = true;
                txtServer.SelectAll();
            }
        }
        #endregion txtServer_KeyDown

        #region txtConsolePort_KeyDown
        /// <summary>
        /// Select the entire text on CTRL+A in the console port textbox
        /// </summary>
        private void txtConsolePort_KeyDown(Object sender, KeyEventArgs e)
        {
            // Same Ctrl+A handling as the server box, applied to the port text.
            if (e.Control && e.KeyCode == Keys.A)
            {
                e.Handled = true;
                txtConsolePort.SelectAll();
            }
        }
        #endregion txtConsolePort_KeyDown

        #endregion Events
    }
}
