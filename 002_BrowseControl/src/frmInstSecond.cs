/*
 * Lets the administrator build a list of target machines and pass the checked ones on to the next
 * wizard step. Machines are added in three ways: a worker thread enumerates WinNT domains and
 * resolves each computer's IPv4 address, a typed name is inserted at the top of the list, or names
 * are read from a text file. The worker thread never touches controls directly; it marshals list
 * and indicator changes to the UI thread through Invoke. The static helpers act on
 * comn.config.g_frmSecond, so they only affect this form while that field refers to it. The list
 * and the select-all state are kept in comn.config between visits, so Back and Next can return to
 * this step with the list restored.
 */
using System;
using System.Drawing;


using System.Windows.Forms;
using System.Threading;
using System.IO;
using System.DirectoryServices;

namespace BrowseControl
{
	public class frmInstSecond : System.Windows.Forms.Form
	{
		public delegate void VisLoading();
		/// <summary>
		/// Instance field, but it points at the static makeVis, which acts on
		/// comn.config.g_frmSecond rather than on this instance.
		/// </summary>
		private VisLoading delVis = new VisLoading(makeVis);
		/// <summary>
		/// Shared by FillList's finally block and backForm to hide the search indicator and
		/// re-enable Back.
		/// </summary>
		private static VisLoading delinVis = new VisLoading(makeInVis);
		public delegate void inVisLoading();
		public delegate void delBackForm();
		private static delBackForm delbf = new delBackForm(backForm);
		public delegate void ListClear();
		private static ListClear delClear = new ListClear(Clear);
		public delegate void addDelegate(ref ListView lvw, string strComputer, string strIP, string strDomain);
		public delegate void enControls();
		/// <summary>
		/// Width for the Domain column, 17 less than the normal 216, applied once the list grows
		/// past a set number of rows.
		/// </summary>
		private int m_cINTADJUSTEDCOLUMNWIDTH = 199;
		private int m_cINTNormalCOLUMNWIDTH = 216;
		/// <summary>
		/// Stop flag for the browse loops: lblCancel_Click sets it false, both loops break at the
		/// next entry, and FillList's finally resets it to true for the next search.
		/// </summary>
		private bool blnSearch = true;
		/// <summary>
		/// Static, so it is shared by every instance; set when Cancel is clicked and reset on Load,
		/// it stops FillList from hiding the indicator after a cancel.
		/// </summary>
		private static bool blnCancel = false;
		/// <summary>
		/// Holds the running FillList search so that Search, Back and Cancel can abort it.
		/// </summary>
		public System.Threading.Thread fillThread;
		
#region "Windows Form Designer generated code "

