/*
 * Collects one username and password for the remote install and reports the user's choice to the
 * caller through DialogResult: Retry for Back, OK for Finish, and Cancel after a confirmation.
 * Finish, and Enter in either text box, run one handler that trims both fields, refuses empty
 * ones, and writes the credentials onto every ListViewItem in the shared comn.config.g_chkdItems
 * collection. Because KeyPreview is on, Escape anywhere on the form takes the same confirmed
 * cancel path. Each handler logs any exception with its HRESULT and stack trace, then shows the
 * message.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;

namespace BrowseControl
{
	public partial class frmInstThird : System.Windows.Forms.Form
	{
		//Form overrides dispose to clean up the component list.
		protected override void Dispose(bool disposing)
		{
			// Designer components are released only on an explicit Dispose, not when called from a
			// finalizer.
			if (disposing)
			{
				if ((components != null))
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		//Required by the Windows Form Designer
		private System.ComponentModel.IContainer components;

		internal System.Windows.Forms.GroupBox grpHeader;
		internal System.Windows.Forms.Label lblHeader;
		internal System.Windows.Forms.GroupBox GBOptional;
		internal System.Windows.Forms.Label lblInformation;
		internal System.Windows.Forms.TextBox txtDomainPassword;
		internal System.Windows.Forms.TextBox txtDomainUser;
		internal System.Windows.Forms.Label lblDomainPassword;
		internal System.Windows.Forms.Label lblDomainUser;
		internal System.Windows.Forms.GroupBox grpFooter;
		internal System.Windows.Forms.Button btnCancel;
		internal System.Windows.Forms.Button btnNext;
		internal System.Windows.Forms.Button btnBack;
		public frmInstThird()
		{
			//This call is required by the Windows Form Designer.
			InitializeComponent();
		}

		private void frmInstThird_Load(object sender, System.EventArgs e)
		{
		}

		private void btnBack_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Setting DialogResult closes a modal form, so the caller sees Retry and can tell
				// Back apart from Finish and Cancel.
				this.DialogResult = System.Windows.Forms.DialogResult.Retry;
			}
			catch (Exception ex)
			{
				// The log line is the HRESULT, a colon, the message, a newline and the stack
				// trace.
				comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
			}
		}

		private void btnNext_Click(object sender, System.EventArgs e)
		{
			try
			{
				string strUser = null;
				string strPassword = null;
				strUser = this.txtDomainUser.Text.Trim();
				// Trimming also applies to the password, so "  abc " is stored as "abc" and a
				// password made only of spaces counts as empty.
				strPassword = this.txtDomainPassword.Text.Trim();
				// The username is checked first; each failed check returns with the form still
				// open and no item changed.
				if (strUser == "")
				{
					System.Windows.Forms.MessageBox.Show("Please enter the Username...!", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
					return;
				}
				if (strPassword == "")
				{
					System.Windows.Forms.MessageBox.Show("Please enter the password...!", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
					return;
				}
				// Every checked computer gets the same pair, with the username in Name and the
				// password in Tag, replacing whatever those properties held before.
				foreach (System.Windows.Forms.ListViewItem itmLst in comn.config.g_chkdItems)
				{
					itmLst.Name = strUser;
					itmLst.Tag = strPassword;
				}
				this.DialogResult = System.Windows.Forms.DialogResult.OK;
			}
			catch (Exception ex)
			{
				comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
			}
		}

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Answering No keeps the form open with its DialogResult unchanged.
				if (System.Windows.Forms.MessageBox.Show("Are you sure you want to cancel the installation?", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.No)
				{
					return;
				}
				this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			}
			catch (Exception ex)
			{
				comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
			}
		}

		private void txtDomainUser_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			// Handled stops the Enter character from being processed further by the text box
			// before Finish is run.
			if (e.KeyChar == (char)13)
			{
				e.Handled = true;
				this.btnNext_Click(sender, new EventArgs());
			}
		}

		private void txtDomainPassword_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			if (e.KeyChar == (char)13)
			{
				e.Handled = true;
				this.btnNext_Click(sender, new EventArgs());
			}
		}

		private void txtDomain_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			if (e.KeyChar == (char)13)
			{
				e.Handled = true;
				this.btnNext_Click(sender, new EventArgs());
			}
		}

		private void frmInstThird_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			// Escape still reaches the confirmation prompt, so a stray key press cannot cancel the
			// installation on its own.
			if (e.KeyCode == Keys.Escape)
			{
				btnCancel_Click(sender, e);
			}
		}
	}
}
