using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace BrowseControl
{
	partial class frmBrowseControl
	{
		#region Windows Form Designer generated code

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null)) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#endregion
		
		private void tvwBC_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			try {
				//-- context menu
				//-----------------------------
				if (e.KeyCode == Keys.Apps) {
					if (tvwBC.SelectedNode == null) {
						tvwBC.ContextMenuStrip = cmnuLvw;
					}else if (comn.config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR & tvwBC.SelectedNode == tvwBC.Nodes[0]) {
						tvwBC.ContextMenuStrip = null;
						inactiveMenuToolbar();
					} else {
						cmnuContext.Show(tvwBC, new Point(tvwBC.SelectedNode.Bounds.Location.X + tvwBC.SelectedNode.Bounds.Width, tvwBC.SelectedNode.Bounds.Location.Y));
						tvwBC.ContextMenuStrip = null;
					}
				}
				//-----------------------------
				
			} catch (Exception ex) {

				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				if(Marshal.GetHRForException(ex) == -2147467262) {
					MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
					menuRefresh();
				} else {
					MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
				
			} finally {
				try {
					showMenuItems("mnuFile");
					showMenuItems("mnuTools");
					showToolbarItems();
				} catch (Exception ex) {
					comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
					MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
		}
		
		void mnuTreeFind_Click(object sender, EventArgs e)
		{
			try {

				getFind();

			} catch (Exception ex) {
				
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
		
		void toolFind_Click(object sender, EventArgs e)
		{
			try {

				getFind();

			} catch (Exception ex) {
				
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
		
		void mnuToolsShtSch_Click(object sender, EventArgs e)
		{
			mnuShtSch_Click(sender, e);
		}
		
		void mnuShtSch_Click(object sender, EventArgs e)
		{
			try {

				getShtScheduler();
				
			} catch (Exception ex) {
				
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				
				if(Marshal.GetHRForException(ex) == -2147467262) {
					MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
					menuRefresh();
				} else {
					MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
		}
		
		void mnuAdv_DropDownOpening(object sender, EventArgs e)
		{
			try {
				
				showMenuItems("mnuAdv");
				
			} catch (Exception ex) {
				
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
		
		void toolShtSch_Click(object sender, EventArgs e)
		{
			try {
				
				getShtScheduler();
				
			} catch (Exception ex) {
				
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				
				if(Marshal.GetHRForException(ex) == -2147467262) {
					MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
					menuRefresh();
				} else {
					MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
		}
		
		void mnuTools_Click(object sender, EventArgs e)
		{
			
		}
	}
}
