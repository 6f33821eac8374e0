/*
 * Installs one Windows Installer package on every computer checked in the shared config, on a
 * worker thread that starts when the form loads. For each computer, Install either runs msiexec
 * locally or works remotely over a WMI ManagementScope and an authenticated network connection.
 * The remote path prepares a location for the package, copies it, calls Win32_Product.Install, and
 * then DeleteFile cleans up and Reboot may restart the machine. Every list and progress update
 * goes back to the UI thread through Invoke and the nested delegates, and each computer gets one
 * row whose status text is overwritten step by step. Each Install resets the scope and
 * changeDelError fields, and DeleteFile and Reboot reuse them, so computers must be handled
 * strictly one after another.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Threading;
using System.IO;
using System.IO.Compression;
using System.Windows.Forms;
using System.Management;
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Security.Principal;
using System.Security.AccessControl;
using System.ServiceProcess;
using System.DirectoryServices;
namespace BrowseControl
{
    public partial class frmInstLast : Form
    {

        /// <summary>
        /// Binds the ANSI entry point of WNetAddConnection2. Install calls it to open an
        /// authenticated connection to the remote share before copying. A nonzero return is turned
        /// into a Win32Exception from the error code kept by SetLastError.
        /// </summary>
        [DllImport("mpr.dll", EntryPoint = "WNetAddConnection2A", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
        public static extern int WNetAddConnection2(ref NETRESOURCE lpNetResource, string lpPassword, string lpUserName, int dwFlags);

        /// <summary>
        /// ANSI binding of WNetCancelConnection2, which drops a network connection by its name; a
        /// nonzero fForce closes it even while files are open.
        /// </summary>
        [DllImport("mpr.dll", EntryPoint = "WNetCancelConnection2A", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
        public static extern Int32 WNetCancelConnection2(string lpName, Int32 dwFlags, Int32 fForce);

        /// <summary>
        /// ANSI binding of InitiateSystemShutdown. Reboot in this form restarts machines through
        /// WMI and the shutdown command instead.
        /// </summary>
        [DllImport("advapi32.dll", EntryPoint = "InitiateSystemShutdownA", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
        public static extern int InitiateSystemShutdown(string lpMachineName, string lpMessage, int dwTimeout, int bForceAppsClosed, int bRebootAfterShutdown);

        /// <summary>
        /// Managed copy of the Win32 NETRESOURCE structure. Sequential layout keeps the fields in
        /// declaration order so the native call finds them at the offsets it expects, so do not
        /// reorder or insert fields.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        public struct NETRESOURCE
        {
            public int dwScope;
            public int dwType;
            public int dwDisplayType;
            public int dwUsage;
            public string lpLocalName;
            public string lpRemoteName;
            public string lpComment;
            public string lpProvider;
        }

        /// <summary>
        /// Delegate shapes for Control.Invoke, so the worker thread can run UI work on the form's
        /// thread. updtProgress steps the bar, delEnable ends the run, addItem returns a new row
        /// and changeError writes a row's status.
        /// </summary>
        public delegate void updtProgress();
        public delegate void delEnable();
        public delegate ListViewItem addItem(string strComputer);
        public delegate void changeError(ListViewItem litem, string strError);

        /// <summary>
        /// Holds chError. Install assigns it at the start of every call, and DeleteFile and Reboot
        /// only read it, so they must not run before Install has set it.
        /// </summary>
        frmInstLast.changeError changeDelError;
        /// <summary>
        /// WMI connection to the computer being processed. Install replaces it for each computer,
        /// and DeleteFile and Reboot reuse it, so both must finish before the next Install
        /// reconnects.
        /// </summary>
        System.Management.ManagementScope scope;
        /// <summary>
        /// Win32 values for the NETRESOURCE fields, the WNetAddConnection2 flag and its success
        /// code.
        /// </summary>
        public const Int32 RESOURCETYPE_ANY = 0x0;
        public const Int32 RESOURCE_GLOBALNET = 0x2;
        public const Int32 RESOURCEDISPLAYTYPE_SHARE = 0x3;
        public const Int32 RESOURCEUSAGE_CONNECTABLE = 0x1;
        public const Int32 CONNECT_UPDATE_PROFILE = 0x1;
        public const Int32 NO_ERROR = 0x0;
        public const Int32 RESOURCETYPE_DISK = 0x1;

        /// <summary>
        /// UNC path of the temporary share on the current computer, rewritten by each remote
        /// Install. DeleteFile has a parameter with the same name that hides this field inside that
        /// method.
        /// </summary>
        string strRemoteDir = null;
        /// <summary>
        /// Minimum free space, in MiB, required on the remote system drive. Install compares it
        /// with FreeSpace divided by 1048576.
        /// </summary>
        int packSize = 100;
        /// <summary>
        /// Widths in pixels for the status column; the normal value equals the width the designer
        /// gives clnStatus.
        /// </summary>
        int m_cINTADJUSTEDCOLUMNWIDTH = 370;
        int m_cINTNormalCOLUMNWIDTH = 387;

        public frmInstLast()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Opens the help page through getAppBC. Because getAppBC logs and rethrows, a failure is
        /// logged a second time here and then shown in a message box.
        /// </summary>
        private void getFAQ()
        {
            try
            {
                getAppBC("http://help.example/faqs.htm");
            }

            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Starts explorer.exe with the given string as its argument and lets the shell open it.
        /// Errors are logged and passed on to the caller.
        /// </summary>
        internal static void getAppBC(string strProcessName)
        {

            ProcessStartInfo processStartInfo = null;

            try
            {
                processStartInfo = new ProcessStartInfo("explorer.exe");

                processStartInfo.WindowStyle = ProcessWindowStyle.Normal;
                processStartInfo.Arguments = strProcessName;
                Process.Start(processStartInfo);
            }

            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            finally
            {
                processStartInfo = null;
            }
        }

        /// <summary>
        /// Puts the page into its running state and starts the worker. Back and Cancel stay
        /// disabled and Stop stays enabled until processCompleted or btnStop_Click changes them.
        /// </summary>
        private void frmInstLast_Load(object sender, EventArgs e)
        {
            try
            {
                // The bar takes one step per checked computer and is full after the last one. For
                // example, with three computers Maximum is 3 and each UpdateProBar call adds 1.
                pgbarInstall.Maximum = comn.config.g_chkdItems.Count;
                pgbarInstall.Step = 1;
                pgbarInstall.Value = 0;
                btnBack.Enabled = false;
                btnCancel.Text = "&Cancel";
                lblProcess.Text = "Processing.....";
                lblDescription.Text = "Installation started. Please wait while it finishes installations on selected computers.";
                btnCancel.Enabled = false;
                btnStop.Enabled = true;
                lvwLog.Items.Clear();

                // With no package path the thread never starts, so the buttons are switched to the
                // finished layout here, letting the user go back or close.
                if (comn.config.g_strLocalFile == "")
                {
                    MessageBox.Show("The path for the .msi file does not exists...!", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    btnCancel.Enabled = true;
                    btnStop.Enabled = false;
                    btnBack.Enabled = true;
                    return;
                }
                
                // The thread is stored in the shared config so btnStop_Click can reach it. Running
                // the installs off the UI thread keeps the form responsive while WMI and file
                // calls block.
                comn.config.g_installThread = new Thread(new ThreadStart(StartInstall));
                comn.config.g_installThread.Start();

            }

            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                System.Windows.Forms.MessageBox.Show(Marshal.GetHRForException(ex) + ":" + ex.Message + ":" + ex.Source, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);

            }
        }

        /// <summary>
        /// Worker-thread loop that handles the checked computers in list order, stepping the
        /// progress bar after each one through Invoke, which waits until the UI thread has run the
        /// update. An exception that escapes Install, such as one from a row whose Tag is null,
        /// ends the loop for all remaining computers. The finally still marks the run completed.
        /// </summary>
        private void StartInstall()
        {
            try
            {
                foreach (ListViewItem lItem in comn.config.g_chkdItems)
                {
                    // Each checked item carries the computer name in Text, the user name in Name
                    // and the password in Tag.
                    Install(lItem.Text, lItem.Name, lItem.Tag.ToString());
                    frmInstLast.updtProgress delegateToUpdate = new updtProgress(this.UpdateProBar);
                    // On this worker thread InvokeRequired is true, so the step is marshalled to
                    // the form's thread.
                    if ((this != null) && this.InvokeRequired)
                    {
                        this.Invoke(delegateToUpdate);
                    }
                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
            }
            finally
            {
               
                // Runs even after an exception, so the buttons always leave the running state once
                // the loop ends.
                frmInstLast.delEnable delegateToProcessCompleted = new delEnable(this.processCompleted);
                if ((this != null) && this.InvokeRequired)
                {
                    this.Invoke(delegateToProcessCompleted);
                }
            }
        }

        
        /// <summary>
        /// Restarts the remote computer over the current scope by starting cmd.exe with shutdown
        /// through Win32_Process.Create. Install's finally is the only caller, and it calls this
        /// only when rebooting is requested and the install returned 0 or 3010. The status messages
        /// here overwrite the row's text, and exceptions are only logged.
        /// </summary>
        private void Reboot(ListViewItem lItem)
        {
            try
            {
                frmInstLast.changeError delRestart = this.changeDelError;
                this.Invoke(delRestart, lItem, "The selected software installed successfully. Trying reboot...");

                ManagementClass oClass;

                oClass = new ManagementClass(this.scope, new ManagementPath("Win32_Process"), null);

                ManagementBaseObject inParams = oClass.GetMethodParameters("Create");
                // For example, with a delay of 30 the remote command is cmd.exe /c shutdown -r -t
                // 30 -c "System is restarting..." -f, where -f forces running applications closed.
                inParams["CommandLine"] = "cmd.exe /c shutdown -r -t " + comn.config.g_intRestartDelay + " -c \"System is restarting...\" -f";
               
                ManagementBaseObject res = oClass.InvokeMethod("Create", inParams, null);

                // A nonzero ReturnValue means Win32_Process.Create could not start the process.
                // Zero only says that cmd.exe was launched.
                if (Convert.ToUInt32(res.Properties["ReturnValue"].Value) != 0)
                {
                    frmInstLast.changeError delReboot = this.changeDelError;
                    this.Invoke(delReboot, lItem, "The selected software installed successfully. Reboot failed!");
                    return;
                }

                frmInstLast.changeError delRestartCompltd = this.changeDelError;
                this.Invoke(delRestartCompltd, lItem, "The selected software installed successfully.");

            }

            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
            }
        }


        /// <summary>
        /// Called once per computer on the UI thread. Cancel becomes usable once the bar reaches
        /// Maximum, for example at value 3 of 3.
        /// </summary>
        private void UpdateProBar()
        {
            pgbarInstall.PerformStep();
            if (pgbarInstall.Value == pgbarInstall.Maximum)
                btnCancel.Enabled = true;
        }

        /// <summary>
        /// Sets the final UI state: the bar is full even if the loop ended early, Cancel is
        /// relabelled Close, and Back is enabled so another run can be set up.
        /// </summary>
        private void processCompleted()
        {
            pgbarInstall.Value = pgbarInstall.Maximum;
            btnCancel.Enabled = true;
            btnCancel.Text = "&Close";
            lblProcess.Text = "Process completed.";
            lblDescription.Text = "";
            btnBack.Enabled = true;
            btnStop.Enabled = false;
        }

        /// <summary>
        /// Installs on this machine by running msiexec directly, because the local computer needs
        /// no share, copy or WMI connection. The row is labelled with Environment.MachineName,
        /// while the log line uses the name passed in.
        /// </summary>
        private void InstallLocally(string strThisComputer)
        {
            String strPath = null;
            ListViewItem ltmAdd = null;
            frmInstLast.addItem delegateToWriteRes = new addItem(this.AddListItem);
            // For example, package C:\pkg\a.msi with options X=1 gives msiexec /I "C:\pkg\a.msi"
            // ALLUSERS=1 X=1 /qn, where /qn runs the installer with no UI.
            strPath = "msiexec /I \"" + comn.config.g_strLocalFile + "\" ALLUSERS=1 " + comn.config.g_strCommand + " /qn ";
            
            if ((this != null))
            {
                ltmAdd = (ListViewItem)this.Invoke(delegateToWriteRes, System.Environment.MachineName);
            }

            try
            {
                // Waits up to 10000 ms for msiexec to exit. A timeout or a failing exit code is
                // thrown and reaches the catch; exit codes 0 and 3010 mark the row as installed.
                Process objMsi = Process.Start(new ProcessStartInfo("msiexec", strPath.Substring(8)) { WindowStyle = ProcessWindowStyle.Minimized });
                if (!objMsi.WaitForExit(10000))
                    throw new System.TimeoutException("Installation did not finish in time!");
                if (objMsi.ExitCode != 0 && objMsi.ExitCode != 3010)
                    throw new System.ComponentModel.Win32Exception(objMsi.ExitCode);
                frmInstLast.changeError changeError = new changeError(this.chError);
                comn.clsLogToFile.WriteFile("Installation finished successfully on " + strThisComputer + "!", comn.clsLogToFile.LOGTYPE.bcLogInfo, true);
                frmInstLast.changeError delFileNotFnd = changeError;
                this.Invoke(delFileNotFnd, ltmAdd, "The selected software installed successfully.");
  
            }

            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                frmInstLast.changeError delChError = new changeError(this.chError);

                if ((this != null))
                {
                    frmInstLast.changeError delFileInstalled = delChError;
                    this.Invoke(delFileInstalled, ltmAdd, Marshal.GetHRForException(ex) + ":" + ex.Message);
                }
            }
        }

        /// <summary>
        /// Runs on the UI thread through Invoke and hands the new row back to the worker, which
        /// keeps it to write that computer's status later.
        /// </summary>
        private ListViewItem AddListItem(string strComputer)
        {
            ListViewItem ltmAdd = null;
                ltmAdd = lvwLog.Items.Add(strComputer, 0);
                // Creates the status cell so that SubItems[1] exists when chError writes to it.
                ltmAdd.SubItems.Add("");
                // Adding the 12th row shrinks the status column to 328 pixels; with 11 rows or
                // fewer it stays at 345.
                if (lvwLog.Items.Count > 11)
                { 
                    lvwLog.Columns[1].Width = 328;
                }
                else
                {
                    lvwLog.Columns[1].Width = 345; 
                }
            return ltmAdd;
        }

        /// <summary>
        /// Writes a message into a row's second column. It is invoked on the UI thread, and a null
        /// row or a missing cell is logged here instead of being thrown back to the worker.
        /// </summary>
        private void chError(ListViewItem litem, string strError)
        {
            try
            {
                litem.SubItems[1].Text = strError;
            }

            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
            }
        }

        /// <summary>
        /// Removes the temporary share and folder, with any package left in it, when Install stops
        /// before the package was copied. Failures are only logged.
        /// </summary>
        private void RemoveTempFolder(string strshare, string strDir, string strFile)
        {
            try
            {
                ManagementObject share = new ManagementObject(this.scope, new ManagementPath("Win32_Share.Name='" + strshare + "'"), null);
                share.InvokeMethod("Delete", null, null);
                ManagementClass oClass = new ManagementClass(this.scope, new ManagementPath("Win32_Process"), null);
                ManagementBaseObject inParams = oClass.GetMethodParameters("Create");
                inParams["CommandLine"] = "cmd.exe /c del \"" + strDir + "\\" + strFile + "\" & rd " + strDir;
                oClass.InvokeMethod("Create", inParams, null);
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
            }
        }

        /// <summary>
        /// Removes the copied package and, on the share route, also the share and its folder. The
        /// file is deleted first because rd without switches only removes an empty directory. On
        /// the C$ route (blnVist true) only the file is removed, since no share or folder was
        /// created. Failures end up in the row's text and are never thrown back to Install.
        /// </summary>
        private void DeleteFile(string strshare, string strRemoteFile, string strRemoteDir, ListViewItem lItem, bool blnVist)
        {
            string strERRMsg = null;
            try
            {
                if ((this != null))
                {
                    // This replaces whatever installer result the row was showing; the later
                    // messages in this method appear only when a cleanup step fails.
                    frmInstLast.changeError delchError = this.changeDelError;
                    this.Invoke(delchError, lItem, "Installation completed.");
                }

                // strRemoteFile is a UNC path, reached through the connection that Install opened
                // with WNetAddConnection2.
                System.IO.File.Delete(strRemoteFile);

                if (!blnVist)
                {

                    // strshare is the share name, such as cwTemp$. Win32_Share.Delete removes only
                    // the share, and the folder itself is removed next.
                    ManagementObject share = new System.Management.ManagementObject(this.scope, new ManagementPath("Win32_Share.Name='" + strshare + "'"), null);
                    ManagementBaseObject res = share.InvokeMethod("Delete", null, null);

                    if (Convert.ToUInt32(res.Properties["ReturnValue"].Value) != 0)
                    {
                        strERRMsg = "Installation completed. Temporary folder remove sharing failed!";

                        if ((this != null))
                        {
                            frmInstLast.changeError delChError = this.changeDelError;
                            this.Invoke(delChError, lItem, strERRMsg);
                        }
                    }

                    ManagementClass oClass;

                    oClass = new ManagementClass(this.scope, new ManagementPath("Win32_Process"), null);

                    ManagementBaseObject inParams = oClass.GetMethodParameters("Create");
                    // strRemoteDir here is the parameter, a path local to the remote machine such
                    // as C:\cwTemp, so rd runs on that machine through Win32_Process.
                    inParams["CommandLine"] = "cmd.exe /c rd " + strRemoteDir;
                    ManagementBaseObject res2 = oClass.InvokeMethod("Create", inParams, null);

                    if (Convert.ToUInt32(res2.Properties["ReturnValue"].Value) != 0)
                    {
                        strERRMsg = "Installation completed. Temporary folder deletion failed! Please delete the folder '" + strRemoteDir + "' manually.";
                        if ((this != null))
                        {
                            frmInstLast.changeError delChError = this.changeDelError;
                            this.Invoke(delChError, lItem, strERRMsg);
                        }
                    }
                }
            }

            catch (System.IO.DirectoryNotFoundException dirEx)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(dirEx) + ": " + dirEx.Message + Environment.NewLine + dirEx.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                this.Invoke(this.changeDelError, lItem, dirEx.Message);
            }

            catch (System.IO.IOException IOEx)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(IOEx) + ": " + IOEx.Message + Environment.NewLine + IOEx.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                this.Invoke(this.changeDelError, lItem, IOEx.Message);
            }

            catch (System.UnauthorizedAccessException ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                strERRMsg = "File deletion Exception caught!";
                this.Invoke(this.changeDelError, lItem, strERRMsg);
            }

            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
            }

        }

        /// <summary>
        /// Installs the package on one computer. If the name is this machine, InstallLocally
        /// handles it. Otherwise the steps run in this order: WMI connect, OS version check, then
        /// (for versions not starting with 6) a free-space check and creation and sharing of a
        /// temporary folder, then network connection, package copy, shutdown.exe copy, remote
        /// install and cleanup. A step that fails writes its message to the row and returns.
        /// </summary>
        private void Install(String strComputer, String strUser, String strPassword)
        {
            // The comparison ignores case, so pc01 and PC01 count as the same computer.
            if (strComputer.ToUpper() == System.Environment.MachineName.ToUpper())
            {
                InstallLocally(strComputer);
                return;
            }

            var objNetResource = new NETRESOURCE();
            int intReturn = 0;
            ConnectionOptions Conn = new ConnectionOptions();

            // The shutdown path is rebuilt from StartupPath on every call, so appending the file
            // name below does not pile up across computers.
            comn.config.g_strShutdownPath = System.Windows.Forms.Application.StartupPath;
            String remoteTempDir = "cwTemp$";
            String remoteAdmnDir = "Admin$";
            String remoteCDrive = "C$";
            String remoteShutdown = @"\\" + strComputer + "\\" + remoteAdmnDir + "\\system32";
            String remoteCommon = @"\\" + strComputer + "\\" + remoteCDrive;
            string strShutdownFileName = "shutdown.exe";
            comn.config.g_strShutdownPath = comn.config.g_strShutdownPath + "\\" + strShutdownFileName;        
            remoteShutdown = remoteShutdown + "\\" + strShutdownFileName;
            string strRemotePath = null;
            string strRemoteFile = null;
            String strParentPath = null;
            String strFileDir = "";
            string strLocalMSI = "cwBCClient.msi";
            string strResult = "The selected software installed successfully.";
            bool blnFileSapce = false;
            bool blnVist = false;
            bool blnCopied = false;
            int intErr = 0;
            ListViewItem Retlitem = null;

            ManagementClass wmiShare = null;
            ManagementClass wmiProces = null;
            ManagementClass oClass = null;

            ManagementBaseObject inParams = null;
            ManagementBaseObject outParams = null;
            ManagementBaseObject outParams2 = null;

            changeDelError = new changeError(this.chError);

            // Keeps only the file name, so C:\pkgs\app.msi (or /pkgs/app.msi from Mono's file dialog)
            // gives app.msi, which becomes the remote file name.
            strLocalMSI = comn.config.g_strLocalFile.Substring((comn.config.g_strLocalFile.LastIndexOfAny(new[] { '\\', '/' }) + 1));
            // Default route is the hidden share cwTemp$ created below. strRemotePath is the
            // alternative route through the C$ share, chosen after the version check.
            strRemoteDir = @"\\" + strComputer + "\\" + "cwTemp$";
            strRemoteFile = strRemoteDir + "\\" + strLocalMSI;
            strRemotePath = remoteCommon + "\\" + strLocalMSI;

            // Describes the share for WNetAddConnection2. lpRemoteName starts as the temporary
            // share and is switched to C$ for version 6 systems.
            objNetResource.dwScope = RESOURCE_GLOBALNET;
            objNetResource.dwType = RESOURCETYPE_ANY;
            objNetResource.dwDisplayType = RESOURCEDISPLAYTYPE_SHARE;
            objNetResource.dwUsage = RESOURCEUSAGE_CONNECTABLE;
            objNetResource.lpLocalName = null;
            objNetResource.lpRemoteName = @"\\" + strComputer + "\\" + "cwTemp$";
            objNetResource.lpComment = null;
            objNetResource.lpProvider = null;

            try
            {

                if ((this != null))
                {
                    frmInstLast.addItem delegateToWriteRes = new addItem(this.AddListItem);
                    // Invoke returns the row created on the UI thread, and every later status
                    // update for this computer targets it.
                    Retlitem = (ListViewItem)this.Invoke(delegateToWriteRes, strComputer);

                    frmInstLast.changeError delChError = this.changeDelError;
                    this.Invoke(delChError, Retlitem, "Connecting machine...");
                }

                // WMI uses the credentials from the checked item. EnablePrivileges turns on the
                // connecting account's privileges for calls made over this scope.
                Conn.EnablePrivileges = true;
                Conn.Username = strUser;
                Conn.Password = strPassword;
                // Connect authenticates right away, so bad credentials or an unreachable host fail
                // here and not in a later query.
                scope = new System.Management.ManagementScope(@"\\" + strComputer + "\\root\\cimv2", Conn);
                scope.Connect();

            }

            catch (Exception ex)
            {
                // Converts the exception to an HRESULT. Three known values get short messages, and
                // every other value gets a generic one.
                intErr = Marshal.GetHRForException(ex);
                comn.clsLogToFile.WriteFile(intErr + ": " + ex.Message + ": Install()", comn.clsLogToFile.LOGTYPE.bcLogError, true);

                //Access is denied
                if (intErr == -2147024891)
                    strResult = "Access denied!";
                    //RPC access violation
                else if (intErr == -1073741819)
                    strResult = "RPC access violation!";
                    //RPC Service is unavailable
                else if (intErr == -2147023174)
                    strResult = "RPC server is unavailable!";
                else
                    strResult = "Remote connection failed!";

                frmInstLast.changeError delconError = this.changeDelError;
                this.Invoke(delconError, Retlitem, strResult);

                return;
            }

            try
            {
                ObjectQuery operatingSystems = new ObjectQuery("SELECT * FROM Win32_OperatingSystem");
                ManagementObjectSearcher searcher = new ManagementObjectSearcher(scope, operatingSystems);
                ManagementObjectCollection queryCollection = null;

                queryCollection = searcher.Get();
                // If several objects come back, the last Version wins; if none comes back,
                // strParentPath stays null.
                foreach (ManagementObject m in queryCollection)
                {
                    strParentPath = m["Version"].ToString();
                }

                if (strParentPath == null)
                {
                    comn.clsLogToFile.WriteFile("No version found for the computer!", comn.clsLogToFile.LOGTYPE.bcLogError, true);

                    strResult = "Error: No version found for the computer!";

                    frmInstLast.changeError delverError = this.changeDelError;
                    this.Invoke(delverError, Retlitem, strResult);

                    return;

                }

                // Only the first character is kept. For example, version 6.1.7601 gives 6 and
                // selects the C$ route with no temporary share.
                if (strParentPath.Length > 1)
                {
                    strParentPath = strParentPath.Substring(0, 1);

                    if (strParentPath == "6")
                    {
                        // From here the package is copied straight to \\computer\C$\file, and the
                        // installer is pointed at that same path.
                        objNetResource.lpRemoteName = remoteCommon;
                        strRemoteFile = strRemotePath;
                        blnVist = true;
                    }
                }
            }

            catch (Exception exVist)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(exVist) + ": " + exVist.Message + Environment.NewLine + exVist.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                strResult = "Error:" + Marshal.GetHRForException(exVist) + ", " + exVist.Message;

                frmInstLast.changeError delverError = this.changeDelError;
                this.Invoke(delverError, Retlitem, strResult);

                return;
            }

            // Share route only: the folder, the space check and the share are needed because the
            // package goes into a new hidden share instead of C$.
            if (!blnVist)
            {
                try
                {
                    String strPath = null;

                    ObjectQuery operatingSystems = new ObjectQuery("SELECT WindowsDirectory FROM Win32_OperatingSystem");
                    ManagementObjectSearcher searcher = new ManagementObjectSearcher(scope, operatingSystems);
                    ManagementObjectCollection queryCollection = null;

                    // Number of bytes in one MiB. For example, 52,428,800 free bytes gives 50,
                    // which fails the default 100 MiB check.
                    long lngBSize = 1048576;
                    long lngBytesAvailable = 0;

                    queryCollection = searcher.Get();
                    foreach (ManagementObject m in queryCollection)
                    {
                        strPath = m["WindowsDirectory"].ToString();
                    }

                    // Keeps the drive letter and colon of the Windows directory, so C:\Windows
                    // gives C:, which serves both as the disk name for the FreeSpace query and as
                    // the folder's drive.
                    strPath = strPath.Substring(0, 2);
                    // The first six characters of cwTemp$ drop the dollar sign. The folder is
                    // therefore C:\cwTemp, while the share keeps the hidden name cwTemp$.
                    strFileDir = strPath + "\\" + remoteTempDir.Substring(0, 6);

                    ObjectQuery freespace = new ObjectQuery("select FreeSpace from Win32_LogicalDisk where Name='" + strPath + "'");
                    ManagementObjectSearcher searcherfs = new ManagementObjectSearcher(scope, freespace);
                    ManagementObjectCollection queryCollectionfs = searcherfs.Get();
                    foreach (ManagementObject m in queryCollectionfs)
                    {
                        lngBytesAvailable = Convert.ToInt64(m["FreeSpace"]) / lngBSize;
                    }

                    if (lngBytesAvailable < packSize)
                    {
                        strResult = "Not enough space to store the pack!";
                        if ((this != null))
                        {
                            frmInstLast.changeError delSpError = this.changeDelError;
                            this.Invoke(delSpError, Retlitem, strResult);
                        }
                        return;
                    }

                }

                catch (Exception ex1)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex1) + ": " + ex1.Message + Environment.NewLine + ex1.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    strResult = "Measuring space failed!";

                    frmInstLast.changeError delmError = this.changeDelError;
                    this.Invoke(delmError, Retlitem, strResult);

                    return;
                }


                try
                {

                    // Creates the folder by launching cmd.exe with md on the remote machine,
                    // because the path is local to that machine and has no network share yet.
                    oClass = new ManagementClass(this.scope, new ManagementPath("Win32_Process"), null);

                    inParams = oClass.GetMethodParameters("Create");
                    inParams["CommandLine"] = "cmd.exe /c md " + strFileDir;

                    outParams2 = oClass.InvokeMethod("Create", inParams, null);
                    if (Convert.ToUInt32(outParams2.Properties["ReturnValue"].Value) != 0)
                    {
                        strResult = "Temporary folder creation failed!";
                        frmInstLast.changeError delFoError = this.changeDelError;
                        this.Invoke(delFoError, Retlitem, strResult);

                        return;
                    }


                }

                catch (Exception exc1)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(exc1) + ": " + exc1.Message + Environment.NewLine + exc1.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    strResult = "Temporary folder creation failed!";
                    frmInstLast.changeError delFoError = this.changeDelError;
                    this.Invoke(delFoError, Retlitem, strResult);

                    return;
                }


                try
                {

                    wmiShare = new ManagementClass(this.scope, new ManagementPath("Win32_Share"), null);

                    inParams = wmiShare.GetMethodParameters("Create");

                    intReturn = 0;
                    inParams["Description"] = "Browsecontrol Client";
                    // Shares the new folder under the hidden name. The copy below writes into this
                    // share, and DeleteFile later removes it by the same name.
                    inParams["Name"] = remoteTempDir;
                    inParams["Path"] = strFileDir;
                    inParams["Type"] = 0; //disk drive

                    //time gap for share
                    System.Threading.Thread.Sleep(500);

                    outParams = wmiShare.InvokeMethod("Create", inParams, null);

                    intReturn = Convert.ToInt32(outParams.Properties["ReturnValue"].Value);

                    switch (intReturn)
                    {
                        //Success
                        //the shared folder already exists
                        case 0:
                        case 22:
                            break;
                        default:
                            {
                                strResult = "Temporary folder sharing failed!";
                                frmInstLast.changeError delShError = this.changeDelError;
                                this.Invoke(delShError, Retlitem, strResult);
                                return;
                            }
                    }
                }

                catch (Exception ex)
                {
                    comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    strResult = "Temporary folder sharing failed!";
                    frmInstLast.changeError delDefError = this.changeDelError;
                    this.Invoke(delDefError, Retlitem, strResult);
                    return;
                }
            }

            try
            {
                // Authenticates this session to the remote share with the item's credentials, so
                // the File.Copy and File.Exists calls on UNC paths that follow can succeed.
                // CONNECT_UPDATE_PROFILE asks Windows to remember the connection.
                intReturn = WNetAddConnection2(ref objNetResource, strPassword, strUser, CONNECT_UPDATE_PROFILE);

                if (intReturn != NO_ERROR)
                {
                    // GetLastWin32Error reads the code kept by SetLastError, and wrapping it gives
                    // the log a readable message.
                    throw new System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error());
                }
            }

            catch (Exception ex3)
            {

                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex3) + ": " + ex3.Message + Environment.NewLine + ex3.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                strResult = "Attempt for a network connection failed!";
                frmInstLast.changeError delConError = this.changeDelError;
                this.Invoke(delConError, Retlitem, strResult);
                if (!blnVist)
                    RemoveTempFolder(remoteTempDir, strFileDir, strLocalMSI);

                return;
            }

            try
            {
                frmInstLast.changeError delcpError = this.changeDelError;
                this.Invoke(delcpError, Retlitem, "Copying file...");

                // Overwrite is true, so a package left from an earlier run is replaced. The
                // exception types below, including any other IOException, are handled here. Any
                // other exception leaves Install and reaches StartInstall's catch, which ends
                // the loop.
                System.IO.File.Copy(comn.config.g_strLocalFile, strRemoteFile, true);
                blnCopied = true;
            }
            catch (System.IO.DirectoryNotFoundException ex4)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex4) + ": " + ex4.Message + Environment.NewLine + ex4.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                strResult = "File copying to remote computer failed!";
                frmInstLast.changeError delcpError = this.changeDelError;
                this.Invoke(delcpError, Retlitem, strResult);

                return;
            }

            catch (System.ArgumentException ex5)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex5) + ": " + ex5.Message + Environment.NewLine + ex5.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                strResult = "File copying to remote computer failed!";
                frmInstLast.changeError delAcpError = this.changeDelError;
                this.Invoke(delAcpError, Retlitem, strResult);

                return;
            }

            catch (System.UnauthorizedAccessException ex6)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex6) + ": " + ex6.Message + Environment.NewLine + ex6.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                strResult = "File copying to remote computer failed!";
                frmInstLast.changeError delUaError = this.changeDelError;
                this.Invoke(delUaError, Retlitem, strResult);

                return;
            }

            catch (System.IO.FileNotFoundException ex7)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex7) + ": " + ex7.Message + Environment.NewLine + ex7.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                strResult = "File copying to remote computer failed!";
                frmInstLast.changeError delFnfError = this.changeDelError;
                this.Invoke(delFnfError, Retlitem, strResult);

                return;
            }

            catch (System.IO.IOException ex10)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex10) + ": " + ex10.Message + Environment.NewLine + ex10.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                strResult = "File copying to remote computer failed!";
                frmInstLast.changeError delIoError = this.changeDelError;
                this.Invoke(delIoError, Retlitem, strResult);

                return;
            }
            finally
            {
                if (!blnCopied)
                {
                    WNetCancelConnection2(objNetResource.lpRemoteName, CONNECT_UPDATE_PROFILE, 1);
                    if (!blnVist)
                        RemoveTempFolder(remoteTempDir, strFileDir, strLocalMSI);
                }
            }

            try
            {
                // Copies the application's own shutdown.exe into the remote system32 through
                // Admin$, but only when the remote copy is missing and a local one exists. The &
                // evaluates both File.Exists calls, and a failure is only logged, so installation
                // continues.
                if (!(System.IO.File.Exists(remoteShutdown)) & System.IO.File.Exists(comn.config.g_strShutdownPath))
                {
                    System.IO.File.Copy(comn.config.g_strShutdownPath, remoteShutdown);
                }
            }

            catch (Exception ex8)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex8) + ": " + ex8.Message + Environment.NewLine + ex8.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
            }

            try
            {

                frmInstLast.changeError delinstall = this.changeDelError;
                this.Invoke(delinstall, Retlitem, "Installing software...");

                // Win32_Product.Install runs on the remote machine, so PackageLocation must be a
                // path that machine can read: the cwTemp$ or C$ UNC path chosen earlier.
                var managementPath = new ManagementPath("Win32_Product");

                wmiProces  = new ManagementClass(this.scope, managementPath, null);

                inParams = wmiProces.GetMethodParameters("Install");
                // Options takes Windows Installer property settings as one string, the same
                // g_strCommand text used in the local msiexec command line.
                inParams["AllUsers"] = true;
                inParams["Options"] = comn.config.g_strCommand;
                inParams["PackageLocation"] = strRemoteFile;

                ManagementBaseObject outParam = wmiProces.InvokeMethod("Install", inParams, null);

                var intErrVal = Convert.ToInt32(outParam["ReturnValue"]);
                // blnFileSapce is set only for 0 and 3010, and it allows the reboot in the
                // finally. 1619, 1603 and 1613 get their own messages, and any other code is
                // thrown as an exception and caught below.
                if (intErrVal == 0)
                {
                    blnFileSapce = true;
                    strResult = "Installation sucessfully completed...!";
                    comn.clsLogToFile.WriteFile("Installation finished successfully on " + strComputer + "!", comn.clsLogToFile.LOGTYPE.bcLogInfo, true);
                    if ((this != null))
                    {
                        frmInstLast.changeError delError = this.changeDelError;
                        this.Invoke(delError, Retlitem, strResult);
                    }

                }
                else if (intErrVal == 1619)
                {
                    strResult = "This installation package could not be opened." +
                                        "Verify that the package exists and that you can access it, or contact the application vendor to verify that this is a valid Windows Installer package. ";
                    comn.clsLogToFile.WriteFile("Response:" + intErrVal, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    if ((this != null))
                    {
                        frmInstLast.changeError delError = this.changeDelError;
                        this.Invoke(delError, Retlitem, strResult);
                    }
                }
                else if (intErrVal == 3010)
                {
                    blnFileSapce = true;
                    strResult = "Installation successfully completed. Changes will not be effective until the system is rebooted. ";
                    
                    comn.clsLogToFile.WriteFile("Installation finished successfully on " + strComputer + "! Changes will not be effective until the system is rebooted.", comn.clsLogToFile.LOGTYPE.bcLogInfo, true);
                    
                    if ((this != null))
                    {
                        frmInstLast.changeError delError = this.changeDelError;
                        this.Invoke(delError, Retlitem, strResult);
                    }
                }
                else if (intErrVal == 1603)
                {
                    strResult = "Fatal error during installation. ";
                    comn.clsLogToFile.WriteFile("Response:" + intErrVal, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    if ((this != null))
                    {
                        frmInstLast.changeError delError = this.changeDelError;
                        this.Invoke(delError, Retlitem, strResult);
                    }
                }
                else if (intErrVal == 1613)
                {
                    strResult = "This installation package cannot be installed by the Windows Installer service.  You must install a Windows service pack that contains a newer version of the Windows Installer service. ";
                    comn.clsLogToFile.WriteFile("Response:" + intErrVal, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    if ((this != null))
                    {
                        frmInstLast.changeError delError = this.changeDelError;
                        this.Invoke(delError, Retlitem, strResult);
                    }
                }
                else
                {
                    comn.clsLogToFile.WriteFile("Response:" + intErrVal, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                    throw (new System.ComponentModel.Win32Exception("Installation failed!"));
                }

            }

            catch (ManagementException manEx)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(manEx) + ": " + manEx.Message + Environment.NewLine + manEx.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                strResult = "Installation failed on remote computer!";
                if ((this != null))
                {
                    frmInstLast.changeError delError = this.changeDelError;
                    this.Invoke(delError, Retlitem, strResult);
                }
                return;
            }

            catch (Exception ex9)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex9) + ": " + ex9.Message + Environment.NewLine + ex9.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                strResult = "Installation failed on remote computer!";
                if ((this != null))
                {
                    frmInstLast.changeError delError = this.changeDelError;
                    this.Invoke(delError, Retlitem, strResult);
                }
                return;
            }
            finally
            {
                // Runs after every outcome of the install step, including the returns in both
                // catches, so cleanup follows every attempt to install the copied package.
                // DeleteFile then rewrites the row's text, and a failed install has its message
                // written back afterwards.
                DeleteFile(remoteTempDir, strRemoteFile, strFileDir, Retlitem, blnVist);
                WNetCancelConnection2(objNetResource.lpRemoteName, CONNECT_UPDATE_PROFILE, 1);
                if (!blnFileSapce)
                    this.Invoke(this.changeDelError, Retlitem, strResult);
                
                // Reboots only when the config asks for it and the install returned 0 or 3010.
                if (comn.config.g_blnReboot & blnFileSapce)
                    Reboot(Retlitem);
            }
        
        }

        private void frmInstLast_FormClosed(object sender, FormClosedEventArgs e)
        {
            
        }

        private void btnFinish_Click(object sender, EventArgs e)
        {
            
        }

        /// <summary>
        /// The designer sets KeyPreview, so the form sees Escape before its child controls do.
        /// Escape is acted on only while Cancel is enabled, which excludes the time an install is
        /// running.
        /// </summary>
        private void frmInstLast_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
                if (btnCancel.Enabled)
                {
                    btnFinish_Click(sender, e);
                }
        }

        private void lnkFaq_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            getFAQ();
        }

        private void btnBack_Click(object sender, EventArgs e)
        {
            try
            {
                // Setting DialogResult closes the modal form and returns Retry to the code that
                // showed it.
                DialogResult = System.Windows.Forms.DialogResult.Retry;
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void btnStop_Click(object sender, EventArgs e)
        {
            try
            {
                if ((MessageBox.Show("Are you sure you want to stop the installations?", comn.config.g_cSTRMSGTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes))
                {
                    // Abort is attempted whenever the thread is still alive; the buttons switch to
                    // the stopped layout either way.
                    if (comn.config.g_installThread.IsAlive)
                        comn.config.g_installThread.Abort();

                    btnBack.Enabled = true;
                    btnStop.Enabled = false;
                    btnCancel.Enabled = true;
                }
            }

            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            // Closes the modal form with OK. The button reads Cancel or Close depending on whether
            // processCompleted has run.
            DialogResult = System.Windows.Forms.DialogResult.OK;
        }

    }
}
