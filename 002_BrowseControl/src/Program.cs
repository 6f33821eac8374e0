/*
 * Starts the console and keeps retrying the connection sequence until some step or dialog ends it.
 * Each pass connects to Firebird, opens the database, loads culture data, checks the database
 * version and registration, and then connects to the console service. It then reads the server
 * mode into comn.config.g_INTBCMODE, which the lock code uses to choose user or computer
 * procedures. When security is on, a login form runs before the main form; otherwise default
 * operator settings are used. A main form closed with Retry restarts the connection process and
 * loops, and a failed step shows frmConsoleConnect, where only Yes tries again.
 */
using System;
using System.Windows.Forms;

namespace BrowseControl
{    static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main()
        {   try
            {   // Main Program
                Application.EnableVisualStyles();
                Application.SetCompatibleTextRenderingDefault(false);
                comn.config.g_cLOCALCULTURE = Application.CurrentCulture;
                comn.func.setDateTimeFormat();
                // The log is opened before any step that writes to it. It is closed after the
                // retry loop ends normally.
                comn.clsLogToFile.logOpen();

                // 1.  Start Connection Process
                comn.func.startConnectionProcess();

                // 2.  Create Database Connection
                comn.config.g_evtConnectDone.Reset();

                // The loop ends only through a break. Each continued pass starts again from the
                // Firebird connection, so a retry redoes every check.
                while (true)
                {
                    if (comn.func.fbConnect())
                    {   if (comn.func.openDB())
                        {   // 3a. Get Culture Info
                            comn.func.getCultureInfo();

                            // 4a. Check Database Registration
                            comn.config.g_evtConnectDone.Reset();
                            // These flags are reset on every pass so values from an earlier
                            // attempt cannot carry into this one.
                            comn.config.g_blnRegFlag = false;
                            //  Check Database Version
                            comn.config.g_blnConnectedCon = false;
                            // The console connection is attempted only after the version check
                            // passes. A failed registration check then ends the program at once,
                            // with no dialog.
                            if (comn.config.g_objReg.checkVersion())
                            {   comn.config.g_blnConnectedCon = comn.func.consolConnect();
                                //  Check Reg Flag
                                if (comn.config.g_objReg.CheckRegistration() == false)
                                {   break;
                                }
                                else
                                {   if (comn.config.g_blnConnectedCon)
                                    {   comn.config.g_INTBCMODE = comn.func.getBCSERVERmode();
                                        // 4b. End Connection Process
                                        comn.func.endConnectionProcess();
                                        // 5a. Check for Login Requirement
                                        if (comn.config.g_objUser.getSecurity())
                                        {   // 5b. Run and Login Form
                                            comn.config.g_blndisConnect = false;
                                            comn.config.g_frmLog = new frmLogin();
                                            // Any login result other than Yes ends the program.
                                            if (comn.config.g_frmLog.ShowDialog() != DialogResult.Yes)
                                            {   break;
                                            }
                                            //  Open Main Form
                                            comn.config.g_blndisConnect = false;
                                            comn.config.g_frmLog = null;
                                            comn.config.g_frmBC = new frmBrowseControl();
                                            // Settings are loaded for the operator held in
                                            // comn.config.g_INTOPERATOR before the main form is
                                            // shown.
                                            comn.func.getOperatorSettings(comn.config.g_INTOPERATOR);
                                            // Retry from the main form restarts the connection
                                            // process and loops back to reconnect. Any other
                                            // result exits.
                                            if (comn.config.g_frmBC.ShowDialog() != DialogResult.Retry)
                                            {   break;
                                            }
                                            else
                                            {   comn.func.startConnectionProcess();
                                            }
                                        }
                                        else
                                        {   // 5c. Run Main Form
                                            comn.config.g_frmBC = new frmBrowseControl();
                                            comn.func.GetDefaultOperatorSettings();
                                            // Without a login step, the role is set to -1
                                            // alongside the default operator settings.
                                            comn.config.g_INTUSERROLE = -1;
                                            if (comn.config.g_frmBC.ShowDialog() != DialogResult.Retry)
                                            {   break;
                                            }
                                            else
                                            {   comn.func.startConnectionProcess();
                                            }
                                        }
                                    }//if (comn.config.g_blnConnectedCon)
                                    else
                                    {   //  Close Connection
                                        // A failed console connection may still leave a connected
                                        // socket, so it is shut down in both directions and closed
                                        // before the dialog offers a retry.
                                        if (comn.config.g_sktConsole != null &&
                                                comn.config.g_sktConsole.Connected)
                                        {   comn.config.g_sktConsole.Shutdown(System.Net.Sockets.SocketShutdown.Both);
                                            comn.config.g_sktConsole.Close();
                                        }
                                        // 4b. Stop Connection Process
                                        comn.config.g_frmConsole = new frmConsoleConnect();
                                        comn.config.g_frmConsole.m_blnConnection = false;
                                        // endConnectionProcess is called before each modal dialog,
                                        // matching the startConnectionProcess made at startup or
                                        // on Retry.
                                        comn.func.endConnectionProcess();
                                        if (comn.config.g_frmConsole.ShowDialog() != DialogResult.Yes)
                                        {   break;
                                        }
                                    }
                                }//if (comn.config.g_objReg.CheckRegistration() == false)
                            }//if (comn.config.g_objReg.checkVersion())
                            else
                            {   comn.clsLogToFile.WriteFile("Version conflict.", comn.clsLogToFile.LOGTYPE.bcLogWarning, true);
                                comn.config.g_frmConsole = new frmConsoleConnect();
                                comn.config.g_frmConsole.m_blnConnection = false;
                                // m_blnConnection false together with m_blnVersionConflict true
                                // tells the dialog that the cause is a version mismatch rather
                                // than a lost connection.
                                comn.config.g_frmConsole.m_blnVersionConflict = true;
                                comn.func.endConnectionProcess();
                                if (comn.config.g_frmConsole.ShowDialog() != DialogResult.Yes)
                                {   break;
                                }
                            }
                        }//if (comn.func.openDB())
                        else
                        {   comn.clsLogToFile.WriteFile("Connection failure", comn.clsLogToFile.LOGTYPE.bcLogWarning, true);
                            comn.config.g_frmConsole = new frmConsoleConnect();
                            // Database-side failures set m_blnConnection to true, while console or
                            // version failures set it to false.
                            comn.config.g_frmConsole.m_blnConnection = true;
                            comn.func.endConnectionProcess();
                            if (comn.config.g_frmConsole.ShowDialog() != DialogResult.Yes)
                            {   break;
                            }
                        }
                    }//if (comn.func.fbConnect())
                    else
                    {   comn.clsLogToFile.WriteFile("Connection failure", comn.clsLogToFile.LOGTYPE.bcLogWarning, true);
                        comn.config.g_frmConsole = new frmConsoleConnect();
                        comn.config.g_frmConsole.m_blnConnection = true;
                        comn.func.endConnectionProcess();
                        // A failure of fbConnect itself gets the same dialog setup as a failure of
                        // openDB.
                        if (comn.config.g_frmConsole.ShowDialog() != DialogResult.Yes)
                        {   break;
                        }
                    }
                }

                comn.clsLogToFile.logClose();

            }
            catch (Exception ex)
            {   comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                // Any unhandled error is logged and shown to the user, and the program then ends.
                MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
    }
}
