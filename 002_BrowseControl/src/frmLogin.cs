/*
 * Runs a modal-style sign-in dialog: the OK button or Enter in either box checks that both fields
 * are filled, then asks the back end for an operator id and, when it is positive, looks up that
 * operator's role and stores both in shared config fields. Every empty field or rejected login
 * raises a shared failure count, and the third failure runs the cancel path. Cancelling clears
 * config.g_blndisConnect so that the FormClosed handler shuts the console socket and closes the
 * database, while a successful login sets the flag so both stay open.
 */
#region Imports
using System;
using System.Data;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using BrowseControl.cls;
using BrowseControl.comn;
#endregion

namespace BrowseControl
{
    /// <summary>
    /// The dialog result tells the caller the outcome: Yes after a successful login, No after a
    /// cancel or the third failure.
    /// </summary>
    public class frmLogin : System.Windows.Forms.Form
	{
        #region Controls
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.GroupBox Gblogin;
        private System.Windows.Forms.Label lblPassword;
        private System.Windows.Forms.Label lblUsername;
        private System.Windows.Forms.PictureBox PbLogin;
        private System.Windows.Forms.TextBox txtPassword;
        private System.Windows.Forms.TextBox txtuserName;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;
        #endregion
        #region Decl & Dim
        /// <summary>
        /// Checks the credentials; UserLogin returns the operator id, and anything zero or below
        /// counts as rejected.
        /// </summary>
        bcLogin m_objLogin = new bcLogin();
        /// <summary>
        /// Maps an operator id to the role stored in config.g_INTUSERROLE.
        /// </summary>
        user    m_objUser = new user();
        #endregion
        #region Deinfe & Contructor

