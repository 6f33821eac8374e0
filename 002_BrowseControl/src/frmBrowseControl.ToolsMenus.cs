/*
 * Turns clicks on the console's menus and toolbar into calls on the form's worker methods, so
 * several controls can share one command: application blocking, scheduling, group settings, client
 * settings and copying each have two or three handlers that reach the same worker. Each handler
 * runs its worker inside a try block, and on any exception it first writes the HRESULT, message
 * and stack trace to the error log through clsLogToFile. The handlers from URL filtering through
 * copying then compare that HRESULT with -2147467262. On a match they warn that the group or
 * computer is gone and call menuRefresh; otherwise they show the exception message. The options,
 * user, remote and help handlers only show the message, and no handler keeps state, so they can
 * run in any order.
 */
using System;
using System.Management;
using System.Windows.Forms;
using System.DirectoryServices;
using System.Runtime.InteropServices;
using System.Diagnostics;
using System.Security.Cryptography;
using BrowseControl.comn;

namespace BrowseControl
{
    public partial class frmBrowseControl : Form
    {
        #region "URL Filter"
        /// <summary>
        /// Only this handler reaches getURLfilter in this file. Its catch block is the pattern that
        /// every handler from here through the copy region repeats line for line, so a change to
        /// how errors are reported has to be made in each of them.
        /// </summary>
        private void mnuURLfilter_Click(object sender, EventArgs e)
        {
            // Everything the worker throws is caught here, so no exception from getURLfilter
            // reaches the Windows Forms event dispatch unless the catch block itself throws.
            try
            {
                 getURLfilter();
            }

            catch (System.Exception ex)
            {
                // Marshal.GetHRForException returns the HRESULT carried by the exception. For an
                // exception with code -2147467262 and message "X", the entry written at the
                // bcLogError level is "-2147467262: X", then a new line, then the stack trace. If
                // WriteFile throws, the message box below is never shown.
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                // The HRESULT is computed again rather than kept from the log line; both calls see
                // the same exception, so they agree. Only that exact value takes the refresh path,
                // and every other code falls to the plain message.
                if ((Marshal.GetHRForException(ex) == -2147467262)) {
                    // MessageBox.Show blocks until the user presses OK, so the refresh below
                    // starts only after the warning has been dismissed.
                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    // menuRefresh runs inside the catch block, so an exception it throws is not
                    // caught by this handler and leaves the click event.
                    menuRefresh();
				} else {
					// Any other failure leaves the console as it is and shows only ex.Message
					// under the shared config.g_cSTRMSGTITLE caption, so the stack trace goes to
					// the log but not to the user.
					MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
            }
        }
        #endregion
		
		#region "Apps Blocker"
        /// <summary>
        /// getAppBlocker is reached from three handlers: this one, mnuApp_Click and toolApp_Click.
        /// They ignore sender and e, so the outcome is the same whichever control raised the click.
        /// </summary>
        private void mnuToolsApp_Click(object sender, EventArgs e)
        {
            try
            {
                getAppBlocker();
            }

            catch (System.Exception ex)
            {
                // The log is written before the HRESULT test, so every failure leaves an entry in
                // the error log, including one for a removed group or computer.
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                // This is the same HRESULT test as in the URL filter handler: a match is treated
                // as a removed group or computer, and the warning is followed by a console
                // refresh.
                if ((Marshal.GetHRForException(ex) == -2147467262)) {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    menuRefresh();
				} else {
					MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
            }
        }

        /// <summary>
        /// This is the second route to getAppBlocker. Its body matches mnuToolsApp_Click, so the
        /// two must be kept in step if the error handling changes.
        /// </summary>
        private void mnuApp_Click(object sender, EventArgs e)
        {
            try
            {
                getAppBlocker();
            }

            catch (System.Exception ex)
            {
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                if ((Marshal.GetHRForException(ex) == -2147467262))
                {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    menuRefresh();
                }
                else
                {
                    MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
        }

        /// <summary>
        /// This is the third route to getAppBlocker, with the same log-then-report order: a failure
        /// in the worker is always logged before anything is shown.
        /// </summary>
        private void toolApp_Click(object sender, EventArgs e)
        {
            try
            {
                getAppBlocker();
            }

            catch (System.Exception ex)
            {
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                if ((Marshal.GetHRForException(ex) == -2147467262))
                {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    menuRefresh();
                }
                else
                {
                    MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
        }
		#endregion
		#region "Apps Scheduler"
		/// <summary>
		/// getAppScheduler has three handlers with identical bodies: this one, mnuAppSCH_Click and
		/// toolAppSCH_Click. All three refresh the console only for the one HRESULT.
		/// </summary>
		private void mnuToolsAppSCH_Click(object sender, EventArgs e)
		{
			try
			{
				 getAppScheduler();
			}
			
			catch(System.Exception ex)
			{
                // Convert.ToString turns the int HRESULT into decimal text, so negative codes are
                // logged with a minus sign, as in -2147467262.
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                if ((Marshal.GetHRForException(ex) == -2147467262)) {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    menuRefresh();
				} else {
					MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
				
			}
		}
		
		/// <summary>
		/// This is the second entry point to getAppScheduler. A failure here is handled exactly as
		/// in mnuToolsAppSCH_Click.
		/// </summary>
		private void mnuAppSCH_Click(object sender, EventArgs e)
		{
			try
			{
				getAppScheduler();
			}
			
			catch(System.Exception ex)
			{
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                if ((Marshal.GetHRForException(ex) == -2147467262)) {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    menuRefresh();
				} else {
					MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
		}

		/// <summary>
		/// This is the third entry point to getAppScheduler, with the same two outcomes: a warning
		/// plus refresh for the one HRESULT, or the raw message for anything else.
		/// </summary>
		private void toolAppSCH_Click(object sender, EventArgs e)
		{
			try
			{
				getAppScheduler();
			}
			
			catch(System.Exception ex)
			{
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                if ((Marshal.GetHRForException(ex) == -2147467262)) {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    menuRefresh();
				} else {
					MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
		}
        #endregion

        #region "Internet Settings"
        /// <summary>
        /// setInternetSettings is called from two handlers, this one and mnuApply_Click, and both
        /// report failures in the same way.
        /// </summary>
        private void mnuToolsApply_Click(object sender, EventArgs e)
        {
            try
            {
                setInternetSettings();
            }

            catch (System.Exception ex)
            {
                // GetHRForException returns a signed int, so the constant is compared in its
                // negative decimal form.
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                if ((Marshal.GetHRForException(ex) == -2147467262)) {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    menuRefresh();
				} else {
					MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
            }
        }

        /// <summary>
        /// This is the second route to setInternetSettings. A removed group or computer triggers
        /// menuRefresh here just as it does from the Tools menu.
        /// </summary>
        private void mnuApply_Click(object sender, EventArgs e)
        {
            try
            {
                setInternetSettings();
            }

            catch (System.Exception ex)
            {
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                if ((Marshal.GetHRForException(ex) == -2147467262)) {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    menuRefresh();
				} else {
					MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}          
        }

        /// <summary>
        /// InheritparentInternetsettings has two entry points, this one and mnuToolsInherit_Click,
        /// and they share the same failure handling.
        /// </summary>
        private void mnuInherit_Click(object sender, EventArgs e)
        {
            try
            {
                InheritparentInternetsettings();
            }

            catch (System.Exception ex)
            {
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                if ((Marshal.GetHRForException(ex) == -2147467262)) {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    menuRefresh();
				} else {
					MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
        }

        /// <summary>
        /// This is the second route to InheritparentInternetsettings. Keep its catch block
        /// identical to mnuInherit_Click so that both report failures alike.
        /// </summary>
        private void mnuToolsInherit_Click(object sender, EventArgs e)
        {
            try
            {
                InheritparentInternetsettings();
            }

            catch (System.Exception ex)
            {
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                if ((Marshal.GetHRForException(ex) == -2147467262)) {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    menuRefresh();
				} else {
					MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
        }

        /// <summary>
        /// clrInternetSettings is called from this handler and from mnuClear_Click. A failure in
        /// either one is logged first and then either refreshes the console or shows the message.
        /// </summary>
        private void mnuToolsClear_Click(object sender, EventArgs e)
        {
            try
            {
                clrInternetSettings();
            }

            catch (System.Exception ex)
            {
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                if ((Marshal.GetHRForException(ex) == -2147467262)) {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    menuRefresh();
				} else {
					MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
        }

        /// <summary>
        /// This is the second route to clrInternetSettings, with the same HRESULT test and the same
        /// refresh after OK.
        /// </summary>
        private void mnuClear_Click(object sender, EventArgs e)
        {
            try
            {
                clrInternetSettings();
            }

            catch (System.Exception ex)
            {
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                if ((Marshal.GetHRForException(ex) == -2147467262)) {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    menuRefresh();
				} else {
					MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}          
        }

        /// <summary>
        /// getSettings is called from three handlers in this region: this one,
        /// toolGroupSettings_Click and mnuGroupSettings_Click.
        /// </summary>
        private void mnuToolsGroupSettings_Click(object sender, EventArgs e)
        {
            try
            {
                getSettings();
            }

            catch (System.Exception ex)
            {
                // ex.StackTrace is appended after Environment.NewLine, so each log entry spans at
                // least two lines. A null stack trace concatenates as empty text and leaves the
                // second line blank.
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                if ((Marshal.GetHRForException(ex) == -2147467262)) {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    menuRefresh();
				} else {
					MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
        }

        /// <summary>
        /// This is the second route to getSettings. Its outcome does not depend on which control
        /// fired it.
        /// </summary>
        private void toolGroupSettings_Click(object sender, EventArgs e)
        {

            try
            {
                getSettings();
            }

            catch (System.Exception ex)
            {
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                if ((Marshal.GetHRForException(ex) == -2147467262)) {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    menuRefresh();
				} else {
					MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
        }

        /// <summary>
        /// This is the third route to getSettings, with error handling identical to the other two.
        /// </summary>
        private void mnuGroupSettings_Click(object sender, EventArgs e)
        {
            try
            {
                getSettings();
            }

            catch (System.Exception ex)
            {
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                if ((Marshal.GetHRForException(ex) == -2147467262)) {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    menuRefresh();
				} else {
					MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
        }
        #endregion
        #region "Clients Settings"
        /// <summary>
        /// getClientSettings has three entry points: this one, toolClientSettings_Click and
        /// mnuClientSettings_Click. All three log first and refresh only on the one HRESULT.
        /// </summary>
        private void mnuToolsClientSettings_Click(object sender, EventArgs e)
        {
            try
            {
                getClientSettings();
            }

            catch (System.Exception ex)
            {
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                if ((Marshal.GetHRForException(ex) == -2147467262)) {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    menuRefresh();
				} else {
					MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
        }

        /// <summary>
        /// This is the second route to getClientSettings. Its catch block must stay in step with
        /// the other two.
        /// </summary>
        private void toolClientSettings_Click(object sender, EventArgs e)
        {           
			try 
			{
                getClientSettings();
			}
			
			catch(System.Exception ex)
			{
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                if ((Marshal.GetHRForException(ex) == -2147467262)) {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    menuRefresh();
				} else {
					MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
        }

        /// <summary>
        /// This is the third route to getClientSettings, handled the same way.
        /// </summary>
        private void mnuClientSettings_Click(object sender, EventArgs e)
        {
            try
            {
                getClientSettings();
            }

            catch (System.Exception ex)
            {
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                if ((Marshal.GetHRForException(ex) == -2147467262)) {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    menuRefresh();
				} else {
					MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
        }
        #endregion

        #region "Copy"
        /// <summary>
        /// func.showCopy is called with 0 from all three copy handlers, so each one asks for the
        /// copy window in the same way. The System.Object and System.EventArgs parameter types are
        /// the same types as object and EventArgs, so the signature still matches the Click event.
        /// </summary>
        private void  toolCopy_Click(System.Object sender, System.EventArgs e)
		{
			try
			{
                func.showCopy(0);
            } 
			catch(System.Exception ex)
			{
                // A copy failure that carries the removed-item HRESULT refreshes the console just
                // as the settings commands do.
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                if ((Marshal.GetHRForException(ex) == -2147467262)) {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    menuRefresh();
				} else {
					MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
		}
		
		/// <summary>
		/// This is the second route to func.showCopy(0), with an identical catch block.
		/// </summary>
		private void  mnuAdvCopy_Click(System.Object sender, System.EventArgs e)
		{
			try
			{
                func.showCopy(0);
			} 
			
			catch(System.Exception ex)
			{
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                if ((Marshal.GetHRForException(ex) == -2147467262)) {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    menuRefresh();
				} else {
					MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
		}
        /// <summary>
        /// This is the third route to func.showCopy(0). The argument is the same in all three
        /// handlers, so they cannot open the copy window in different ways.
        /// </summary>
        private void mnuCopy_Click(object sender, EventArgs e)
        {
            try
            {
                func.showCopy(0);
            }

            catch (System.Exception ex)
            {
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                if ((Marshal.GetHRForException(ex) == -2147467262)) {
                    MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    menuRefresh();
				} else {
					MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
        }
        #endregion

        #region "Options"
        /// <summary>
        /// Options failures skip the HRESULT test. Even the code that triggers a refresh elsewhere
        /// only produces the plain message here, and the console is not refreshed.
        /// </summary>
        private void mnuToolsOptions_Click(object sender, EventArgs e)
        {
            try
            {
                getOptions();
            }

            catch (System.Exception ex)
            {
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                // Only ex.Message reaches the user; the HRESULT and the stack trace appear in the
                // log alone.
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// This is the second route to getOptions, and it also has no refresh branch.
        /// </summary>
        private void toolOptions_Click(object sender, EventArgs e)
        {         
            try 
			{
                getOptions();
			}
			
			catch(System.Exception ex)
			{
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
        }
        #endregion

        #region "Show User"
        /// <summary>
        /// showUser failures are logged and shown in the same way as Options failures, with no
        /// check for a removed group or computer.
        /// </summary>
        private void  mnuAdvUsers_Click(System.Object sender, System.EventArgs e)
		{
			try
            {
                showUser();
            }
			
			catch(System.Exception ex)
			{
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
        #endregion

        #region "Remote Controll"
        /// <summary>
        /// getRemoteInstall is called here. A failure is only logged and shown, and it is never
        /// followed by a refresh, whatever its HRESULT.
        /// </summary>
        private void  mnuAdvRemote_Click(System.Object sender, System.EventArgs e)
		{
			try
			{
                getRemoteInstall();
			}
			
			catch(System.Exception ex)
			{
                clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
        #endregion

        #region "Help"
        /// <summary>
        /// getHelpContents errors are handled like the other handlers that do not refresh: they are
        /// logged at bcLogError and then shown with the exception message under the shared caption.
        /// </summary>
        private void mnuHelpContents_Click(object sender, EventArgs e)
        {
           
				try
				{
					getHelpContents();
				}
				
				catch(System.Exception ex)
				{
                    clsLogToFile.WriteFile(Convert.ToString(Marshal.GetHRForException(ex)) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError);
                    MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}	
        }
        #endregion

    }
}
