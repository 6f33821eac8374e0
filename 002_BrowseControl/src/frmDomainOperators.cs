/*
 * Runs a directory lookup of user accounts on a worker thread, then lets the user tick accounts
 * and add them as operators with a chosen role. Import checks the three text boxes, copies them
 * into fields, disables the domain and role groups and starts a thread on the parameterless
 * getADusers, which reads those fields. That thread hands each account name to the list through
 * delegates run with Invoke. When it ends, it re-enables controls through enableControls or
 * reports an error through showMsg. Add passes each ticked name to m_objUser and mirrors it into
 * config.g_frmUser's list. Cancel aborts a running lookup and closes the form.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Runtime;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.DirectoryServices;
using BrowseControl;
using BrowseControl.comn;
using BrowseControl.cls;
using System.Threading;


namespace BrowseControl
{
    public partial class frmDomainOperators : Form
    {
        /// <summary>
        /// btnAdd_Click uses this to store each ticked account and read back its id; it is set to
        /// null when the form closes.
        /// </summary>
        cls.user m_objUser = new user();
        /// <summary>
        /// True while the worker is inside getADusers; btnCancel_Click aborts the thread only while
        /// this is set.
        /// </summary>
        private bool blnLoading = false;
        /// <summary>
        /// The worker clears this in its own finally block, so null also means no lookup is
        /// running.
        /// </summary>
        private Thread threadUser;
        /// <summary>
        /// These hold the inputs, copied from the text boxes on the UI thread before the worker
        /// starts, because the worker reads these fields and not the controls.
        /// </summary>
        private string strDomain;
        private string strUserName;
        private string strPassword;

        public frmDomainOperators()
        {
            InitializeComponent();
        }

        private void frmDomainOperators_Load(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Has no parameters so it fits ThreadStart; it forwards the fields that btnImport_Click
        /// set.
        /// </summary>
        private void getADusers()
        {
            getADusers(strDomain, strUserName, strPassword);
        }
        /// <summary>
        /// Runs on the worker thread: binds to the directory with the given credentials, searches
        /// for user objects and appends each samAccountName to lvwUsers. blnResult stays false
        /// unless the whole enumeration finishes, so after an error or abort enableControls
        /// re-enables only the domain group and leaves the list and Add button disabled.
        /// </summary>
        private void getADusers(string strDomainVal, string strUserVal, string strPasswordVal)
        {
            // The worker passes these delegates to Invoke so the calls run on the UI thread; del
            // binds straight to the list's Items.Add(text, imageIndex).
            addDelegate del = new addDelegate(lvwUsers.Items.Add);
            enableDelegate del1 = new enableDelegate(enableControls);
            showDelegate del2 = new showDelegate(showMsg);

            bool blnResult = false;
            try
            {
                blnLoading = true;
                string strRemoteHostPath;
                DirectoryEntry entry;

                strRemoteHostPath = string.Format("LDAP://" + strDomainVal);
                entry = new DirectoryEntry(strRemoteHostPath, strUserVal, strPasswordVal);
                using (entry)
                using (DirectorySearcher mySearcher = new DirectorySearcher(entry))
                {
                // Only objects that are both in the Person category and of class user match, and
                // only samAccountName is requested.
                mySearcher.Filter = "(&(objectCategory=Person)(objectClass=user))";
                mySearcher.PropertiesToLoad.Add("samAccountName");

                string userNames;
                using (SearchResultCollection results = mySearcher.FindAll())
                foreach (SearchResult result in results)
                {

                    // Each result is re-bound through GetDirectoryEntry to read the name; if the
                    // entry has no value, ToString throws and the general catch below ends the
                    // whole search.
                    using (DirectoryEntry resultEntry = result.GetDirectoryEntry())
                    {
                        userNames = resultEntry.Properties["samAccountName"].Value.ToString();
                    }
                    // Empty names are skipped, and items are added only when this runs off the UI
                    // thread, as it does when started from btnImport_Click.
                    if ((userNames != "") && (lvwUsers.InvokeRequired))
                    {
                        // Every name gets image index 0, the only image set up in ilsUser.
                        lvwUsers.Invoke(del, new object[] { userNames, 0 });
                    }
                }
                }

                blnResult = true;
            }
            catch (ThreadAbortException ex)
            {
                // This catch is reached when btnCancel_Click aborts the thread; the abort is only
                // logged, only when config.frmDomain is set, and no message box is shown.
                if (config.frmDomain != null)
                {
                    clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + " - Domain Search.", clsLogToFile.LOGTYPE.bcLogError, true);

                }
            }
            catch (System.Exception ex)
            {
                // Any other failure is logged with its stack trace and then turned into a message
                // for the user.
                clsLogToFile.WriteFile(ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                string strMsg;
                // One specific HRESULT gets a message naming the domain; every other code,
                // including the second one tested, shows the exception text.
                if (Marshal.GetHRForException(ex) == -2147016646)
                {
                    strMsg = "The Domain '" + strDomainVal + "' is not available...!";
                }
                else if (Marshal.GetHRForException(ex) == -2147023570)
                {
                    strMsg = ex.Message;
                }
                else
                {
                    strMsg = ex.Message;
                }
                // showMsg runs on the UI thread and hides the progress label before showing the
                // warning.
                if (this.InvokeRequired)
                {
                    this.Invoke(del2, new object[] { strMsg });
                }
            }
            finally
            {
                // This runs after success, failure and abort alike, so the loading state always
                // ends; controls are re-enabled only while config.g_frmDomainOp is non-null.
                blnLoading = false;
                if (config.g_frmDomainOp != null)
                {
                    if (lvwUsers.InvokeRequired)
                    {
                        lvwUsers.Invoke(del1, new object[] { blnResult });
                    }
                }
                del = null;
                del1 = null;
                del2 = null;
                // Clearing the field lets btnCancel_Click see that no lookup is running.
                threadUser = null;
            }
        }
        /// <summary>
        /// Runs on the UI thread at the end of every lookup. With blnResult true it enables the
        /// list, the select-all box, the Add button and the role group. In every case it re-enables
        /// the domain group and hides the progress label, so the user can retry with other
        /// credentials.
        /// </summary>
        private void enableControls(bool blnResult)
        {
            try
            {
                if (blnResult)
                {
                    lvwUsers.Enabled = true;
                    chkSelectAll.Enabled = true;
                    btnAdd.Enabled = true;
                    grpOpType.Enabled = true;
                }
                GBDomain.Enabled = true;
                lblCopying.Visible = false;
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }

        private void InvisControls()
        {
            try
            {
                lblCopying.Visible = false;
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }
        private void showMsg(string strMsg)
        {
            try
            {
                lblCopying.Visible = false;
                MessageBox.Show(strMsg, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
        }
        /// <summary>
        /// Drops the first three characters when the text is longer than three characters and
        /// contains CN= anywhere, e.g. CN=abc gives abc. Any other input gives an empty string, and
        /// so does null, through the catch.
        /// </summary>
        private string formatUsername(string strUser)
        {
            string strOut="";

            try
            {
                if ((strUser.Length > 3) && (strUser.Contains("CN=")))
                {
                    strOut = strUser.Substring(3);
                }
            }
            catch (Exception)
            {
                strOut = "";
            }
            return strOut;
        }
        /// <summary>
        /// These are the signatures used with Invoke; addDelegate matches the list's
        /// Items.Add(string, int), so the worker can bind to it directly.
        /// </summary>
        public delegate ListViewItem addDelegate(string str, int intImageindex);
        private delegate void enableDelegate(bool bln);
        private delegate void showDelegate(string str);
        /// <summary>
        /// Aborts the lookup thread only while one is running, then always closes the form from the
        /// finally block; the aborted worker logs the abort and clears its state in its own catch
        /// and finally.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            try
            {
                if (blnLoading && (threadUser != null))
                { 
                    threadUser.Abort();
                }
            }
            catch (ThreadAbortException ex)
            {
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                blnLoading = false;
                Close();
            }
        }

        private void lblCopying_Paint(object sender, PaintEventArgs e)
        {

        }

        /// <summary>
        /// Clearing config.g_frmDomainOp also tells a still-running worker's finally block to skip
        /// re-enabling controls.
        /// </summary>
        private void frmDomainOperators_FormClosed(object sender, FormClosedEventArgs e)
        {
            m_objUser = null;
            config.g_frmDomainOp = null;
            Thread runningThread = threadUser;
            if (blnLoading && (runningThread != null))
            {
                runningThread.Abort();
            }
        }

        /// <summary>
        /// For each ticked account, stores it through m_objUser with the chosen role and reads its
        /// id back. When config.g_frmUser exists, it adds a row to that form's list with the id in
        /// Tag and the role text. A false return from addUser, or an id of zero or less, marks the
        /// batch as having skipped entries. The finally picks its message from the added count and
        /// that flag.
        /// </summary>
        private void btnAdd_Click(object sender, EventArgs e)
        {
            cls.bcNode objNode = new bcNode();
            int intOperatorsAdded = 0;
            bool blnDuplicate=false;
            int intIndxUser = 1;
            int intIndxImage = 1;
            string strIsAdmin = "";
            string strShortUserName = "";
            try
            {
                // User maps to index 1 and the text User, Administrator to index 0 and the text
                // Administrator; the same number is the image index in config.g_frmUser's list.
                if (rbUser.Checked)
                {
                    intIndxUser = 1;
                    intIndxImage = 1;
                    strIsAdmin = "User";
                }
                else
                {
                    intIndxUser = 0;
                    intIndxImage = 0;
                    strIsAdmin = "Administrator";
                }

                if (lvwUsers.CheckedItems != null)
                {
                    foreach (ListViewItem eachItem in lvwUsers.CheckedItems)
                    {
                        // The short name is the trimmed, lower-cased text cut to at most 15
                        // characters, e.g. ServiceAccount_Admin (20 characters) gives
                        // serviceaccount_; the full name keeps its case.
                        strShortUserName = eachItem.Text.Trim().ToLower();
                        if (strShortUserName.Length > 15)
                        {
                            strShortUserName = strShortUserName.Substring(0, 15);
                        }

                        // addUser and getUserId both receive the full trimmed name, so the id
                        // lookup matches on the same text that was stored.
                        if (m_objUser.addUser(eachItem.Text.Trim(), strShortUserName, intIndxUser, strIsAdmin))
                        {
                            int intUserId = m_objUser.getUserId(eachItem.Text.Trim());
                            if (intUserId > 0)
                            {
                                // The added count grows only inside this branch, so it counts only
                                // rows mirrored into config.g_frmUser.
                                if (config.g_frmUser != null)
                                {
                                    ListViewItem li;
                                    li = null;
                                    li = config.g_frmUser.lvwUsers.Items.Add(eachItem.Text.Trim(), intIndxImage);
                                    li.Tag = intUserId;
                                    li.SubItems.Add(strIsAdmin);
                                    if (config.g_frmUser.lvwUsers.Items.Count > 5)
                                    {
                                        config.g_frmUser.lvwUsers.Columns[1].Width = 363;
                                    }
                                    intOperatorsAdded += 1;
                                }
                            }
                            else
                            {
                                blnDuplicate = true;
                            }
                        }
                        else
                        {
                            blnDuplicate = true;
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                // e.g. 3 added with 1 skipped shows the avoiding-invalid-users note and closes the
                // form; 0 added with a skip shows the warning and keeps the form open; 0 added
                // with none skipped, as when nothing is ticked, shows nothing.
                if (intOperatorsAdded > 0)
                {
                    if (blnDuplicate)
                    {
                        MessageBox.Show("Users are added to Operator List after avoiding invalid users.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    else
                    {
                        MessageBox.Show("Users are successfully added to Operator List.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    Close();
                }
                else if (blnDuplicate)
                {
                    MessageBox.Show("Users are already existing or Invalid User data!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
        }

        /// <summary>
        /// Clears the list, then checks domain, user name and password in that order, stopping at
        /// the first blank one. The trimmed values, password included, go into the fields the
        /// worker reads. The domain and role groups stay disabled until enableControls runs.
        /// </summary>
        private void btnImport_Click(object sender, EventArgs e)
        {
            try
            {
                lvwUsers.Items.Clear();
                if (txtDomain.Text.Trim() == "")
                {
                    MessageBox.Show("Invalid Domain Name...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
                strDomain = txtDomain.Text.Trim();
                if (txtUserName.Text.Trim() == "")
                {
                    MessageBox.Show("Invalid User Name...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
                strUserName = txtUserName.Text.Trim();
                if (txtPassword.Text.Trim() == "")
                {
                    MessageBox.Show("Invalid Password...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
                strPassword = txtPassword.Text.Trim();
                lblCopying.Visible = true;
                GBDomain.Enabled = false;
                grpOpType.Enabled = false;
                // The thread starts only after all three fields are set, since the parameterless
                // getADusers reads them.
                threadUser = new Thread(new ThreadStart(this.getADusers)); 
                threadUser.Start();
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void chkSelectAll_CheckedChanged(object sender, EventArgs e)
        {

        }
        /// <summary>
        /// Wired to the three text boxes: Enter (character 13) is consumed and starts the import as
        /// if the button were clicked, with null event args.
        /// </summary>
        private void keypressed(Object o, KeyPressEventArgs e)
        {
            if (e.KeyChar == 13)
            {
                e.Handled = true;
                btnImport_Click(o, null);   
            }
        }

        /// <summary>
        /// KeyPreview is on, so Escape closes the form whichever control has focus.
        /// </summary>
        private void frmDomainOperators_KeyDown(object sender, KeyEventArgs e)
        {
            if(e.KeyCode == Keys.Escape)
            {
                this.Close();
            }
        }
        /// <summary>
        /// Runs on release, after the box has toggled, and copies its new state to every row.
        /// </summary>
        private void chkSelectAll_MouseUp(object sender, MouseEventArgs e)
        {
            try
            {
                if (chkSelectAll.Checked)
                {
                    foreach(ListViewItem eachItem in lvwUsers.Items)
                    {
                        eachItem.Checked=true;
                    }
                }
                else
                {
                    foreach (ListViewItem eachItem in lvwUsers.Items)
                    {
                        eachItem.Checked = false;
                    }
                }    
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Does the same as chkSelectAll_MouseUp when the box is toggled from the keyboard.
        /// </summary>
        private void chkSelectAll_KeyUp(object sender, KeyEventArgs e)
        {
            try
            {
                if (e.KeyCode != Keys.Space)
                    return;

                if (chkSelectAll.Checked)
                {
                    foreach (ListViewItem eachItem in lvwUsers.Items)
                    {
                        eachItem.Checked = true;
                    }
                }
                else
                {
                    foreach (ListViewItem eachItem in lvwUsers.Items)
                    {
                        eachItem.Checked = false;
                    }
                }
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Unticking any row clears the select-all box; ticking every row by hand does not set it.
        /// </summary>
        private void lvwUsers_ItemCheck(object sender, ItemCheckEventArgs e)
        {
            if(e.NewValue == CheckState.Unchecked)
            {
                chkSelectAll.Checked = false;
            }
        }

        /// <summary>
        /// The help position is the form's location plus the link's location, offset 5 to the right
        /// and 40 down.
        /// </summary>
        private void lnkHelp_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            Point pt = Location;
            comn.func.showHelp(pt.X + lnkHelp.Location.X + 5, Location.Y + lnkHelp.Location.Y + 40, this);
        }
    }
}