        public frmLogin()
		{
			InitializeComponent();
        }
        #endregion
        #region - Dispose -
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion
        #region - Initialize Component -
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmLogin));
            this.Gblogin = new System.Windows.Forms.GroupBox();
            this.txtPassword = new System.Windows.Forms.TextBox();
            this.txtuserName = new System.Windows.Forms.TextBox();
            this.lblPassword = new System.Windows.Forms.Label();
            this.lblUsername = new System.Windows.Forms.Label();
            this.PbLogin = new System.Windows.Forms.PictureBox();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.Gblogin.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PbLogin)).BeginInit();
            this.SuspendLayout();
            // 
            // Gblogin
            // 
            this.Gblogin.Controls.Add(this.txtPassword);
            this.Gblogin.Controls.Add(this.txtuserName);
            this.Gblogin.Controls.Add(this.lblPassword);
            this.Gblogin.Controls.Add(this.lblUsername);
            this.Gblogin.Controls.Add(this.PbLogin);
            this.Gblogin.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.Gblogin.Location = new System.Drawing.Point(6, 0);
            this.Gblogin.Name = "Gblogin";
            this.Gblogin.Size = new System.Drawing.Size(357, 113);
            this.Gblogin.TabIndex = 0;
            this.Gblogin.TabStop = false;
            this.Gblogin.Text = "Login";
            // 
            // txtPassword
            // 
            this.txtPassword.Location = new System.Drawing.Point(178, 64);
            this.txtPassword.MaxLength = 15;
            this.txtPassword.Name = "txtPassword";
            this.txtPassword.PasswordChar = '*';
            this.txtPassword.Size = new System.Drawing.Size(168, 20);
            this.txtPassword.TabIndex = 2;
            this.txtPassword.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtPassword_KeyDown);
            this.txtPassword.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtPassword_KeyPress);
            this.txtPassword.Enter += new System.EventHandler(this.txtPassword_Enter);
            // 
            // txtuserName
            // 
            this.txtuserName.Location = new System.Drawing.Point(178, 33);
            this.txtuserName.MaxLength = 15;
            this.txtuserName.Name = "txtuserName";
            this.txtuserName.Size = new System.Drawing.Size(168, 20);
            this.txtuserName.TabIndex = 1;
            this.txtuserName.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtuserName_KeyDown);
            this.txtuserName.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtuserName_KeyPress);
            this.txtuserName.Enter += new System.EventHandler(this.txtuserName_Enter);
            // 
            // lblPassword
            // 
            this.lblPassword.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblPassword.Location = new System.Drawing.Point(109, 68);
            this.lblPassword.Name = "lblPassword";
            this.lblPassword.Size = new System.Drawing.Size(64, 20);
            this.lblPassword.TabIndex = 3;
            this.lblPassword.Text = "Password";
            // 
            // lblUsername
            // 
            this.lblUsername.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblUsername.Location = new System.Drawing.Point(109, 38);
            this.lblUsername.Name = "lblUsername";
            this.lblUsername.Size = new System.Drawing.Size(64, 20);
            this.lblUsername.TabIndex = 2;
            this.lblUsername.Text = "User Name";
            // 
            // PbLogin
            // 
            this.PbLogin.Image = global::BrowseControl.Properties.Resources.bc80;
            this.PbLogin.Location = new System.Drawing.Point(11, 31);
            this.PbLogin.Name = "PbLogin";
            this.PbLogin.Size = new System.Drawing.Size(89, 66);
            this.PbLogin.TabIndex = 1;
            this.PbLogin.TabStop = false;
            // 
            // btnOK
            // 
            this.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnOK.Location = new System.Drawing.Point(209, 119);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 20);
            this.btnOK.TabIndex = 3;
            this.btnOK.Text = "&OK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnCancel.Location = new System.Drawing.Point(288, 119);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 20);
            this.btnCancel.TabIndex = 4;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // frmLogin
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.ClientSize = new System.Drawing.Size(367, 143);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.Gblogin);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmLogin";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "BrowseControl Login";
            this.Load += new System.EventHandler(this.frmLogin_Load);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmLogin_FormClosed);
            this.Gblogin.ResumeLayout(false);
            this.Gblogin.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PbLogin)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
        #region Button Events
        #region - frmLogin_Load -
        /// <summary>
        /// Any exception while focusing the form ends the whole process with exit code 1 instead of
        /// leaving a login screen that is only half usable.
        /// </summary>
        private void frmLogin_Load(object sender, System.EventArgs e)
        {
            try
            {
                this.Activate();
                this.Select();
                // Focus reaches the user name box through InvokeGotFocus only when the call comes
                // from a thread other than the form's own thread.
                if (this.InvokeRequired)
                    InvokeGotFocus(txtuserName, e);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
                Environment.Exit(0x1);
            }
        }
        #endregion
        #region - btnCancel_Click -
        /// <summary>
        /// Also reached from btnOK_Click on the third failure, which passes its own sender and
        /// event arguments through unchanged.
        /// </summary>
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            try
            {
                // The flag must be false before the form closes, because frmLogin_FormClosed reads
                // it to decide whether to call closeSocketAndDB.
                config.g_blndisConnect = false;
                Close();
                DialogResult = DialogResult.No;
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }
        #endregion
        #region - closeSocketAndDB -
        /// <summary>
        /// Sets the flag to true first, so a later close does not try the teardown again; the
        /// socket is shut down in both directions only when it exists and is still connected, and
        /// the database is closed either way.
        /// </summary>
        private void closeSocketAndDB()
        {
            try
            {
                config.g_blndisConnect = true;
                try
                {
                    if (config.g_sktConsole != null)
                    {
                        try
                        {
                            if (config.g_sktConsole.Connected)
                                config.g_sktConsole.Shutdown(SocketShutdown.Both);
                        }
                        finally
                        {
                            config.g_sktConsole.Close();
                        }
                    }
                }
                finally
                {
                    func.closeDB();
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                // The exception is logged here and then passed on, so frmLogin_FormClosed catches
                // it and shows the message.
                throw ex;
            }
        }
        #endregion
        #region - btnOK_Click -
        /// <summary>
        /// Empty fields and back-end rejections all share config.g_intLoginCount; for example, one
        /// blank password followed by two wrong passwords gives counts 1, 2 and then 3, and on 3
        /// the quit message is shown and the dialog is cancelled.
        /// </summary>
        private void btnOK_Click(object sender, System.EventArgs e)
        {
            try
            {
                // Both values are trimmed, so input made only of spaces counts as empty and a
                // failed attempt, and surrounding spaces are never sent to the back end.
                if (txtuserName.Text.Trim() == "")
                {
                    config.g_intLoginCount++;
                    if (config.g_intLoginCount >= 3)
                    {
                        MessageBox.Show("Invalid username or password again...! BrowseControl is going to quit.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        btnCancel_Click(sender, e);
                        return;
                    }
                    MessageBox.Show("Invalid username or password...! Please relogin.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    txtuserName.Focus();
                    return;
                }
                if (txtPassword.Text.Trim() == "")
                {
                    config.g_intLoginCount++;
                    if (config.g_intLoginCount >= 3)
                    {
                        MessageBox.Show("Invalid username or password again...! BrowseControl is going to quit.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        btnCancel_Click(sender, e);
                        return;
                    }
                    MessageBox.Show("Invalid username or password...! Please relogin.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    txtPassword.Focus();
                    return;
                }
                // The operator id is written to the shared config field before it is checked, so
                // after a rejection the field holds the rejected value.
                config.g_INTOPERATOR = m_objLogin.UserLogin(txtuserName.Text.Trim(), txtPassword.Text.Trim());
                if (config.g_INTOPERATOR <= 0)
                {
                    config.g_intLoginCount++;
                    if (config.g_intLoginCount >= 3)
                    {
                        MessageBox.Show("Invalid username or password again...! BrowseControl is going to quit.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        btnCancel_Click(sender, e);
                        return;
                    }
                    MessageBox.Show("Invalid username or password...! Please relogin.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    txtuserName.SelectAll();
                    txtuserName.Focus();
                    return;
                }
                // The flag is set to true before Close so the FormClosed handler keeps the console
                // socket and database open for the rest of the program.
                config.g_INTUSERROLE = m_objUser.userAdmin(config.g_INTOPERATOR);
                config.g_blndisConnect = true;
                this.Visible = false;
                Close();
                DialogResult = DialogResult.Yes;
            }
            catch (Exception ex)
            {
                // An exception from the back end shows the same message as a wrong password, but
                // it does not raise the failure count.
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show("Invalid Username or Password...! Please Relogin.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                txtuserName.SelectAll();
                txtuserName.Focus();
            }
        }
        #endregion
        #endregion
        #region TExtBox Events
        private void txtuserName_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            EventArgs myEventArgs = null;
            try
            {
                // Enter in either text box submits the form; marking the key as handled stops the
                // text box from processing the carriage return itself.
                if (e.KeyChar == '\r')
                {
                    e.Handled = true;
                    // Passes a null EventArgs, which btnOK_Click only forwards to btnCancel_Click
                    // on the third failure.
                    btnOK_Click(sender, myEventArgs);
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        private void txtPassword_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            EventArgs myEventArgs = null;
            try
            {
                if (e.KeyChar == '\r')
                {
                    e.Handled = true;
                    btnOK_Click(sender, myEventArgs);
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }
        /// <summary>
        /// Selecting the whole text on focus lets the next keystrokes replace an earlier entry, for
        /// example after a failed login.
        /// </summary>
        private void txtuserName_Enter(object sender, System.EventArgs e)
        {
            try
            {
                txtuserName.SelectAll();
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        private void txtPassword_Enter(object sender, System.EventArgs e)
        {
            try
            {
                txtPassword.SelectAll();
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }
        #endregion

        /// <summary>
        /// Runs for every way the dialog closes; teardown happens only when config.g_blndisConnect
        /// is false, which means after a cancel.
        /// </summary>
        private void frmLogin_FormClosed(object sender, FormClosedEventArgs e)
        {
            try
            {
                if (!config.g_blndisConnect)
                    closeSocketAndDB();
                // Clears the shared reference to this form; this step is skipped when
                // closeSocketAndDB throws, because control moves straight to the catch block.
                config.g_frmLog = null;
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }
        /// <summary>
        /// Ctrl+A selects the whole user name, and the key is marked as handled.
        /// </summary>
        private void txtuserName_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.Control & e.KeyCode == Keys.A)
            {
                e.Handled = true;
                txtuserName.SelectAll();
            }
        }

        private void txtPassword_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.Control && e.KeyCode == Keys.A)
            {
                e.Handled = true;
                txtPassword.SelectAll();
            }
        }
    }
}
