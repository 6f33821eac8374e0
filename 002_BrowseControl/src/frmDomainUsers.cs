/*
 * Lets the operator enter a domain and credentials, then queries the directory over LDAP for
 * person user accounts and lists their account names in a checkbox list view. The search runs on a
 * background thread. Each list add, the final enable step and any error message are sent back to
 * the UI thread through delegates and Control.Invoke. btnImport_Click checks the three text boxes,
 * copies them into fields that the parameterless getADusers reads, and starts threadUser.
 * blnLoading and threadUser let Cancel stop a running search. Checked names are passed to
 * cls.bcNode for checking and insertion, and each new node id is pushed to the main console form.
 */
#region Application References

using System;
using System.IO;
using System.Drawing;
using System.Security.Cryptography;
using System.ComponentModel;
using System.Windows.Forms;
using System.Threading;
using System.Drawing.Imaging;
using System.DirectoryServices;
using System.Runtime.InteropServices;

#endregion

namespace BrowseControl
{
    public class frmDomainUsers: System.Windows.Forms.Form
	{
        /// <summary>
        /// Its signature matches ListView.ListViewItemCollection.Add(string, int), so Items.Add can
        /// be bound directly and run on the UI thread with the account name and image index.
        /// </summary>
        public delegate System.Windows.Forms.ListViewItem addDelegate(string str, int intImageindex);
        private delegate void enableDelegate(bool bln);
        private delegate void showDelegate(string str);

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.PictureBox PBtitle;
        internal System.Windows.Forms.Label lblADUsers;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnAdd;
        private System.Windows.Forms.ImageList ilsUser;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.ListView lvwUsers;
        private System.Windows.Forms.ColumnHeader chUsers;
        private System.Windows.Forms.Label lblCopying;
        private System.Windows.Forms.GroupBox GBDomain;
        private System.Windows.Forms.TextBox txtDomain;
        private System.Windows.Forms.Label lblDomain;
        private System.Windows.Forms.Button btnImport;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label lblUsername;
        private System.Windows.Forms.TextBox txtPassword;
        private System.Windows.Forms.TextBox txtUserName;
        /// <summary>
        /// True only while getADusers is running; btnCancel_Click reads it to decide whether there
        /// is a search to abort.
        /// </summary>
        private bool blnLoading;
        private System.Threading.Thread threadUser;
        /// <summary>
        /// These three fields are written on the UI thread before threadUser starts, because a
        /// ThreadStart delegate cannot carry arguments to the worker.
        /// </summary>
        private string strDomain;
        private string strUserName;
        private string strPassword;
        private System.Windows.Forms.CheckBox chkSelectAll;

