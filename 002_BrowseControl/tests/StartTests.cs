/*
 * The console's start as Program.Main runs it: the connection dialog's retry, the version and
 * registration checks, the main window's Load, and the operator login.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using BrowseControl;
using BrowseControl.comn;
using Microsoft.Win32;
using Xunit;

namespace BrowseControl.Tests
{
    public class StartTests
    {
        private const string RegPath = @"SOFTWARE\Dorvavik\BrowseControl\BCConsole";

        /// <summary>
        /// Searches the form's whole control tree by name. Single throws when no control, or more
        /// than one, has that name, so a renamed or duplicated control fails the test instead of
        /// letting it edit the wrong box.
        /// </summary>
        private static Control find(Form frm, string strName)
        {
            return frm.Controls.Find(strName, true).Single();
        }

        [Fact]
        public void ConnectionDialogRetryStoresTheServerAndConnects()
        {
            using (var s = new ConsoleSession())
            {
                // The working server name is read before anything changes, so it can be typed back
                // into the dialog and compared with what the dialog writes to the registry.
                string strServer = (string)Registry.LocalMachine.OpenSubKey(RegPath).GetValue("Server");
                Assert.True(func.openDB());
                // The console port is read from the database while it is still reachable; once the
                // registry points at the bad host it can no longer be read.
                string strPort = ConsoleSession.Sql("SELECT CONSOLE_PORT FROM SETTINGS_TABLE WHERE SETTINGS_ID = 1").ToString();
                // A host under the reserved .invalid domain never resolves, so the Connect that
                // follows must fail.
                Registry.LocalMachine.OpenSubKey(RegPath, true).SetValue("Server", "no-such-server.invalid");
                Assert.False(s.Connect());

                // The dialog runs on a thread of its own, as Program.Main's [STAThread] does.
                frmConsoleConnect dlg = null;
                List<string> lstTexts = null;
                var thr = new Thread(() =>
                {
                    dlg = new frmConsoleConnect { m_blnConnection = true };
                    // Showing the dialog must raise exactly one message, and it must name the
                    // failed server; this is checked after the thread ends.
                    lstTexts = ConsoleSession.Closing(() => dlg.Show());
                    find(dlg, "txtServer").Text = strServer;
                    find(dlg, "txtConsolePort").Text = strPort;
                    // Clicking OK with the good server and port is the retry. endConnectionProcess
                    // then runs on the same STA thread that created the dialog.
                    ConsoleSession.Closing(() => ((Button)find(dlg, "btnOK")).PerformClick());
                    func.endConnectionProcess();
                }) { IsBackground = true };
                // The apartment state must be set before Start, and Windows Forms dialogs need an
                // STA thread.
                thr.SetApartmentState(ApartmentState.STA);
                thr.Start();
                // Waits at most 30 seconds, so a hung dialog fails here instead of blocking the
                // run. IsBackground keeps a stuck thread from holding the process open.
                Assert.True(thr.Join(30000));

                Assert.Contains("no-such-server.invalid", lstTexts.Single());
                Assert.Equal(DialogResult.Yes, dlg.DialogResult);
                // The test never writes the working server back, so this check proves that the
                // dialog's retry saved it to the registry.
                Assert.Equal(strServer, Registry.LocalMachine.OpenSubKey(RegPath).GetValue("Server"));
                Assert.True(func.fbConnect() && func.openDB());
            }
        }

        [Fact]
        public void CheckVersionRefusesAnotherVersion()
        {
            using (var s = new ConsoleSession())
            {
                Assert.True(func.openDB());
                object objVersion = ConsoleSession.Sql("SELECT PRESENTVERSION FROM SETTINGS_TABLE WHERE SETTINGS_ID = 1");
                // With a different version in SETTINGS_TABLE, both a full connect and the bare
                // version check must refuse. The finally restores the saved value even when an
                // assertion fails.
                ConsoleSession.Sql("UPDATE SETTINGS_TABLE SET PRESENTVERSION = @p0 WHERE SETTINGS_ID = 1", "3.2.5700");
                try
                {
                    Assert.False(s.Connect());
                    Assert.False(config.g_objReg.checkVersion());
                }
                finally
                {
                    ConsoleSession.Sql("UPDATE SETTINGS_TABLE SET PRESENTVERSION = @p0 WHERE SETTINGS_ID = 1", objVersion);
                }
                // After the restore the same check must pass, which shows that the refusal came
                // from the changed version alone.
                Assert.True(config.g_objReg.checkVersion());
            }
        }

        [Fact]
        public void RegistrationCheckRefusesARowWithoutAValidCode()
        {
            using (new ConsoleSession())
            {
                Assert.True(func.openDB());
                // All three registration columns are saved first, and the finally writes them back
                // together, so the row is left as found whatever the check stores.
                object objStop = ConsoleSession.Sql("SELECT STOP_DATE FROM REGISTRATION_TABLE");
                object objDays = ConsoleSession.Sql("SELECT DAYS_MORE FROM REGISTRATION_TABLE");
                object objLast = ConsoleSession.Sql("SELECT LAST_ACCESSED FROM REGISTRATION_TABLE");
                try
                {
                    bool blnRegistered = true;
                    // blnRegistered starts as true, so a false result can only come from
                    // CheckRegistration. The texts raised during the check must include the
                    // end-of-evaluation message.
                    var lstTexts = ConsoleSession.Closing(() => blnRegistered = config.g_objReg.CheckRegistration(), typeof(frmAbout));

                    Assert.False(blnRegistered);
                    Assert.Contains(lstTexts, t => t.Contains("evaluation period is over"));
                }
                finally
                {
                    ConsoleSession.Sql("UPDATE REGISTRATION_TABLE SET STOP_DATE = @p0, DAYS_MORE = @p1, LAST_ACCESSED = @p2", objStop, objDays, objLast);
                }
            }
        }

        [Fact]
        public void MainWindowLoadBuildsTheTreeAndListsTheRootGroup()
        {
            using (var s = new ConsoleSession())
            {
                Assert.True(s.Connect());
                object objMode = ConsoleSession.Sql("SELECT BC_SERVERMODE FROM SETTINGS_TABLE WHERE SETTINGS_ID = 1");
                // Server mode 0 is forced for the Load; the finally restores the old value.
                ConsoleSession.Sql("UPDATE SETTINGS_TABLE SET BC_SERVERMODE = 0 WHERE SETTINGS_ID = 1");
                // Fixture: group 9701 under root group 1, TEST-PC1 directly in the root and
                // TEST-PC2 inside the new group, with different connection statuses.
                ConsoleSession.Sql("INSERT INTO GROUP_TABLE (GROUP_ID, GROUP_NAME, PARENT_ID) VALUES (9701, @p0, 1)", "Test Lab");
                ConsoleSession.Sql("INSERT INTO COMPUTER_TABLE (COMPUTER_ID, GROUP_ID, COMPUTER_NAME, CONNECTION_STATUS) VALUES (9701, 1, @p0, 1)", "TEST-PC1");
                ConsoleSession.Sql("INSERT INTO COMPUTER_TABLE (COMPUTER_ID, GROUP_ID, COMPUTER_NAME, CONNECTION_STATUS) VALUES (9702, 9701, @p0, 0)", "TEST-PC2");
                try
                {
                    frmBrowseControl frm = null;
                    // An empty list means the main window's Load raised no message.
                    Assert.Empty(ConsoleSession.Closing(() => frm = s.OpenMainWindow()));

                    TreeNode nodRoot = frm.tvwBC.Nodes[0];
                    TreeNode nodGroup = nodRoot.Nodes.Cast<TreeNode>().Single(n => n.Text == "Test Lab");
                    Assert.Equal("Computers", nodRoot.Text);
                    Assert.Contains(nodRoot.Nodes.Cast<TreeNode>(), n => n.Text == "TEST-PC1");
                    Assert.Equal("TEST-PC2", nodGroup.Nodes.Cast<TreeNode>().Single().Text);
                    // Load selects the root node, so the list view shows the root's own children:
                    // the new group and TEST-PC1. TEST-PC2 is left out because it sits one level
                    // down, in Test Lab.
                    Assert.Same(nodRoot, frm.tvwBC.SelectedNode);
                    var astrList = frm.lvwBC.Items.Cast<ListViewItem>().Select(i => i.Text).ToList();
                    Assert.Contains("Test Lab", astrList);
                    Assert.Contains("TEST-PC1", astrList);
                    Assert.DoesNotContain("TEST-PC2", astrList);
                }
                finally
                {
                    // Computer rows are deleted before the group because TEST-PC2 points at group
                    // 9701.
                    ConsoleSession.Sql("DELETE FROM COMPUTER_TABLE WHERE COMPUTER_ID IN (9701, 9702)");
                    ConsoleSession.Sql("DELETE FROM GROUP_TABLE WHERE GROUP_ID = 9701");
                    ConsoleSession.Sql("UPDATE SETTINGS_TABLE SET BC_SERVERMODE = @p0 WHERE SETTINGS_ID = 1", objMode);
                }
            }
        }

        [Fact]
        public void LoginRefusesAWrongPasswordAndEndsOnTheThirdFailure()
        {
            using (new ConsoleSession())
            {
                Assert.True(func.openDB());
                // The password is stored through crypto.EncryptString, so the login can compare a
                // typed password against it; "wrong" must not match.
                ConsoleSession.Sql("INSERT INTO OPERATOR_TABLE (OPERATOR_ID, OPERATOR_NAME, OPERATOR_PASSWORD) VALUES (9701, @p0, @p1)", "startop", BrowseControl.cls.crypto.EncryptString("right"));
                object objSecurity = ConsoleSession.Sql("SELECT ENABLE_PASSWORD FROM SETTINGS_TABLE WHERE SETTINGS_ID = 1");
                ConsoleSession.Sql("UPDATE SETTINGS_TABLE SET ENABLE_PASSWORD = 1 WHERE SETTINGS_ID = 1");
                try
                {
                    Assert.True(config.g_objUser.getSecurity());
                    // The login counter and disconnect flag are global state. They are zeroed here
                    // so the three failures below are counted from a clean start.
                    config.g_intLoginCount = 0;
                    config.g_blndisConnect = false;
                    var frm = new frmLogin();
                    frm.Show();
                    find(frm, "txtuserName").Text = "startop";
                    find(frm, "txtPassword").Text = "wrong";
                    var btnOK = (Button)find(frm, "btnOK");

                    // After the first failure there is one relogin message, no operator id is set,
                    // and the form stays open for another try.
                    Assert.Contains("Please relogin", ConsoleSession.Closing(btnOK.PerformClick).Single());
                    Assert.True(config.g_INTOPERATOR <= 0);
                    Assert.True(frm.Visible);
                    ConsoleSession.Closing(btnOK.PerformClick);
                    // The third failed click ends the login: the message says the console will
                    // quit, and the dialog result is No.
                    Assert.Contains("going to quit", ConsoleSession.Closing(btnOK.PerformClick).Single());
                    Assert.Equal(DialogResult.No, frm.DialogResult);
                    // Either disposed or hidden counts as the form having closed.
                    Assert.True(frm.IsDisposed || !frm.Visible);
                }
                finally
                {
                    ConsoleSession.Sql("UPDATE SETTINGS_TABLE SET ENABLE_PASSWORD = @p0 WHERE SETTINGS_ID = 1", objSecurity);
                    ConsoleSession.Sql("DELETE FROM OPERATOR_TABLE WHERE OPERATOR_ID = 9701");
                }
            }
        }
    }
}
