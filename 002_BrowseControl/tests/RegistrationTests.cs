/*
 * Registration, About and the Help menu's hand-overs to the system: the registration dialog's input
 * and code checks, frmLimitSystem's cut down to the licence count, About's registration state, and
 * the web link and user guide that reach the stand-in programs in stubs/shell.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using BrowseControl.comn;
using Xunit;

namespace BrowseControl.Tests
{
    /// <summary>
    /// Drives the registration, licence-limit and About forms through their own controls, each
    /// inside a ConsoleSession held by using so it is disposed even when an assertion throws.
    /// </summary>
    public class RegistrationTests
    {
        /// <summary>
        /// Find searches nested containers as well (second argument true), and Single throws when
        /// the name matches no control or several, so a renamed control fails the test at once
        /// instead of yielding null.
        /// </summary>
        private static T find<T>(Form frm, string strName) where T : Control
        {
            return (T)frm.Controls.Find(strName, true).Single();
        }

        /// <summary>
        /// Reads the four REGISTRATION_TABLE columns with one query each, adds the row count of
        /// PREVIOUS_REGISTRATION_TABLE, and joins the five values with '|'. Comparing this string
        /// before and after a click shows that neither table changed.
        /// </summary>
        private static string storedRegistration()
        {
            return string.Join("|", new[] { "ORGANIZATION", "NO_OF_LICENCES", "ACTIVATION_CODE", "DAYS_MORE" }
                .Select(c => ConsoleSession.Sql("SELECT " + c + " FROM REGISTRATION_TABLE"))
                .Concat(new[] { ConsoleSession.Sql("SELECT COUNT(*) FROM PREVIOUS_REGISTRATION_TABLE") }));
        }

        /// <summary>
        /// Each row is one refused input. The last row has well-formed fields, so it gets past the
        /// field checks and is refused by the code check. Because the message is matched with
        /// StartsWith, a longer text still passes.
        /// </summary>
        [Theory]
        [InlineData("", "5", "QWERTY123456ASDF", "Enter organization name...!")]
        [InlineData("Acme@Ltd", "5", "QWERTY123456ASDF", "Organization name contains characters which are not allowed")]
        [InlineData("Acme Ltd", "", "QWERTY123456ASDF", "Enter no: of Licences...!")]
        [InlineData("Acme Ltd", "0", "QWERTY123456ASDF", "No: of Licences should be greater than zero...!")]
        [InlineData("Acme Ltd", "5", "", "Invalid Activation Code...!")]
        [InlineData("Acme Ltd", "5", "QWERTY123456ASDF", "Invalid Activation Code...! Please carefully enter")]
        public void RegistrationRefusesBadInputAndAMadeUpCode(string strOrg, string strLicences, string strCode, string strMessage)
        {
            using (new ConsoleSession())
            {
                string strBefore = storedRegistration();
                var frm = new frmRegistration { m_blnRegAgain = true };
                frm.Show();
                find<TextBox>(frm, "txtOrg").Text = strOrg;
                find<TextBox>(frm, "txtNOL").Text = strLicences;
                find<TextBox>(frm, "txtCode1").Text = strCode;
                var btnReg = find<Button>(frm, "btnReg");

                // Single requires the click to raise exactly one message box.
                Assert.StartsWith(strMessage, ConsoleSession.Closing(btnReg.PerformClick).Single());
                // The button stays enabled and the stored string is unchanged, so a refused
                // attempt neither locks the form nor writes a registration.
                Assert.True(btnReg.Enabled);
                Assert.Equal(strBefore, storedRegistration());
                frm.Close();
            }
        }

        [Fact]
        public void LimitSystemAnswersYesOnlyOnceTheComputersFitTheLicences()
        {
            using (new ConsoleSession())
            {
                // The licence count is set to the current computer count, so the two rows inserted
                // next leave the form exactly two computers over. For example, with 3 computers
                // m_intNOL is 3, there are 5 listed, and 2 must be ticked.
                int intLicences = config.g_objReg.computerCount();
                ConsoleSession.Sql("INSERT INTO COMPUTER_TABLE (COMPUTER_ID, GROUP_ID, COMPUTER_NAME, ALIAS, CONNECTION_STATUS) VALUES (9711, 1, @p0, @p0, 0)", "LIMIT-PC1");
                ConsoleSession.Sql("INSERT INTO COMPUTER_TABLE (COMPUTER_ID, GROUP_ID, COMPUTER_NAME, ALIAS, CONNECTION_STATUS) VALUES (9712, 1, @p0, @p0, 0)", "LIMIT-PC2");
                // The fixed ids 9711 and 9712 let the finally block remove the rows even when an
                // assertion fails part-way.
                try
                {
                    var frm = new frmLimitSystem { m_intNOL = intLicences };
                    frm.Show();
                    var lvw = find<ListView>(frm, "lvwComputers");
                    var btnYes = find<Button>(frm, "btnYes");
                    // The Tag is compared as a string, so each list item carries its computer id
                    // as text.
                    lvw.Items.Cast<ListViewItem>().Single(i => (string)i.Tag == "9711").Checked = true;

                    // With only one computer ticked, answering Yes still yields just the "Select
                    // at least 2" message. DialogResult stays None and no row is deleted, so the
                    // count is still two over.
                    Assert.StartsWith("Select at least 2 computer(s)", ConsoleSession.Answering(btnYes.PerformClick, DialogResult.Yes).Single());
                    Assert.Equal(DialogResult.None, frm.DialogResult);
                    Assert.Equal(intLicences + 2, config.g_objReg.computerCount());

                    // With both ticked, the click asks for confirmation, closes with Yes, and the
                    // count drops back to the licence count, so exactly the ticked computers were
                    // removed.
                    lvw.Items.Cast<ListViewItem>().Single(i => (string)i.Tag == "9712").Checked = true;
                    Assert.StartsWith("Are you sure", ConsoleSession.Answering(btnYes.PerformClick, DialogResult.Yes).Single());
                    Assert.Equal(DialogResult.Yes, frm.DialogResult);
                    Assert.Equal(intLicences, config.g_objReg.computerCount());
                    frm.Close();
                }
                finally
                {
                    // Deleting rows that the form already removed affects nothing, so this
                    // clean-up runs whatever happened above.
                    ConsoleSession.Sql("DELETE FROM COMPUTER_TABLE WHERE COMPUTER_ID IN (9711, 9712)");
                }
            }
        }

        [Fact]
        public void AboutShowsTheShippedDatabaseAsUnregistered()
        {
            using (new ConsoleSession())
            {
                var frm = new frmAbout();
                frm.Show();
                // The database the session opens is expected to carry no registration.
                Assert.Equal("This copy is unregistered.", find<Label>(frm, "lblOrg").Text);
                frm.Close();
            }
        }
    }

    /// <summary>
    /// Runs Help menu handlers on a fresh main window and reads which program the handler started,
    /// and with what argument, from the log file written by the programs in stubs/shell.
    /// </summary>
    public class HelpTests
    {
        /// <summary>Runs act with stubs/shell first on the PATH; returns the lines that its programs logged.</summary>
        private static string[] handedToSystem(Action act)
        {
            // Climbs five folders from the test output folder to reach stubs/shell, so this
            // depends on the build's output layout.
            string strShell = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/shell"));
            // A unique log name per call keeps lines from earlier runs or other calls out of the
            // result.
            string strLog = Path.Combine(Path.GetTempPath(), "shell-open-" + Guid.NewGuid().ToString("N") + ".log");
            string strPath = Environment.GetEnvironmentVariable("PATH");
            // Putting stubs/shell before the old PATH makes its programs win over any same-named
            // program elsewhere.
            Environment.SetEnvironmentVariable("PATH", strShell + Path.PathSeparator + strPath);
            Environment.SetEnvironmentVariable("SHELL_OPEN_LOG", strLog);
            try
            {
                // The handler must show no message box.
                Assert.Empty(ConsoleSession.Closing(act));
                // The process is started and writes on its own, so this polls up to 100 times 50
                // ms, which is 5 s, and stops once the log exists and is non-empty.
                for (int i = 0; i < 100 && !(File.Exists(strLog) && new FileInfo(strLog).Length > 0); i++)
                    Thread.Sleep(50);
                // An empty array when nothing was logged lets the caller's Single fail on a count
                // of zero.
                return File.Exists(strLog) ? File.ReadAllLines(strLog) : new string[0];
            }
            finally
            {
                // The finally block always restores PATH, clears the variable and removes the log.
                // File.Delete does not throw for a missing file.
                Environment.SetEnvironmentVariable("PATH", strPath);
                Environment.SetEnvironmentVariable("SHELL_OPEN_LOG", null);
                File.Delete(strLog);
            }
        }

        private static void menuClick(string strHandler)
        {
            // The handler is private, so it is invoked by reflection with the form as sender. The
            // using disposes the form after the call returns.
            using (var frm = new frmBrowseControl())
                typeof(frmBrowseControl).GetMethod(strHandler, System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)
                    .Invoke(frm, new object[] { frm, EventArgs.Empty });
        }

        [Fact]
        public void HelpMenuWebLinkReachesTheBrowser()
        {
            // Single requires exactly one program start.
            Assert.Equal("explorer.exe http://www.vendor.example/faqs.htm", handedToSystem(() => menuClick("mnuHelpFAQ_Click")).Single());
        }

        [Fact]
        public void UserGuideOpensTheHelpDocumentBesideTheProgram()
        {
            // First checks that BCHelp.chm is deployed beside the assembly. The expected argument
            // joins Application.StartupPath and the file name with a backslash.
            Assert.True(File.Exists(Path.Combine(Path.GetDirectoryName(typeof(frmBrowseControl).Assembly.Location), "BCHelp.chm")));
            Assert.Equal("explorer.exe " + Application.StartupPath + @"\BCHelp.chm", handedToSystem(() => menuClick("mnuHelpUserGuide_Click")).Single());
        }
    }
}