		public frmInstSecond()
		{
			InitializeComponent();
		}
		//Required by the Windows Form Designer
		private System.ComponentModel.IContainer components;
		internal System.Windows.Forms.GroupBox grpHeader;
		internal System.Windows.Forms.Label lblHeader;
		internal System.Windows.Forms.Label lblComputers;
		internal System.Windows.Forms.GroupBox GroupBox1;
		internal System.Windows.Forms.Button btnSearch;
		internal System.Windows.Forms.TextBox txtComputername;
		internal System.Windows.Forms.ListView lvwComputers;
		internal System.Windows.Forms.ColumnHeader clnName;
		internal System.Windows.Forms.ColumnHeader clnIPAddress;
		internal System.Windows.Forms.ColumnHeader clnDomain;
		internal System.Windows.Forms.Button btnCancel;
		internal System.Windows.Forms.Button btnNext;
		internal System.Windows.Forms.Button btnBack;
		internal System.Windows.Forms.Label lblCancel;
		internal System.Windows.Forms.PictureBox picLoading;
		internal System.Windows.Forms.CheckBox chkAll;
		internal System.Windows.Forms.GroupBox grpFooter;
		private System.Windows.Forms.OpenFileDialog OFD;
		private System.Windows.Forms.ImageList ilscomputer;
		private System.Windows.Forms.Button btnAdd;
		private System.Windows.Forms.Button btnImport;
		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (!(components == null))
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmInstSecond));
            this.grpHeader = new System.Windows.Forms.GroupBox();
            this.lblHeader = new System.Windows.Forms.Label();
            this.lblComputers = new System.Windows.Forms.Label();
            this.GroupBox1 = new System.Windows.Forms.GroupBox();
            this.btnImport = new System.Windows.Forms.Button();
            this.btnAdd = new System.Windows.Forms.Button();
            this.btnSearch = new System.Windows.Forms.Button();
            this.txtComputername = new System.Windows.Forms.TextBox();
            this.lvwComputers = new System.Windows.Forms.ListView();
            this.clnName = new System.Windows.Forms.ColumnHeader();
            this.clnIPAddress = new System.Windows.Forms.ColumnHeader();
            this.clnDomain = new System.Windows.Forms.ColumnHeader();
            this.ilscomputer = new System.Windows.Forms.ImageList(this.components);
            this.lblCancel = new System.Windows.Forms.Label();
            this.picLoading = new System.Windows.Forms.PictureBox();
            this.chkAll = new System.Windows.Forms.CheckBox();
            this.grpFooter = new System.Windows.Forms.GroupBox();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnNext = new System.Windows.Forms.Button();
            this.btnBack = new System.Windows.Forms.Button();
            this.OFD = new System.Windows.Forms.OpenFileDialog();
            this.grpHeader.SuspendLayout();
            this.GroupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picLoading)).BeginInit();
            this.grpFooter.SuspendLayout();
            this.SuspendLayout();
            // 
            // grpHeader
            // 
            this.grpHeader.BackColor = System.Drawing.Color.White;
            this.grpHeader.Controls.Add(this.lblHeader);
            this.grpHeader.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.grpHeader.Location = new System.Drawing.Point(-5, -6);
            this.grpHeader.Name = "grpHeader";
            this.grpHeader.Size = new System.Drawing.Size(646, 56);
            this.grpHeader.TabIndex = 19;
            this.grpHeader.TabStop = false;
            // 
            // lblHeader
            // 
            this.lblHeader.AutoSize = true;
            this.lblHeader.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblHeader.ForeColor = System.Drawing.Color.DarkGoldenrod;
            this.lblHeader.Location = new System.Drawing.Point(13, 21);
            this.lblHeader.Name = "lblHeader";
            this.lblHeader.Size = new System.Drawing.Size(105, 13);
            this.lblHeader.TabIndex = 12;
            this.lblHeader.Text = "Select computers";
            // 
            // lblComputers
            // 
            this.lblComputers.AutoSize = true;
            this.lblComputers.Location = new System.Drawing.Point(4, 55);
            this.lblComputers.Name = "lblComputers";
            this.lblComputers.Size = new System.Drawing.Size(334, 13);
            this.lblComputers.TabIndex = 20;
            this.lblComputers.Text = "Please select the computers on which you want to install the software";
            // 
            // GroupBox1
            // 
            this.GroupBox1.Controls.Add(this.btnImport);
            this.GroupBox1.Controls.Add(this.btnAdd);
            this.GroupBox1.Controls.Add(this.btnSearch);
            this.GroupBox1.Controls.Add(this.txtComputername);
            this.GroupBox1.Location = new System.Drawing.Point(6, 70);
            this.GroupBox1.Name = "GroupBox1";
            this.GroupBox1.Size = new System.Drawing.Size(635, 43);
            this.GroupBox1.TabIndex = 0;
            this.GroupBox1.TabStop = false;
            // 
            // btnImport
            // 
            this.btnImport.Location = new System.Drawing.Point(466, 14);
            this.btnImport.Name = "btnImport";
            this.btnImport.Size = new System.Drawing.Size(75, 21);
            this.btnImport.TabIndex = 3;
            this.btnImport.Text = "Import";
            this.btnImport.UseVisualStyleBackColor = true;
            this.btnImport.Click += new System.EventHandler(this.btnImport_Click);
            // 
            // btnAdd
            // 
            this.btnAdd.Location = new System.Drawing.Point(227, 14);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(94, 21);
            this.btnAdd.TabIndex = 2;
            this.btnAdd.Text = "Add Computer";
            this.btnAdd.UseVisualStyleBackColor = true;
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // btnSearch
            // 
            this.btnSearch.Location = new System.Drawing.Point(545, 14);
            this.btnSearch.Name = "btnSearch";
            this.btnSearch.Size = new System.Drawing.Size(75, 21);
            this.btnSearch.TabIndex = 4;
            this.btnSearch.Text = "Search";
            this.btnSearch.UseVisualStyleBackColor = true;
            this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
            // 
            // txtComputername
            // 
            this.txtComputername.Location = new System.Drawing.Point(8, 15);
            this.txtComputername.MaxLength = 30;
            this.txtComputername.Name = "txtComputername";
            this.txtComputername.Size = new System.Drawing.Size(214, 20);
            this.txtComputername.TabIndex = 1;
            this.txtComputername.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtComputername_KeyPress);
            // 
            // lvwComputers
            // 
            this.lvwComputers.CheckBoxes = true;
            this.lvwComputers.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.clnName,
            this.clnIPAddress,
            this.clnDomain});
            this.lvwComputers.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.lvwComputers.Location = new System.Drawing.Point(7, 120);
            this.lvwComputers.Name = "lvwComputers";
            this.lvwComputers.Size = new System.Drawing.Size(618, 218);
            this.lvwComputers.SmallImageList = this.ilscomputer;
            this.lvwComputers.TabIndex = 6;
            this.lvwComputers.UseCompatibleStateImageBehavior = false;
            this.lvwComputers.View = System.Windows.Forms.View.Details;
            this.lvwComputers.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.lvwComputers_ItemCheck);
            // 
            // clnName
            // 
            this.clnName.Text = "Computers";
            this.clnName.Width = 220;
            // 
            // clnIPAddress
            // 
            this.clnIPAddress.Text = "IP Address";
            this.clnIPAddress.Width = 178;
            // 
            // clnDomain
            // 
            this.clnDomain.Text = "Domain/Workgroup";
            this.clnDomain.Width = 216;
            // 
            // ilscomputer
            // 
            this.ilscomputer.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ilscomputer.ImageStream")));
            this.ilscomputer.TransparentColor = System.Drawing.Color.Transparent;
            this.ilscomputer.Images.SetKeyName(0, "computer16.png");
            // 
            // lblCancel
            // 
            this.lblCancel.BackColor = System.Drawing.SystemColors.Window;
            this.lblCancel.Cursor = System.Windows.Forms.Cursors.Hand;
            this.lblCancel.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblCancel.ForeColor = System.Drawing.Color.MidnightBlue;
            this.lblCancel.Location = new System.Drawing.Point(336, 226);
            this.lblCancel.Name = "lblCancel";
            this.lblCancel.Size = new System.Drawing.Size(58, 18);
            this.lblCancel.TabIndex = 5;
            this.lblCancel.Text = "Cancel";
            this.lblCancel.Visible = false;
            this.lblCancel.Click += new System.EventHandler(this.lblCancel_Click);
            // 
            // picLoading
            // 
            this.picLoading.Image = global::BrowseControl.Properties.Resources.wait;
            this.picLoading.Location = new System.Drawing.Point(234, 226);
            this.picLoading.Name = "picLoading";
            this.picLoading.Size = new System.Drawing.Size(96, 20);
            this.picLoading.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.picLoading.TabIndex = 25;
            this.picLoading.TabStop = false;
            this.picLoading.Visible = false;
            // 
            // chkAll
            // 
            this.chkAll.AutoSize = true;
            this.chkAll.Enabled = false;
            this.chkAll.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkAll.Location = new System.Drawing.Point(6, 344);
            this.chkAll.Name = "chkAll";
            this.chkAll.Size = new System.Drawing.Size(121, 17);
            this.chkAll.TabIndex = 7;
            this.chkAll.Text = "Select all computers";
            this.chkAll.UseVisualStyleBackColor = true;
            this.chkAll.KeyUp += new System.Windows.Forms.KeyEventHandler(this.chkAll_KeyUp);
            this.chkAll.CheckedChanged += new System.EventHandler(this.chkAll_CheckedChanged);
            this.chkAll.MouseUp += new System.Windows.Forms.MouseEventHandler(this.chkAll_MouseUp);
            // 
            // grpFooter
            // 
            this.grpFooter.Controls.Add(this.btnCancel);
            this.grpFooter.Controls.Add(this.btnNext);
            this.grpFooter.Controls.Add(this.btnBack);
            this.grpFooter.Location = new System.Drawing.Point(-12, 358);
            this.grpFooter.Name = "grpFooter";
            this.grpFooter.Size = new System.Drawing.Size(653, 50);
            this.grpFooter.TabIndex = 27;
            this.grpFooter.TabStop = false;
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(563, 15);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 21);
            this.btnCancel.TabIndex = 13;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnNext
            // 
            this.btnNext.Enabled = false;
            this.btnNext.Location = new System.Drawing.Point(484, 15);
            this.btnNext.Name = "btnNext";
            this.btnNext.Size = new System.Drawing.Size(75, 21);
            this.btnNext.TabIndex = 12;
            this.btnNext.Text = "&Next >";
            this.btnNext.UseVisualStyleBackColor = true;
            this.btnNext.Click += new System.EventHandler(this.btnNext_Click);
            // 
            // btnBack
            // 
            this.btnBack.Location = new System.Drawing.Point(405, 15);
            this.btnBack.Name = "btnBack";
            this.btnBack.Size = new System.Drawing.Size(75, 21);
            this.btnBack.TabIndex = 11;
            this.btnBack.Text = "< &Back";
            this.btnBack.UseVisualStyleBackColor = true;
            this.btnBack.Click += new System.EventHandler(this.btnBack_Click);
            // 
            // frmInstSecond
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(629, 399);
            this.ControlBox = false;
            this.Controls.Add(this.grpFooter);
            this.Controls.Add(this.chkAll);
            this.Controls.Add(this.lblCancel);
            this.Controls.Add(this.picLoading);
            this.Controls.Add(this.lvwComputers);
            this.Controls.Add(this.GroupBox1);
            this.Controls.Add(this.lblComputers);
            this.Controls.Add(this.grpHeader);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmInstSecond";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Remote Client Install";
            this.Load += new System.EventHandler(this.frmInstSecond_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmInstSecond_KeyDown);
            this.grpHeader.ResumeLayout(false);
            this.grpHeader.PerformLayout();
            this.GroupBox1.ResumeLayout(false);
            this.GroupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picLoading)).EndInit();
            this.grpFooter.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
