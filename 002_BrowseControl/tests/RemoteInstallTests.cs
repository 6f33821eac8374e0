/*
 * The remote client install wizard (frmInstFirst -> frmInstSecond -> frmInstThird -> frmInstLast) on the PCs of the
 * directory stand-in (stubs/DirectoryServices/directory.txt: EXAMPLE with PC01 on Windows 6.1 and PC03 on 5.1, the
 * account administrator/Admin123), reached through the System.Management and share-connection stand-ins, whose
 * pcs/<NAME> folders stand for the PCs' drives; and Redirect Clients (frmGetClients) against the BCServer stand-in.
 * The pages are shown and worked through their own buttons, as getRemoteInstall joins them through comn.config.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using BrowseControl.comn;
using Microsoft.Win32;
using Xunit;

namespace BrowseControl.Tests
{
    /// <summary>
    /// Works through the install pages and the redirect dialog against the server process from the
    /// shared StandIn fixture. xUnit makes a new instance per test, so the constructor and Dispose
    /// save and restore the ClientInstallPath registry value and give each test its own package
    /// folder.
    /// </summary>
    public class RemoteInstallTests : IClassFixture<StandIn>, IDisposable
    {
        private const string RegPath = @"SOFTWARE\Dorvavik\BrowseControl\BCConsole";
        private readonly StandIn m_standIn;
        /// <summary>
        /// The ClientInstallPath value before the test, or null when it was absent.
        /// </summary>
        private readonly object m_objOldPath;
        private readonly string m_strDir = Path.Combine(Path.GetTempPath(), "pkg-" + Guid.NewGuid().ToString("N"));

        public RemoteInstallTests(StandIn standIn)
        {
            m_standIn = standIn;
            // The forms read these statics, so they are set before any page is created.
            config.g_sktConsole = standIn.Socket;
            config.g_cLOCALCULTURE = Application.CurrentCulture;
            func.getCultureInfo();
            // CreateSubKey opens the key or creates it, so reading also works on a machine where
            // it never existed.
            using (RegistryKey key = Registry.LocalMachine.CreateSubKey(RegPath))
                m_objOldPath = key.GetValue("ClientInstallPath");
            Directory.CreateDirectory(m_strDir);
        }

        public void Dispose()
        {
            using (RegistryKey key = Registry.LocalMachine.CreateSubKey(RegPath))
            {
                // Deletes the value when it was absent before (false means no error if it is
                // already gone), otherwise writes the old value back.
                if (m_objOldPath == null)
                    key.DeleteValue("ClientInstallPath", false);
                else
                    key.SetValue("ClientInstallPath", m_objOldPath);
            }
            Directory.Delete(m_strDir, true);
            // Reset so a later test does not start with this test's value.
            config.g_strLocalFile = null;
        }

        /// <summary>
        /// Flags for the private instance members that are reached by reflection.
        /// </summary>
        private const System.Reflection.BindingFlags Any = System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic;

        private static T find<T>(Form frm, string strName) where T : Control
        {
            return (T)frm.Controls.Find(strName, true).Single();
        }

        /// <summary>A file in the test's folder, named in the Windows form that the console takes (MONO_IOMAP maps it).</summary>
        private string package(string strName)
        {
            // The content "package <name>" is what the test later reads back from the PC folders
            // to prove that this file was copied.
            File.WriteAllText(Path.Combine(m_strDir, strName), "package " + strName);
            // On Unix, Path.Combine joins with '/', so the path is turned into its backslash form.
            return Path.Combine(m_strDir, strName).Replace('/', '\\');
        }

        private static string pcFolder(string strComputer, string strPath)
        {
            // pcs/<NAME> under the test output folder holds the files of each computer.
            return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "pcs", strComputer, strPath);
        }

        /// <summary>Page 1 with the path and a fresh install to this server; returns the messages of Next.</summary>
        private static List<string> firstPage(string strPath, out DialogResult dlgResult)
        {
            using (var frm = new frmInstFirst())
            {
                frm.Show();
                find<TextBox>(frm, "txtPath").Text = strPath;
                find<RadioButton>(frm, "rbFresh").Checked = true;
                find<TextBox>(frm, "txtServer").Text = "localhost";
                // DialogResult is read after the click and before the using disposes the page.
                List<string> lstTexts = ConsoleSession.Closing(find<Button>(frm, "btnNext").PerformClick);
                dlgResult = frm.DialogResult;
                return lstTexts;
            }
        }

        /// <summary>Pages 3 and 4 with the account for the PCs ticked on page 2; returns each row's name and text.</summary>
        private static List<string> install(string strUser, string strPassword)
        {
            using (var frmThird = new frmInstThird())
            {
                frmThird.Show();
                find<TextBox>(frmThird, "txtDomainUser").Text = strUser;
                find<TextBox>(frmThird, "txtDomainPassword").Text = strPassword;
                find<Button>(frmThird, "btnNext").PerformClick();
                // Next on page 3 must accept the account and close with OK before page 4 starts.
                Assert.Equal(DialogResult.OK, frmThird.DialogResult);
            }
            using (var frmLast = new frmInstLast())
            {
                // Mono raises Load (which starts the page's worker) from inside the window's creation, before the form
                // records its thread, so the worker's Invoke would run on the worker; the handle is made first.
                Assert.NotEqual(IntPtr.Zero, frmLast.Handle);
                frmLast.Show();
                // Polls up to 600 times 50 ms, which is 30 s, until Cancel turns into Close.
                // DoEvents pumps messages so the worker's Invoke calls get to run on this thread.
                for (int i = 0; i < 600 && find<Button>(frmLast, "btnCancel").Text != "&Close"; i++)
                {
                    Application.DoEvents();
                    Thread.Sleep(50);
                }
                ProgressBar pgb = find<ProgressBar>(frmLast, "pgbarInstall");
                // A full progress bar shows that every ticked computer was worked through.
                Assert.Equal(pgb.Maximum, pgb.Value);
                // Back closes with Retry, which leaves page 2's list in place so install can run
                // again with another account.
                find<Button>(frmLast, "btnBack").PerformClick();
                Assert.Equal(DialogResult.Retry, frmLast.DialogResult);
                // Each row becomes "computer: status".
                return find<ListView>(frmLast, "lvwLog").Items.Cast<ListViewItem>().Select(i => i.Text + ": " + i.SubItems[1].Text).ToList();
            }
        }

        [Fact]
        public void FirstPageRefusesMissingFileAndOtherNameAndKeepsThePath()
        {
            DialogResult dlgResult;
            // The first path names a file that was never written, so it is refused as missing. The
            // second exists but has another name, and its refusal leaves the page without OK.
            Assert.Equal(new[] { "Please enter a valid file name...!" }, firstPage(Path.Combine(m_strDir, "cwbcclient.msi").Replace('/', '\\'), out dlgResult));
            Assert.Equal(new[] { "The selected file does not match to the selected software type...!" }, firstPage(package("other.msi"), out dlgResult));
            Assert.NotEqual(DialogResult.OK, dlgResult);

            string strPath = package("cwbcclient.msi");
            Assert.Empty(firstPage(strPath, out dlgResult));
            Assert.Equal(DialogResult.OK, dlgResult);
            // Accepting the page stores the path in the registry and builds the command line with
            // the server name typed on page 1.
            Assert.Equal(strPath, conn.registry.clientInstallPath);
            Assert.Equal("USERPARAMS=\"-pswc Admin localhost Admin Admin /QN \"", config.g_strCommand);
        }

        [Theory]
        [InlineData('\\')]
        [InlineData('/')]   // the path as Mono's file dialog (Browse) gives it
        public void InstallOnTwoPcsLeavesThePackageOnEachAndAWrongPasswordIsDenied(char chrSeparator)
        {
            DialogResult dlgResult;
            // With '\\' the Replace changes nothing; with '/' the page gets the forward-slash
            // form.
            firstPage(package("cwbcclient.msi").Replace('\\', chrSeparator), out dlgResult);
            // Removing the Windows folders left by earlier runs means the file assertions below
            // see only this run's copies.
            foreach (string strComputer in new[] { "PC01", "PC03" })
                if (Directory.Exists(pcFolder(strComputer, "Windows")))
                    Directory.Delete(pcFolder(strComputer, "Windows"), true);

            using (var frmSecond = new frmInstSecond())
            {
                // The page is put in config while it is in use and cleared before the using
                // disposes it.
                config.g_frmSecond = frmSecond;
                frmSecond.Show();
                // Next stays disabled until a computer has been added.
                Assert.False(find<Button>(frmSecond, "btnNext").Enabled);
                foreach (string strComputer in new[] { "PC01", "PC03" })
                {
                    find<TextBox>(frmSecond, "txtComputername").Text = strComputer;
                    find<Button>(frmSecond, "btnAdd").PerformClick();
                }
                find<Button>(frmSecond, "btnNext").PerformClick();
                Assert.Equal(DialogResult.OK, frmSecond.DialogResult);

                // The rows come in the reverse order of adding. The wrong password is denied on
                // both computers, and the second run on the same list succeeds on both.
                Assert.Equal(new[] { "PC03: Access denied!", "PC01: Access denied!" }, install("administrator", "wrong"));
                Assert.Equal(new[] { "PC03: The selected software installed successfully.", "PC01: The selected software installed successfully." }, install("administrator", "Admin123"));
                config.g_frmSecond = null;
            }
            foreach (string strComputer in new[] { "PC01", "PC03" })
            {
                // The package ends up under Windows/Installer on each computer, with no copy at
                // the root and no cwTemp folder left behind.
                Assert.Equal("package cwbcclient.msi", File.ReadAllText(pcFolder(strComputer, @"Windows/Installer/cwbcclient.msi")));
                Assert.False(File.Exists(pcFolder(strComputer, "cwbcclient.msi")) || Directory.Exists(pcFolder(strComputer, "cwTemp")));
            }
        }

        [Fact]
        public void RedirectNeedsTheClientPasswordAndSendsRst()
        {
            using (var frm = new frmGetClients())
            {
                config.frmClients = frm;
                frm.Show();
                find<RadioButton>(frm, "rbSpecific").Checked = true;
                find<TextBox>(frm, "txtComputername").Text = "pc02";
                find<Button>(frm, "btnAdd").PerformClick();
                // An imported line that starts with a space gives its name, not an empty row.
                string strList = Path.Combine(m_strDir, "pcs.txt");
                File.WriteAllLines(strList, new[] { " pc05" });
                // The form's private OpenFileDialog is handed the list file, so the import reads
                // it without a user picking it.
                ConsoleSession.OpeningFile((OpenFileDialog)typeof(frmGetClients).GetField("OFD", Any).GetValue(frm), strList);
                // btnImport_Click is invoked directly with a null sender and must report one
                // success message.
                Assert.Equal(new[] { "Successfully imported Computer List" }, ConsoleSession.Closing(() => typeof(frmGetClients).GetMethod("btnImport_Click", Any).Invoke(frm, new object[] { null, EventArgs.Empty })));
                // Names are upper-cased and sorted, so neither their case nor their order matters.
                Assert.Equal(new[] { "PC02", "PC05" }, find<ListView>(frm, "lvwComputers").Items.Cast<ListViewItem>().Select(i => i.Text.ToUpper()).OrderBy(t => t));
                // Without a client password, OK is refused with a message.
                Assert.Equal(new[] { "Please enter client password...!" }, ConsoleSession.Closing(find<Button>(frm, "btnOk").PerformClick));
                find<TextBox>(frm, "txtClientPassword").Text = "Admin";
                Assert.Empty(ConsoleSession.Closing(find<Button>(frm, "btnOk").PerformClick));
            }
            // The server's log must show the RST line carrying the typed computer and the
            // password.
            Assert.True(m_standIn.Logged("Received |RST|PC02|0|Admin|"));
        }
    }
}
