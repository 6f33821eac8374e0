/*
 * Connects each menu, context-menu and toolbar control of the console form to one of a few form
 * methods (delAGroup, refreshDataToClients, getProperties, getLogout, menuRefresh, internetON,
 * getScheduler, getTimer, getURLfilter), so several controls run the same action. Every handler
 * except exit wraps its single call in the same try/catch. The catch writes the HRESULT, message
 * and stack trace to the error log, then shows a dialog titled with comn.config.g_cSTRMSGTITLE.
 * Handlers that act on a selected group or computer compare the HRESULT with -2147467262 and, on a
 * match, rebuild the console through menuRefresh. The handlers keep no state of their own;
 * everything they touch lives in the called methods.
 */
using Microsoft.VisualBasic;
using System;
using System.Diagnostics;
using System.DirectoryServices;
using System.Management;
using System.Runtime.InteropServices;
using System.Windows.Forms;



namespace BrowseControl
{
	public partial class frmBrowseControl : System.Windows.Forms.Form
	{
		#region MENU EVENTS
            /// <summary>
            /// One of three delete handlers, with toolDelete_Click and mnuFileDelete_Click, that
            /// all end in delAGroup. A change to what deletion does belongs in delAGroup, not in
            /// these bodies.
            /// </summary>
            void mnuDelete_Click(System.Object sender, System.EventArgs e)
            {
                // The try covers only the delAGroup call, so anything thrown anywhere inside it
                // lands in the one catch below.
                try
                {
                    // Whatever delAGroup acts on is chosen inside that method; this handler passes
                    // it nothing.
                    delAGroup();
                }
                catch (Exception ex)
                {
                    // Logging comes before any dialog, so the entry is written even while the
                    // modal box waits for the user. The entry is the HRESULT in decimal, ": ", the
                    // message, a line break and the stack trace; an exception with HRESULT
                    // -2147467262 and message X starts with "-2147467262: X".
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);

                    // Marshal.GetHRForException maps the exception to an HRESULT. Only the exact
                    // value -2147467262 takes the removed-target branch; every other code falls
                    // through to the plain message.
                    if (Marshal.GetHRForException(ex) == -2147467262)
                    {
                        // OK is the only button, so the refresh below always runs once the box is
                        // closed.
                        MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        // menuRefresh runs inside the catch block, so anything it throws is not
                        // handled by this method and leaves the handler.
                        menuRefresh();
                    }
                    else
                    {
                        // Any other failure only reports the exception's own message. The console
                        // is not refreshed, so the tree keeps its current state.
                        MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                }
            }
            /// <summary>
            /// Toolbar counterpart of mnuDelete_Click; the call, the log entry and the two dialog
            /// branches are the same.
            /// </summary>
            void toolDelete_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // Same delAGroup entry point as the menu delete, so the toolbar and the menu
                    // cannot diverge in what they delete.
                    delAGroup();
                }
                catch (Exception ex)
                {
                    // Same log format as the other handlers: decimal HRESULT, message, then stack
                    // trace on the next line.
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    // GetHRForException is called a second time here instead of reusing the logged
                    // value. Both calls receive the same exception object.
                    if (Marshal.GetHRForException(ex) == -2147467262)
                    {
                        MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        // The refresh happens only after the user dismisses the notice, because
                        // MessageBox.Show blocks until then.
                        menuRefresh();
                    }
                    else
                    {
                        MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                }
            }
            /// <summary>
            /// File-menu delete, the third route to delAGroup. Its error routing is the same as the
            /// other two delete handlers.
            /// </summary>
            void mnuFileDelete_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // Same call as the other delete handlers. A removed target is detected only
                    // through the HRESULT of whatever delAGroup throws.
                    delAGroup();
                }
                catch (Exception ex)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    if (Marshal.GetHRForException(ex) == -2147467262)
                    {
                        // The text covers both groups and computers because the same HRESULT check
                        // is used whichever one was selected.
                        MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        menuRefresh();
                    }
                    else
                    {
                        MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                }
            }
            /// <summary>
            /// File-menu refresh calls refreshDataToClients, not menuRefresh. If it fails with the
            /// removed-target HRESULT, the handler falls back to menuRefresh, so the two refresh
            /// methods are separate paths.
            /// </summary>
            void mnuFileRefresh_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // refreshDataToClients is the only call in the try. A failure part-way leaves
                    // whatever it had already done in place, followed by the dialog below.
                    refreshDataToClients();
                }
                catch (Exception ex)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    if (Marshal.GetHRForException(ex) == -2147467262)
                    {
                        MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        // A failed client refresh for a removed target falls back to rebuilding
                        // the console view with menuRefresh.
                        menuRefresh();
                    }
                    else
                    {
                        MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                }
            }

            /// <summary>
            /// Second handler for refreshDataToClients, reached from another menu, with the same
            /// fallback.
            /// </summary>
            void mnuRefresh_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // Same call as mnuFileRefresh_Click; the two handlers differ only in the
                    // control that raises them.
                    refreshDataToClients();
                }
                catch (Exception ex)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    if (Marshal.GetHRForException(ex) == -2147467262)
                    {
                        MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        // As in the other handlers, an exception from this menuRefresh call is not
                        // caught here.
                        menuRefresh();
                    }
                    else
                    {
                        MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                }
            }

            /// <summary>
            /// First of three property handlers, with mnuProperties_Click and toolProperties_Click,
            /// all calling getProperties.
            /// </summary>
            void mnuFileProperties_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // getProperties receives no arguments; what it shows depends on state the form
                    // holds.
                    getProperties();
                }
                catch (Exception ex)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    if (Marshal.GetHRForException(ex) == -2147467262)
                    {
                        // A target removed since the console was last built turns up here as the
                        // HRESULT checked above, and the refresh drops it from the view.
                        MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        menuRefresh();
                    }
                    else
                    {
                        MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                }
            }
            /// <summary>
            /// Context-menu route to getProperties, with the same handling.
            /// </summary>
            void mnuProperties_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // Same call as mnuFileProperties_Click.
                    getProperties();
                }
                catch (Exception ex)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    if (Marshal.GetHRForException(ex) == -2147467262)
                    {
                        MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        menuRefresh();
                    }
                    else
                    {
                        MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                }
            }
            /// <summary>
            /// Toolbar route to getProperties.
            /// </summary>
            void toolProperties_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // An exception from getProperties ends the handler here; nothing after the
                    // call runs on failure.
                    getProperties();
                }
                catch (Exception ex)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    if (Marshal.GetHRForException(ex) == -2147467262)
                    {
                        MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        // After a removed-target failure the view is rebuilt, so the stale entry
                        // the user picked is gone when the dialog closes.
                        menuRefresh();
                    }
                    else
                    {
                        MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                }
            }
            /// <summary>
            /// The two logout handlers catch every exception but never check the HRESULT and never
            /// refresh. Their dialog uses the Exclamation icon instead of Hand.
            /// </summary>
            void mnuFileLogout_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // getLogout is the whole action. This handler adds only error reporting around
                    // it.
                    getLogout();
                }
                catch (Exception ex)
                {
                    // The error is still logged in the shared format, even though the dialog path
                    // is simpler.
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    // Every logout failure, including one carrying -2147467262, shows only its raw
                    // message.
                    MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
            /// <summary>
            /// Toolbar route to getLogout, the same as mnuFileLogout_Click.
            /// </summary>
            void toolLogout_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // Same single call; the handler has no work of its own before or after it.
                    getLogout();
                }
                catch (Exception ex)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }

            /// <summary>
            /// The exit item has no try/catch. Close raises the form's FormClosing and FormClosed
            /// events, so closing work or cancellation wired to them runs from here.
            /// </summary>
            void mnuFileExit_Click(System.Object sender, System.EventArgs e)
            {
                this.Close();
            }
            /// <summary>
            /// toolRefresh_Click, mnuViewRefresh_Click and mnuTreeRefresh_Click call menuRefresh
            /// directly. They have no removed-target branch, because that branch would only call
            /// menuRefresh again.
            /// </summary>
            void toolRefresh_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // The same menuRefresh that the other handlers use to recover, here started by
                    // the user.
                    menuRefresh();
                }
                catch (Exception ex)
                {
                    // A failure in menuRefresh is logged and reported, and the console is left as
                    // it stood.
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
            /// <summary>
            /// View-menu route to menuRefresh, the same as toolRefresh_Click.
            /// </summary>
            void mnuViewRefresh_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // Same call as the toolbar refresh.
                    menuRefresh();
                }
                catch (Exception ex)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
            /// <summary>
            /// Tree context-menu route to menuRefresh.
            /// </summary>
            void mnuTreeRefresh_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // Same call as the other two menuRefresh handlers.
                    menuRefresh();
                }
                catch (Exception ex)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }

            /// <summary>
            /// Six handlers call internetON. The three ON handlers pass true and the three OFF
            /// handlers pass false; the flag is the only thing that differs between them.
            /// </summary>
            void mnuToolsInternetON_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // true is the argument for the ON command.
                    internetON(true);
                }
                catch (Exception ex)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    if (Marshal.GetHRForException(ex) == -2147467262)
                    {
                        // Switching access for a target that no longer exists is reported with the
                        // removed-target notice, and the console is rebuilt.
                        MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        menuRefresh();
                    }
                    else
                    {
                        MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                }
            }
            /// <summary>
            /// OFF counterpart under the Tools menu; it passes false.
            /// </summary>
            void mnuToolsInternetOFF_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // false is the argument for the OFF command.
                    internetON(false);
                }
                catch (Exception ex)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    if (Marshal.GetHRForException(ex) == -2147467262)
                    {
                        MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        menuRefresh();
                    }
                    else
                    {
                        MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                }
            }
            /// <summary>
            /// mnuToolInternetON_Click (Tool, singular) is a separate handler from
            /// mnuToolsInternetON_Click, with the same call and handling.
            /// </summary>
            void mnuToolInternetON_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // Same true argument as the other ON handlers.
                    internetON(true);
                }
                catch (Exception ex)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    if (Marshal.GetHRForException(ex) == -2147467262)
                    {
                        MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        menuRefresh();
                    }
                    else
                    {
                        MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                }
            }
            /// <summary>
            /// Singular-Tool OFF handler, with the same body as mnuToolsInternetOFF_Click.
            /// </summary>
            void mnuToolInternetOFF_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // Same false argument as the other OFF handlers.
                    internetON(false);
                }
                catch (Exception ex)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    if (Marshal.GetHRForException(ex) == -2147467262)
                    {
                        MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        menuRefresh();
                    }
                    else
                    {
                        MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                }
            }

            /// <summary>
            /// Third ON handler; its body matches the two above.
            /// </summary>
            void mnuInternetON_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // internetON(true) again, so all three ON controls run the same code.
                    internetON(true);
                }
                catch (Exception ex)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    if (Marshal.GetHRForException(ex) == -2147467262)
                    {
                        MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        menuRefresh();
                    }
                    else
                    {
                        MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                }
            }

            /// <summary>
            /// Third OFF handler; its body matches the two above.
            /// </summary>
            void mnuInternetOFF_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // internetON(false) again, so all three OFF controls run the same code.
                    internetON(false);
                }
                catch (Exception ex)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    if (Marshal.GetHRForException(ex) == -2147467262)
                    {
                        MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        menuRefresh();
                    }
                    else
                    {
                        MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                }
            }

            /// <summary>
            /// First of three handlers, with mnuToolsInternetSch_Click and toolSCH_Click, that call
            /// getScheduler.
            /// </summary>
            void mnuInternetSCH_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // getScheduler takes no arguments; the target it works on is picked inside it.
                    getScheduler();
                }
                catch (Exception ex)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    if (Marshal.GetHRForException(ex) == -2147467262)
                    {
                        MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        // A scheduler call for a removed target leads to the same refresh as the
                        // other target actions.
                        menuRefresh();
                    }
                    else
                    {
                        MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                }
            }

            /// <summary>
            /// Tools-menu route to getScheduler.
            /// </summary>
            void mnuToolsInternetSch_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // Same call as mnuInternetSCH_Click.
                    getScheduler();
                }
                catch (Exception ex)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    if (Marshal.GetHRForException(ex) == -2147467262)
                    {
                        MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        menuRefresh();
                    }
                    else
                    {
                        MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                }
            }
            /// <summary>
            /// Toolbar route to getScheduler.
            /// </summary>
            void toolSCH_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // Same call; only the raising control differs.
                    getScheduler();
                }
                catch (Exception ex)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    if (Marshal.GetHRForException(ex) == -2147467262)
                    {
                        MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        menuRefresh();
                    }
                    else
                    {
                        MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                }
            }

            /// <summary>
            /// First of three handlers, with mnuTimer_Click and toolTimer_Click, that call
            /// getTimer.
            /// </summary>
            void mnuToolsTimer_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // getTimer is the whole action; errors thrown from inside it are reported by
                    // this catch.
                    getTimer();
                }
                catch (Exception ex)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    if (Marshal.GetHRForException(ex) == -2147467262)
                    {
                        MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        menuRefresh();
                    }
                    else
                    {
                        MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                }
            }
            /// <summary>
            /// Context-menu route to getTimer.
            /// </summary>
            void mnuTimer_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // Same call as mnuToolsTimer_Click.
                    getTimer();
                }
                catch (Exception ex)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    if (Marshal.GetHRForException(ex) == -2147467262)
                    {
                        MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        menuRefresh();
                    }
                    else
                    {
                        MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                }
            }
            /// <summary>
            /// Toolbar route to getTimer.
            /// </summary>
            void toolTimer_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // Same call; only the raising control differs.
                    getTimer();
                }
                catch (Exception ex)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    if (Marshal.GetHRForException(ex) == -2147467262)
                    {
                        MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        menuRefresh();
                    }
                    else
                    {
                        MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                }
            }
            /// <summary>
            /// One of two handlers, with toolURL_Click, that call getURLfilter.
            /// </summary>
            void mnuToolsURLfilter_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // getURLfilter takes no arguments, like the other tool actions here.
                    getURLfilter();
                }
                catch (Exception ex)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    if (Marshal.GetHRForException(ex) == -2147467262)
                    {
                        MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        // A URL-filter call for a removed target gets the same notice and rebuild
                        // as every other target action in this region.
                        menuRefresh();
                    }
                    else
                    {
                        MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                }
            }
            /// <summary>
            /// Toolbar route to getURLfilter, the same as mnuToolsURLfilter_Click.
            /// </summary>
            void toolURL_Click(System.Object sender, System.EventArgs e)
            {
                try
                {
                    // Same call as the Tools-menu item.
                    getURLfilter();
                }
                catch (Exception ex)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    if (Marshal.GetHRForException(ex) == -2147467262)
                    {
                        MessageBox.Show("The group/computer you are trying to access is removed...! Press OK to refresh the console.", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        menuRefresh();
                    }
                    else
                    {
                        // Any other URL-filter failure shows its raw message, and the view is not
                        // refreshed.
                        MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                }
            }

            #endregion
    }
}
