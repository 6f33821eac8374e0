/*
 * The internet and app-blocker scheduler (frmScheduler), the shutdown scheduler (frmShtSch) and the
 * timer (frmTimer), opened as the main window opens them and worked through their own handlers, against
 * the CWBCFBDB database in computer and user mode and the BCServer stand-in, whose log shows what the
 * console sent. Each test works on a group of its own and removes it afterwards.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using BrowseControl.cls;
using BrowseControl.comn;
using FirebirdSql.Data.FirebirdClient;
using Microsoft.Win32;
using Xunit;

namespace BrowseControl.Tests
{
    /// <summary>A copy of the BCServer stand-in, listening on a free port, with the console socket joined to it.</summary>
    public class StandIn : IDisposable
    {
        /// <summary>
        /// A unique temp folder that holds the copied server binaries and the log that Log and
        /// Logged read.
        /// </summary>
        public readonly string Dir = Path.Combine(Path.GetTempPath(), "bcserver-" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// The test classes put this socket into config.g_sktConsole, so what the console sends
        /// reaches this server.
        /// </summary>
        public readonly Socket Socket = new Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp);
        private Process m_proc;

        public StandIn()
        {
            // The database connection must be set up before Sql can read or change the port.
            SchedulerTests.UseDatabase();
            string strBin = AppDomain.CurrentDomain.BaseDirectory;
            // Climbs until a folder containing stubs is found. TrimEnd drops a trailing '/', so
            // GetDirectoryName returns the parent rather than the same folder.
            while (!Directory.Exists(Path.Combine(strBin, "stubs")))
                strBin = Path.GetDirectoryName(strBin.TrimEnd('/'));
            // Takes the name of the folder above the test output folder (for example, Debug in
            // .../bin/Debug/net48/), so the server binaries come from the same build
            // configuration.
            strBin = Path.Combine(strBin, "stubs", "BCServer", "bin", new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory).Parent.Name, "net48");
            Directory.CreateDirectory(Dir);
            // Leftover .log and .pid files are skipped, so the copy starts without an old log.
            foreach (string strFile in Directory.GetFiles(strBin).Where(f => !f.EndsWith(".log") && !f.EndsWith(".pid")))
                File.Copy(strFile, Path.Combine(Dir, Path.GetFileName(strFile)));
            File.WriteAllText(Path.Combine(Dir, "clients.txt"), "");   // no simulated PCs: the tests' groups stay as they are

            // The stand-in reads CONSOLE_PORT once at start; a free port keeps it clear of any other one running.
            var probe = new TcpListener(IPAddress.Loopback, 0);
            // Port 0 lets the system choose a free port. The listener is stopped at once so the
            // server can bind that port.
            probe.Start();
            int intPort = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            // The old port is saved and written back in the finally block, once the server has
            // logged its start; the database then holds its old value while the server keeps the
            // port it read.
            object objPort = SchedulerTests.Sql("SELECT CONSOLE_PORT FROM SETTINGS_TABLE WHERE SETTINGS_ID = 1");
            SchedulerTests.Sql("UPDATE SETTINGS_TABLE SET CONSOLE_PORT = @P0 WHERE SETTINGS_ID = 1", intPort);
            try
            {
                m_proc = Process.Start(new ProcessStartInfo("mono", "BCServer.exe") { WorkingDirectory = Dir, UseShellExecute = false });
                // Logged waits up to 10 s for the start line.
                Assert.True(Logged("Started: console port " + intPort));
            }
            finally
            {
                SchedulerTests.Sql("UPDATE SETTINGS_TABLE SET CONSOLE_PORT = @P0 WHERE SETTINGS_ID = 1", objPort);
            }
            // Retries the connect up to 50 times, 100 ms apart. From the 50th try the filter no
            // longer matches, so a failure is thrown.
            for (int i = 0; !Socket.Connected; i++)
            {
                try { Socket.Connect(IPAddress.Loopback, intPort); }
                catch (SocketException) when (i < 50) { Thread.Sleep(100); }   // it logs "Started" before it listens
            }
        }

        /// <summary>The stand-in's log so far; other tests' groups of the other mode may share an id, so a test reads the part written after it began.</summary>
        public string Log()
        {
            string strLog = Path.Combine(Dir, "BCServer.log");
            // Empty while the server has not written its log yet.
            return File.Exists(strLog) ? File.ReadAllText(strLog) : "";
        }

        /// <summary>Waits up to 10 s for the text to appear in the stand-in's log.</summary>
        public bool Logged(string strText)
        {
            string strLog = Path.Combine(Dir, "BCServer.log");
            // Checks up to 100 times, with the sleep after each failed check, which is 10 s in
            // all.
            for (int i = 0; i < 100; i++, Thread.Sleep(100))
                if (File.Exists(strLog) && File.ReadAllText(strLog).Contains(strText))
                    return true;
            return false;
        }

        public void Dispose()
        {
            // The console socket is closed first, then the stop file asks the server to end.
            Socket.Close();
            File.WriteAllText(Path.Combine(Dir, "BCServer.stop"), "");
            m_proc.WaitForExit(10000);   // its last database writes are done before the test's clean-up starts
        }
    }

    /// <summary>
    /// Tests the scheduler, shutdown-scheduler and timer dialogs, each on a group that Group
    /// creates and Dispose deletes, with the server mode switched for the test and restored
    /// afterwards.
    /// </summary>
    public class SchedulerTests : IClassFixture<StandIn>, IDisposable
    {
        private readonly StandIn m_standIn;
        /// <summary>
        /// Set by Group; Dispose uses them to pick the tables and the group to delete.
        /// </summary>
        private int m_intGroup, m_intMode;
        private readonly int m_intSavedMode;
        private readonly List<int> m_lstSystems = new List<int>();

        public SchedulerTests(StandIn standIn)
        {
            UseDatabase();
            config.g_cLOCALCULTURE = Application.CurrentCulture;
            func.getCultureInfo();
            config.g_INTUSERROLE = -1;
            config.g_sktConsole = standIn.Socket;
            m_standIn = standIn;
            // Read before Group changes the mode, so Dispose can restore it.
            m_intSavedMode = Convert.ToInt32(Sql("SELECT BC_SERVERMODE FROM SETTINGS_TABLE WHERE SETTINGS_ID = 1"));
        }

        /// <summary>Puts the database and the console in the mode and makes a group with two computers (users in user mode).</summary>
        private void Group(int intMode)
        {
            // Mode 1 works on USERGROUP_TABLE and USER_TABLE, any other mode on GROUP_TABLE and
            // COMPUTER_TABLE. The mode is written to both the database and config.g_INTBCMODE.
            m_intMode = intMode;
            Sql("UPDATE SETTINGS_TABLE SET BC_SERVERMODE = @P0 WHERE SETTINGS_ID = 1", intMode);
            config.g_INTBCMODE = (short)intMode;
            // The group gets a random 8-character name under parent 1, and RETURNING gives back
            // the id drawn from the generator.
            m_intGroup = Convert.ToInt32(Sql(intMode == 1
                ? "INSERT INTO USERGROUP_TABLE (GROUP_ID, GROUP_NAME, PARENT_ID) VALUES (GEN_ID(GROUP_TABLE_GROUP_ID_GEN2, 1), @P0, 1) RETURNING GROUP_ID"
                : "INSERT INTO GROUP_TABLE (GROUP_ID, GROUP_NAME, PARENT_ID) VALUES (GEN_ID(GROUP_TABLE_GROUP_ID_GEN1, 1), @P0, 1) RETURNING GROUP_ID",
                "sch" + Guid.NewGuid().ToString("N").Substring(0, 8)));
            // Two members, whose ids are kept for the timer test.
            for (int i = 0; i < 2; i++)
                m_lstSystems.Add(Convert.ToInt32(Sql(intMode == 1
                    ? "INSERT INTO USER_TABLE (USER_ID, GROUP_ID, USER_NAME) VALUES (GEN_ID(USER_TABLE_USER_ID_GEN, 1), @P0, @P1) RETURNING USER_ID"
                    : "INSERT INTO COMPUTER_TABLE (COMPUTER_ID, GROUP_ID, COMPUTER_NAME) VALUES (GEN_ID(COMPUTER_TABLE_COMPUTER_ID_GEN, 1), @P0, @P1) RETURNING COMPUTER_ID",
                    m_intGroup, "sch" + Guid.NewGuid().ToString("N").Substring(0, 8))));
        }

        public void Dispose()
        {
            // The "USER" prefix turns each table name into its user-mode form, for example
            // USERGROUP_SCHEDULER_TABLE.
            string strPrefix = m_intMode == 1 ? "USER" : "";
            // Allowed-list rows are found through the group's scheduler ids, so they must go
            // before the scheduler rows they hang from.
            Sql("DELETE FROM CUSTOM_ALLOWEDLIST_TABLE WHERE " + (m_intMode == 1 ? "USERGROUP_SCHEDULER_ID" : "GROUP_SCHEDULER_ID") +
                " IN (SELECT GROUP_SCHEDULER_ID FROM " + strPrefix + "GROUP_SCHEDULER_TABLE WHERE GROUP_ID = @P0)", m_intGroup);
            // In mode 1, GROUP_TABLE becomes USERGROUP_TABLE, so the group row itself is deleted
            // last of these three.
            foreach (string strTable in new[] { "GROUP_SCHEDULER_TABLE", "GROUP_SHT_SCHEDULER_TABLE", "GROUP_TABLE" })
                Sql("DELETE FROM " + strPrefix + strTable + " WHERE GROUP_ID = @P0", m_intGroup);
            Sql("DELETE FROM " + (m_intMode == 1 ? "USER_TABLE" : "COMPUTER_TABLE") + " WHERE GROUP_ID = @P0", m_intGroup);
            Sql("UPDATE SETTINGS_TABLE SET BC_SERVERMODE = @P0 WHERE SETTINGS_ID = 1", m_intSavedMode);
            // The mode is restored in the database and in config alike.
            config.g_INTBCMODE = (short)m_intSavedMode;
        }

        [Theory]
        [InlineData(0)]
        [InlineData(1)]
        public void InternetSchedulerStoresEditedSchedulesAndSendsThem(int intMode)
        {
            Group(intMode);
            // Adds Weekly Monday 09–10 with Internet, then 11–12 with the custom allowed list,
            // edits the first row to 08–10, enables the scheduler, applies and closes.
            List<string> lstMessages = Dialog<frmScheduler>(() => func.showScheduler(m_intGroup, "G", 0), f => new Action[]
            {
                () => Click(f, "btnAdd"),
                () => { Field<ComboBox>(f, "cmbSchedule").SelectedItem = "Weekly"; Field<CheckBox>(f, "chkMon").Checked = true; Times(f, 9, 10); },
                () => Click(f, "btnAddSchedule"),
                () => { Times(f, 11, 12); Field<RadioButton>(f, "rbCustomAllowed").Checked = true; },
                () => Click(f, "btnAddSchedule"),
                () => { Field<ListView>(f, "lvwSchedule").Items[0].Selected = true; Field<ListView>(f, "lvwSchedule").Items[0].Focused = true; },
                () => Click(f, "btnEdit"),
                () => Times(f, 8, 10),
                () => Click(f, "btnAddSchedule"),
                () => Click(f, "btnSchedule"),
                () => Click(f, "btnApply"),
                () => f.Close(),
            });
            // The first message is the confirmation that the internet setting will be turned off.
            Assert.Contains("The current internet setting will be set to OFF.", lstMessages[0]);
            // Applying sends SCH with the group id and 0.
            Assert.True(m_standIn.Logged("Received |SCH|" + m_intGroup + "|0|"));

            // Reopened, the dialog shows both schedules as stored, the edited one with its new start, and the scheduler on.
            Dialog<frmScheduler>(() => func.showScheduler(m_intGroup, "G", 0), f => new Action[]
            {
                () =>
                {
                    // Rows are read as their subitem texts joined by spaces, in the order the
                    // dialog lists them.
                    Assert.Equal(new[] { "Weekly 08:00 10:00 Mon  Internet ON", "Weekly 11:00 12:00 Mon  Custom Allowed List ON" },
                        Field<ListView>(f, "lvwSchedule").Items.Cast<ListViewItem>().Select(i => string.Join(" ", i.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(s => s.Text))));
                    Assert.Equal("Disable Sched&uler", Field<Button>(f, "btnSchedule").Text);
                },
                () => Click(f, "btnClear"),
                () => f.Close(),
            });
            // Clear removes every stored schedule of the group, so no row is found and
            // ExecuteScalar gives null.
            Assert.Null(Sql("SELECT FIRST 1 GROUP_SCHEDULER_ID FROM " + (intMode == 1 ? "USER" : "") + "GROUP_SCHEDULER_TABLE WHERE GROUP_ID = @P0", m_intGroup));
        }

        [Theory]
        [InlineData(0)]
        [InlineData(1)]
        public void AppBlockerSchedulerStoresSchedulesAndSendsThem(int intMode)
        {
            Group(intMode);
            using (var session = new ConsoleSession())
            {
                // Opened from the main window's Tools menu with the group selected in the tree.
                Assert.True(session.Connect());
                frmBrowseControl frm = session.OpenMainWindow();
                // Opening the main window leaves the session's socket in config, so the server's
                // socket is put back. It is cleared at the end so the session closes only its own.
                config.g_sktConsole = m_standIn.Socket;
                frm.ActiveControl = frm.tvwBC;
                // The group's node is selected so the Tools menu acts on that group.
                frm.tvwBC.SelectedNode = frmBrowseControl.GetTreenodeGroup(frm.tvwBC.Nodes[0], m_intGroup.ToString());
                // The DropDownOpening handler sets the menu's check mark, so it is invoked before
                // each read of Checked.
                Action openTools = () => frm.GetType().GetMethod("mnuTools_DropDownOpening", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(frm, new object[] { null, EventArgs.Empty });
                openTools();
                Assert.False(Field<ToolStripMenuItem>(frm, "mnuToolsAppSCH").Checked);
                List<string> lstMessages = Dialog<frmScheduler>(() => Click(frm, "mnuToolsAppSCH"), f => new Action[]
                {
                    () => Click(f, "btnAdd"),
                    () => { Field<ComboBox>(f, "cmbSchedule").SelectedItem = "Monthly"; Field<CheckBox>(f, "chkJan").Checked = true; Times(f, 13, 14); },
                    () => Click(f, "btnAddSchedule"),
                    () => Click(f, "btnSchedule"),
                    () => Click(f, "btnApply"),
                    () => f.Close(),
                });
                // Enabling asks exactly one question, answered Yes.
                Assert.Equal(new[] { "Are you sure you want to enable the app blocker scheduler?" }, lstMessages);
                // Applying sends SHA for the group.
                Assert.True(m_standIn.Logged("Received |SHA|" + m_intGroup + "|0|"));

                // The Tools menu's check mark follows the stored state; reopened, the dialog shows the schedule.
                openTools();
                Assert.True(Field<ToolStripMenuItem>(frm, "mnuToolsAppSCH").Checked);
                Dialog<frmScheduler>(() => Click(frm, "mnuToolsAppSCH"), f => new Action[]
                {
                    () => Assert.Equal("Monthly 13:00 14:00 Jan ", string.Join(" ", Field<ListView>(f, "lvwSchedule").Items[0].SubItems.Cast<ListViewItem.ListViewSubItem>().Take(4).Select(s => s.Text))),
                    () => f.Close(),
                });
                config.g_sktConsole = null;   // the session closes its socket, not the stand-in's
            }
        }

        [Fact]
        public void SchedulerRefusesStopBeforeStartOverlapsAndAFullList()
        {
            Group(0);
            // Stores 19 schedules, i:00–i:30 for i from 0 to 18, one short of the limit of 20.
            for (int i = 0; i < 19; i++)
                new schSettings().addSchedule(m_intGroup.ToString(), 1, 0, 0, i + ":00", i + ":30", 1, 0, 0);
            // 21–20 is refused as stop before start, and 5–6 overlaps 5:00–5:30. 21–22 is accepted
            // as the 20th schedule, so 22–23 is refused as over the limit.
            List<string> lstMessages = Dialog<frmScheduler>(() => func.showScheduler(m_intGroup, "G", 0), f => new Action[]
            {
                () => Click(f, "btnAdd"),
                () => Times(f, 21, 20),
                () => Click(f, "btnAddSchedule"),
                () => Times(f, 5, 6),
                () => Click(f, "btnAddSchedule"),
                () => Times(f, 21, 22),
                () => Click(f, "btnAddSchedule"),
                () => Times(f, 22, 23),
                () => Click(f, "btnAddSchedule"),
                () => f.Close(),
            });
            Assert.Equal(new[]
            {
                "Stop Time should be greater than Start Time...!",
                "The Schedule time already exists, it overlaps with an existing schedule...!",
                "Maximum no. of schedules allowed is 20...!",
            }, lstMessages);
            // Only the one accepted schedule was added: 19 + 1 = 20.
            Assert.Equal(20, Convert.ToInt32(Sql("SELECT COUNT(*) FROM GROUP_SCHEDULER_TABLE WHERE GROUP_ID = @P0", m_intGroup)));
        }

        [Theory]
        [InlineData(0)]
        [InlineData(1)]
        public void ShutdownSchedulerStoresSchedulesAndSendsThem(int intMode)
        {
            Group(intMode);
            // The log length at the start, so only text written during this test is searched
            // below.
            int intLogged = m_standIn.Log().Length;
            // Adds Shutdown at 22:30 on the default schedule, then Weekly Boot Monday 07:00. A
            // Daily entry at 22:30 is refused because that time exists, even though the type is
            // still Boot. The scheduler is then enabled and applied.
            List<string> lstMessages = Dialog<frmShtSch>(() => func.showShtScheduler(m_intGroup, "G"), f => new Action[]
            {
                () => Click(f, "btnAdd"),
                () => { f.cmbType.SelectedItem = "Shutdown"; f.dtpTime.Value = DateTime.Today.AddHours(22.5); },
                () => Click(f, "btnAddSchedule"),
                () => { f.cmbType.SelectedItem = "Boot"; f.cmbSchedule.SelectedItem = "Weekly"; f.chkMon.Checked = true; f.dtpTime.Value = DateTime.Today.AddHours(7); },
                () => Click(f, "btnAddSchedule"),
                () => { f.cmbSchedule.SelectedItem = "Daily"; f.dtpTime.Value = DateTime.Today.AddHours(22.5); },
                () => Click(f, "btnAddSchedule"),
                () => Click(f, "btnEnable"),
                () => Click(f, "btnApply"),
                () => f.Close(),
            });
            Assert.Equal(new[] { "Schedule time already exists...!", "Are you sure you want to enable the Shutdown scheduler?" }, lstMessages);
            Assert.True(m_standIn.Logged("Received |SSH|" + m_intGroup + "|"));
            // The shutdown scheduler sends SSH and not the app blocker's SHA.
            Assert.DoesNotContain("Received |SHA|" + m_intGroup + "|", m_standIn.Log().Substring(intLogged));
            Dialog<frmShtSch>(() => func.showShtScheduler(m_intGroup, "G"), f => new Action[]
            {
                () =>
                {
                    // The dialog stores the first entry as Daily and lists it before the Weekly
                    // one.
                    Assert.Equal(new[] { "Daily Shutdown 22:30 ", "Weekly Boot 07:00 Mon " },
                        f.lvwSchedule.Items.Cast<ListViewItem>().Select(i => string.Join(" ", i.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(s => s.Text))));
                    Assert.Equal("Disable Sched&uler", f.btnEnable.Text);
                },
                () => f.Close(),
            });
        }

        [Theory]
        [InlineData(0)]
        [InlineData(1)]
        public void TimerOfSelectedComputersIsStoredSentAndShownAgain(int intMode)
        {
            Group(intMode);
            // The main window's list, both computers selected.
            ListView lvw = new ListView();
            Form main = new Form { Controls = { lvw } };
            main.Show();
            foreach (int intSystem in m_lstSystems)
                lvw.Items.Add(new ListViewItem("PC") { Tag = intSystem.ToString() }).Selected = true;
            // Sets an ON timer of 90 minutes from midnight, which shows as 01:30, and applies it
            // to the selected members.
            Dialog<frmTimer>(() => func.showTimer(m_intGroup.ToString(), "G", m_lstSystems[0].ToString(), "PC", ref lvw), f => new Action[]
            {
                () => { Field<RadioButton>(f, "rboON").Checked = true; Field<DateTimePicker>(f, "DTPTimer").Value = DateTime.Today.AddMinutes(90); },
                () => Click(f, "btnApply"),
                () => f.Close(),
            });
            main.Close();
            foreach (int intSystem in m_lstSystems)
                Assert.True(m_standIn.Logged("Received |SCH|" + m_intGroup + "|" + intSystem + "|"));

            // The second computer alone: its dialog offers the stored ON timer of 01:30.
            Dialog<frmTimer>(() => func.showTimer(m_intGroup.ToString(), "G", m_lstSystems[1].ToString(), "PC"), f => new Action[]
            {
                () =>
                {
                    Assert.True(Field<RadioButton>(f, "rboON").Checked);
                    // When the stored timer is ON, the OFF choice is shown disabled.
                    Assert.False(Field<RadioButton>(f, "rboOFF").Enabled);
                    Assert.Equal("01:30", Field<DateTimePicker>(f, "DTPTimer").Value.ToString("HH:mm"));
                },
                () => f.Close(),
            });
        }

        [Fact]
        public void TimerRefusesAnEmptyPeriod()
        {
            Group(0);
            // A timer set to midnight has zero length. OK refuses it, and the close then asks to
            // quit without applying; both messages are answered Yes.
            List<string> lstMessages = Dialog<frmTimer>(() => func.showTimer(m_intGroup.ToString(), "G", "0", ""), f => new Action[]
            {
                () => Field<DateTimePicker>(f, "DTPTimer").Value = DateTime.Today,
                () => Click(f, "btnOK"),
                () => f.Close(),
            });
            Assert.Equal(new[] { "Enter a valid timer period!", "Are you sure you want to quit without applying the changes?" }, lstMessages);
            // SCHEDULE_TYPE must still read 1, with NULL counted as 1, so the refused timer stored
            // nothing.
            Assert.Equal(1, Convert.ToInt32(Sql("SELECT COALESCE(SCHEDULE_TYPE, 1) FROM GROUP_TABLE WHERE GROUP_ID = @P0", m_intGroup)));
        }

        // ---- helpers ------------------------------------------------------------------------------------

        /// <summary>
        /// Opens a dialog the way the main window does and runs the steps one per timer tick inside its modal
        /// loop. Every message box is answered Yes (OK) and its text returned; the last step closes the dialog.
        /// </summary>
        private static List<string> Dialog<T>(Action open, Func<T, Action[]> script) where T : Form
        {
            // The timer ticks on the UI thread inside the modal loop that open() starts, which is
            // how the steps reach a dialog that blocks the caller.
            var lstMessages = new List<string>();
            Exception error = null;
            Queue<Action> steps = null;
            bool blnBusy = false;
            Stopwatch watch = Stopwatch.StartNew();
            var timer = new System.Windows.Forms.Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                Form[] forms = Application.OpenForms.Cast<Form>().ToArray();
                // Mono shows message boxes as a form named MessageBoxForm whose text is in the
                // private field msgbox_text.
                Form box = forms.FirstOrDefault(x => x.GetType().Name == "MessageBoxForm");
                if (box != null)
                {
                    lstMessages.Add((string)box.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(box));
                    // Setting DialogResult closes the box. The tick returns, so no step runs while
                    // a box is open.
                    box.DialogResult = DialogResult.Yes;
                    return;
                }
                T form = forms.OfType<T>().FirstOrDefault();
                // blnBusy keeps a second step from starting before the previous one has finished.
                if (blnBusy || form == null || !form.Visible)
                    return;
                if (steps == null)
                    steps = new Queue<Action>(script(form));
                // After 60 s the dialog is closed and a TimeoutException is kept, so a dialog that
                // stays open cannot hang the test.
                if (watch.Elapsed.TotalSeconds > 60 && error == null)
                    error = new TimeoutException("The dialog is still open after its steps");
                // The step runs after this tick returns: a timer does not tick again while its own handler waits in a message box.
                blnBusy = true;
                // Once the queue is empty the step is null and ticks do nothing more. The script's
                // last step has to close the form, or the timeout does.
                Action step = error != null ? (Action)form.Close : steps.Count > 0 ? steps.Dequeue() : null;
                form.BeginInvoke((Action)(() =>
                {
                    try
                    {
                        if (step != null)
                            step();
                    }
                    catch (Exception ex)
                    {
                        error = ex;
                    }
                    blnBusy = false;
                }));
            };
            timer.Start();
            try
            {
                // open() returns only when the modal dialog has closed. The finally block disposes
                // the timer even if open throws.
                open();
            }
            finally
            {
                timer.Dispose();
            }
            // An exception from a step or the timeout is rethrown here, after the dialog has
            // closed.
            if (error != null)
                throw new Exception("Dialog step failed", error);
            return lstMessages;
        }

        private static TField Field<TField>(Form form, string strName)
        {
            // Public is included because some forms expose their controls as public fields.
            return (TField)form.GetType().GetField(strName, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(form);
        }

        private static void Click(Form form, string strButton)
        {
            // The handler is found as the control's name plus "_Click" and invoked with a null
            // sender.
            form.GetType().GetMethod(strButton + "_Click", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(form, new object[] { null, EventArgs.Empty });
        }

        /// <summary>Sets the start and stop pickers of frmScheduler to whole hours of today.</summary>
        private static void Times(Form form, int intStart, int intStop)
        {
            Field<DateTimePicker>(form, "DTPStart").Value = DateTime.Today.AddHours(intStart);
            Field<DateTimePicker>(form, "DTPStop").Value = DateTime.Today.AddHours(intStop);
        }

        /// <summary>The server the console connects to is the registry setting its connect dialog writes.</summary>
        internal static void UseDatabase()
        {
            // Writes "localhost" as the Server value under the console's registry key.
            using (RegistryKey key = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\Dorvavik\BrowseControl\BCConsole"))
                key.SetValue("Server", "localhost");
            conn.bConnection.strPconnection = "";
        }

        internal static object Sql(string strSql, params object[] aobjValues)
        {
            // Each call opens its own connection. Values bind to @P0, @P1 and so on, in order, and
            // ExecuteScalar returns the first column of the first row.
            using (var con = new FbConnection(conn.bConnection.connectionString))
            {
                con.Open();
                using (var cmd = new FbCommand(strSql, con))
                {
                    for (int i = 0; i < aobjValues.Length; i++)
                        cmd.Parameters.AddWithValue("@P" + i, aobjValues[i]);
                    return cmd.ExecuteScalar();
                }
            }
        }
    }
}