#endregion

#region Form Events

		/// <summary>
		/// Restores the list saved by btnNext_Click by moving each item out of the shared
		/// collection into this form's list view; Next and select-all are enabled as soon as one
		/// restored item is checked.
		/// </summary>
		private void frmInstSecond_Load(System.Object sender, System.EventArgs e)
		{
			try
			{
				blnCancel = false;
				if (comn.config.g_lvwCollection != null)
				{
					foreach (ListViewItem item in comn.config.g_lvwCollection)
					{
						comn.config.g_lvwCollection.Remove(item);
						this.lvwComputers.Items.Add(item);
						if (item.Checked && !this.btnNext.Enabled)
						{
							btnNext.Enabled = true;
							chkAll.Enabled = true;
						}
					}
					// Restores the select-all box from the shared flag that chkAll_KeyUp and
					// chkAll_MouseUp keep up to date.
					this.chkAll.Checked = comn.config.g_blnSelectAll;
				}
				
			}
			catch (Exception ex)
			{
				comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Stop);
			}
		}

		/// <summary>
		/// Runs on fillThread, so every control change goes through Invoke: it clears the list,
		/// shows the indicator, then walks the WinNT: root and, for each Domain entry, its
		/// computers.
		/// </summary>
		private void FillList()
		{
			DirectoryEntry objRoot = new DirectoryEntry();
			string strDomain = null;
			string strComputer = null;
			string strIP = string.Empty;
			ListViewItem objItem = new ListViewItem();
			try
			{
				
				this.Invoke(delClear);
				this.Invoke(delVis);
				
				objRoot.Path = "WinNT:";
                DirectoryEntry objEntry;
                foreach (DirectoryEntry objEntry_loopVariable in objRoot.Children)
                {
                    objEntry = objEntry_loopVariable;
                    // Checked before each domain and before each computer, so a cancel takes
                    // effect at the next directory entry rather than at once.
                    if (!blnSearch) { objEntry.Dispose(); break; }
					strDomain = objEntry.Name;
					switch (objEntry.SchemaClassName)
					{
						case "Domain":
							strDomain = objEntry.Name;
							DirectoryEntry objDom = new DirectoryEntry();
							objDom.Path = "WinNT://" + objEntry.Name;
							foreach (DirectoryEntry objComp in objDom.Children)
							{
								if (!blnSearch) { objComp.Dispose(); break; }
								switch (objComp.SchemaClassName)
								{
									case "Computer":
										
										strComputer = objComp.Name;
										strIP = GetIPAddress(strComputer);
										
										// Computers whose name does not resolve come back as an
										// empty string from GetIPAddress and are left out of the
										// list.
										if (strIP != "")
										{
											addDelegate objAdd = new addDelegate(AddItem);
											if (!(this == null))
											{
												this.Invoke(objAdd, this.lvwComputers, strComputer, strIP, strDomain);
											}
										}
										break;
									default:
										break;
								}
								objComp.Dispose();
							}
							objDom.Dispose();
							break;
						default:
							break;
					}
					objEntry.Dispose();
				}
				objRoot.Dispose();
				objRoot = null;
				enControls EnCont = new enControls(EnableControls);
				// Next and select-all are enabled only when the search found at least one
				// computer; otherwise they keep their earlier state.
				if (!(this == null) & (lvwComputers.Items.Count > 0))
				{
					this.Invoke(EnCont);
				}
			}
			catch (System.Threading.ThreadAbortException ex)
			{
				comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				return ;
			}
			catch (Exception ex)
			{
				comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				// The warning is shown only while the shared form reference exists and its handle
				// is not -1.
				if (comn.config.g_frmSecond != null && comn.config.g_frmSecond.Handle.ToInt32() != -1) MessageBox.Show("Error While Browsing Network computers...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
			finally
			{
				blnSearch = true;
				if (objRoot != null) objRoot.Dispose();
				// After Cancel was clicked the indicator is left as it is, because the form is
				// being closed.
				if (!(this == null) && !blnCancel)
				{
					this.Invoke(delinVis);
				}
			}
		}
		/// <summary>
		/// Called on the UI thread by FillList through Invoke; adds an unchecked row with name, IP
		/// and domain, using image 0.
		/// </summary>
		private void AddItem(ref ListView lvw, string strComputer, string strIP, string strDomain)
		{
			ListViewItem objItem = null;
			objItem = lvw.Items.Add(strComputer, 0);
			objItem.SubItems.Add(strIP);
			objItem.SubItems.Add(strDomain);
			// Past 11 rows the Domain column is narrowed from 216 to 199.
			if (lvwComputers.Items.Count > 11)
			{
				lvwComputers.Columns[2].Width = m_cINTADJUSTEDCOLUMNWIDTH;
			}
		}
		/// <summary>
		/// Used for names typed by hand: the row is checked, inserted at the top and scrolled into
		/// view; the IP and domain values passed in are not used, so those columns stay empty.
		/// </summary>
		private void AddItem2(ref ListView lvw, string strComputer, string strIP, string strDomain)
		{
			ListViewItem objItem = new ListViewItem(strComputer,0);
			objItem.Checked = true;
			lvw.Items.Insert(0, objItem);
			objItem.EnsureVisible();
		}
		
		//This procedure calls when the operation of browsing of computers is completed
		private void EnableControls()
		{
			picLoading.Visible = false;
			btnNext.Enabled = true;
			chkAll.Enabled = true;
		}
		//this function gets the IP Address of a computer by its name, Exceptions are ignored
		private string GetIPAddress(string CompName)
		{
            System.Net.IPAddress ipAddress = null;
			string strIP = "";
            int iErrorCode = 0;
			try
			{
                ipAddress = comn.func.getIPv4(System.Net.Dns.GetHostEntry(CompName));
                if ((ipAddress != null))
                {
                    strIP = ipAddress.ToString();
                }

			}
			catch (Exception ex)
            {
                iErrorCode = System.Runtime.InteropServices.Marshal.GetHRForException(ex);
                // Failures with HRESULT -2147467259 are not logged; all other failures are logged
                // with the computer name.
                if (iErrorCode != -2147467259)
                    comn.clsLogToFile.WriteFile(iErrorCode + ": " + ex.Message + ": " + CompName, comn.clsLogToFile.LOGTYPE.bcLogError, true);
			}
			finally
			{
                ipAddress = null;
			}
			return strIP;
		}
		/// <summary>
		/// Left empty on purpose: the bulk check is done in the KeyUp and MouseUp handlers instead.
		/// lvwComputers_ItemCheck sets Checked in code, and handling it here would then uncheck
		/// every row.
		/// </summary>
		private void chkAll_CheckedChanged(System.Object sender, System.EventArgs e)
		{
		}
		/// <summary>
		/// Case-insensitive lookup by display name, used to reject duplicates. For example, "pc01"
		/// matches an existing "PC01". Returns null when no row matches.
		/// </summary>
		private ListViewItem CompListItem(string strComputer)
		{
			try
			{
				foreach (ListViewItem itmX in this.lvwComputers.Items)
				{
					if (itmX.Text.ToUpper() == strComputer.ToUpper())
					{
						return itmX;
					}
				}
				return null;
			}
			catch (Exception ex)
			{
				comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				throw ex;
			}
		}

#endregion

#region Button Events

		//This Search option operates by on Thread
		public void btnSearch_Click(System.Object sender, System.EventArgs e)
		{
			try
			{
				// Each new search starts with the Domain column at its normal width, because the
				// list is cleared first.
				this.lvwComputers.Columns[2].Width = m_cINTNormalCOLUMNWIDTH;
				// Aborts any search still running before a new thread is started, so only one
				// FillList writes to the list at a time.
				if (fillThread != null && fillThread.IsAlive)
				{
					fillThread.Abort();
					fillThread = null;
				}
				fillThread = new Thread(new ThreadStart(FillList));
				fillThread.Start();

			}
			catch (Exception ex)
			{
				comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
			}
		}
		/// <summary>
		/// Sets only the stop flag; the worker finishes its current directory call and then leaves
		/// its loops.
		/// </summary>
		private void lblCancel_Click(System.Object sender, System.EventArgs e)
		{
			blnSearch = false;
			this.lblCancel.Visible = false;
			this.picLoading.Visible = false;
			System.Windows.Forms.Application.DoEvents();
		}
		/// <summary>
		/// Runs on the UI thread through Invoke: shows the cancel link and the indicator, and
		/// disables Back while a search runs.
		/// </summary>
		private static void makeVis()
		{
			comn.config.g_frmSecond.lblCancel.Visible = true;
			comn.config.g_frmSecond.picLoading.Visible = true;
			comn.config.g_frmSecond.btnBack.Enabled = false;


		}
		private static void makeInVis()
		{
			comn.config.g_frmSecond.lblCancel.Visible = false;
			comn.config.g_frmSecond.picLoading.Visible = false;
			comn.config.g_frmSecond.btnBack.Enabled = true;

		}
		/// <summary>
		/// When the shared form's DialogResult is Retry the reference is dropped; otherwise the
		/// search indicator is hidden on that form's thread.
		/// </summary>
		private static void backForm()
		{
			try
			{
				if (comn.config.g_frmSecond != null)
				{
					if (comn.config.g_frmSecond.Handle.ToInt32() != -1)
					{
						if (comn.config.g_frmSecond.DialogResult == System.Windows.Forms.DialogResult.Retry)
						{
							comn.config.g_frmSecond = null;
						}
						else
						{
                            comn.config.g_frmSecond.Invoke(delinVis);
						}
					}
				}
			}
			catch (Exception ex)
			{
				comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
			}
		}
		private static void Clear()
		{
			comn.config.g_frmSecond.lvwComputers.Items.Clear();
		}
		//used to add a computer manually by user...
		private void btnAdd_Click(object sender, EventArgs e)
		{
			string strDomain = null;
			string strComputer = null;
			string strIP = null;
			ListViewItem objItem = null;
			try
			{
				// Blank or whitespace-only input is ignored; the finally block still clears the
				// text box.
				if (txtComputername.Text.Trim() != "")
				{
					strComputer = txtComputername.Text.Trim();
					strDomain = "";
					strIP = "";
					// Duplicates are refused with a warning and focus goes back to the text box;
					// the return still runs the finally block, which clears the box.
					objItem = CompListItem(strComputer);
					if (objItem == null)
					{
						addDelegate objAdd = new addDelegate(AddItem2);
						if (!(this == null))
						{
							this.Invoke(objAdd, this.lvwComputers, strComputer, strDomain, strIP);
						}
						// A lower threshold than AddItem's 11 rows is used here before the Domain
						// column is narrowed.
						if (lvwComputers.Items.Count > 6)
						{
							lvwComputers.Columns[2].Width = m_cINTADJUSTEDCOLUMNWIDTH;
						}
						enControls EnCont = new enControls(EnableControls);
						if (!(this == null))
						{
							this.Invoke(EnCont);
						}
					}
					else
					{
						MessageBox.Show("'" + strComputer + "' is already existing in the list...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
						txtComputername.Focus();
						return;
					}
				}
			}
			catch (Exception ex)
			{
				txtComputername.Clear();
				comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Stop);
			}
			finally
			{
				txtComputername.Clear();
			}
		}
		//Used to import a text file with computer Names...
		private void btnImport_Click(object sender, EventArgs e)
		{
			try
			{
				// Each non-blank line gives one name, and the file is read until ReadLine returns
				// null.
				OFD.Filter = "Text Files|*.txt";
				OFD.Title = "Select a Text File";
				if (OFD.ShowDialog() == DialogResult.OK)
				{
					picLoading.Visible = true;
					string strReadLine = null;
					StreamReader sr = new StreamReader(OFD.FileName);
					ListViewItem objItem = default(ListViewItem);
					ListViewItem objExists = default(ListViewItem);
					while (true)
					{
						strReadLine = sr.ReadLine();
						if ((strReadLine != null) && strReadLine.Trim() != "")
						{
							// Lines longer than 20 characters are cut to their first 19 characters
							// before the separator is looked for.
							strReadLine = strReadLine.TrimStart();
							if (strReadLine.Length > 20)
							{
								strReadLine = strReadLine.Substring(0, 19);
							}
							// The name ends at the first space or comma, whichever comes first.
							// For example, "SRV 2,x" has a space at 3 and a comma at 5, giving
							// "SRV", and "PC01,office" gives "PC01".
							int intSpretor = strReadLine.IndexOf(" ");
							int intSpretor2 = strReadLine.IndexOf(",");
							if ((intSpretor != -1) && (intSpretor2 != -1))
							{
								if (intSpretor < intSpretor2)
								{
									strReadLine = strReadLine.Substring(0, intSpretor);
								}
								else
								{
									strReadLine = strReadLine.Substring(0, intSpretor2);
								}
							}
							else if (intSpretor != -1)
							{
								strReadLine = strReadLine.Substring(0, intSpretor);
							}
							else if (intSpretor2 != -1)
							{
								strReadLine = strReadLine.Substring(0, intSpretor2);
							}
							// A name with an apostrophe after its first character is skipped; a
							// non-empty name without one is added unless CompListItem finds it
							// already in the list.
							if (strReadLine.Length > 0 && strReadLine.IndexOf("'") <= 0)
							{
								objExists = CompListItem(strReadLine);
								if (objExists == null)
								{
									// Imported rows are selected but not checked, and their IP and
									// domain columns stay empty.
									objItem = new ListViewItem(strReadLine, 0);
									lvwComputers.Items.Add(objItem);
									objItem.Selected = true;
								}
							}
						}
						if (strReadLine == null)
							break;
					}
					sr.Close();
					sr = null;
					enControls EnCont = new enControls(EnableControls);
					if (!(this == null))
					{
						this.Invoke(EnCont);
					}
					if (lvwComputers.Items.Count > 6)
					{
						lvwComputers.Columns[2].Width = m_cINTADJUSTEDCOLUMNWIDTH;
					}
					picLoading.Visible = false;
					string strMsg = null;
					strMsg = "Successfully imported Computer List";
					MessageBox.Show(strMsg, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
				}
			}
			catch (Exception ex)
			{
				comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
			finally
			{
				if (picLoading.Visible)
				{
					picLoading.Visible = false;
				}
			}
		}
		private void txtComputername_KeyPress(object sender, KeyPressEventArgs e)
		{
			// Enter (character 13) acts as the Add button and is swallowed, so it does not beep or
			// reach the box.
			if (e.KeyChar == Convert.ToChar(13))
			{
				e.Handled = true;
				btnAdd_Click(sender, new EventArgs());
			}
			else
			{
				// Only letters, digits, '.', '-', '_' and control keys such as Backspace can be
				// typed; all other keys are discarded.
				if (char.IsLetterOrDigit(e.KeyChar) || e.KeyChar == Convert.ToChar(46) || e.KeyChar == Convert.ToChar(45) || e.KeyChar == Convert.ToChar(95) || char.IsControl(e.KeyChar))
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}
		/// <summary>
		/// KeyPreview is on, so Escape reaches this handler whichever control has focus.
		/// </summary>
		private void frmInstSecond_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Escape)
			{
				btnCancel_Click(sender, e);
			}
		}
		private void lblDescription_Click(object sender, EventArgs e)
		{
		}

		private void chkAll_KeyUp(object sender, KeyEventArgs e)
		{
			try
			{
				// Key value 9 (Tab) is ignored, so tabbing onto or away from the box does not
				// re-apply its state to every row.
				if (e.KeyValue != 9 && lvwComputers.Items.Count > 0)
				{
					// Every row is set to the box's state, and the choice is kept in comn.config
					// so that Load can restore it.
					if (chkAll.Checked)
					{
						comn.config.g_blnSelectAll = true;
						foreach (ListViewItem lst in lvwComputers.Items)
						{
							lst.Checked = true;
						}
					}
					else
					{
						comn.config.g_blnSelectAll = false;
						foreach (ListViewItem lst in lvwComputers.Items)
						{
							lst.Checked = false;
						}
					}
				}
			}
			catch (Exception ex)
			{
				comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
		}

		private void chkAll_MouseUp(object sender, MouseEventArgs e)
		{
			try
			{
				if (lvwComputers.Items.Count > 0)
				{
					if (chkAll.Checked)
					{
						comn.config.g_blnSelectAll = true;
						foreach (ListViewItem lst in lvwComputers.Items)
						{
							lst.Checked = true;
						}
					}
					else
					{
						comn.config.g_blnSelectAll = false;
						foreach (ListViewItem lst in lvwComputers.Items)
						{
							lst.Checked = false;
						}
					}
				}
			}
			catch (Exception ex)
			{
				comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
		}

		/// <summary>
		/// Unchecking any single row clears select-all. This does not uncheck the other rows,
		/// because the bulk change runs only on key and mouse input.
		/// </summary>
		private void lvwComputers_ItemCheck(object sender, ItemCheckEventArgs e)
        {
			if (e.NewValue == CheckState.Unchecked)
            {
				chkAll.Checked = false;
			}
		}
		private void btnBack_Click(object sender, EventArgs e)
		{
			try
			{
				// A search that is still alive is aborted; in either case the finally block
				// returns Retry to the caller.
				if (fillThread != null && fillThread.IsAlive)
				{
					fillThread.Abort();
				}
			}
			catch (System.Threading.ThreadAbortException ex)
			{
				comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
			}
			finally
			{
				this.DialogResult = System.Windows.Forms.DialogResult.Retry;
			}
		}

		private void btnNext_Click(object sender, EventArgs e)
		{
			try
			{
				// Requires at least one checked row before moving on.
				if (this.lvwComputers.CheckedItems.Count <= 0)
				{
					MessageBox.Show("Please select at least one computer to continue the installation...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
					return;
				}
				// Hands on the checked rows and a collection bound to this list view; Load reads
				// the collection again when the user comes back to this step.
				comn.config.g_chkdItems = this.lvwComputers.CheckedItems;
				comn.config.g_lvwCollection = new ListView.ListViewItemCollection(this.lvwComputers);
				this.DialogResult = System.Windows.Forms.DialogResult.OK;
			}
			catch (Exception ex)
			{
				comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
		}

		private void btnCancel_Click(object sender, EventArgs e)
		{
			// Set before the confirmation is shown, so a FillList finishing meanwhile leaves the
			// indicator alone.
			blnCancel = true;
			if (MessageBox.Show("Are you sure you want to cancel the installation?", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.No)
			{
				blnCancel = false;
				return;
			}
			try
			{
				if (this.fillThread != null && this.fillThread.IsAlive)
				{
					fillThread.Abort();
				}
			}
			catch (ThreadAbortException)
			{
				if (this.lvwComputers.CheckedItems.Count <= 0)
				{
					MessageBox.Show("Please select at least one computer to continue the installation...!", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
					return;
				}
				comn.config.g_chkdItems = this.lvwComputers.CheckedItems;
				comn.config.g_lvwCollection = new ListView.ListViewItemCollection(this.lvwComputers);
				this.DialogResult = System.Windows.Forms.DialogResult.OK;
			}
			// Reached after a confirmed cancel; it closes the modal form with Cancel.
			DialogResult = System.Windows.Forms.DialogResult.Cancel;
		}

#endregion


	}

}
