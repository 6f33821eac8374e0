/*
 * Collects the settings for pushing the client installer: package path, reboot delay, fresh
 * install or upgrade, server and optional client password. Load fills the controls from the static
 * config fields and falls back to a package path read from the registry. The control handlers keep
 * the two radio buttons, the password boxes and the Next button consistent with each other. Next
 * checks the input, saves the package path to the registry and writes the results back into
 * config, including the quoted USERPARAMS string and the restart delay in seconds. Cancel and
 * Escape close the dialog only after a Yes confirmation.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using BrowseControl.comn;
using BrowseControl.conn;
using Microsoft.VisualBasic;

namespace BrowseControl
{
    public partial class frmInstFirst : Form {
        private String strSoftware = "BrowseControl Client";
        #region "user defined functions"

        public frmInstFirst()
        {
            InitializeComponent();
        }


/// <summary>
/// Restores the previous choices from config. Setting txtPath.Text fires txtPath_TextChanged, which
/// enables Next, and checking a radio button runs its CheckedChanged handler.
/// </summary>
private void frmInstFirst_Load(object sender, EventArgs e) {
    if ((config.g_strLocalFile != null)) {
        this.txtPath.Text = config.g_strLocalFile;
    }
    else {
        // With no path in config, the registry value is used; getClientInstallPath returns "" when
        // none is usable.
        this.txtPath.Text = this.getClientInstallPath();
    }

    this.chkReboot.Checked = config.g_blnReboot;
    this.nudMin.Value = config.g_intNMin;
    if ((config.g_strServer != null)) {
        this.txtServer.Text = config.g_strServer;
    }

    this.chkPassword.Checked = config.g_blnChangeClientPwd;
    if ((config.g_strPass != null)) {
        this.txtPassword.Text = config.g_strPass;
        this.txtConfirmPassword.Text = config.g_strPass;
    }
    
    //if this is a fresh install select True radio button
    if (config.g_blnClientFreshInstall == true) {
        // rbFresh_CheckedChanged then runs with the flag already true, so it only disables
        // lblUpgradeDesc.
        rbFresh.Checked = true;
    }
    else {
        //if this is not a fresh install let us assume this is an upgrade
        config.g_blnClientFreshInstall = true;
        // The flag is set true first so that rbUpgrade_CheckedChanged takes its upgrade branch,
        // which unchecks rbFresh and disables and clears the server and password inputs. That
        // handler already sets the flag back to false.
        rbUpgrade.Checked = true;
        //reset flag
        config.g_blnClientFreshInstall = false;
    }
}



/// <summary>
/// Each failed check shows a message and returns without setting DialogResult, so the dialog stays
/// open for correction. The same path runs when Enter is pressed in the server or password boxes.
/// </summary>
private void btnNext_Click(object sender, EventArgs e) {

    string strConfig = null;
    // These defaults feed the switch string built below; strOldClientPass keeps "Admin" unless
    // config holds an old client password.
    string strPass = "Admin";
    string strOldClientPass = "Admin";
    string strSwitches = "";
    string strValues = "";

    try {
        //1 represents Remote Cleint install
        config.g_intselectedSoftwareIndex = 1;
        //set Default vaue
        config.g_intRestartDelay = 0;

        // The trimmed path is stored before validation, so a rejected path still stays in config.
        config.g_strLocalFile = this.txtPath.Text.Trim();
        //confirm full path was entered
        if (config.g_strLocalFile == "") {
            MessageBox.Show("Please enter a valid file name...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            return;
        }


        else if (!Microsoft.VisualBasic.FileIO.FileSystem.FileExists(config.g_strLocalFile)) {
            MessageBox.Show("Please enter a valid file name...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            return;
        }


        //get the File anem part of the URL
        strConfig = config.g_strLocalFile.Substring(config.g_strLocalFile.LastIndexOf("\\") + 1);
        
        //check the installation file you are specifying is the same configuration
        if (!(strConfig.ToLower().Contains(config.g_strPackname))) {
            MessageBox.Show("The selected file does not match to the selected software type...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            return;
        }

        
        //create registry file with new installation file path
        conn.registry.setRegistryEntry("ClientInstallPath", config.g_strLocalFile);
        
        //90224 if this is a fresh install and no server name/IP specified throw an function error.
        if (!(this.txtServer.Text.Trim() == null) && this.txtServer.Text.Trim() != "") {
            // The untrimmed text is kept; the test only needs the trimmed text to be non-empty. In
            // upgrade mode txtServer has been cleared, so this becomes "".
            config.g_strServer = this.txtServer.Text;
        }
        else {
            //reset to ""
            config.g_strServer = "";
        }

        if ((config.g_strServer == null || config.g_strServer.Trim() == "") && rbFresh.Checked == true) {
            this.txtServer.Focus();
            MessageBox.Show("Please enter the Server Name/IP Address...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            return;

        }


        // An empty password is rejected only for a fresh install with the change box ticked. When
        // the box is unticked, both fields have been cleared by chkPassword_CheckedChanged.
        if (rbFresh.Checked == true && chkPassword.Checked == true && this.txtPassword.Text.Trim() == "" && this.txtConfirmPassword.Text.Trim() == "") {
            MessageBox.Show("Please enter the Client password...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            this.txtPassword.Focus();
            return;

        }
        //check whether the new password and confirm pass match
        if (this.txtPassword.Text.Trim() != this.txtConfirmPassword.Text.Trim()) {
            this.txtPassword.Focus();
            MessageBox.Show("Password mismatch...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            return;
        }
        //90224 for the first install password is optional.for an upgrade it is required.
        if (this.txtPassword.Text.Trim() != "") {
            config.g_strPass = this.txtPassword.Text.Trim();
        }
        else {
            //reset to ""
            config.g_strPass = "";
        }
        //if client is not found then this is a new box. therefore use default client password "Admin"
        //anyway client will check whether the password equals to default password.
        if ((config.g_strPass == null || config.g_strPass.Trim() == "")) {
            //Check whether there is a client
            if ((rbFresh.Checked == true)) {
                strPass = "Admin";
            }
            else {
                strPass = "";
            }
        }
        else {
            strPass = config.g_strPass;
        }
        //90224 if this is an upgrade we can't use the default password so use the one in DB
        if (!(config.g_strOldClientPass == null) && config.g_strOldClientPass.Trim() != "") {
            strOldClientPass = config.g_strOldClientPass;
        }
        //see if we should use the new or the default password
        if (!(strOldClientPass == null) && strOldClientPass != "") {
            strSwitches = "-p";
            strValues = strOldClientPass + " ";
        }
        if (!(config.g_strServer == null) && config.g_strServer.Trim() != "") {
            strSwitches = strSwitches + "s";
            strValues = strValues + config.g_strServer + " ";
        }
        if (!(strPass == null) && strPass.Trim() != "") {
            strSwitches = strSwitches + "wc";
            strValues = strValues + strPass + " " + strPass + " ";
        }

        //intimate the install file about installer switches
        config.g_strCommand = strSwitches + " " + strValues + "/QN ";
        //put double quotes around the parameters
        if ((config.g_strCommand != "")) {
            config.g_strCommand = "USERPARAMS=" + "\"" +  config.g_strCommand + "\"";
        }

        //add preferences

        config.g_intNMin = System.Convert.ToInt32(this.nudMin.Value);
        if ((this.nudMin.Value != 0)) {
            config.g_intNMin = System.Convert.ToInt32(this.nudMin.Value);
            config.g_intRestartDelay = System.Convert.ToInt32(this.nudMin.Value * 60);
        }

        // Setting DialogResult on a modal form closes it with OK.
        this.DialogResult = DialogResult.OK;

    }
    catch (Exception ex) {
        // Logs the HRESULT, the message and the stack trace, then reports the error; the dialog
        // stays open.
        clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
        MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
    }
}


/// <summary>
/// Returns the registry's client install path only if it is non-empty and contains both a backslash
/// and ".msi". Otherwise, or when reading it throws, it returns "".
/// </summary>
private string getClientInstallPath()
{
    string strTempPath = "";
    string strPath = "";

    try
    {
        //Get Install file from the Registry
        strTempPath = conn.registry.clientInstallPath;

        if ((strTempPath != "") && (strTempPath.IndexOf("\\") != -1 && strTempPath.IndexOf(".msi") != -1))
        {
            strPath = @strTempPath;
        }
        
    }
    catch (Exception ex)
    {
        strPath = "";
    }

    return strPath;
}
        



/// <summary>
/// Scans msipath.txt line by line and returns the text after the first "=" of the first line that
/// contains a backslash, "=", ".msi" and strAgentType. For example, "client=C:\pkgs\client.msi"
/// with "client" returns "C:\pkgs\client.msi". A missing file gives "", and so does any exception.
/// </summary>
private String getMSIpath(String strAgentType) {
    String strFilePath = Application.StartupPath + "\\msipath.txt";
    String strPath = "";
    String strTempString = "";
    System.IO.FileInfo objfilePath = null;
    try {
        objfilePath = new System.IO.FileInfo(strFilePath);

        if (objfilePath.Exists) {
            System.IO.StreamReader objReader = new System.IO.StreamReader(objfilePath.FullName);
            while (strTempString != null) {
                //Read a line of text
                strTempString = objReader.ReadLine();

                //We need to read only following path (we select agent type as the client install path)
                if ((strTempString != null && strTempString != "") && (strTempString.IndexOf("\\") != -1 && strTempString.IndexOf("=") != -1 && strTempString.IndexOf(strAgentType) != -1 && strTempString.IndexOf(".msi") != -1) && strTempString.Length >= strTempString.IndexOf("=") + 1) {
                    strPath = strTempString.Substring(strTempString.IndexOf("=") + 1);
                    break;
                }
            }
            objReader.Close();
            objReader = null;
        }
    }
    catch (Exception ex) {
        strPath = "";
    }
    finally {
        objfilePath = null;
    }
    return strPath;
}



/// <summary>
/// The form's Escape handler also calls this. Answering No leaves the dialog open.
/// </summary>
private void btnCancel_Click(object sender, EventArgs e) {
    //user might make a mistake while clicking the cancel button, so before terminating inform to the user.

    DialogResult result = MessageBox.Show("Are you sure you want to cancel the installation?", config.g_cSTRMSGTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question);

    if (result == System.Windows.Forms.DialogResult.Yes) {
        this.DialogResult = DialogResult.Cancel;
    }
}

/// <summary>
/// Keeps the delay controls enabled only while rebooting is chosen, and records the choice in
/// config at once instead of waiting for Next.
/// </summary>
private void chkReboot_CheckedChanged(object sender, EventArgs e) {
    if ((chkReboot.Checked)) {
        this.lblReboot.Enabled = true;
        this.nudMin.Enabled = true;
        this.lblMin.Enabled = true;
        config.g_blnReboot = true;
    }
    else {
        this.lblReboot.Enabled = false;
        this.nudMin.Enabled = false;
        this.lblMin.Enabled = false;
        config.g_blnReboot = false;
    }
}


/// <summary>
/// This fires for keys pressed in child controls because the form has KeyPreview set.
/// </summary>
private void frmInstFirst_KeyDown(object sender, KeyEventArgs e) {
    //if user hits Esc key call cancel sub
    if (e.KeyCode == Keys.Escape) {
        this.btnCancel_Click(sender, e);
    }
}


private void nudMin_KeyUp(object sender, KeyEventArgs e) {
    if (nudMin.Value > 5) {
    }
}

private void txtOldPassword_KeyPress(object sender, KeyPressEventArgs e) {
    //call Next in case user enter the password and hits the return key
    if (e.KeyChar == '\r') {
        EventArgs evnArgs = new EventArgs() ;
        e.Handled = true;
        this.btnNext_Click(sender, evnArgs);
    }
}

#endregion        
#region "Control Events"

/// <summary>
/// The two radio buttons sit in different group boxes, so Windows Forms does not uncheck one when
/// the other is checked, and these handlers do it. Choosing Fresh while the flag is false unchecks
/// rbUpgrade; its handler then runs with the flag still false and re-enables the fresh-install
/// controls. Only after that is the flag set true.
/// </summary>
private void rbFresh_CheckedChanged(object sender, EventArgs e) {
    try {
        if (config.g_blnClientFreshInstall == false) {
            //if client is not installed assume this is a fresh install (double click event may fall into here)
            rbUpgrade.Checked = false;
            config.g_blnClientFreshInstall = true;
            txtServer.Focus();
        }
        else {
            lblUpgradeDesc.Enabled = false;
        }
    }
    catch (Exception ex) {
        MessageBox.Show(ex.Message);
    }
}


/// <summary>
/// The chosen file name goes into txtPath, whose TextChanged handler decides whether Next is
/// enabled.
/// </summary>
private void btnBrowse_Click(object sender, EventArgs e) {
    try {
        this.OFD.Filter = "Windows Installer Package(*.msi)|*.msi|All files(*.*)|*.*";
        this.OFD.Title = "Select Installation Files";
        DialogResult objResult = this.OFD.ShowDialog();


        if ((objResult == DialogResult.OK && this.OFD.FileName != null)) {
            this.txtPath.Text = this.OFD.FileName;
        }

    }
    catch (Exception ex) {
        MessageBox.Show(ex.Message);
    }
}


/// <summary>
/// Next starts disabled in the designer and is enabled only while a path is present.
/// </summary>
private void txtPath_TextChanged(object sender, EventArgs e) {
    if (txtPath.Text != "") {
        this.btnNext.Enabled = true;
    }
    else {
        this.btnNext.Enabled = false;
    }
}


/// <summary>
/// Also fires when rbUpgrade is unchecked. Choosing Upgrade while the flag is true unchecks
/// rbFresh, whose handler, with the flag still true, disables lblUpgradeDesc; this method then
/// enables it again below, so the order of steps matters.
/// </summary>
private void rbUpgrade_CheckedChanged(object sender, EventArgs e) {
    try {
        if (config.g_blnClientFreshInstall == true) {
            //if client is not installed assume this is an upgrade
            rbFresh.Checked = false;
            config.g_blnClientFreshInstall = false;

            //disable controls which are not necessary for upgrade
            chkPassword.Enabled = false;
            lblChange.Enabled = false;
            lblDefault.Enabled = false;
            lblAdmin.Enabled = false;
            lblServer.Enabled = false;

            lblPassword.Enabled = false;
            lblConfirm.Enabled = false;

            // Clearing the server and password boxes makes Next send an upgrade with no server
            // switch and no new password.
            txtServer.Text = "";
            txtServer.Enabled = false;

            txtPassword.Text = "";
            txtPassword.Enabled = false;

            txtConfirmPassword.Text = "";
            txtConfirmPassword.Enabled = false;
            //instructions text
            lblUpgradeDesc.Enabled = true;
            btnNext.Focus();
        }
        else {
            lblUpgradeDesc.Enabled = false;
            // Re-enabling chkPassword raises chkPassword_EnabledChanged, which reopens the
            // password boxes when the box is still ticked.
            chkPassword.Enabled = true;
            lblChange.Enabled = true;
            lblDefault.Enabled = true;
            lblAdmin.Enabled = true;
            lblServer.Enabled = true;

            lblPassword.Enabled = true;
            lblConfirm.Enabled = true;
            txtServer.Enabled = true;
        }

    }
    catch (Exception ex) {
        MessageBox.Show(ex.Message);
    }
}


private void txtServer_TextChanged(object sender, EventArgs e) {
}

/// <summary>
/// Unticking clears both password boxes, so Next then treats the password as empty.
/// </summary>
private void chkPassword_CheckedChanged(object sender, EventArgs e) {
    //Check changing client passwprd
    if (chkPassword.Checked == true) {
        txtPassword.Enabled = true;
        txtConfirmPassword.Enabled = true;
        config.g_blnChangeClientPwd = true;
    }
    else {
        txtPassword.Text = "";
        txtPassword.Enabled = false;
        txtConfirmPassword.Text = "";
        txtConfirmPassword.Enabled = false;
        config.g_blnChangeClientPwd = false;
    }

}

/// <summary>
/// The upgrade branch disables the password boxes without unticking chkPassword, so they are
/// restored here when the check box becomes usable again.
/// </summary>
private void chkPassword_EnabledChanged(object sender, EventArgs e) {
    //activate password boxes if they are previously disabled

    if (chkPassword.Enabled == true && chkPassword.Checked == true) {
        txtPassword.Enabled = true;
        txtConfirmPassword.Enabled = true;
    }
}


private void txtServer_KeyPress(object sender, KeyPressEventArgs e) {
    //call Next in case user enter the server name and hits the return key
    if (e.KeyChar == '\r') {
        EventArgs evnArgs = new EventArgs();
        e.Handled = true;
        this.btnNext_Click(sender, evnArgs);
    }
    //Limit the server name characters. Valid characters are 
    //digits 0-9,A-Z,a-z, and some special chars "." "-" "_" 
    else if ((char.IsLetterOrDigit(e.KeyChar) || e.KeyChar == '.' || e.KeyChar == '-' || e.KeyChar == '_' || char.IsControl(e.KeyChar))) {
        e.Handled = false;
    }
    else {
        e.Handled = true;
    }

}


private void txtPassword_KeyPress(object sender, KeyPressEventArgs e) {
    //call Next in case user enter the password and hits the return key
    if (e.KeyChar == '\r') {
        EventArgs evnArgs = new EventArgs();
        e.Handled = true;
        this.btnNext_Click(sender, evnArgs);
    }
    else if (e.KeyChar == ' ') {
        e.Handled = true;
    }
}

private void txtConfirmPassword_KeyPress(object sender, KeyPressEventArgs e) {
    //call Next in case user enter the password and hits the return key
    if (e.KeyChar == '\r') {
        EventArgs evnArgs = new EventArgs();
        e.Handled = true;
        this.btnNext_Click(sender, evnArgs);
    }
    else if (e.KeyChar == ' ') {
        e.Handled = true;
    }
}


        #endregion


    }
}
