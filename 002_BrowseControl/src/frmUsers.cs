/*
 * Lets administrators maintain operator accounts through the user object and show them in a list
 * view whose rows carry the operator id in Tag and the role in ImageIndex (0 Administrator, 1
 * User). Selecting a row goes through getSelectedListData and ListSelect, which copy the operator
 * into the edit panel. The stored password is kept in the password boxes' Tag while their Text
 * shows a placeholder, and every validation reads Tag rather than Text. Add, update and remove
 * call the user object and then patch the list in place instead of reloading it. Because setting
 * Text, Checked or the radio buttons from code fires the same handlers as typing or clicking,
 * several methods reset flags and buttons only after such assignments. The form also shares state
 * through config: g_frmUser, g_frmOp, g_frmDomainOp, g_frmBC and the current operator's id and
 * role.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using BrowseControl.cls;
using BrowseControl.comn;

namespace BrowseControl
{
    /// <summary>
    /// config.g_frmUser is set back to null both by btnOk_Click and by frmUsers_FormClosed, so any
    /// reference held there is cleared whichever way this form closes.
    /// </summary>
    public class frmUsers : Form
    {
        /// <summary>
        /// Every operator query and change goes through this object: getUsers, getSecurity,
        /// addUser, getUserId, updateUser, delUser, lastAdmin and updateSecurity.
        /// </summary>
        private user m_objUser = new user();
        /// <summary>
        /// Attached to lvwUsers in frmUsers_Load; lvwUsers_ColumnClick changes its column and order
        /// before calling Sort.
        /// </summary>
        private ListViewColumnSorter m_lvwColumnSorter = new ListViewColumnSorter();
        /// <summary>
        /// Set by either radio button's CheckedChanged, whether a click or code caused it.
        /// btnUpdate_Click refuses to save while it is true, so code that sets the radios must
        /// clear it afterwards.
        /// </summary>
        private bool m_blnChangedRole = false;

        public frmUsers()
        {
            InitializeComponent();
        }

        private void frmUsers_Load(object sender, EventArgs e)
        {
            try
            {
                LoadOperators();
                // New entries default to the User role; this assignment also raises
                // rbUser_CheckedChanged.
                rbUser.Checked = true;

                // Setting Checked here raises chkSecurity_CheckedChanged, which calls
                // updateSecurity(1) for the state that was just read.
                if (m_objUser.getSecurity())
                {
                    chkSecurity.Checked = true;
                }
                lvwUsers.ListViewItemSorter = m_lvwColumnSorter;
                // Both buttons stay disabled until one of the TextChanged handlers enables them.
                btnAddUser.Enabled = false;
                btnUpdate.Enabled = false;
                // Collapses the edit panel. With gpAdd.Top at 220, btnOk moves to 224 and lnkHelp
                // to 226, and the form loses 143 pixels of height.
                supressForm();
            }
            catch (Exception err)
            {
                // The logged line is the exception's HRESULT, its message and its stack trace.
                // Errors that LoadOperators and supressForm rethrow end up here and are shown in a
                // message box.
                clsLogToFile.WriteFile(Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }
        /// <summary>
        /// expandForm disables btnAdd. supressForm is private and only frmUsers_Load calls it, so
        /// once the panel opens it stays open.
        /// </summary>
        private void btnAdd_Click(object sender, EventArgs e)
        {
            try
            {
                expandForm();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }
        /// <summary>
        /// Appends one row per operator without clearing the list first, which is why only
        /// frmUsers_Load calls it. Tag keeps the raw OPERATOR_ID value, and later code converts it
        /// with Convert.ToInt32.
        /// </summary>
        private void LoadOperators()
        {
            FirebirdSql.Data.FirebirdClient.FbDataReader objReader = null;
            ListViewItem objListItem = null;
            try
            {
                objReader = m_objUser.getUsers();
                while (objReader.Read())
                {
                    objListItem = lvwUsers.Items.Add(objReader["OPERATOR_NAME"].ToString());
                    objListItem.SubItems.Add(objReader["OPERATOR_DESCRIPTION"].ToString());
                    objListItem.Tag = objReader["OPERATOR_ID"];
                    // Permission 0 gets icon 0 (the admin image key), and anything else gets icon
                    // 1. getSelectedListData later reads ImageIndex as the row's role.
                    if (Convert.ToInt32(objReader["OPERATOR_PERMISSIONS"]) == 0)
                    {
                        objListItem.ImageIndex = 0;
                    }
                    else
                    {
                        objListItem.ImageIndex = 1;
                    }
                }
                // Past five rows the Description column is narrowed from its designer width of 380
                // to 363. btnRemove_Click sets it back to 380 when fewer than six rows remain.
                if (lvwUsers.Items.Count > 5)
                {
                    lvwUsers.Columns[1].Width = 363;
                }
                objReader.Close();
            }
            catch (Exception err)
            {
                // Closes the reader on the error path before rethrowing, so the caller shows the
                // error.
                if (objReader != null)
                {
                    if (!objReader.IsClosed)
                    {
                        objReader.Close();
                    }
                    objReader = null;
                }
                clsLogToFile.WriteFile(Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
            finally
            {
                objReader = null;
            }
        }
        /// <summary>
        /// Validates the panel's fields in a fixed order and stops at the first failure, focusing
        /// the offending box. It then creates the operator, looks up its new id and adds a matching
        /// row.
        /// </summary>
        private void btnAddUser_Click(object sender, EventArgs e)
        {
            int intRole = 0;
            int intImage = 0;
            try
            {
                // Tag stays null until a TextChanged handler has run. Blank boxes get an empty Tag
                // here so that the Tag.ToString() calls below cannot throw.
                if (txtPassword.Text == "")
                {
                    txtPassword.Tag = "";
                }
                if (txtRepassword.Text == "")
                {
                    txtRepassword.Tag = "";
                }
                if (this.txtUsername.Text.Trim() == "")
                {
                    MessageBox.Show("Please enter Operator Name...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    this.txtUsername.Focus();
                    return;
                }
                if (this.txtUsername.Text.IndexOfAny(config.g_anyOfName) != -1)
                {
                    MessageBox.Show("Operator name contains characters which are not allowed...! Characters which are not allowed include `~!@#$%^&*()=+[]{}\\|;:'<.>/?,_-\" and space.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    this.txtUsername.Focus();
                    return;
                }
                // The password is read from Tag, because after ListSelect the Text holds only a
                // placeholder while Tag holds the stored password.
                if (txtPassword.Tag.ToString() == "")
                {
                    MessageBox.Show("Please enter Password...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    this.txtPassword.Focus();
                    return;
                }
                if (txtPassword.Tag.ToString().IndexOfAny(config.g_anyOfpassword) != -1)
                {
                    MessageBox.Show("Password contains characters which are not allowed...! Characters which are not allowed include `~!@#$%^&*()=+[]{}\\|;:'<.>/?,_-\" and space.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    this.txtPassword.Focus();
                    return;
                }
                if (txtRepassword.Tag.ToString() == "")
                {
                    MessageBox.Show("Please enter Password again...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    this.txtRepassword.Focus();
                    return;
                }
                // Both sides are trimmed, so "abc" and "abc " count as a match, and addUser
                // receives the validated password, trimmed.
                if (!(txtPassword.Tag.ToString().Trim() == txtRepassword.Tag.ToString().Trim()))
                {
                    MessageBox.Show("Password mismatch...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    this.txtRepassword.SelectAll();
                    return;
                }

                // User maps to role 1 and Administrator to role 0, and the image index equals the
                // role so the icon follows the rule in LoadOperators.
                if (rbUser.Checked)
                {
                    intRole = 1;
                    intImage = 1;
                }
                else
                {
                    intRole = 0;
                    intImage = 0;
                }
                // A false return is reported to the user as a duplicate operator name.
                if (!(m_objUser.addUser(this.txtUsername.Text.Trim(), txtPassword.Tag.ToString().Trim(), intRole, txtDesc.Text.Trim())))
                {

                    MessageBox.Show("Operator Name already exists...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    this.txtUsername.Focus();
                    return;
                }
                // The id is fetched again by name so the new row can carry it in Tag. If the id is
                // not positive, no row is added but the fields are still cleared.
                int intIdUsers = m_objUser.getUserId(this.txtUsername.Text.Trim());
                if (intIdUsers > 0)
                {
                    ListViewItem objListItem = null;
                    objListItem = lvwUsers.Items.Add(this.txtUsername.Text.Trim(), intImage);
                    objListItem.Tag = intIdUsers;
                    objListItem.SubItems.Add(this.txtDesc.Text);
                    if (lvwUsers.Items.Count > 5)
                    {
                        lvwUsers.Columns[1].Width = 363;
                    }
                    ResetButtons();
                }
                else
                {
                    ResetButtons();
                }

            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }
        /// <summary>
        /// Any edit enables Add. Update is enabled only when txtUsername.Tag holds an id put there
        /// by ListSelect; ResetButtons sets that Tag to an empty string.
        /// </summary>
        private void txtUsername_TextChanged(object sender, EventArgs e)
        {
            btnAddUser.Enabled = true;
            if (txtUsername.Tag != null && txtUsername.Tag.ToString() != "")
            {
                btnUpdate.Enabled = true;
            }
        }
        /// <summary>
        /// Tag mirrors what is typed, which is how the add and update validations read the new
        /// password.
        /// </summary>
        private void txtPassword_TextChanged(object sender, EventArgs e)
        {
            if (txtPassword.Text == null)
            {
                txtPassword.Tag = "";
            }
            else
            {
                this.txtPassword.Tag = this.txtPassword.Text;
            }
            btnAddUser.Enabled = true;
            if (txtUsername.Tag != null && txtUsername.Tag.ToString() != "")
            {
                btnUpdate.Enabled = true;
            }
        }
        /// <summary>
        /// Keeps the confirm value in Tag, the same way txtPassword_TextChanged does.
        /// </summary>
        private void txtRepassword_TextChanged(object sender, EventArgs e)
        {
            txtRepassword.Tag = this.txtRepassword.Text;
            btnAddUser.Enabled = true;
            if (txtUsername.Tag != null && txtUsername.Tag.ToString() != "")
            {
                btnUpdate.Enabled = true;
            }
        }
        private void txtDesc_TextChanged(object sender, EventArgs e)
        {
            btnAddUser.Enabled = true;
            if (txtUsername.Tag != null && txtUsername.Tag.ToString() != "")
            {
                btnUpdate.Enabled = true;
            }
        }
        /// <summary>
        /// Opens the panel only if it is hidden. With gpAdd at Top 220 and Height 140, btnOk moves
        /// to 368 and lnkHelp to 372, and the form grows by 145 pixels.
        /// </summary>
        private void expandForm()
        {
            try
            {
                if (!gpAdd.Visible)
                {
                    btnAdd.Enabled = false;
                    gpAdd.Enabled = true;
                    gpAdd.Visible = true;
                    this.Height = this.Height + gpAdd.Height + 5;
                    this.btnOk.Top = gpAdd.Top + gpAdd.Height + 8;
                    lnkHelp.Top = gpAdd.Top + gpAdd.Height + 12;
                    this.txtUsername.Focus();
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }
        /// <summary>
        /// Hides the panel and shrinks the form by the panel height plus 3, which is 143 pixels
        /// with the designer values.
        /// </summary>
        private void supressForm()
        {
            try
            {
                gpAdd.Visible = false;
                btnAdd.Enabled = true;
                gpAdd.Enabled = false;
                gpAdd.Visible = false;
                this.Height = this.Height - (gpAdd.Height + 3);
                this.btnOk.Top = gpAdd.Top + 4;
                lnkHelp.Top = gpAdd.Top + 6;
                btnAdd.Focus();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }
        /// <summary>
        /// Deletes the selected operator after confirmation. If password security is on and this is
        /// the last administrator, a stronger warning is shown and security is switched off after
        /// the delete.
        /// </summary>
        private void btnRemove_Click(object sender, EventArgs e)
        {
            try
            {
                if (lvwUsers.SelectedItems.Count > 0)
                {
                    // Only when config.g_INTUSERROLE is 0 (the Administrator role value) does the
                    // code block deleting the row whose id equals config.g_INTOPERATOR.
                    if (config.g_INTUSERROLE == (int)cls.operations.USERROLE.ADMINISTRAOR)
                    {
                        if (Convert.ToInt32(lvwUsers.SelectedItems[0].Tag) == config.g_INTOPERATOR)
                        {
                            MessageBox.Show("Operator '" + lvwUsers.SelectedItems[0].Text + "' is the current Operator. You cannot delete the current Operator...! ", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            return;
                        }
                    }
                    DialogResult r;
                    // Because && short-circuits, lastAdmin is asked only while security is
                    // checked.
                    if (chkSecurity.Checked == true && m_objUser.lastAdmin(Convert.ToInt32(lvwUsers.SelectedItems[0].Tag)))
                    {
                        r = MessageBox.Show("You are about to delete all the administrator counts." + Environment.NewLine + "This will disbale the password security of BrowseControl." + Environment.NewLine + "Are you sure you want to continue?", config.g_cSTRMSGTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                        if (r == DialogResult.Yes)
                        {
                            m_objUser.delUser(Convert.ToInt32(lvwUsers.SelectedItems[0].Tag));
                            lvwUsers.Items.Remove(lvwUsers.SelectedItems[0]);
                            // Restores the Description column to 380 once five or fewer rows
                            // remain, undoing the narrowing from LoadOperators.
                            if (lvwUsers.Items.Count < 6)
                            {
                                lvwUsers.Columns[1].Width = 380;
                            }
                            ResetButtons();
                            // Unchecking raises chkSecurity_CheckedChanged, which calls
                            // updateSecurity(0) and, if that succeeds, disables the main form's
                            // logout items.
                            chkSecurity.Checked = false;
                        }
                    }
                    else
                    {
                        r = MessageBox.Show("Are you sure you want to delete the Operator '" + lvwUsers.SelectedItems[0].Text + "' ?", config.g_cSTRMSGTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                        if (r == DialogResult.Yes)
                        {
                            m_objUser.delUser(Convert.ToInt32(lvwUsers.SelectedItems[0].Tag));
                            lvwUsers.Items.Remove(lvwUsers.SelectedItems[0]);
                            if (lvwUsers.Items.Count < 6)
                            {
                                lvwUsers.Columns[1].Width = 380;
                            }
                            ResetButtons();
                        }
                    }
                    // Runs whether or not the user confirmed, so Permissions must be re-enabled by
                    // selecting a row again.
                    btnOperations.Enabled = false;
                }
                else
                {
                    MessageBox.Show("Please select the Operator to delete...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    lvwUsers.Focus();
                    return;
                }

            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }
        /// <summary>
        /// Closing also raises frmUsers_FormClosed, which clears the same global reference.
        /// </summary>
        private void btnOk_Click(object sender, EventArgs e)
        {
            this.Close();
            config.g_frmUser = null;
        }
        /// <summary>
        /// Clears the edit panel and the selection. The order matters: clearing the text boxes
        /// fires their TextChanged handlers, which enable btnAddUser and may enable btnUpdate, so
        /// the buttons are disabled only afterwards.
        /// </summary>
        private void ResetButtons()
        {
            try
            {
                txtUsername.Text = "";
                txtUsername.Tag = "";
                txtPassword.Text = "";
                txtPassword.Tag = "";
                txtRepassword.Text = "";
                txtRepassword.Tag = "";
                txtDesc.Text = "";
                txtDesc.Tag = "";
                foreach (ListViewItem objListItem in lvwUsers.Items)
                {
                    objListItem.Selected = false;
                    objListItem.Focused = false;
                }
                btnAddUser.Enabled = false;
                btnOperations.Enabled = false;
                btnRemove.Enabled = false;
                btnUpdate.Enabled = false;
                // May raise rbUser_CheckedChanged and set the role flag, so the flag is cleared on
                // the next line.
                rbUser.Checked = true;
                m_blnChangedRole = false;
                this.txtUsername.Focus();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }

        /// <summary>
        /// The two radio buttons share gpRole, so one click fires both handlers; either way the
        /// flag ends up true.
        /// </summary>
        private void rbAdmin_CheckedChanged(object sender, EventArgs e)
        {
            m_blnChangedRole = true;
        }

        private void rbUser_CheckedChanged(object sender, EventArgs e)
        {
            m_blnChangedRole = true;
        }

        /// <summary>
        /// Stores the new security state. If updateSecurity rejects it, the checkbox is set back,
        /// and that assignment re-enters this handler with the opposite state.
        /// </summary>
        private void chkSecurity_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                if (chkSecurity.Checked)
                {
                    if (!(m_objUser.updateSecurity(1)))
                    {
                        MessageBox.Show("Enabling password security requires at least one Administrator...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        // Re-entering with Checked false calls updateSecurity(0), and on success
                        // disables the logout items.
                        chkSecurity.Checked = false;
                    }
                }
                else
                {
                    if (!(m_objUser.updateSecurity(0)))
                    {
                        // Re-entering with Checked true calls updateSecurity(1) again.
                        chkSecurity.Checked = true;
                    }
                    else
                    {
                        // With security off, the main form's menu and toolbar logout entries are
                        // disabled.
                        config.g_frmBC.mnuFileLogout.Enabled = false;
                        config.g_frmBC.toolLogout.Enabled = false;
                    }
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Example: clicking Description once sorts it ascending and a second click sorts it
        /// descending; clicking Operator afterwards starts that column ascending.
        /// </summary>
        private void lvwUsers_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            ListView theList = (ListView)sender;

            try
            {
                if (e.Column == m_lvwColumnSorter.SortColumn)
                {
                    // Reverse the current sort direction for this column.
                    if (m_lvwColumnSorter.Order == SortOrder.Ascending)
                    {
                        m_lvwColumnSorter.Order = SortOrder.Descending;
                    }
                    else
                    {
                        m_lvwColumnSorter.Order = SortOrder.Ascending;
                    }
                }
                else
                {
                    // Set the column number that is to be sorted; default to ascending.
                    m_lvwColumnSorter.SortColumn = e.Column;
                    m_lvwColumnSorter.Order = SortOrder.Ascending;
                }
                // Sort compares rows with m_lvwColumnSorter, which frmUsers_Load assigned as the
                // list's ListViewItemSorter.
                theList.Sort();
            }
            catch (Exception err)
            {

                clsLogToFile.WriteFile(Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }
        /// <summary>
        /// Opens the permissions dialog modally for the selected operator; getSelectedListData
        /// enables this button only for rows with the User icon. The dialog is kept in
        /// config.g_frmOp, and its id and name are set before ShowDialog.
        /// </summary>
        private void btnOperations_Click(object sender, EventArgs e)
        {
            try
            {
                config.g_frmOp = new frmOperations();
                // With no row selected, SelectedItems[0] throws, and the catch below logs the
                // error and shows it.
                config.g_frmOp.m_intUserId = Convert.ToInt32(lvwUsers.SelectedItems[0].Tag);
                config.g_frmOp.m_strUserName = lvwUsers.SelectedItems[0].Text;
                config.g_frmOp.ShowDialog();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }
        /// <summary>
        /// KeyPreview is set in InitializeComponent, so Escape reaches this handler whichever child
        /// control has focus.
        /// </summary>
        private void frmUsers_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode.ToString() == "Escape")
            {
                this.Close();
            }
        }
        /// <summary>
        /// On a mouse-up in empty space, the focused row loses focus. A right-click on a row
        /// attaches cMnuList only while Remove is enabled. Remove and Permissions are disabled
        /// whenever nothing is selected.
        /// </summary>
        private void lvwUsers_MouseUp(object sender, MouseEventArgs e)
        {
            try
            {
                ListView theList = (ListView)sender;
                Point MouseDownLocation = new Point(e.X, e.Y);
                ListViewItem Item = theList.GetItemAt(MouseDownLocation.X, MouseDownLocation.Y);
                if (Item == null)
                {
                    lvwUsers.ContextMenuStrip = null;
                    if (theList.FocusedItem != null)
                    {
                        theList.FocusedItem.Focused = false;
                    }
                }
                else if (e.Button == MouseButtons.Right)
                {
                    // btnRemove is enabled only by getSelectedListData, so the context menu is
                    // offered only after a row has been loaded.
                    if (btnRemove.Enabled == true)
                    {
                        lvwUsers.ContextMenuStrip = cMnuList;
                    }
                    else
                    {
                        lvwUsers.ContextMenuStrip = null;
                    }
                }

                if (theList.SelectedItems.Count == 0)
                {
                    btnRemove.Enabled = false;
                    btnOperations.Enabled = false;
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Enter is routed to btnAddUser_Click; a null EventArgs is passed because that handler
        /// never reads it. Setting Handled keeps the key from being processed further by the text
        /// box.
        /// </summary>
        private void txtUsername_KeyPress(object sender, KeyPressEventArgs e)
        {
            EventArgs objEvent = null;
            try
            {
                if (e.KeyChar == '\r')
                {
                    e.Handled = true;
                    btnAddUser_Click(sender, objEvent);
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        private void txtRepassword_KeyPress(object sender, KeyPressEventArgs e)
        {
            EventArgs objEvent = null;
            try
            {
                if (e.KeyChar == '\r')
                {
                    e.Handled = true;
                    btnAddUser_Click(sender, objEvent);
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Behaves the same as txtUsername_KeyPress and txtRepassword_KeyPress.
        /// </summary>
        private void txtDesc_KeyPress(object sender, KeyPressEventArgs e)
        {
            EventArgs objEvent = null;
            try
            {
                if (e.KeyChar == '\r')
                {
                    e.Handled = true;
                    btnAddUser_Click(sender, objEvent);
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Click and Enter both load the selection; Enter also covers tabbing into a list that
        /// already has a selected row.
        /// </summary>
        private void lvwUsers_Click(object sender, EventArgs e)
        {
            try
            {
                getSelectedListData();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        private void lvwUsers_Enter(object sender, EventArgs e)
        {
            try
            {
                getSelectedListData();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Ctrl+A selects the whole box; the three KeyDown handlers below do the same for their own
        /// boxes.
        /// </summary>
        private void txtUsername_KeyDown(object sender, KeyEventArgs e)
        {
            if ((e.Control) && (e.KeyCode == Keys.A))
            {
                e.Handled = true;
                txtUsername.SelectAll();
            }

        }

        private void txtDesc_KeyDown(object sender, KeyEventArgs e)
        {
            if ((e.Control) && (e.KeyCode == Keys.A))
            {
                e.Handled = true;
                txtDesc.SelectAll();
            }

        }

        private void txtPassword_KeyDown(object sender, KeyEventArgs e)
        {
            if ((e.Control) && (e.KeyCode == Keys.A))
            {
                e.Handled = true;
                txtPassword.SelectAll();
            }
        }

        private void txtRepassword_KeyDown(object sender, KeyEventArgs e)
        {
            if ((e.Control) && (e.KeyCode == Keys.A))
            {
                e.Handled = true;
                txtRepassword.SelectAll();
            }
        }

        /// <summary>
        /// The coordinates add the link's position to the form's, plus a 7 and 25 pixel offset.
        /// Example: with the form at (100, 100) and lnkHelp at (5, 373), showHelp receives (112,
        /// 498).
        /// </summary>
        private void lnkHelp_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                func.showHelp(this.Location.X + lnkHelp.Location.X + 7, this.Location.Y + lnkHelp.Location.Y + 25, this);
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Saves edits to the loaded operator using the same validation as btnAddUser_Click. A role
        /// change is refused and undone. If no operator is loaded, the add path runs instead.
        /// </summary>
        private void btnUpdate_Click(object sender, EventArgs e)
        {
            int intRole = 0;
            int intImage = 0;
            try
            {
                if (this.txtUsername.Text.Trim() == "")
                {
                    MessageBox.Show("Please enter Operator Name...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    this.txtUsername.Focus();
                    return;
                }
                if (this.txtUsername.Text.IndexOfAny(config.g_anyOfName) != -1)
                {
                    MessageBox.Show("Operator name contains characters which are not allowed...! Characters which are not allowed include `~!@#$%^&*()=+[]{}\\|;:'<.>/?,_-\" and space.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    this.txtUsername.Focus();
                    return;
                }
                // Tag holds the stored password from ListSelect unless the user clicked the box,
                // which clears it. In that case the password has to be typed again.
                if (txtPassword.Tag.ToString() == "")
                {
                    MessageBox.Show("Please enter Password...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    this.txtPassword.Focus();
                    return;
                }
                if (txtPassword.Tag.ToString().IndexOfAny(config.g_anyOfpassword) != -1)
                {
                    MessageBox.Show("Password contains characters which are not allowed...! Characters which are not allowed include `~!@#$%^&*()=+[]{}\\|;:'<.>/?,_-\" and space.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    this.txtPassword.Focus();
                    return;
                }
                if (txtRepassword.Tag.ToString() == "")
                {
                    MessageBox.Show("Please enter Password again...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    this.txtRepassword.Focus();
                    return;
                }
                if (!(txtPassword.Tag.ToString().Trim() == txtRepassword.Tag.ToString().Trim()))
                {
                    MessageBox.Show("Confirm Password again...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    this.txtRepassword.SelectAll();
                    return;
                }

                if (rbUser.Checked)
                {
                    intRole = 1;
                    intImage = 1;
                }
                else
                {
                    intRole = 0;
                    intImage = 0;
                }
                // The flag is true when the radios changed after ListSelect last loaded the row.
                if (!m_blnChangedRole)
                {
                    // txtUsername.Tag is empty after ResetButtons or before any row is selected,
                    // so the entries are saved as a new operator.
                    if (this.txtUsername.Tag.ToString() == "")
                    {
                        btnAddUser_Click(sender, e);
                        this.txtUsername.Focus();
                        return;
                    }
                    // The operator id comes from txtUsername.Tag as set by ListSelect; a false
                    // return is reported as a duplicate name.
                    if (!(this.m_objUser.updateUser(Convert.ToInt32(this.txtUsername.Tag), this.txtUsername.Text.Trim(), this.txtRepassword.Tag.ToString().Trim(), intRole, this.txtDesc.Text.Trim())))
                    {

                        MessageBox.Show("Operator Name already exists...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        this.txtUsername.Focus();
                        return;
                    }
                    // If the edited operator is config.g_INTOPERATOR, the main form's title is
                    // updated to the new name.
                    if (config.g_frmBC != null)
                    {
                        if (Convert.ToInt32(this.txtUsername.Tag) == config.g_INTOPERATOR)
                        {
                            config.g_frmBC.Text = "BrowseControl - " + this.txtUsername.Text;
                        }
                    }
                    // txtDesc.Tag holds the row that ListSelect stored, so the existing row
                    // is updated in place instead of reloading the list.
                    ((ListViewItem)this.txtDesc.Tag).Text = this.txtUsername.Text;
                    ((ListViewItem)this.txtDesc.Tag).SubItems[1].Text = this.txtDesc.Text;
                    // Role changes are refused below, so intImage here always equals the row's
                    // existing role.
                    ((ListViewItem)this.txtDesc.Tag).ImageIndex = intImage;
                    ((ListViewItem)this.txtDesc.Tag).Selected = true;

                    ResetButtons();
                    MessageBox.Show("Operator details updated.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                else
                {
                    // Sets the radios back to the opposite of their current state. These
                    // assignments fire both CheckedChanged handlers, so the flag is cleared after
                    // them.
                    MessageBox.Show("Operator role can't be edited...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    if (rbAdmin.Checked)
                    {
                        rbUser.Checked = true;
                        rbAdmin.Checked = false;
                    }
                    else
                    {
                        rbAdmin.Checked = true;
                        rbUser.Checked = false;
                    }
                    m_blnChangedRole = false;
                    this.txtUsername.Focus();
                    return;
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Copies the selected operator into the edit panel: the role from getOpSettings, the
        /// stored password from getPassword, and the name and description from the row.
        /// </summary>
        private void ListSelect()
        {
            FirebirdSql.Data.FirebirdClient.FbDataReader objReader = null;
            string strCheckPassword = null;
            string strNoPass = "Password";
            try
            {
                if (lvwUsers.SelectedItems.Count > 0)
                {
                    objReader = config.g_objOptions.getOpSettings(Convert.ToInt32(lvwUsers.SelectedItems[0].Tag));
                    while (objReader.Read())
                    {
                        // Permission 0 selects Administrator, matching the icon rule in
                        // LoadOperators.
                        if (Convert.ToInt32(objReader["OPERATOR_PERMISSIONS"]) == 0)
                        {
                            rbAdmin.Checked = true;
                            rbUser.Checked = false;
                        }
                        else
                        {
                            rbAdmin.Checked = false;
                            rbUser.Checked = true;
                        }
                        // The radio assignments just above set the flag through their handlers, so
                        // it is cleared here to mark the loaded role as unchanged.
                        m_blnChangedRole = false;
                    }
                    objReader.Close();
                    strCheckPassword = config.g_objOptions.getPassword(Convert.ToInt32(lvwUsers.SelectedItems[0].Tag));
                    txtUsername.Text = lvwUsers.SelectedItems[0].Text;
                    // Setting the placeholder fires TextChanged, which copies the placeholder into
                    // Tag. Tag is therefore overwritten with the stored password only after both
                    // Text assignments.
                    txtPassword.Text = strNoPass;
                    txtRepassword.Text = strNoPass;
                    txtPassword.Tag = strCheckPassword;
                    txtRepassword.Tag = strCheckPassword;
                    txtDesc.Text = lvwUsers.SelectedItems[0].SubItems[1].Text;
                    // This id is what lets btnUpdate_Click tell an edit apart from a new entry.
                    txtUsername.Tag = lvwUsers.SelectedItems[0].Tag;
                    // The row itself is stored for btnUpdate_Click, which uses it as the row
                    // to patch.
                    txtDesc.Tag = lvwUsers.SelectedItems[0];

                    // The Text assignments above enabled btnUpdate through the TextChanged
                    // handlers, so it is disabled again until the user really edits something.
                    btnUpdate.Enabled = false;
                }
            }
            catch (Exception err)
            {
                if (objReader != null)
                {
                    if (!objReader.IsClosed)
                    {
                        objReader.Close();
                    }
                    objReader = null;
                }
                clsLogToFile.WriteFile(Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }

        private void btnClear_Click(object sender, EventArgs e)
        {
            try
            {
                ResetButtons();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }
        /// <summary>
        /// Shared by the list's Click, Enter and KeyUp handlers. It enables Remove and offers
        /// Permissions only for User rows, then loads the row through ListSelect.
        /// </summary>
        private void getSelectedListData()
        {
            try
            {
                if (lvwUsers.SelectedItems.Count > 0)
                {
                    btnRemove.Enabled = true;
                    btnUpdate.Enabled = false;
                    // Icon 1 marks the User role (permission not 0); Administrator rows keep
                    // Permissions disabled.
                    if (lvwUsers.SelectedItems[0].ImageIndex == 1)
                    {
                        btnOperations.Enabled = true;
                    }
                    else
                    {
                        btnOperations.Enabled = false;
                    }
                    ListSelect();
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }
        /// <summary>
        /// Covers moving the selection with the keyboard, reloading the panel after each key.
        /// </summary>
        private void lvwUsers_KeyUp(object sender, KeyEventArgs e)
        {
            getSelectedListData();
        }

        /// <summary>
        /// Clearing the box sets its Tag to an empty string through TextChanged, so the stored
        /// password must be retyped before Add or Update passes validation.
        /// </summary>
        private void txtPassword_Click(object sender, EventArgs e)
        {
            txtPassword.Clear();
        }

        private void txtRepassword_Click(object sender, EventArgs e)
        {
            txtRepassword.Clear();
        }

        /// <summary>
        /// The context menu's Remove runs the same handler as the Remove button.
        /// </summary>
        private void mnuRemove_Click(object sender, EventArgs e)
        {
            btnRemove_Click(sender, e);
        }

        /// <summary>
        /// Runs for OK, Escape and the title-bar close alike.
        /// </summary>
        private void frmUsers_FormClosed(object sender, FormClosedEventArgs e)
        {
            config.g_frmUser = null;
        }

        /// <summary>
        /// Shows the import dialog modally. The finally block clears config.g_frmDomainOp even if
        /// the dialog throws.
        /// </summary>
        private void lnkImport_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                config.g_frmDomainOp = new frmDomainOperators();
                config.g_frmDomainOp.ShowDialog();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(err.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
            finally
            {
                config.g_frmDomainOp = null;
            }
        }

        /// <summary>
        /// Holds the ImageList and ContextMenuStrip created in InitializeComponent, and Dispose
        /// releases them together.
        /// </summary>
        private IContainer components = null;
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// Creates the controls and wires every event handler in this class. It also sets
        /// KeyPreview for Escape and gives lvwUsers the two columns and the image list whose
        /// indexes 0 and 1 encode the roles.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmUsers));
            this.gpUsers = new System.Windows.Forms.GroupBox();
            this.btnRemove = new System.Windows.Forms.Button();
            this.btnAdd = new System.Windows.Forms.Button();
            this.btnOperations = new System.Windows.Forms.Button();
            this.chkSecurity = new System.Windows.Forms.CheckBox();
            this.lvwUsers = new System.Windows.Forms.ListView();
            this.chUser = new System.Windows.Forms.ColumnHeader();
            this.chDescription = new System.Windows.Forms.ColumnHeader();
            this.cMnuList = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.mnuRemove = new System.Windows.Forms.ToolStripMenuItem();
            this.ilsBC = new System.Windows.Forms.ImageList(this.components);
            this.gpAdd = new System.Windows.Forms.GroupBox();
            this.btnAddUser = new System.Windows.Forms.Button();
            this.btnClear = new System.Windows.Forms.Button();
            this.btnUpdate = new System.Windows.Forms.Button();
            this.gpRole = new System.Windows.Forms.GroupBox();
            this.rbUser = new System.Windows.Forms.RadioButton();
            this.rbAdmin = new System.Windows.Forms.RadioButton();
            this.txtDesc = new System.Windows.Forms.TextBox();
            this.lblDescription = new System.Windows.Forms.Label();
            this.txtRepassword = new System.Windows.Forms.TextBox();
            this.lblConfirm = new System.Windows.Forms.Label();
            this.txtPassword = new System.Windows.Forms.TextBox();
            this.lblPassword = new System.Windows.Forms.Label();
            this.txtUsername = new System.Windows.Forms.TextBox();
            this.lblUserName = new System.Windows.Forms.Label();
            this.btnOk = new System.Windows.Forms.Button();
            this.lblUsers = new System.Windows.Forms.Label();
            this.lnkHelp = new System.Windows.Forms.LinkLabel();
            this.PBUsers = new System.Windows.Forms.PictureBox();
            this.lnkImport = new System.Windows.Forms.LinkLabel();
            this.gpUsers.SuspendLayout();
            this.cMnuList.SuspendLayout();
            this.gpAdd.SuspendLayout();
            this.gpRole.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PBUsers)).BeginInit();
            this.SuspendLayout();
            // 
            // gpUsers
            // 
            this.gpUsers.Controls.Add(this.btnRemove);
            this.gpUsers.Controls.Add(this.btnAdd);
            this.gpUsers.Controls.Add(this.btnOperations);
            this.gpUsers.Controls.Add(this.chkSecurity);
            this.gpUsers.Controls.Add(this.lvwUsers);
            this.gpUsers.Location = new System.Drawing.Point(8, 40);
            this.gpUsers.Name = "gpUsers";
            this.gpUsers.Size = new System.Drawing.Size(608, 176);
            this.gpUsers.TabIndex = 0;
            this.gpUsers.TabStop = false;
            this.gpUsers.Text = "Manage Operators";
            // 
            // btnRemove
            // 
            this.btnRemove.Enabled = false;
            this.btnRemove.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnRemove.Location = new System.Drawing.Point(527, 144);
            this.btnRemove.Name = "btnRemove";
            this.btnRemove.Size = new System.Drawing.Size(70, 21);
            this.btnRemove.TabIndex = 15;
            this.btnRemove.Text = "&Remove";
            this.btnRemove.UseVisualStyleBackColor = true;
            this.btnRemove.Click += new System.EventHandler(this.btnRemove_Click);
            // 
            // btnAdd
            // 
            this.btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnAdd.Location = new System.Drawing.Point(452, 144);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(70, 21);
            this.btnAdd.TabIndex = 14;
            this.btnAdd.Text = "&Add";
            this.btnAdd.UseVisualStyleBackColor = true;
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // btnOperations
            // 
            this.btnOperations.Enabled = false;
            this.btnOperations.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnOperations.Location = new System.Drawing.Point(309, 144);
            this.btnOperations.Name = "btnOperations";
            this.btnOperations.Size = new System.Drawing.Size(138, 21);
            this.btnOperations.TabIndex = 13;
            this.btnOperations.Text = "Operator &Permissions";
            this.btnOperations.UseVisualStyleBackColor = true;
            this.btnOperations.Click += new System.EventHandler(this.btnOperations_Click);
            // 
            // chkSecurity
            // 
            this.chkSecurity.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.chkSecurity.Location = new System.Drawing.Point(12, 149);
            this.chkSecurity.Name = "chkSecurity";
            this.chkSecurity.Size = new System.Drawing.Size(149, 17);
            this.chkSecurity.TabIndex = 12;
            this.chkSecurity.Text = "Enable Password Security";
            this.chkSecurity.UseVisualStyleBackColor = true;
            this.chkSecurity.CheckedChanged += new System.EventHandler(this.chkSecurity_CheckedChanged);
            // 
            // lvwUsers
            // 
            this.lvwUsers.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.chUser,
            this.chDescription});
            this.lvwUsers.ContextMenuStrip = this.cMnuList;
            this.lvwUsers.FullRowSelect = true;
            this.lvwUsers.GridLines = true;
            this.lvwUsers.Location = new System.Drawing.Point(12, 19);
            this.lvwUsers.MultiSelect = false;
            this.lvwUsers.Name = "lvwUsers";
            this.lvwUsers.Size = new System.Drawing.Size(584, 112);
            this.lvwUsers.SmallImageList = this.ilsBC;
            this.lvwUsers.TabIndex = 11;
            this.lvwUsers.UseCompatibleStateImageBehavior = false;
            this.lvwUsers.View = System.Windows.Forms.View.Details;
            this.lvwUsers.MouseUp += new System.Windows.Forms.MouseEventHandler(this.lvwUsers_MouseUp);
            this.lvwUsers.Enter += new System.EventHandler(this.lvwUsers_Enter);
            this.lvwUsers.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.lvwUsers_ColumnClick);
            this.lvwUsers.KeyUp += new System.Windows.Forms.KeyEventHandler(this.lvwUsers_KeyUp);
            this.lvwUsers.Click += new System.EventHandler(this.lvwUsers_Click);
            // 
            // chUser
            // 
            this.chUser.Text = "Operator";
            this.chUser.Width = 200;
            // 
            // chDescription
            // 
            this.chDescription.Text = "Description";
            this.chDescription.Width = 380;
            // 
            // cMnuList
            // 
            this.cMnuList.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuRemove});
            this.cMnuList.Name = "cMnuList";
            this.cMnuList.Size = new System.Drawing.Size(118, 26);
            // 
            // mnuRemove
            // 
            this.mnuRemove.Name = "mnuRemove";
            this.mnuRemove.Size = new System.Drawing.Size(117, 22);
            this.mnuRemove.Text = "Remove";
            this.mnuRemove.Click += new System.EventHandler(this.mnuRemove_Click);
            // 
            // ilsBC
            // 
            this.ilsBC.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ilsBC.ImageStream")));
            this.ilsBC.TransparentColor = System.Drawing.Color.Transparent;
            this.ilsBC.Images.SetKeyName(0, "Operator-Admin16.png");
            this.ilsBC.Images.SetKeyName(1, "Operator-user16.png");
            // 
            // gpAdd
            // 
            this.gpAdd.Controls.Add(this.btnAddUser);
            this.gpAdd.Controls.Add(this.btnClear);
            this.gpAdd.Controls.Add(this.btnUpdate);
            this.gpAdd.Controls.Add(this.gpRole);
            this.gpAdd.Controls.Add(this.txtDesc);
            this.gpAdd.Controls.Add(this.lblDescription);
            this.gpAdd.Controls.Add(this.txtRepassword);
            this.gpAdd.Controls.Add(this.lblConfirm);
            this.gpAdd.Controls.Add(this.txtPassword);
            this.gpAdd.Controls.Add(this.lblPassword);
            this.gpAdd.Controls.Add(this.txtUsername);
            this.gpAdd.Controls.Add(this.lblUserName);
            this.gpAdd.Location = new System.Drawing.Point(8, 220);
            this.gpAdd.Name = "gpAdd";
            this.gpAdd.Size = new System.Drawing.Size(608, 140);
            this.gpAdd.TabIndex = 16;
            this.gpAdd.TabStop = false;
            this.gpAdd.Text = "Add Operators";
            // 
            // btnAddUser
            // 
            this.btnAddUser.Location = new System.Drawing.Point(502, 110);
            this.btnAddUser.Name = "btnAddUser";
            this.btnAddUser.Size = new System.Drawing.Size(97, 21);
            this.btnAddUser.TabIndex = 26;
            this.btnAddUser.Text = "Add &Operator";
            this.btnAddUser.UseVisualStyleBackColor = true;
            this.btnAddUser.Click += new System.EventHandler(this.btnAddUser_Click);
            // 
            // btnClear
            // 
            this.btnClear.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnClear.Location = new System.Drawing.Point(502, 84);
            this.btnClear.Name = "btnClear";
            this.btnClear.Size = new System.Drawing.Size(97, 21);
            this.btnClear.TabIndex = 25;
            this.btnClear.Text = "Cl&ear All";
            this.btnClear.UseVisualStyleBackColor = true;
            this.btnClear.Click += new System.EventHandler(this.btnClear_Click);
            // 
            // btnUpdate
            // 
            this.btnUpdate.Enabled = false;
            this.btnUpdate.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnUpdate.Location = new System.Drawing.Point(502, 58);
            this.btnUpdate.Name = "btnUpdate";
            this.btnUpdate.Size = new System.Drawing.Size(97, 21);
            this.btnUpdate.TabIndex = 24;
            this.btnUpdate.Text = "Update &Changes";
            this.btnUpdate.UseVisualStyleBackColor = true;
            this.btnUpdate.Click += new System.EventHandler(this.btnUpdate_Click);
            // 
            // gpRole
            // 
            this.gpRole.Controls.Add(this.rbUser);
            this.gpRole.Controls.Add(this.rbAdmin);
            this.gpRole.Location = new System.Drawing.Point(446, 10);
            this.gpRole.Name = "gpRole";
            this.gpRole.Size = new System.Drawing.Size(152, 42);
            this.gpRole.TabIndex = 21;
            this.gpRole.TabStop = false;
            this.gpRole.Text = "Role";
            // 
            // rbUser
            // 
            this.rbUser.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.rbUser.Location = new System.Drawing.Point(102, 15);
            this.rbUser.Name = "rbUser";
            this.rbUser.Size = new System.Drawing.Size(47, 17);
            this.rbUser.TabIndex = 23;
            this.rbUser.Text = "User";
            this.rbUser.UseVisualStyleBackColor = true;
            this.rbUser.CheckedChanged += new System.EventHandler(this.rbUser_CheckedChanged);
            // 
            // rbAdmin
            // 
            this.rbAdmin.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.rbAdmin.Location = new System.Drawing.Point(11, 15);
            this.rbAdmin.Name = "rbAdmin";
            this.rbAdmin.Size = new System.Drawing.Size(85, 17);
            this.rbAdmin.TabIndex = 22;
            this.rbAdmin.Text = "Administrator";
            this.rbAdmin.UseVisualStyleBackColor = true;
            this.rbAdmin.CheckedChanged += new System.EventHandler(this.rbAdmin_CheckedChanged);
            // 
            // txtDesc
            // 
            this.txtDesc.Location = new System.Drawing.Point(117, 111);
            this.txtDesc.MaxLength = 50;
            this.txtDesc.Name = "txtDesc";
            this.txtDesc.Size = new System.Drawing.Size(299, 20);
            this.txtDesc.TabIndex = 20;
            this.txtDesc.TextChanged += new System.EventHandler(this.txtDesc_TextChanged);
            this.txtDesc.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtDesc_KeyDown);
            this.txtDesc.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtDesc_KeyPress);
            // 
            // lblDescription
            // 
            this.lblDescription.AutoSize = true;
            this.lblDescription.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblDescription.Location = new System.Drawing.Point(13, 114);
            this.lblDescription.Name = "lblDescription";
            this.lblDescription.Size = new System.Drawing.Size(60, 13);
            this.lblDescription.TabIndex = 6;
            this.lblDescription.Text = "Description";
            // 
            // txtRepassword
            // 
            this.txtRepassword.Location = new System.Drawing.Point(117, 82);
            this.txtRepassword.MaxLength = 15;
            this.txtRepassword.Name = "txtRepassword";
            this.txtRepassword.PasswordChar = '*';
            this.txtRepassword.Size = new System.Drawing.Size(148, 20);
            this.txtRepassword.TabIndex = 19;
            this.txtRepassword.TextChanged += new System.EventHandler(this.txtRepassword_TextChanged);
            this.txtRepassword.Click += new System.EventHandler(this.txtRepassword_Click);
            this.txtRepassword.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtRepassword_KeyDown);
            this.txtRepassword.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtRepassword_KeyPress);
            // 
            // lblConfirm
            // 
            this.lblConfirm.AutoSize = true;
            this.lblConfirm.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblConfirm.Location = new System.Drawing.Point(12, 85);
            this.lblConfirm.Name = "lblConfirm";
            this.lblConfirm.Size = new System.Drawing.Size(91, 13);
            this.lblConfirm.TabIndex = 4;
            this.lblConfirm.Text = "Confirm Password";
            // 
            // txtPassword
            // 
            this.txtPassword.Location = new System.Drawing.Point(117, 52);
            this.txtPassword.MaxLength = 15;
            this.txtPassword.Name = "txtPassword";
            this.txtPassword.PasswordChar = '*';
            this.txtPassword.Size = new System.Drawing.Size(148, 20);
            this.txtPassword.TabIndex = 18;
            this.txtPassword.TextChanged += new System.EventHandler(this.txtPassword_TextChanged);
            this.txtPassword.Click += new System.EventHandler(this.txtPassword_Click);
            this.txtPassword.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtPassword_KeyDown);
            // 
            // lblPassword
            // 
            this.lblPassword.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblPassword.Location = new System.Drawing.Point(13, 55);
            this.lblPassword.Name = "lblPassword";
            this.lblPassword.Size = new System.Drawing.Size(53, 13);
            this.lblPassword.TabIndex = 2;
            this.lblPassword.Text = "Password";
            // 
            // txtUsername
            // 
            this.txtUsername.Location = new System.Drawing.Point(117, 21);
            this.txtUsername.MaxLength = 30;
            this.txtUsername.Name = "txtUsername";
            this.txtUsername.Size = new System.Drawing.Size(148, 20);
            this.txtUsername.TabIndex = 17;
            this.txtUsername.TextChanged += new System.EventHandler(this.txtUsername_TextChanged);
            this.txtUsername.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtUsername_KeyDown);
            this.txtUsername.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtUsername_KeyPress);
            // 
            // lblUserName
            // 
            this.lblUserName.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblUserName.Location = new System.Drawing.Point(13, 28);
            this.lblUserName.Name = "lblUserName";
            this.lblUserName.Size = new System.Drawing.Size(60, 13);
            this.lblUserName.TabIndex = 0;
            this.lblUserName.Text = "Operator Name";
            // 
            // btnOk
            // 
            this.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnOk.Location = new System.Drawing.Point(543, 368);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(75, 21);
            this.btnOk.TabIndex = 28;
            this.btnOk.Text = "&OK";
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // lblUsers
            // 
            this.lblUsers.AutoSize = true;
            this.lblUsers.Location = new System.Drawing.Point(46, 16);
            this.lblUsers.Name = "lblUsers";
            this.lblUsers.Size = new System.Drawing.Size(297, 13);
            this.lblUsers.TabIndex = 1;
            this.lblUsers.Text = "Administrator(s) can add, remove and manage operators here.";
            // 
            // lnkHelp
            // 
            this.lnkHelp.AutoSize = true;
            this.lnkHelp.Location = new System.Drawing.Point(5, 373);
            this.lnkHelp.Name = "lnkHelp";
            this.lnkHelp.Size = new System.Drawing.Size(29, 13);
            this.lnkHelp.TabIndex = 27;
            this.lnkHelp.TabStop = true;
            this.lnkHelp.Text = "Help";
            this.lnkHelp.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkHelp_LinkClicked);
            // 
            // PBUsers
            // 
            this.PBUsers.Image = ((System.Drawing.Image)(resources.GetObject("PBUsers.Image")));
            this.PBUsers.Location = new System.Drawing.Point(9, 8);
            this.PBUsers.Name = "PBUsers";
            this.PBUsers.Size = new System.Drawing.Size(31, 35);
            this.PBUsers.TabIndex = 19;
            this.PBUsers.TabStop = false;
            // 
            // lnkImport
            // 
            this.lnkImport.AutoSize = true;
            this.lnkImport.Location = new System.Drawing.Point(413, 28);
            this.lnkImport.Name = "lnkImport";
            this.lnkImport.Size = new System.Drawing.Size(207, 13);
            this.lnkImport.TabIndex = 29;
            this.lnkImport.TabStop = true;
            this.lnkImport.Text = "Import Active Directory Users as Operators";
            this.lnkImport.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkImport_LinkClicked);
            // 
            // frmUsers
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.ClientSize = new System.Drawing.Size(622, 393);
            this.Controls.Add(this.lnkImport);
            this.Controls.Add(this.lnkHelp);
            this.Controls.Add(this.PBUsers);
            this.Controls.Add(this.lblUsers);
            this.Controls.Add(this.btnOk);
            this.Controls.Add(this.gpAdd);
            this.Controls.Add(this.gpUsers);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmUsers";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Operators";
            this.Load += new System.EventHandler(this.frmUsers_Load);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmUsers_FormClosed);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmUsers_KeyDown);
            this.gpUsers.ResumeLayout(false);
            this.cMnuList.ResumeLayout(false);
            this.gpAdd.ResumeLayout(false);
            this.gpAdd.PerformLayout();
            this.gpRole.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.PBUsers)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        private System.Windows.Forms.GroupBox gpUsers;
        private System.Windows.Forms.ColumnHeader chUser;
        private System.Windows.Forms.ColumnHeader chDescription;
        /// <summary>
        /// Its designer Top of 220 and Height of 140 drive the layout arithmetic in expandForm and
        /// supressForm.
        /// </summary>
        private System.Windows.Forms.GroupBox gpAdd;
        private System.Windows.Forms.Button btnRemove;
        private System.Windows.Forms.Button btnAdd;
        private System.Windows.Forms.Button btnOperations;
        private System.Windows.Forms.CheckBox chkSecurity;
        private System.Windows.Forms.TextBox txtRepassword;
        private System.Windows.Forms.Label lblConfirm;
        private System.Windows.Forms.TextBox txtPassword;
        private System.Windows.Forms.Label lblPassword;
        private System.Windows.Forms.TextBox txtUsername;
        private System.Windows.Forms.Label lblUserName;
        private System.Windows.Forms.Button btnAddUser;
        private System.Windows.Forms.Button btnClear;
        private System.Windows.Forms.Button btnUpdate;
        private System.Windows.Forms.GroupBox gpRole;
        private System.Windows.Forms.RadioButton rbUser;
        private System.Windows.Forms.RadioButton rbAdmin;
        private System.Windows.Forms.TextBox txtDesc;
        private System.Windows.Forms.Label lblDescription;
        private System.Windows.Forms.Button btnOk;
        private System.Windows.Forms.Label lblUsers;
        private System.Windows.Forms.PictureBox PBUsers;
        /// <summary>
        /// The only control declared public.
        /// </summary>
        public System.Windows.Forms.ListView lvwUsers;
        private System.Windows.Forms.LinkLabel lnkHelp;
        private System.Windows.Forms.ContextMenuStrip cMnuList;
        private System.Windows.Forms.ToolStripMenuItem mnuRemove;
        private System.Windows.Forms.ImageList ilsBC;
        private LinkLabel lnkImport;
    }

}
