/*
 * Builds "RST" messages and sends them through func.Send on comn.config.g_sktConsole. Either one
 * message goes out with an empty computer field, or one goes out for each checked row of
 * lvwComputers. The list is filled three ways: typed names through btnAdd_Click and AddItem2,
 * text-file lines through btnImport_Click, and a worker thread running FillList that walks the
 * WinNT directory provider and adds rows through Invoke and AddItem. The worker and the UI thread
 * share blnSearch as a stop flag. The static helpers act on the form held in
 * comn.config.frmClients, which FormClosed sets to null.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.DirectoryServices;
using System.Net;
using System.Runtime.InteropServices;
using System.Threading;
using BrowseControl.comn;

namespace BrowseControl
{
    public partial class frmGetClients: Form
    {
        /// <summary>
        /// Matches both AddItem and AddItem2, so either can be passed to Control.Invoke with a
        /// four-element object array in parameter order.
        /// </summary>
        public delegate void addDelegate(ref ListView lvw, string strComputer, string strIP, string strDomain);
        /// <summary>
        /// Worker thread that runs FillList; btnSearch_Click creates it, and the OK, Cancel and
        /// close paths stop it if it is still running.
        /// </summary>
        public Thread fillThread;
        /// <summary>
        /// Parameterless delegate types used only to marshal small UI updates onto the form's
        /// thread with Invoke.
        /// </summary>
        public delegate void VisLoading();
        public delegate void inVisLoading();
        public delegate void enControls();
        public delegate void ListClear();
        public delegate void delBackForm();
        /// <summary>
        /// These delegates wrap static methods that touch comn.config.frmClients rather than this
        /// instance, so they only work while that reference points at this open form.
        /// </summary>
        private VisLoading delVis = new VisLoading(makeVis);
        private static VisLoading delinVis = new VisLoading(makeInVis);
        private static ListClear delClear = new ListClear(Clear);
        /// <summary>
        /// Read only in FillList's finally block; while true, the worker leaves the loading
        /// indicator and Cancel label as they are.
        /// </summary>
        private static bool blnCancel = false;
        /// <summary>
        /// Width of the Domain column once the list holds more than 6 rows; it is 17 pixels
        /// narrower than the 168 set at design time and restored by btnSearch_Click.
        /// </summary>
        int m_cINTADJUSTEDCOLUMNWIDTH = 151;
        int m_cINTNormalCOLUMNWIDTH = 168;
        /// <summary>
        /// Guards frmGetClients_Activated so the password box gets focus only on the first
        /// activation.
        /// </summary>
        bool blnAct = false;
        /// <summary>
        /// Stop flag for FillList: lblCancel_Click clears it, the worker checks it before each
        /// domain and each computer, and FillList's finally sets it back to true for the next
        /// search.
        /// </summary>
        private bool blnSearch = true;
        public frmGetClients()
        {
            InitializeComponent();
        }
        /// <summary>
        /// Invoked by FillList before a search, so browse results replace the list instead of
        /// adding to it.
        /// </summary>
        private static void Clear()
        {
            // clear ListView
            comn.config.frmClients.lvwComputers.Items.Clear();
        }
        /// <summary>
        /// Validates the password, builds the redirect message(s) and closes the form only after
        /// sending; any validation failure returns early and leaves the form open.
        /// </summary>
        private void btnOk_Click(object sender, EventArgs e)
        {
            // Every message starts with the separator, "RST" and the separator; fields that follow
            // are each ended by g_Chr.
            string strMessage = comn.config.g_Chr + "RST" + comn.config.g_Chr;
            string cltPwd = null;
            string frcConn = "";
            try
            {
                // The search thread is stopped first so that no more rows are added while the
                // checked items are read.
                if (fillThread != null)
                {
                    if (fillThread.IsAlive)
                    {
                        fillThread.Abort();
                    }
                }
                if (txtClientPassword.Text.Trim().Length == 0)
                {
                    MessageBox.Show("Please enter client password...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    txtClientPassword.Focus();
                    return;
                }
                cltPwd = txtClientPassword.Text.Trim();
                // The force flag is always "0" or "1", so the frcConn field is always appended
                // below.
                if (chkForce.Checked)
                {
                    frcConn = "1";
                }
                else
                {
                    frcConn = "0";
                }
                // Example with separator S, force checked and password abc: the all-clients
                // message is S RST S S 1 S abc S, where the empty field between the two S marks
                // stands for every client.
                if (rbAll.Checked)
                {
                    strMessage += "" + comn.config.g_Chr;
                    if (frcConn != "")
                    {
                        strMessage += frcConn + comn.config.g_Chr;
                    }
                    if (cltPwd != "")
                    {
                        strMessage += cltPwd + comn.config.g_Chr;
                    }
                    func.Send(comn.config.g_sktConsole, strMessage);
                }
                else
                {
                    // Only checked rows are sent; if rows exist but none is checked, nothing is
                    // sent and the form still closes.
                    if (lvwComputers.Items.Count > 0)
                    {
                        ListViewItem lvi;
                        // Example: checked rows pc01 and pc02 produce two sends, S RST S PC01 S 1
                        // S abc S and then the same with PC02, because names are trimmed and
                        // upper-cased.
                        foreach (ListViewItem lvi_loopVariable in this.lvwComputers.CheckedItems)
                        {
                            lvi = lvi_loopVariable;
                            strMessage += lvi.Text.Trim().ToUpper() + comn.config.g_Chr;
                            if (frcConn != "")
                            {
                                strMessage += frcConn + comn.config.g_Chr;
                            }
                            if (cltPwd != "")
                            {
                                strMessage += cltPwd + comn.config.g_Chr;
                            }
                            func.Send(comn.config.g_sktConsole, strMessage);
                            // Resets the prefix so that each computer gets its own message and
                            // fields from the previous row do not pile up.
                            strMessage = comn.config.g_Chr + "RST" + comn.config.g_Chr;
                        }
                    }
                    else
                    {
                        MessageBox.Show("Please enter the client computer names...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        txtComputername.Focus();
                        return;
                    }
                }
                this.Close();
            }
            catch (Exception Exp)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Exp) + ": " + Exp.Message + Environment.NewLine + Exp.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(Marshal.GetHRForException(Exp) + ": " + Exp.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                // Runs after the catch, so an error message still shows before the buffer is
                // reset.
                strMessage = "";
            }
        }
        /// <summary>
        /// Shows the Cancel label and the wait picture while FillList is browsing; it is called
        /// through Invoke from the worker.
        /// </summary>
        private static void makeVis()
        {
            comn.config.frmClients.lblCancel.Visible = true;
            comn.config.frmClients.picLoading.Visible = true;
        }
        private static void makeInVis()
        {
            if (comn.config.frmClients == null)
                return;
            comn.config.frmClients.lblCancel.Visible = false;
            comn.config.frmClients.picLoading.Visible = false;
        }
        /// <summary>
        /// Setting rbAll here raises rbAll_CheckedChanged, which disables the client group, so the
        /// dialog opens in all-clients mode with the list locked.
        /// </summary>
        private void frmGetClients_Load(object sender, EventArgs e)
        {
            // get the server info
            txtServer.Text = conn.registry.serverName.Trim();
            rbAll.Checked = true;
        }
        /// <summary>
        /// This handler and rbSpecific_CheckedChanged both keep gbClients enabled only while
        /// specific clients are chosen.
        /// </summary>
        private void rbAll_CheckedChanged(System.Object sender, System.EventArgs e)
        {
            if (rbAll.Checked)
            {
                gbClients.Enabled = false;
            }
            else
            {
                gbClients.Enabled = true;
            }
        }
        /// <summary>
        /// Returns false as soon as any character of strString appears in invalidChars, and true
        /// otherwise; an empty string returns true.
        /// </summary>
        private bool ValidateString(string strString)
        {
            // validate the string
            string invalidChars = "`~!@%^&*|\\,:;/?<>'\"";
            int intLen = strString.Length;
            for (int i = 0; i < intLen; i++)
            {
                for (int j = 0; j < invalidChars.Length; j++)
                {
                    if (strString[i] == invalidChars[j])
                    {
                        return false;
                    }
                }
            }
            return true;
        }
        /// <summary>
        /// Stops a running browse before closing; closing also raises FormClosed, which repeats the
        /// thread check.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            // exit the form
            try
            {
                if (fillThread != null)
                {
                    if (fillThread.IsAlive)
                    {
                        fillThread.Abort();
                    }
                }
                this.Close();
            }
            catch (Exception Exp)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Exp) + ": " + Exp.Message + Environment.NewLine + Exp.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                this.Close();
            }
        }
        private void frmGetClients_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Cleared first so the static helpers no longer target this form once it is closed.
            comn.config.frmClients = null;
            // exit the form
            try
            {
                if (fillThread != null)
                {
                    if (fillThread.IsAlive)
                    {
                        fillThread.Abort();
                    }
                }
                this.Close();
            }
            catch (Exception Exp)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Exp) + ": " + Exp.Message + Environment.NewLine + Exp.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                this.Close();
            }
        }
        /// <summary>
        /// KeyPreview is on in the designer, so Escape closes the dialog whichever control has
        /// focus.
        /// </summary>
        private void frmGetClients_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                this.Close();
            }
        }
        /// <summary>
        /// Linear, case-insensitive match on the item text, returning the first hit or null; for
        /// example "pc01" finds an existing "PC01". Add and import use it to reject duplicates.
        /// </summary>
        private ListViewItem CompListItem(string strComputer)
        {
            // Purpose: find an item in the Lists, return null if not found.
            try
            {
                foreach (ListViewItem item in this.lvwComputers.Items)
                {
                    if (item.Text.ToUpper() == strComputer.ToUpper())
                    {
                        return item;
                    }
                }
                return null;
            }
            catch (Exception Exp)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Exp) + ": " + Exp.Message + Environment.NewLine + Exp.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                // Logs and then rethrows, so callers still see the failure and show their own
                // message.
                throw Exp;
            }
        }
        private void txtComputer_TextChanged(System.Object sender, System.EventArgs e)
        {
            btnAdd.Enabled = true;
        }
        private void rbSpecific_CheckedChanged(object sender, System.EventArgs e)
        {
            if (rbSpecific.Checked)
            {
                gbClients.Enabled = true;
            }
            else
            {
                gbClients.Enabled = false;
            }
        }
        /// <summary>
        /// Enter runs btnAdd_Click with null event args, and an apostrophe is swallowed so it never
        /// reaches the text.
        /// </summary>
        private void txtComputer_KeyPress(object sender, KeyPressEventArgs e)
        {
            EventArgs ex = null;
            try
            {
                if (e.KeyChar == '\r')
                {
                    e.Handled = true;
                    btnAdd_Click(sender, ex);
                }
                else if (e.KeyChar.ToString() == "\'")
                {
                    e.Handled = true;
                }
            }
            catch (Exception Exp)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Exp) + ": " + Exp.Message + Environment.NewLine + Exp.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(Exp.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }
        /// <summary>
        /// Adds one typed name at the top of the list and checks it; blank input does nothing, and
        /// a name already listed in any letter case is rejected with a message.
        /// </summary>
        private void btnAdd_Click(System.Object sender, System.EventArgs e)
        {
            string strComputer = null;
            string strMsg = null;
            string strIP = null;
            ListViewItem lvi = null;
            try
            {
                if (txtComputername.Text.Trim() != "")
                {
                    strMsg = txtComputername.Text.Trim();
                    strComputer = "";
                    strIP = "";
                    // Looks up the trimmed text, so " PC01 " and "pc01" both count as duplicates
                    // of PC01.
                    lvi = CompListItem(strMsg);
                    if (lvi == null)
                    {
                        // The object array binds in parameter order, so strMsg becomes AddItem2's
                        // computer name while IP and domain stay empty strings.
                        addDelegate delAdd = new addDelegate(AddItem2);
                        if ((this != null))
                        {
                            this.Invoke(delAdd, new object[] {
			lvwComputers,
			strMsg,
			strComputer,
			strIP
			});
                        }
                        // Same rule as AddItem: from the seventh row on, the Domain column is
                        // narrowed to m_cINTADJUSTEDCOLUMNWIDTH.
                        if (lvwComputers.Items.Count > 6)
                        {
                            lvwComputers.Columns[2].Width = m_cINTADJUSTEDCOLUMNWIDTH;
                        }
                        if ((this != null))
                            this.Invoke(new enControls(EnableControls));
                    }
                    else//'show error
                    {
                        MessageBox.Show("\'" + strMsg + "\' is already existing in the list...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        txtComputername.Focus();
                    }
                }
            }
            catch (Exception Exp)
            {
                txtComputername.Clear();
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Exp) + ": " + Exp.Message + Environment.NewLine + Exp.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(Exp.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                // The input box is cleared on every path, including duplicates and errors, so the
                // next name starts fresh.
                txtComputername.Clear();
            }
        }
        /// <summary>
        /// chkAll starts disabled in the designer and is enabled here, so select-all becomes usable
        /// only after rows have been added.
        /// </summary>
        private void EnableControls()
        {
            picLoading.Visible = false;
            chkAll.Enabled = true;
        }
        /// <summary>
        /// Resolves a name through DNS and returns its IPv4 address as text, or an empty string
        /// when lookup fails or no IPv4 entry comes back; FillList uses the empty result to skip
        /// that computer.
        /// </summary>
        private string GetIPAddress(string CompName)
        {
            IPAddress hostIP = null;
            string strIP = "";
            int lngRetVal = 0;
            try
            {
                // Get the Address in an IPHostEntry.
                System.Net.IPHostEntry IPHost = System.Net.Dns.GetHostEntry(CompName);
                hostIP = comn.func.getIPv4(IPHost);
                if (hostIP != null)
                {
                    strIP = hostIP.ToString();
                }
            }
            catch (Exception Exp)
            {
                // Exit the Function and catch any errors that might appears.
                lngRetVal = Marshal.GetHRForException(Exp);
                // Failures with this one HRESULT are not logged; every other failure is logged
                // with the computer name, and none is rethrown.
                if (lngRetVal != -2147467259)
                {
                    comn.clsLogToFile.WriteFile(lngRetVal + ": " + Exp.Message + ": " + CompName, clsLogToFile.LOGTYPE.bcLogError, true);
                }
            }
            finally
            {
                hostIP = null;
            }
            return strIP;
        }
        /// <summary>
        /// Used for typed names: inserts at index 0 so the newest entry is on top, checks it so OK
        /// will include it, and scrolls it into view. IP and domain are not added as subitems.
        /// </summary>
        private void AddItem2(ref ListView lvw, string strComputer, string strIP, string strDomain)
        {
            // function to add an item to the list.=
            ListViewItem lvwItem = new ListViewItem(strComputer, 0);
            lvwItem.Checked = true;
            lvw.Items.Insert(0, lvwItem);
            lvwItem.EnsureVisible();
        }
        /// <summary>
        /// Reads a text file line by line and takes the first token of each non-blank line as a
        /// computer name; imported rows are added unchecked, so they are sent only after being
        /// checked by hand or through chkAll.
        /// </summary>
        private void btnImport_Click(object sender, System.EventArgs e)
        {
            try
            {
                OFD.Filter = "Text Files|*.txt";
                OFD.Title = "Select a Text File";

                if (OFD.ShowDialog() == DialogResult.OK)
                {
                    picLoading.Visible = true;
                    string text = null;
                    // Create an instance of StreamReader to read from a file.
                    System.IO.StreamReader sr = new System.IO.StreamReader(OFD.FileName);
                    // Read lines from the file until the end of
                    // the file is reached.
                    ListViewItem lvi = null;
                    ListViewItem clvi = null;
                    int xp;
                    int yp;
                    do
                    {
                        // ReadLine returns null at end of file; the null test here and the loop
                        // condition both rely on that.
                        text = sr.ReadLine();
                        if ((!ReferenceEquals(text, null)) && text.Trim() != "")
                        {
                            // Lines longer than 20 characters keep only their first 19: a
                            // 25-character line keeps 19, while a 20-character line stays whole.
                            if (text.Length > 20)
                            {
                                text = text.Substring(0, 19);
                            }
                            text = text.TrimStart(' ', ',');
                            xp = text.IndexOf(" ");
                            yp = text.IndexOf(",");
                            if (xp != -1 & yp != -1)
                            {
                                if (xp < yp)
                                {
                                    text = text.Substring(0, xp);
                                }
                                else
                                {
                                    text = text.Substring(0, yp);
                                }
                            }
                            else if (xp != -1)
                            {
                                text = text.Substring(0, xp);
                            }
                            else if (yp != -1)
                            {
                                text = text.Substring(0, yp);
                            }
                            // Lines with an apostrophe after the first character are skipped;
                            // non-empty lines without one go on to the duplicate check.
                            if (text.Length > 0 && text.IndexOf("\'") <= 0)
                            {
                                clvi = CompListItem(text);
                                if (clvi == null)
                                {
                                    // Unlike AddItem2, this appends at the end of the list and
                                    // leaves the new row unchecked.
                                    lvi = new ListViewItem(text, 0);
                                    lvwComputers.Items.Add(lvi);
                                    lvi.Selected = true;
                                }
                            }
                        }
                    } while (!(text == null));
                    sr.Close();
                    sr = null;
                    // Runs on the UI thread, so Invoke here simply calls EnableControls before the
                    // column and message updates.
                    enControls delEnable = new enControls(EnableControls);
                    if ((this != null))
                        this.Invoke(delEnable);
                    if (lvwComputers.Items.Count > 6)
                    {
                        lvwComputers.Columns[2].Width = m_cINTADJUSTEDCOLUMNWIDTH;
                    }
                    picLoading.Visible = false;
                    string strMsg = null;
                    strMsg = "Successfully imported Computer List";
                    MessageBox.Show(strMsg, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }

            }
            catch (Exception Exp)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Exp) + ": " + Exp.Message + Environment.NewLine + Exp.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(Exp.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
            finally
            {
                if (picLoading.Visible)
                {
                    picLoading.Visible = false;
                }
            }
        }
        /// <summary>
        /// Runs on fillThread. It clears the list, then enumerates the entries under the "WinNT:"
        /// root. For each entry whose schema class is Domain, it enumerates that domain's Computer
        /// entries and resolves each one to IPv4. Only computers that resolve are added, with name,
        /// IP and domain. All control access goes through Invoke, because the loop does not run on
        /// the UI thread.
        /// </summary>
        private void FillList()
        {
            // Add all the computer to the list
            DirectoryEntry dsMain = new DirectoryEntry();
            string strDomain = null;
            string strComputer = null;
            string strIP = null;
            ListViewItem lvi = new ListViewItem();
            try
            {
                // Clear runs before the loading indicator is shown, so a new search never mixes
                // with earlier results.
                this.Invoke(delClear);
                this.Invoke(delVis);
                dsMain.Path = "WinNT:";
                foreach (DirectoryEntry child in dsMain.Children)
                using (child)
                {
                    // Checked once per domain and once per computer, so after Cancel the loop
                    // stops at the next boundary rather than at once.
                    if (!blnSearch)
                    {
                        break;
                    }
                    strDomain = child.Name;
                    // Only Domain entries are searched; entries of any other schema class under
                    // the root are passed over.
                    if (child.SchemaClassName == "Domain")
                    {
                        strDomain = child.Name;
                        using (DirectoryEntry dsComputers = new DirectoryEntry())
                        {
                        dsComputers.Path = "WinNT://" + child.Name;
                        foreach (DirectoryEntry comp in dsComputers.Children)
                        using (comp)
                        {
                            if (!blnSearch)
                            {
                                break;
                            }
                            if (comp.SchemaClassName == "Computer")
                            {
                                strComputer = comp.Name;
                                // This DNS lookup runs synchronously for each computer and is
                                // usually the slowest step of the search.
                                strIP = GetIPAddress(strComputer);
                                if (strIP != "")
                                {
                                    addDelegate delAdd = new addDelegate(AddItem);
                                    if ((this != null))
                                    {
                                        this.Invoke(delAdd, new object[] {
				lvwComputers,
				strComputer,
				strIP,
				strDomain
				});
                                    }
                                }
                            }
                        }
                        }
                    }
                }
                dsMain.Dispose();
                dsMain = null;
                enControls delEnable = new enControls(EnableControls);
                // EnableControls runs only when at least one row was found, so an empty result
                // leaves chkAll disabled.
                if ((this != null) && lvwComputers.Items.Count > 0)
                    this.Invoke(delEnable);
            }
            catch (ThreadAbortException myThreadAbortException)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(myThreadAbortException) + ": " + myThreadAbortException.Message, clsLogToFile.LOGTYPE.bcLogError, true);
            }
            catch (Exception Exp)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Exp) + ": " + Exp.Message, clsLogToFile.LOGTYPE.bcLogError, true);
                if (comn.config.frmClients != null)
                {
                    if (comn.config.frmClients.Handle.ToInt32() != -1)
                    {
                        MessageBox.Show("Error While Browsing Network computers...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                }
            }
            finally
            {
                // Resets the stop flag whether the search finished, was cancelled or failed, so
                // the next Search click runs a full pass.
                blnSearch = true;
                if (dsMain != null)
                {
                    dsMain.Dispose();
                }
                if (((this != null)) && !blnCancel && ReferenceEquals(comn.config.frmClients, this) && !this.IsDisposed)
                {
                    try
                    {
                        this.Invoke(delinVis);
                    }
                    catch (ObjectDisposedException)
                    {
                    }
                    catch (InvalidOperationException)
                    {
                    }
                }
            }
        }
        /// <summary>
        /// Used by FillList, through Invoke, to append a row with the IP and domain subitems; the
        /// row is left unchecked.
        /// </summary>
        private void AddItem(ref ListView lvw, string strComputer, string strIP, string strDomain)
        {
            // function to add an item to the list.=
            ListViewItem lvwItem = null;
            lvwItem = lvw.Items.Add(strComputer, 0);
            lvwItem.SubItems.Add(strIP);
            lvwItem.SubItems.Add(strDomain);
            // Example: when the seventh row is added, the Domain column shrinks from 168 to 151.
            if (lvwComputers.Items.Count > 6)
            {
                lvwComputers.Columns[2].Width = m_cINTADJUSTEDCOLUMNWIDTH;
            }
        }
        /// <summary>
        /// Restores the normal Domain column width, stops a running search and starts a new worker,
        /// so at most one FillList runs at a time from this button.
        /// </summary>
        private void btnSearch_Click(object sender, System.EventArgs e)
        {
            try
            {
                lvwComputers.Columns[2].Width = m_cINTNormalCOLUMNWIDTH;
                if ((fillThread != null) && fillThread.IsAlive)
                {
                    fillThread.Abort();
                    fillThread = null;
                }
                fillThread = new Thread(new ThreadStart(FillList));
                fillThread.Start();
            }
            catch (Exception Exp)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Exp) + ": " + Exp.Message + Environment.NewLine + Exp.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
            }
        }
        /// <summary>
        /// Only sets the flag; FillList notices it at its next domain or computer check, and
        /// DoEvents lets the hidden label and picture repaint at once.
        /// </summary>
        private void lblCancel_Click(object sender, System.EventArgs e)
        {
            blnSearch = false;
            lblCancel.Visible = false;
            picLoading.Visible = false;
            System.Windows.Forms.Application.DoEvents();
        }
        private void chkAll_CheckedChanged(System.Object sender, System.EventArgs e)
        {
        }
        /// <summary>
        /// Enter adds the name. Letters, digits, '.', '-', '_' and control keys such as Backspace
        /// pass through, and every other key is swallowed; the designer also caps the box at 30
        /// characters.
        /// </summary>
        private void txtComputername_KeyPress(System.Object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar == '\r')
            {
                EventArgs ex = new EventArgs();
                e.Handled = true;
                btnAdd_Click(sender, ex);
            }
            else if (char.IsLetterOrDigit(e.KeyChar) || (e.KeyChar == '.') || (e.KeyChar == '-') || (e.KeyChar == '_') || char.IsControl(e.KeyChar))
            {
                e.Handled = false;
            }
            else
            {
                e.Handled = true;
            }
        }
        /// <summary>
        /// Applies the select-all box to every row after a key press and mirrors its state in
        /// comn.config.g_blnSelectAll; with an empty list it does nothing.
        /// </summary>
        private void chkAll_KeyUp(System.Object sender, KeyEventArgs e)
        {
            try
            {
                // Tab (key value 9) is ignored, so moving focus onto the box does not re-apply its
                // state to the rows.
                if (e.KeyValue != 9)
                {
                    if (lvwComputers.Items.Count > 0)
                    {
                        if (chkAll.Checked)
                        {
                            comn.config.g_blnSelectAll = true;
                            foreach (ListViewItem lvwObject in lvwComputers.Items)
                            {
                                lvwObject.Checked = true;
                            }
                        }
                        else
                        {
                            comn.config.g_blnSelectAll = false;
                            foreach (ListViewItem lvwObject in lvwComputers.Items)
                            {
                                lvwObject.Checked = false;
                            }
                        }
                    }
                }
            }
            catch (Exception Exp)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Exp) + ": " + Exp.Message + Environment.NewLine + Exp.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(Exp.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }
        /// <summary>
        /// Same handling as chkAll_KeyUp for mouse clicks; both act on the box's state after the
        /// click or key has toggled it.
        /// </summary>
        private void chkAll_MouseUp(System.Object sender, MouseEventArgs e)
        {
            try
            {
                if (lvwComputers.Items.Count > 0)
                {
                    if (chkAll.Checked)
                    {
                        comn.config.g_blnSelectAll = true;
                        foreach (ListViewItem lvwObject in lvwComputers.Items)
                        {
                            lvwObject.Checked = true;
                        }
                    }
                    else
                    {
                        comn.config.g_blnSelectAll = false;
                        foreach (ListViewItem lvwObject in lvwComputers.Items)
                        {
                            lvwObject.Checked = false;
                        }
                    }
                }
            }
            catch (Exception Exp)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Exp) + ": " + Exp.Message + Environment.NewLine + Exp.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(Exp.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }
        /// <summary>
        /// Unchecking any row clears chkAll, but checking every row does not set it again. Setting
        /// chkAll.Checked in code raises only the empty CheckedChanged, not MouseUp or KeyUp, so
        /// the other rows keep their state.
        /// </summary>
        private void lvwComputers_ItemCheck(object sender, ItemCheckEventArgs e)
        {
            if (e.NewValue == CheckState.Unchecked)
            {
                chkAll.Checked = false;
            }
        }
        private void gbClients_Enter(object sender, System.EventArgs e)
        {
        }
        /// <summary>
        /// Activated fires each time the dialog regains focus; blnAct limits the focus jump to the
        /// first time.
        /// </summary>
        private void frmGetClients_Activated(object sender, System.EventArgs e)
        {
            if (!blnAct)
            {
                this.txtClientPassword.Focus();
                blnAct = true;
            }
        }
    }
}