		/// <summary>
		/// Designer-built layout. The list, select-all box and Add button start disabled and are
		/// enabled only by enableControls after a search succeeds. KeyPreview lets
		/// frmDomainUsers_KeyDown see Escape before the focused control does.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BrowseControl.frmDomainUsers));
			this.ilsUser = new System.Windows.Forms.ImageList(this.components);
			this.PBtitle = new System.Windows.Forms.PictureBox();
			this.lblADUsers = new System.Windows.Forms.Label();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnAdd = new System.Windows.Forms.Button();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.chkSelectAll = new System.Windows.Forms.CheckBox();
			this.lvwUsers = new System.Windows.Forms.ListView();
			this.chUsers = new System.Windows.Forms.ColumnHeader();
			this.lblCopying = new System.Windows.Forms.Label();
			this.GBDomain = new System.Windows.Forms.GroupBox();
			this.label2 = new System.Windows.Forms.Label();
			this.lblUsername = new System.Windows.Forms.Label();
			this.txtPassword = new System.Windows.Forms.TextBox();
			this.txtUserName = new System.Windows.Forms.TextBox();
			this.btnImport = new System.Windows.Forms.Button();
			this.lblDomain = new System.Windows.Forms.Label();
			this.txtDomain = new System.Windows.Forms.TextBox();
			((System.ComponentModel.ISupportInitialize)(this.PBtitle)).BeginInit();
			this.groupBox1.SuspendLayout();
			this.GBDomain.SuspendLayout();
			this.SuspendLayout();
			// 
			// ilsUser
			// 
			this.ilsUser.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ilsUser.ImageStream")));
			this.ilsUser.TransparentColor = System.Drawing.Color.Transparent;
			this.ilsUser.Images.SetKeyName(0, "usersmall16_22.png");
			// 
			// PBtitle
			// 
			this.PBtitle.Image = global::BrowseControl.Properties.Resources.user3;
			this.PBtitle.Location = new System.Drawing.Point(9, 8);
			this.PBtitle.Name = "PBtitle";
			this.PBtitle.Size = new System.Drawing.Size(39, 36);
			this.PBtitle.TabIndex = 39;
			this.PBtitle.TabStop = false;
			// 
			// lblADUsers
			// 
			this.lblADUsers.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.lblADUsers.Location = new System.Drawing.Point(54, 20);
			this.lblADUsers.Name = "lblADUsers";
			this.lblADUsers.Size = new System.Drawing.Size(328, 24);
			this.lblADUsers.TabIndex = 38;
			this.lblADUsers.Text = "Select the Active Directory Users to be imported to the BC Console.";
			// 
			// btnCancel
			// 
			this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnCancel.Location = new System.Drawing.Point(427, 389);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(75, 20);
			this.btnCancel.TabIndex = 11;
			this.btnCancel.Text = "&Cancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// btnAdd
			// 
			this.btnAdd.Enabled = false;
			this.btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnAdd.Location = new System.Drawing.Point(346, 389);
			this.btnAdd.Name = "btnAdd";
			this.btnAdd.Size = new System.Drawing.Size(75, 20);
			this.btnAdd.TabIndex = 10;
			this.btnAdd.Text = "&Add Users";
			this.btnAdd.UseVisualStyleBackColor = true;
			this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.chkSelectAll);
			this.groupBox1.Controls.Add(this.lvwUsers);
			this.groupBox1.Location = new System.Drawing.Point(7, 123);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(495, 260);
			this.groupBox1.TabIndex = 6;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Import Users";
			// 
			// chkSelectAll
			// 
			this.chkSelectAll.AutoSize = true;
			this.chkSelectAll.Enabled = false;
			this.chkSelectAll.Location = new System.Drawing.Point(9, 240);
			this.chkSelectAll.Name = "chkSelectAll";
			this.chkSelectAll.Size = new System.Drawing.Size(100, 17);
			this.chkSelectAll.TabIndex = 9;
			this.chkSelectAll.Text = "Select All Users";
			this.chkSelectAll.UseVisualStyleBackColor = true;
			this.chkSelectAll.KeyUp += new System.Windows.Forms.KeyEventHandler(this.chkSelectAll_KeyUp);
			this.chkSelectAll.CheckedChanged += new System.EventHandler(this.chkSelectAll_CheckedChanged);
			this.chkSelectAll.MouseUp += new System.Windows.Forms.MouseEventHandler(this.chkSelectAll_MouseUp);
			// 
			// lvwUsers
			// 
			this.lvwUsers.CheckBoxes = true;
			this.lvwUsers.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.chUsers});
			this.lvwUsers.Enabled = false;
			this.lvwUsers.Location = new System.Drawing.Point(9, 16);
			this.lvwUsers.Name = "lvwUsers";
			this.lvwUsers.Size = new System.Drawing.Size(477, 218);
			this.lvwUsers.SmallImageList = this.ilsUser;
			this.lvwUsers.TabIndex = 7;
			this.lvwUsers.UseCompatibleStateImageBehavior = false;
			this.lvwUsers.View = System.Windows.Forms.View.Details;
			this.lvwUsers.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.lvwUsers_ItemCheck);
			// 
			// chUsers
			// 
			this.chUsers.Text = "Active Directory Users";
			this.chUsers.Width = 472;
			// 
			// lblCopying
			// 
			this.lblCopying.BackColor = System.Drawing.SystemColors.Window;
			this.lblCopying.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.lblCopying.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.lblCopying.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lblCopying.ForeColor = System.Drawing.Color.Firebrick;
			this.lblCopying.Location = new System.Drawing.Point(135, 233);
			this.lblCopying.Name = "lblCopying";
			this.lblCopying.Size = new System.Drawing.Size(236, 40);
			this.lblCopying.TabIndex = 8;
			this.lblCopying.Text = "                                               Importing Users..... Please wait";
			this.lblCopying.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
			this.lblCopying.Visible = false;
			// 
			// GBDomain
			// 
			this.GBDomain.Controls.Add(this.label2);
			this.GBDomain.Controls.Add(this.lblUsername);
			this.GBDomain.Controls.Add(this.txtPassword);
			this.GBDomain.Controls.Add(this.txtUserName);
			this.GBDomain.Controls.Add(this.btnImport);
			this.GBDomain.Controls.Add(this.lblDomain);
			this.GBDomain.Controls.Add(this.txtDomain);
			this.GBDomain.Location = new System.Drawing.Point(8, 42);
			this.GBDomain.Name = "GBDomain";
			this.GBDomain.Size = new System.Drawing.Size(494, 80);
			this.GBDomain.TabIndex = 1;
			this.GBDomain.TabStop = false;
			this.GBDomain.Text = "Domain Details";
			// 
			// label2
			// 
			this.label2.AutoSize = true;
			this.label2.Location = new System.Drawing.Point(219, 51);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(56, 13);
			this.label2.TabIndex = 66;
			this.label2.Text = "Password:";
			// 
			// lblUsername
			// 
			this.lblUsername.AutoSize = true;
			this.lblUsername.Location = new System.Drawing.Point(9, 51);
			this.lblUsername.Name = "lblUsername";
			this.lblUsername.Size = new System.Drawing.Size(63, 13);
			this.lblUsername.TabIndex = 65;
			this.lblUsername.Text = "User Name:";
			// 
			// txtPassword
			// 
			this.txtPassword.Location = new System.Drawing.Point(279, 47);
			this.txtPassword.MaxLength = 50;
			this.txtPassword.Name = "txtPassword";
			this.txtPassword.PasswordChar = '*';
			this.txtPassword.Size = new System.Drawing.Size(100, 20);
			this.txtPassword.TabIndex = 4;
			this.txtPassword.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.keypressed);
			// 
			// txtUserName
			// 
			this.txtUserName.Location = new System.Drawing.Point(90, 47);
			this.txtUserName.MaxLength = 50;
			this.txtUserName.Name = "txtUserName";
			this.txtUserName.Size = new System.Drawing.Size(125, 20);
			this.txtUserName.TabIndex = 3;
			this.txtUserName.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.keypressed);
			// 
			// btnImport
			// 
			this.btnImport.Location = new System.Drawing.Point(385, 46);
			this.btnImport.Name = "btnImport";
			this.btnImport.Size = new System.Drawing.Size(101, 21);
			this.btnImport.TabIndex = 5;
			this.btnImport.Text = "Import Users";
			this.btnImport.UseVisualStyleBackColor = true;
			this.btnImport.Click += new System.EventHandler(this.btnImport_Click);
			// 
			// lblDomain
			// 
			this.lblDomain.AutoSize = true;
			this.lblDomain.Location = new System.Drawing.Point(9, 22);
			this.lblDomain.Name = "lblDomain";
			this.lblDomain.Size = new System.Drawing.Size(77, 13);
			this.lblDomain.TabIndex = 58;
			this.lblDomain.Text = "Domain Name:";
			// 
			// txtDomain
			// 
			this.txtDomain.Location = new System.Drawing.Point(90, 19);
			this.txtDomain.MaxLength = 255;
			this.txtDomain.Name = "txtDomain";
			this.txtDomain.Size = new System.Drawing.Size(182, 20);
			this.txtDomain.TabIndex = 2;
			this.txtDomain.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.keypressed);
			// 
			// frmDomainUsers
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(507, 412);
			this.Controls.Add(this.GBDomain);
			this.Controls.Add(this.lblCopying);
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnAdd);
			this.Controls.Add(this.PBtitle);
			this.Controls.Add(this.lblADUsers);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.KeyPreview = true;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmDomainUsers";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Import Users";
			this.Load += new System.EventHandler(this.frmDomainUsers_Load);
			this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmDomainUsers_FormClosed);
			this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmDomainUsers_KeyDown);
			((System.ComponentModel.ISupportInitialize)(this.PBtitle)).EndInit();
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.GBDomain.ResumeLayout(false);
			this.GBDomain.PerformLayout();
			this.ResumeLayout(false);

		}
		#region ClassLifeCycle ...
		public frmDomainUsers() : base()
        {
			//This call is required by the Windows Form Designer.
			InitializeComponent();

		}

		//Form overrides dispose to clean up the component list.
		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				if ((components != null))
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#endregion 


        #region FormHandlers ...

        private void frmDomainUsers_Load(object sender, System.EventArgs e)
        {
        }

        #endregion

        #region Methods ...

        /// <summary>
        /// Thread entry point: forwards the fields stored by btnImport_Click to the overload that
        /// does the work.
        /// </summary>
        private void getADusers()
        {
            getADusers(strDomain,strUserName,strPassword);
        }

        private void getADusers(string strDomainVal, string strUserVal, string strPasswordVal)
        {
            // The three delegates let this worker thread touch controls only by marshalling the
            // calls onto the UI thread with Invoke.
            addDelegate ad = new addDelegate(lvwUsers.Items.Add);
            enableDelegate ed = new enableDelegate(enableControls);
            showDelegate sd = new showDelegate(showMsg);
            // Stays false unless every result has been read, so any exception or abort leaves the
            // list, select-all box and Add button disabled.
            bool blnOpen = false;
            try
            {
                string lstrResult, strLDAP;
                blnLoading = true;

                //ACTIVE DIRECTORY CONNECTIONS
                strLDAP = string.Format("LDAP://" + strDomainVal);
                // The typed user name and password are used to bind to the directory; bind and
                // connection failures surface when FindAll runs and are caught below.
                using (DirectoryEntry root = new DirectoryEntry(strLDAP, strUserVal, strPasswordVal))
                using (DirectorySearcher searcher = new DirectorySearcher(root))
                {
                // LDAP AND filter: an entry must be both in the Person category and of the user
                // class.
                searcher.Filter = "(&(objectCategory=Person)(objectClass=user))";
                searcher.PropertiesToLoad.Add("samAccountName");

                using (SearchResultCollection results = searcher.FindAll())
                foreach (SearchResult userName in results)
                {
                    // The attribute is read from a freshly fetched DirectoryEntry for each result;
                    // entries whose name is empty are skipped.
                    using (DirectoryEntry resultEntry = userName.GetDirectoryEntry())
                    {
                        lstrResult = resultEntry.Properties["samAccountName"].Value.ToString();
                    }

                    if (lstrResult != "")
                    {
                        if (lvwUsers.InvokeRequired)
                        {
                            // Invoke blocks until the UI thread has added the item, so items
                            // appear in the order the search returns them.
                            lvwUsers.Invoke(ad, new object[] { lstrResult, 0 });
                        }
                    }
                }
                }
                blnOpen = true;
            }
            catch (System.Threading.ThreadAbortException Ex)
            {
                // The abort comes from btnCancel_Click. It is logged only while
                // comn.config.frmDomain is set. The runtime raises the exception again when this
                // block ends, but finally still runs.
                if (comn.config.frmDomain != null)
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + " - Domain Search.", comn.clsLogToFile.LOGTYPE.bcLogError, true);
            }
            catch (System.Exception Ex)
            {
                string strDomainError;
                comn.clsLogToFile.WriteFile(Ex.Message + Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);

                // Only the domain-unreachable code gets a custom message naming the domain; every
                // other failure shows the exception's own text.
                if (Marshal.GetHRForException(Ex) == -2147016646)
                {
                    //The specified domain either does not exist or could not be contacted
                    strDomainError = "The Domain '" + strDomainVal + "' is not available...!";
                }
                else if (Marshal.GetHRForException(Ex) == -2147023570)
                {
                    //The username or password is incorrect
                    strDomainError = Ex.Message;
                }
                else
                {
                    strDomainError = Ex.Message;
                }

                if (this.InvokeRequired)
                {
                    // The warning box has to be shown on the UI thread, which owns the form.
                    this.Invoke(sd, new object[] {strDomainError});
                }
            }
            finally
            {
                // Runs after success, failure and abort alike, so Cancel never sees a stale
                // loading flag.
                blnLoading = false;

                // frmDomainUsers_FormClosed clears comn.config.frmDomain, so this check skips the
                // UI update once the form has been closed.
                if (comn.config.frmDomain != null)
                {
                    if (lvwUsers.InvokeRequired)
                    {
                        lvwUsers.Invoke(ed, new object[] { blnOpen });
                    }
                }

                ad = null;
                ed = null;
                sd = null;
                // Clearing the reference means a later Cancel has no thread left to abort.
                threadUser = null;
            }
        }

        /// <summary>
        /// Runs on the UI thread through ed. True opens the list, select-all box and Add button.
        /// False re-enables only the domain box, so the operator can correct the input and retry.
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
                }

                // Undoes the disable done by btnImport_Click in every outcome.
                GBDomain.Enabled = true;
                lblCopying.Visible = false;
            }
            catch (System.Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
        }

        private void InvisControls()
        {
            try
            {
                lblCopying.Visible = false;
            }
            catch (System.Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
        }

        private void showMsg(string strMsg)
        {
            try
            {
                lblCopying.Visible = false;
                MessageBox.Show(strMsg,  comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            catch (System.Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw Ex;
            }
        }

        
        /// <summary>
        /// Strips the first three characters when the text is longer than three and contains "CN="
        /// anywhere. For example, "CN=abc" returns "abc", "OU=x,CN=y" returns "x,CN=y", and
        /// anything else returns an empty string.
        /// </summary>
        private string formatUsername(string strUser)
        {
            string strInfo = "";
            try
            {
                if (strUser.Length > 3 && strUser.Contains("CN="))
                {
                    strInfo = strUser.Substring(3);
                }
            }
            catch (Exception)
            {
                strInfo = "";
            }

            return strInfo;
        }

        #endregion

        #region Control Handlers

        /// <summary>
        /// Stops a running search if there is one. finally closes the form even when the abort step
        /// throws.
        /// </summary>
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            try
            {
                if (blnLoading)
                {
                    if (threadUser != null)
                    {
                        threadUser.Abort();
                    }
                }
            }
            catch (System.Threading.ThreadAbortException excp)
            {
                MessageBox.Show(excp.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            catch (Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(Ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                blnLoading = false;
                this.Close();
            }

        }

        private void lblCopying_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
        {

        }

        /// <summary>
        /// Clears the shared reference that getADusers checks before it logs or touches the form's
        /// controls.
        /// </summary>
        private void frmDomainUsers_FormClosed(object sender, System.Windows.Forms.FormClosedEventArgs e)
        {
            comn.config.frmDomain = null;
        }

        /// <summary>
        /// Each checked name must first pass checkUserName, and insertADUser must then return a
        /// positive node id. intCtr counts the names that were inserted, and blnSel records any
        /// name that was rejected.
        /// </summary>
        private void btnAdd_Click(object sender, System.EventArgs e)
        {

            cls.bcNode clsNode = new cls.bcNode();
            int intCtr = 0;
            bool blnSel = false;
            int intNodeId = 0;

            try
            {
                if (lvwUsers.CheckedItems != null)
                { 
                    foreach (ListViewItem Item in lvwUsers.CheckedItems)
                    {
                        if (clsNode.checkUserName(Item.Text.Trim()))
                        {
                            intNodeId = clsNode.insertADUser(Item.Text.Trim());

                            if (intNodeId > 0)
                            {
                                // Sends the new node id to the main console form so it can show
                                // the added user.
                                comn.config.g_frmBC.Invoke(frmBrowseControl.delUpdateViewUser, new object[] { intNodeId });
                                intCtr++;
                            }
                            else
                                blnSel = true;
                        }
                        else
                            blnSel = true;
                    }
                }
            }
            catch (System.Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(Ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                clsNode = null;

                // Example: 3 checked, 2 inserted and 1 rejected gives intCtr 2 and blnSel true, so
                // the "avoiding invalid users" message shows and the dialog closes. With nothing
                // inserted and a rejection, only a warning shows and the dialog stays open. With
                // nothing checked, no message shows.
                if (intCtr > 0)
                {
                    if (blnSel)
                    {
                        MessageBox.Show("Users are added to BrowseControl Console after avoiding invalid users.",
                                        comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    else
                    {
                        MessageBox.Show("Users are successfully added to BrowseControl Console.",
                                        comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    this.Close();
                }
                else
                {
                    if (blnSel)
                        MessageBox.Show("Users are already existing or Invalid User data!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
        }

        private void btnImport_Click(object sender, System.EventArgs e)
        {

            try
            {
                // The list is cleared before validation, so even a rejected attempt empties the
                // previous results.
                lvwUsers.Items.Clear();

                // Fields are checked in the order domain, user name, password, after trimming. The
                // first empty one shows a warning and stops the import.
                if (txtDomain.Text.Trim() == "")
                {
                    MessageBox.Show("Invalid Domain Name...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
                strDomain = txtDomain.Text.Trim();

                if (txtUserName.Text.Trim() == "")
                {
                    MessageBox.Show("Invalid User Name...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
                strUserName = txtUserName.Text.Trim();

                if (txtPassword.Text.Trim() == "")
                {
                    MessageBox.Show("Invalid Password...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
                // Leading and trailing spaces are removed from the password before it is used to
                // bind.
                strPassword = txtPassword.Text.Trim();

                lblCopying.Visible = true;
                // Disabling the domain group stops a second Import, including through Enter in its
                // text boxes, until enableControls re-enables it.
                GBDomain.Enabled = false;

                // The method group resolves to the parameterless getADusers, which is the only
                // overload matching ThreadStart.
                threadUser = new System.Threading.Thread(getADusers);
                threadUser.Start();
            }
            catch (System.Exception ex)
            {
                comn.clsLogToFile.WriteFile(ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void chkSelectAll_CheckedChanged(object sender, System.EventArgs e)
        {
        }

        #endregion

        /// <summary>
        /// Enter in the domain, user name or password box starts the import. Setting Handled stops
        /// the key from reaching the text box. btnImport_Click does not use its EventArgs, so
        /// passing null is harmless there.
        /// </summary>
        private void keypressed(object o, System.Windows.Forms.KeyPressEventArgs e)
        {
            EventArgs ex = null;

            if (e.KeyChar == (char)Keys.Enter)
            {
                e.Handled = true;
                btnImport_Click(o, ex);
            }
        }

        private void frmDomainUsers_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            // Escape goes through btnCancel_Click, which stops a running search and closes the form.
            if (e.KeyCode == Keys.Escape)
            {
                btnCancel_Click(sender, e);
            }
        }

        /// <summary>
        /// On MouseUp the box has already toggled, so its new Checked value is copied to every
        /// item. chkSelectAll_KeyUp does the same for the keyboard.
        /// </summary>
        private void chkSelectAll_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            try
            {
                if (chkSelectAll.Checked)
                {
                    foreach (ListViewItem Item in lvwUsers.Items)
                    {
                        Item.Checked = true;
                    }
                }
                else
                {
                    foreach (ListViewItem Item in lvwUsers.Items)
                    {
                        Item.Checked = false;
                    }
                }
            }
            catch (System.Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(Ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void chkSelectAll_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            try
            {
                if (e.KeyCode != Keys.Space)
                    return;

                if (chkSelectAll.Checked)
                {
                    foreach (ListViewItem Item in lvwUsers.Items)
                    {
                        Item.Checked = true;
                    }
                }
                else
                {
                    foreach (ListViewItem Item in lvwUsers.Items)
                    {
                        Item.Checked = false;
                    }
                }
            }
            catch (System.Exception Ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(Ex) + ": " + Ex.Message + Environment.NewLine + Ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(Ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        

        /// <summary>
        /// ItemCheck fires before the item changes, and NewValue is its coming state. Unchecking
        /// any item clears select-all. This is done in code, so it does not fire MouseUp or KeyUp,
        /// and the other items stay checked. Checking every item by hand does not set select-all.
        /// </summary>
        private void lvwUsers_ItemCheck(object sender, ItemCheckEventArgs e)
        {
            if (e.NewValue == CheckState.Unchecked)
            {
                chkSelectAll.Checked = false;
            }
        }
        
    }
}
