/*
 * Shows and edits the properties of one tree item. A group shows its name and child count; a
 * computer or user shows alias, name, group, IP address and statuses. GroupToShow picks one of two
 * overlapping group boxes, and the caller fills the fields, including the Tag identifiers, through
 * the properties. Load relabels the form for user mode and sets edit rights. Editing a name
 * enables Apply, and btnApply_Click validates the trimmed name, renames through the bcNode,
 * updates the browse tree and records success in m_blnResult, which the closing handlers turn into
 * DialogResult.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.Windows.Forms;
using BrowseControl.cls;

namespace BrowseControl
{
	public partial class frmProperties : System.Windows.Forms.Form
	{
		/// <summary>
		/// Set true only after a rename succeeds, and never reset afterwards. The closing handlers
		/// map it to DialogResult.OK, otherwise Cancel, so a later failed Apply still closes with
		/// OK.
		/// </summary>
		private bool m_blnResult;

		public frmProperties()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

		/// <summary>
		/// Performs the length check and the group or computer rename for btnApply_Click; one
		/// instance per dialog.
		/// </summary>
		private cls.bcNode m_objNode = new cls.bcNode();

		private void frmProperties_Load(object sender, System.EventArgs e)
		{
			// Text assigned through the properties fires TextChanged, which enables Apply.
			// Disabling it here means only edits made after loading count as unapplied changes.
			btnApply.Enabled = false;
			// Mode 1 relabels the computer box for users and leaves the alias read-only as
			// designed. Any other mode turns the alias into an editable, bordered white field.
			if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
			{
				lblAlias.Text = "User";
				lblSys.Text = "System(s)";
				lblIP.Text = "IPAddress(s)";
				lblConnectionStatus.Text = "Login Status";
				lblProperties.Text = "Properties of the Group/User.";
				systemProperties.Text = "User Properties";
			}
			else
			{
				txtAlias.BorderStyle = BorderStyle.Fixed3D;
				txtAlias.ReadOnly = false;
				txtAlias.BackColor = System.Drawing.Color.White;
			}
			// For role 1, operation 0 decides editing. If it is refused, both name boxes become
			// read-only; if it is allowed, they are re-enabled only in mode 0, so mode 1 keeps the
			// alias read-only.
			if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
			{ 
				operations op = new operations();
				if (!(op.allowOperation(comn.config.g_INTOPERATOR,(int)cls.operations.OPERATIONS.OP_MODIFY)))
				{
					txtAlias.ReadOnly=true;
					txtGroup.ReadOnly=true;
				}
				else if (comn.config.g_INTBCMODE == 0)
				{
					txtAlias.ReadOnly=false;
					txtGroup.ReadOnly=false;
				}
				op = null;
			}
		}

		

		public string GroupName
		{
			get { return txtGroup.Text; }
			set { txtGroup.Text = value; }

		}

		public string TagName
		{
			// Holds the group identifier passed to editGroupName. It must be set before Apply
			// runs, since ToString on a null Tag throws.
			get { return txtGroup.Tag.ToString(); }
			set { txtGroup.Tag = value; }
		}

		public string childSystemno
		{
			get { return txtChildNo.Text; }
			set { txtChildNo.Text = value; }
		}
	
		/// <summary>
		/// Only one box is visible at a time, and btnApply_Click validates whichever one is
		/// visible, so this must be called before the user can apply.
		/// </summary>
		public void GroupToShow(bool Groupshow)
		{
			try
			{
				if (Groupshow)
				{
					systemProperties.Hide();
					groupProperties.Show();
				}
				else
				{
					groupProperties.Hide();
					systemProperties.Show();
				}
			}
			catch (Exception ex)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				throw ex;
			}
		}

		public string SystemAlias
		{
			get { return txtAlias.Text; }
			set { txtAlias.Text = value; }
		}

		public string SystemName
		{
			get { return txtSystem.Text; }
			set 
			{ 
				txtSystem.Text = value;
				toolComputerNames.SetToolTip(txtSystem, value);
			}
		}
		public string SystemTag
		{
			// Holds the computer identifier passed to editSystemName. It must be set before Apply
			// runs, since ToString on a null Tag throws.
			get { return txtSystem.Tag.ToString(); }
			set { txtSystem.Tag = value; }
		}

		public string IPaddress
		{
			get { return txtIPAddress.Text; }
			set 
			{
				txtIPAddress.Text = value;	
				toolIPaddress.SetToolTip(txtIPAddress, value);
			}
		}
		public string ConnectionStat
		{
			get { return txtConnection.Text; }
			set { txtConnection.Text = value; }
		}

		public string InternetStat
		{
			get { return txtInternet.Text; }
			set { txtInternet.Text = value; }
		}

		public string GroupNameVal
		{
			get { return txtGroupVal.Text; }
			set { txtGroupVal.Text = value; }
		}
		private void btnClose_Click(object sender, System.EventArgs e)
		{
			// Pending changes are applied first. Apply disables itself only on success, so after a
			// failed check the button stays enabled and the dialog stays open for correction.
			if (btnApply.Enabled)
			{
				btnApply_Click(sender, e);
			}

			if(!btnApply.Enabled)
				Close();
		}

		private void frmProperties_FormClosed(object sender, System.Windows.Forms.FormClosedEventArgs e)
		{
			// The final result always follows m_blnResult, whatever FormClosing set earlier.
			if (m_blnResult)
			{
				DialogResult = DialogResult.OK;
			}
			else
			{
				DialogResult = DialogResult.Cancel;
			}

			comn.config.g_frmProp = null;
		}

		private void txtGroup_TextChanged(object sender, System.EventArgs e)
		{
			btnApply.Enabled = true;
		}

		private void btnApply_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Checks run in order: empty after trimming, forbidden characters from
				// g_anyOfGroup, label length, then the rename itself, whose false result is
				// reported as a duplicate name. Each failure returns with Apply still enabled. For
				// example, "  Lab " is validated and saved as "Lab".
				if (groupProperties.Visible)
				{
					if (txtGroup.Text.Trim().Length == 0)
					{
						MessageBox.Show("Please enter a valid group/computer name...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
						txtGroup.Focus();
						return;
					}

					if (txtGroup.Text.IndexOfAny(comn.config.g_anyOfGroup) != -1)
					{
						MessageBox.Show("Group name contains characters which are not allowed...! Characters which are not allowed include `~!@%^&*\\|;:'<.>/?,\"", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
						txtGroup.Focus();
						return;
					}

					if (!(m_objNode.checkLabelLength(txtGroup.Text.Trim())))
					{
						MessageBox.Show("The group/computer name should be less than 30 characters...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
						txtGroup.SelectAll();
						return;
					}
					if (!(m_objNode.editGroupName(txtGroup.Text.Trim(), txtGroup.Tag.ToString())))
					{
						MessageBox.Show("The specified group is already existing...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
						txtGroup.SelectAll();
						return;
					}
					// On success Apply is disabled, so closing needs no prompt. The result is
					// recorded before the trimmed name is pushed to the browse tree.
					btnApply.Enabled = false;
					m_blnResult = true;
					frmBrowseControl.editItemName(txtGroup.Text.Trim());
					btnClose.Focus();
				}
				else if (systemProperties.Visible)
				{
					if (txtAlias.Text.Trim().Length == 0)
					{
						MessageBox.Show("Please enter a valid group/computer name...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
						txtAlias.Focus();
						return;
					}

					if (txtAlias.Text.IndexOfAny(comn.config.g_anyOfGroup) != -1)
					{
						MessageBox.Show("Computer name contains characters which are not allowed...! Characters which are not allowed include `~!@%^&*\\|;:'<.>/?,\"", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
						txtAlias.Focus();
						return;
					}

					if (!(m_objNode.checkLabelLength(txtAlias.Text.Trim())))
					{
						MessageBox.Show("The group/computer name should be less than 30 characters...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
						txtAlias.SelectAll();
						return;
					}
					// Uses the same checks as the group branch but is keyed by the computer's Tag.
					// A duplicate does not return; the else keeps the success steps from running.
					if (!(m_objNode.editSystemName(txtAlias.Text.Trim(), txtSystem.Tag.ToString())))
					{
						MessageBox.Show("The specified computer is already existing...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
						txtAlias.SelectAll();
					}
					else
					{
						btnApply.Enabled = false;
						m_blnResult = true;
						frmBrowseControl.editItemName(txtAlias.Text.Trim());
						btnClose.Focus();
					}
				}
			}
			catch (Exception ex)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				// This HRESULT is treated as the item having been removed elsewhere, so the dialog
				// closes after telling the user. Any other error is shown with its HRESULT and the
				// dialog stays open.
				if (Marshal.GetHRForException(ex) == -2147467262)
				{
					MessageBox.Show("The group/computer you are trying to access is removed...! Please refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information);
					Close();
				}
				else
				{
					MessageBox.Show(Marshal.GetHRForException(ex) + ": " + ex.Message,comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
		
		}

		private void frmProperties_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			try
			{
				// Unapplied changes trigger a Yes/No prompt: No cancels the close, Yes discards
				// the changes with Cancel. Every close path goes through here, including Escape,
				// Cancel and a failed Apply's HRESULT close.
				if (btnApply.Enabled)
				{
					DialogResult result = MessageBox.Show("Are you sure you want to quit without applying the changes?", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
					if (result == DialogResult.No)
					{
						e.Cancel = true;
					}
					else
					{
						DialogResult = DialogResult.Cancel;
					}
				}
				else if (m_blnResult)
				{
					DialogResult = DialogResult.OK;
				}
				else
				{
					DialogResult = DialogResult.Cancel;
				}
			}
			catch (Exception ex)
			{
				comn.clsLogToFile.WriteFile( Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(Marshal.GetHRForException(ex) + ": " + ex.Message,comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void frmProperties_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			// KeyPreview is on, so Escape reaches the form from any control and still passes
			// through the FormClosing prompt.
			if (e.KeyCode == Keys.Escape)
			{
				Close();
			}
		}

		private void txtGroup_KeyPress(object sender, KeyPressEventArgs e)
		{
			EventArgs e1 = null;
			try
			{
				// Enter runs Apply instead of being typed; btnApply_Click never reads its
				// EventArgs, so null is passed. A typed apostrophe is dropped, though pasted text
				// is still checked by Apply.
				if (e.KeyChar=='\r')
				{
					e.Handled=true;
					btnApply_Click(sender, e1);
				}
				else if(e.KeyChar.ToString()=="'")
				{
					e.Handled=true;
				}
			}
			catch (Exception ex)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(Marshal.GetHRForException(ex) + ": " + ex.Message,comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void txtGroup_KeyDown(object sender, KeyEventArgs e)
		{
			// Ctrl+A selects the whole name, and marking the key handled stops further processing
			// of it.
			if (e.Control && e.KeyCode == Keys.A)
			{
				e.Handled=true;
				txtGroup.SelectAll();
			}
		}

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			Close();
		}

		private void txtSystem_MouseHover(object sender, System.EventArgs e)
		{
		}

		#region System.properties Code
	
		/// <summary>
		/// Any alias edit, even one back to the original text, enables Apply and therefore the
		/// unsaved-changes prompt on close.
		/// </summary>
		private void txtAlias_TextChanged(object sender, System.EventArgs e)
		{
			btnApply.Enabled = true;
		}

		private void txtAlias_KeyPress(object sender, KeyPressEventArgs e)
		{
			EventArgs e1 = null;
			try
			{
				// Handles Enter and the apostrophe as txtGroup_KeyPress does, so Enter applies
				// whichever box is visible.
				if (e.KeyChar=='\r')
				{
					e.Handled=true;
					btnApply_Click(sender, e1);
				}
				else if(e.KeyChar.ToString()=="'")
				{
					e.Handled=true;
				}
			}
			catch (Exception ex)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(Marshal.GetHRForException(ex) + ": " + ex.Message,comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void txtAlias_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.Control && e.KeyCode == Keys.A)
			{
				e.Handled=true;
				txtAlias.SelectAll();
			}
		}

		#endregion
	}
}
