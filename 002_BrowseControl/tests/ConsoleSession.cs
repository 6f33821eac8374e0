/*
 * Use: `using (var s = new ConsoleSession()) { s.Connect(); var frm = s.OpenMainWindow(); ... }` does Program.Main's start, registration check left out;
 * the registry Server value points at this machine (BC_SERVER, else localhost) until Dispose. Wrap steps that may show a message box or a dialog
 * in ConsoleSession.Closing(() => ..., typeof(frmX)): it closes them as they open and returns the message texts; ConsoleSession.Answering gives the message
 * boxes an answer and hands other dialogs to a callback. Needs database/setup.sh run first.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using BrowseControl.comn;
using FirebirdSql.Data.FirebirdClient;
using Microsoft.Win32;
using Xunit;

// The console keeps its state in static fields (comn.config), so tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace BrowseControl.Tests
{
    public sealed class ConsoleSession : IDisposable
    {
        private const string RegPath = @"SOFTWARE\Dorvavik\BrowseControl\BCConsole";
        private readonly object m_objOldServer;
        private System.Net.Sockets.Socket m_sktOwn;

        public ConsoleSession()
        {
            using (RegistryKey key = Registry.LocalMachine.CreateSubKey(RegPath))
            {
                m_objOldServer = key.GetValue("Server");
                key.SetValue("Server", Environment.GetEnvironmentVariable("BC_SERVER") ?? "localhost");
            }
            config.g_cLOCALCULTURE = Application.CurrentCulture;
            func.setDateTimeFormat();
        }

        /// <summary>Program.Main's pass up to the registration check: true when the database opens and its version matches.</summary>
        public bool Connect()
        {
            config.g_evtConnectDone.Reset();
            if (!func.fbConnect() || !func.openDB())
                return false;
            func.getCultureInfo();
            config.g_blnRegFlag = false;
            config.g_blnConnectedCon = false;
            if (!config.g_objReg.checkVersion())
                return false;
            config.g_blnConnectedCon = func.consolConnect();
            m_sktOwn = config.g_sktConsole;
            return true;
        }

        /// <summary>Program.Main after the check: the mode, the main form with the operator's settings (0: no login, default settings), shown so Load runs.</summary>
        public frmBrowseControl OpenMainWindow(int intOperator = 0)
        {
            config.g_INTBCMODE = func.getBCSERVERmode();
            config.g_blndisConnect = false;
            config.g_frmBC = new frmBrowseControl();
            if (intOperator > 0)
            {
                config.g_INTOPERATOR = intOperator;
                config.g_INTUSERROLE = config.g_objUser.userAdmin(intOperator);
                func.getOperatorSettings(intOperator);
            }
            else
            {
                func.GetDefaultOperatorSettings();
                config.g_INTUSERROLE = -1;
            }
            config.g_frmBC.Show();
            return config.g_frmBC;
        }

        /// <summary>Runs act while each message box and each form of the given types is closed as it opens; returns the message texts.</summary>
        public static List<string> Closing(Action act, params Type[] dialogs)
        {
            var lstTexts = new List<string>();
            using (var tmr = new Timer { Interval = 100 })
            {
                tmr.Tick += (s, e) =>
                {
                    foreach (Form frm in Application.OpenForms.Cast<Form>().ToList())
                    {
                        if (frm.GetType().Name == "MessageBoxForm")
                            lstTexts.Add((string)frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(frm));
                        else if (!dialogs.Contains(frm.GetType()) || !frm.Visible)
                            continue;
                        frm.Close();
                    }
                };
                tmr.Start();
                act();
            }
            return lstTexts;
        }

        /// <summary>Runs act while each message box is answered with dlgAnswer and each other modal dialog opening is handed to onDialog (closed when null); returns the message texts.</summary>
        public static List<string> Answering(Action act, DialogResult dlgAnswer, Action<Form> onDialog = null)
        {
            var lstTexts = new List<string>();
            var lstSeen = new List<Form>();
            using (var tmr = new Timer { Interval = 100 })
            {
                tmr.Tick += (s, e) =>
                {
                    foreach (Form frm in Application.OpenForms.Cast<Form>().Where(f => f.Visible && f.Modal && !lstSeen.Contains(f)).ToList())
                    {
                        lstSeen.Add(frm);
                        if (frm.GetType().Name == "MessageBoxForm")
                        {
                            lstTexts.Add((string)frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(frm));
                            frm.DialogResult = dlgAnswer;
                        }
                        else if (onDialog != null)
                            onDialog(frm);
                        else
                            frm.Close();
                    }
                };
                tmr.Start();
                act();
            }
            return lstTexts;
        }

        /// <summary>Opens strFile in the file dialog when it shows, shortly after this call.</summary>
        public static void OpeningFile(FileDialog dlg, string strFile)
        {
            var tmr = new Timer { Interval = 300 };
            tmr.Tick += (s, e) =>
            {
                tmr.Dispose();
                ((ComboBox)typeof(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(dlg)).Text = strFile;
                typeof(FileDialog).GetMethod("OnClickOpenSaveButton", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(dlg, new object[] { null, EventArgs.Empty });
            };
            tmr.Start();
        }

        /// <summary>Runs SQL with parameters p0, p1, ... on the console's database and returns the first value.</summary>
        public static object Sql(string strSql, params object[] aobjValues)
        {
            using (var con = new FbConnection(conn.bConnection.connectionString))
            using (var cmd = new FbCommand(strSql, con))
            {
                con.Open();
                for (int i = 0; i < aobjValues.Length; i++)
                    cmd.Parameters.AddWithValue("@p" + i, aobjValues[i]);
                return cmd.ExecuteScalar();
            }
        }

        public void Dispose()
        {
            // A server message being handled holds this lock while its Invoke waits for the form's thread, and Mono
            // does not fail that Invoke when the form goes (Windows does), so the form is closed between messages.
            while (!System.Threading.Monitor.TryEnter(typeof(BrowseControl.cls.stateObject), 50))
                Application.DoEvents();
            try
            {
                if (config.g_frmBC != null && !config.g_frmBC.IsDisposed)
                    config.g_frmBC.Close();
                config.g_frmBC = null;
            }
            finally
            {
                System.Threading.Monitor.Exit(typeof(BrowseControl.cls.stateObject));
            }
            config.g_blndisConnect = true;
            // Only the socket that Connect made: a test may have put a stand-in's socket in g_sktConsole.
            if (m_sktOwn != null && m_sktOwn.Connected)
                m_sktOwn.Close();
            using (RegistryKey key = Registry.LocalMachine.CreateSubKey(RegPath))
            {
                if (m_objOldServer == null)
                    key.DeleteValue("Server", false);
                else
                    key.SetValue("Server", m_objOldServer);
            }
        }
    }
}
