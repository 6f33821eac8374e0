/*
 * Event handlers for the console's main form that pass Help, Tools, File and context menu events,
 * and focus changes in the tree and list views, to helper methods of the form and of comn.func.
 * Most handlers wrap their call in the same try/catch. That catch writes the exception's HRESULT,
 * message and stack trace to the log as an error, then shows the message in a box titled with the
 * shared config title. An error in those handlers therefore ends at the message box and the form
 * keeps running. Entering the tree view is the one place that inspects the HRESULT and refreshes
 * the console.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Diagnostics;
using System.Runtime.InteropServices;
namespace BrowseControl
{
	public partial class frmBrowseControl : System.Windows.Forms.Form
	{
		/// <summary>
		/// The user guide menu entry shares getHelp with the toolbar Help button below, so both
		/// fail and report in the same way.
		/// </summary>
		private void mnuHelpUserGuide_Click(Object eventSender, System.EventArgs eventArgs)
		{
			
			try
			{
				getHelp();
			}
			catch (System.Exception excep)
			{
				// The log text is the HRESULT as a signed decimal, a colon and the message, with
				// the stack trace on the next line.
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep).ToString() + ": " + excep.Message + Environment.NewLine + excep.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(excep.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
		
		/// <summary>
		/// All licensing work is done by comn.func.getLicense; this handler adds only the shared
		/// logging and message box.
		/// </summary>
		private void mnuHelpReg_Click(Object eventSender, System.EventArgs eventArgs)
		{
			
			try
			{
				comn.func.getLicense();
			}
			catch (System.Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep).ToString() + ": " + excep.Message + Environment.NewLine + excep.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(excep.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
		
		/// <summary>
		/// The online, pricing and FAQ entries differ only in the page address they pass to
		/// getAppBC.
		/// </summary>
		private void mnuHelpBCOnline_Click(Object eventSender, System.EventArgs eventArgs)
		{
			
			try
			{
				getAppBC("http://www.vendor.example");
			}
			catch (System.Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep).ToString() + ": " + excep.Message + Environment.NewLine + excep.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(excep.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
		
		private void mnuHelpPricing_Click(Object eventSender, System.EventArgs eventArgs)
		{
			
			try
			{
				getAppBC("http://www.vendor.example/order.htm");
			}
			catch (System.Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep).ToString() + ": " + excep.Message + Environment.NewLine + excep.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(excep.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
		
		private void mnuHelpFAQ_Click(Object eventSender, System.EventArgs eventArgs)
		{
			
			try
			{
				getAppBC("http://www.vendor.example/faqs.htm");
			}
			catch (System.Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep).ToString() + ": " + excep.Message + Environment.NewLine + excep.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(excep.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
		
		/// <summary>
		/// Like licensing, the about box comes from comn.func.getAbout rather than from a method of
		/// this form.
		/// </summary>
		private void mnuHelpAbout_Click(Object eventSender, System.EventArgs eventArgs)
		{
			try
			{
				comn.func.getAbout();
			}
			catch (System.Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep).ToString() + ": " + excep.Message + Environment.NewLine + excep.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(excep.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
		
		private void toolHelp_Click(Object eventSender, System.EventArgs eventArgs)
		{
			
			try
			{
				getHelp();
			}
			catch (System.Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep).ToString() + ": " + excep.Message + Environment.NewLine + excep.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(excep.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
		
		/// <summary>
		/// Runs on every repaint of the menu item, so getNodeName is called each time the item is
		/// drawn, not once when the menu opens.
		/// </summary>
		private void mnuToolsName_Paint(Object eventSender, System.Windows.Forms.PaintEventArgs eventArgs)
		{
			try
			{
				getNodeName(mnuToolsName);
			}
			catch (System.Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep).ToString() + ": " + excep.Message + Environment.NewLine + excep.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(excep.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
		
		private void tvwBC_Enter(Object eventSender, System.EventArgs eventArgs)
		{
			try
			{
				// Entering the tree updates the toolbar through showToolbarItems.
				showToolbarItems();
				// Processes queued window messages so the toolbar changes are handled before this
				// handler returns.
				Application.DoEvents();
			}
			catch (System.Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep).ToString() + ": " + excep.Message + Environment.NewLine + excep.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
				// Only this HRESULT is taken to mean that the selected group or computer no longer
				// exists. The user is told, and the whole console is refreshed through
				// menuRefresh; any other error only shows its message.
				if (Marshal.GetHRForException(excep) == -2147467262)
				{

                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", BrowseControl.comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);

                    menuRefresh();
				}
				else
				{
					MessageBox.Show(excep.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
		}
		
		/// <summary>
		/// Does nothing when no item has the focus, such as in an empty list.
		/// </summary>
		private void lvwBC_Enter(Object eventSender, System.EventArgs eventArgs)
		{
			// Make sure the item is selected if it has
			// the focus.
			if (lvwBC.FocusedItem != null)
			{
				lvwBC.FocusedItem.Selected = true;
			}
		}
		
		/// <summary>
		/// showMenuItems learns which menu is opening from the control's name passed as a string,
		/// so renaming the menu control also requires changing this string.
		/// </summary>
		private void cmnuContext_Opening(Object eventSender, System.ComponentModel.CancelEventArgs eventArgs)
		{
			try
			{
				showMenuItems("cmnuContext");
			}
			catch (System.Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep).ToString() + ": " + excep.Message + Environment.NewLine + excep.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(excep.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
		
		private void mnuTools_DropDownOpening(Object eventSender, System.EventArgs eventArgs)
		{
			try
			{
				showMenuItems("mnuTools");
			}
			catch (System.Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep).ToString() + ": " + excep.Message + Environment.NewLine + excep.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(excep.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
		
		/// <summary>
		/// Prepares the File menu through showMenuItems, keyed by its name, just as the Tools and
		/// context menus are prepared above.
		/// </summary>
		private void mnuFile_DropDownOpening(Object eventSender, System.EventArgs eventArgs)
		{
			try
			{
				showMenuItems("mnuFile");
			}
			catch (System.Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep).ToString() + ": " + excep.Message + Environment.NewLine + excep.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(excep.Message, BrowseControl.comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
	}
}
