/*
 * The URL filter (frmURLfilter, urlFiltering) and the App Blocker (frmAppBlocker, appBlocker) of a
 * group, driven through the forms' own handlers under Xvfb against the CWBCFBDB database, in both
 * server modes. A timer answers the message boxes (Yes or OK) and hands the file dialogs a file; what
 * the forms send is read from a socket that stands in for the console's link to the server.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using BrowseControl.cls;
using BrowseControl.comn;
using BrowseControl.conn;
using FirebirdSql.Data.FirebirdClient;
using Microsoft.Win32;
using Xunit;

namespace BrowseControl.Tests
{
    /// <summary>These tests switch the server mode in SETTINGS_TABLE and put it back.</summary>
    public class UrlAppTests : IDisposable
    {
        /// <summary>
        /// These reflection flags reach the forms' private handlers and fields as well as their
        /// public ones.
        /// </summary>
        private const BindingFlags Any = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;
        /// <summary>
        /// Holds the text of every message box the timer answered, in order; tests compare against
        /// the whole list or its last entry.
        /// </summary>
        private readonly List<string> m_messages = new List<string>();
        /// <summary>
        /// Records every message box already answered, so a box still visible on the next 50 ms
        /// tick is not recorded or answered twice.
        /// </summary>
        private readonly HashSet<Form> m_answered = new HashSet<Form>();
        /// <summary>
        /// A Windows Forms timer ticks only while a message loop runs. That happens inside modal
        /// dialogs and during the DoEvents loop in Open, so those are the moments when its handler
        /// answers boxes and file dialogs.
        /// </summary>
        private readonly System.Windows.Forms.Timer m_timer = new System.Windows.Forms.Timer { Interval = 50 };
        /// <summary>
        /// Port 0 lets the system pick a free loopback port; the constructor reads the real port
        /// from LocalEndpoint.
        /// </summary>
        private readonly TcpListener m_listener = new TcpListener(IPAddress.Loopback, 0);
        /// <summary>
        /// This is the server end of the loopback pair. Sent and Receive read from it whatever the
        /// forms write to config.g_sktConsole.
        /// </summary>
        private readonly Socket m_server;
        private readonly string m_dir = Path.Combine(Path.GetTempPath(), "urlapp-" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// Random prefix for every URL and program name a test creates, so Mine can pick this
        /// test's rows out from any others in the shared database. xUnit builds a new instance for
        /// each test, so each test gets its own prefix.
        /// </summary>
        private readonly string p = "t" + Guid.NewGuid().ToString("N").Substring(0, 10);
        /// <summary>
        /// The server mode found at construction; Dispose puts it back after the tests change it.
        /// </summary>
        private readonly int m_intMode;
        /// <summary>
        /// The file dialog the timer is waiting for. Give sets it, and the timer clears it once the
        /// dialog is answered.
        /// </summary>
        private FileDialog m_dialog;
        private string m_file;

        public UrlAppTests()
        {
            // CreateSubKey opens the key or creates it, so the Server value can be written even on
            // a machine that never ran the console.
            using (RegistryKey key = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\Dorvavik\BrowseControl\BCConsole"))
                key.SetValue("Server", "localhost");
            bConnection.strPconnection = "";
            config.g_INTUSERROLE = -1;
            config.g_cLOCALCULTURE = Application.CurrentCulture;
            func.getCultureInfo();
            // Read before any test switches modes.
            m_intMode = func.getBCSERVERmode();
            Directory.CreateDirectory(m_dir);

            m_listener.Start();
            config.g_sktConsole = new Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp);
            // Connect completes against the listener's backlog, so the AcceptSocket that follows
            // returns at once with the server end.
            config.g_sktConsole.Connect((IPEndPoint)m_listener.LocalEndpoint);
            m_server = m_listener.AcceptSocket();

            m_timer.Tick += delegate
            {
                foreach (Form form in Application.OpenForms.Cast<Form>().ToList())
                {
                    // The form type name and the field names belong to the message box
                    // implementation's private members. m_answered.Add comes last, so a box is
                    // claimed only if it is a visible message box.
                    if (form.GetType().Name == "MessageBoxForm" && form.Visible && m_answered.Add(form))
                    {
                        m_messages.Add((string)Field(form, "msgbox_text"));
                        // YesNo boxes get Yes; every other box gets OK.
                        form.DialogResult = (MessageBoxButtons)Field(form, "msgbox_buttons") == MessageBoxButtons.YesNo ? DialogResult.Yes : DialogResult.OK;
                    }
                }
                // The dialog's form field is declared on FileDialog, so the base type is passed to
                // Field. The dialog is answered only once its window is visible.
                if (m_dialog != null && ((Form)Field(m_dialog, "form", typeof(FileDialog))).Visible)
                {
                    ((ComboBox)Field(m_dialog, "fileNameComboBox", typeof(FileDialog))).Text = m_file;
                    // m_dialog is cleared before the click, because the click may close the dialog
                    // and return to the handler before another tick. Give then finds it null.
                    FileDialog dialog = m_dialog;
                    m_dialog = null;
                    ((Button)Field(dialog, "openSaveButton", typeof(FileDialog))).PerformClick();
                }
            };
            // Started last, once the socket pair is ready; from here on, any message box shown
            // gets answered.
            m_timer.Start();
        }

        public void Dispose()
        {
            m_timer.Stop();
            SetMode(m_intMode);
            config.g_sktConsole.Close();
            m_server.Close();
            m_listener.Stop();
            // Deletes the temp directory together with every file the tests wrote into it.
            Directory.Delete(m_dir, true);
        }

        [Theory]
        [InlineData(0)]
        [InlineData(1)]
        public void UrlListsAreKeptAcrossReopeningAndSent(int mode)
        {
            // Every name starts with p. a, b and c are typed into the form, while i1 and i2 go
            // into the import file.
            string a = p + "-a.example", b = p + "-b.example", c = p + "-c.example", i1 = p + "-i1.example", i2 = p + "-i2.example";
            string imp = Path.Combine(m_dir, "allowed.txt"), exp = Path.Combine(m_dir, "blocked.txt");
            SetMode(mode);
            int group = NewGroup();
            try
            {
                frmURLfilter form = OpenUrl(group);
                foreach (string url in new[] { a, b, c })
                {
                    // The text is entered with a leading space and in upper case, yet Mine later
                    // finds a, b and c, so Add trims and lowers it.
                    Get<TextBox>(form, "txtURL").Text = " " + url.ToUpper();
                    Call(form, "btnAdd_Click");
                }
                // a and b move to the blocked tab's list, and c to the allowed one.
                Move(form, "lvwURL", "tabBlack", "btnMoveTo_Click", a, b);
                Move(form, "lvwURL", "tabWhite", "btnMoveTo_Click", c);

                File.WriteAllLines(imp, new[] { i1, "http://" + p + "-x.example", "  " + i2.ToUpper(), "" });
                Give(form, "OFD", imp, "btnImpWhite_Click");
                Assert.Equal("Successfully imported Allowed List, avoiding invalid URLs.", m_messages.Last());
                Give(form, "SFD", exp, "btnExpBlack_Click");
                // The export's line order is not relied on, hence the sort.
                Assert.Equal(new[] { a, b }, File.ReadAllLines(exp).OrderBy(s => s));
                Call(form, "btnApply_Click");
                // Apply sends one URL command for the group. Sent strips its timestamp so it can
                // be compared with Command.
                Assert.Equal(Command("URL", group), Sent());
                form.Close();

                form = OpenUrl(group);
                // After reopening, the lists come from the database, which proves that Apply
                // stored them.
                Assert.Equal(new[] { a, b }, Mine(form, "lvwBlack"));
                Assert.Equal(new[] { c, i1, i2 }, Mine(form, "lvwWhite"));
                Move(form, "lvwBlack", "tabBlack", "btnMoveBack_Click", a, b);
                // Once moved back, a and b are removed from the URL list and must then be gone
                // from every list.
                Move(form, "lvwURL", "tabBlack", "btnRemove_Click", a, b);
                Assert.Empty(Mine(form, "lvwURL"));
                form.Close();
                // Closing the form with the removal not applied still sends the group's command.
                Assert.Equal(Command("URL", group), Sent());

                form = OpenUrl(group);
                // The third open confirms that the removal reached the database.
                Assert.Empty(Mine(form, "lvwURL").Concat(Mine(form, "lvwBlack")));
                Assert.Equal(new[] { c, i1, i2 }, Mine(form, "lvwWhite"));
                form.Close();
            }
            finally
            {
                // Runs even after a failed assertion, removing this test's URLs and its group from
                // the shared database.
                foreach (string url in new[] { a, b, c, i1, i2 })
                    new urlFiltering().removeURL(url);
                DeleteGroup(group);
            }
        }

        [Theory]
        [InlineData(0)]
        [InlineData(1)]
        public void CustomAllowedListOfAScheduleIsKept(int mode)
        {
            string a = p + "-a.example", b = p + "-b.example";
            SetMode(mode);
            int group = NewGroup();
            try
            {
                // Adds a schedule to the new group. Its id is given to the form, so the form edits
                // the schedule's own allowed list, not the group's.
                int schedule = new schSettings().addSchedule(group.ToString(), 1, 0, 0, "08:00", "09:00", 1, 1, 1);
                frmURLfilter form = Open(new frmURLfilter { m_intURLGroup = group, blnCustom = true, m_intCustomSCHid = schedule });
                foreach (string url in new[] { a, b })
                {
                    Get<TextBox>(form, "txtURL").Text = url;
                    Call(form, "btnAdd_Click");
                }
                Move(form, "lvwURL", "tabWhite", "btnMoveTo_Click", a, b);
                Call(form, "btnApply_Click");
                // In custom mode Apply sets blnChange; the same flag is checked again after the
                // unapplied close below.
                Assert.True(form.blnChange);
                form.Close();

                form = Open(new frmURLfilter { m_intURLGroup = group, blnCustom = true, m_intCustomSCHid = schedule });
                Assert.Equal(new[] { a, b }, Mine(form, "lvwWhite"));
                Assert.Empty(Mine(form, "lvwURL"));
                // Closed with an edit not applied: recorded for the scheduler as Apply does, and no command for the group.
                Move(form, "lvwWhite", "tabWhite", "btnMoveBack_Click", b);
                form.Close();
                Assert.True(form.blnChange);
                // Waits 300 ms so that a command, had one been sent, would have arrived; Available
                // being 0 shows that none was.
                Thread.Sleep(300);
                Assert.Equal(0, m_server.Available);

                // Opened by the scheduler with its Apply on, and closed with nothing changed: Apply stays on.
                bool blnApply = true;
                // showURLfilter is called with blnApply on; blnApply still true afterwards shows
                // that a close with no change leaves Apply on.
                ConsoleSession.Closing(() => func.showURLfilter(group.ToString(), "", true, schedule, ref blnApply), typeof(frmURLfilter));
                Assert.True(blnApply);
            }
            finally
            {
                new urlFiltering().removeURL(a);
                new urlFiltering().removeURL(b);
                DeleteGroup(group);
            }
        }

        [Fact]
        public void UrlAddRefusesEmptyBadAndDuplicateUrls()
        {
            string a = p + "-a.example";
            // Group 1 is the root group, so no group has to be created here.
            frmURLfilter form = OpenUrl(1);
            try
            {
                Get<TextBox>(form, "txtURL").Text = a;
                Call(form, "btnAdd_Click");
                Assert.Empty(m_messages);
                foreach (string url in new[] { "  ", p + "'s.example", "http://" + a, new string('x', 101), a.ToUpper() })
                {
                    Get<TextBox>(form, "txtURL").Text = url;
                    Call(form, "btnAdd_Click");
                }
                Assert.Equal(new[] { "Please type in URL that you want to add to the list...!", "Please enter a valid URL...!",
                    "Invalid URL...! Please enter your URL without 'http://' as this part of the address is not needed.",
                    "URL length should be less than 100...!", "This URL already exists!" }, m_messages);
                // Only the first, valid add reached the list.
                Assert.Equal(new[] { a }, Mine(form, "lvwURL"));
                form.Close();
            }
            finally
            {
                new urlFiltering().removeURL(a);
            }
        }

        [Theory]
        [InlineData(0)]
        [InlineData(1)]
        public void BlockedProgramsAreKeptAcrossReopeningAndSent(int mode)
        {
            string a = p + "-a.exe", b = p + "-b.exe", sum = null;
            // tool is a plain text file with a .exe name. Having no version resource, it is listed
            // under its checksum.
            string tool = Path.Combine(m_dir, p + "-tool.exe"), imp = Path.Combine(m_dir, "imp.txt"), exp = Path.Combine(m_dir, "exp.txt");
            File.WriteAllText(tool, "no version resource " + p);
            SetMode(mode);
            int group = NewGroup();
            try
            {
                frmAppBlocker form = OpenApp(group);
                form.Controls.Find("txtApp", true)[0].Text = a.ToUpper();
                // The trailing space is dropped, since the export below expects "Test program".
                form.Controls.Find("txtDesc", true)[0].Text = "Test program ";
                Call(form, "btnAdd_Click");
                // A file without a version resource is named by its checksum.
                Give(form, "OFD", tool, "btnBrowse_Click");
                // The checksum entry is found by the path in its second column. It does not start
                // with p, so every later Mine call passes it as also.
                sum = form.lvwApp.Items.Cast<ListViewItem>().Single(i => i.SubItems[1].Text.EndsWith(p + "-tool.exe")).Text;
                Assert.Matches("^[0-9]+$", sum);

                // Passing null as the tab skips the TabBW switch in Move.
                Move(form, "lvwApp", null, "btnMoveTo_Click", a, sum);
                Assert.Equal(new[] { a, sum }.OrderBy(s => s), Mine(form, "lvwBlockedapp", sum));
                Call(form, "btnApply_Click");
                Assert.Equal(Command("BPL", group), Sent());
                Give(form, "SFD", exp, "btnExp_Click");
                // Each exported line is the name, a comma and the description; for the browsed
                // file the description is its full path.
                Assert.Equal(new[] { a + ", Test program", sum + ", " + tool }.OrderBy(s => s), File.ReadAllLines(exp).OrderBy(s => s));

                // The second line has no p prefix, so Mine never lists it either way; only b is
                // checked, after reopening.
                File.WriteAllLines(imp, new[] { b + ", Imported", "mybcserver.exe" });
                Give(form, "OFD", imp, "btnImp_Click");
                Assert.Equal("Successfully imported Blocked List avoiding invalid Applications", m_messages.Last());
                // The import sends the BPL command on its own, without Apply.
                Assert.Equal(Command("BPL", group), Sent());
                // Browse cancelled after the import adds nothing.
                int intApps = form.lvwApp.Items.Count;
                // The shared timer leaves this dialog alone because m_dialog is null, so a
                // separate 300 ms timer presses the Open dialog's Cancel button. It disposes
                // itself on its first tick, so it fires only once.
                var tmr = new System.Windows.Forms.Timer { Interval = 300 };
                tmr.Tick += delegate
                {
                    tmr.Dispose();
                    ((Button)Field(Get<FileDialog>(form, "OFD"), "cancelButton", typeof(FileDialog))).PerformClick();
                };
                tmr.Start();
                Call(form, "btnBrowse_Click");
                Assert.Equal(intApps, form.lvwApp.Items.Count);
                form.Close();

                form = OpenApp(group);
                Assert.Equal(new[] { a, b, sum }.OrderBy(s => s), Mine(form, "lvwBlockedapp", sum));
                Move(form, "lvwBlockedapp", null, "btnMoveBack_Click", a, b, sum);
                Call(form, "btnApply_Click");
                Assert.Equal(Command("BPL", group), Sent());
                // The context menu's Remove, with the form's active control on the list's item area, where a click under Mono can leave it.
                typeof(ContainerControl).GetField("active_control", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(form, typeof(ListView).GetField("item_control", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form.lvwApp));
                Move(form, "lvwApp", null, "mnuRemove_Click", a, b, sum);
                Assert.Empty(Mine(form, "lvwApp", sum));
                form.Close();

                form = OpenApp(group);
                // The final open confirms that nothing from this test is left in either list.
                Assert.Empty(Mine(form, "lvwApp", sum).Concat(Mine(form, "lvwBlockedapp", sum)));
                form.Close();
            }
            finally
            {
                // sum is null if the test failed before reading it; ExeIds maps null to an empty
                // name.
                appBlocker app = new appBlocker();
                foreach (string exe in new[] { a, b, sum })
                    foreach (int id in ExeIds(exe))
                        app.removeEXE(id);
                DeleteGroup(group);
            }
        }

        [Fact]
        public void BlockingStopsAtTwoHundredPrograms()
        {
            appBlocker app = new appBlocker();
            int group = NewGroup();
            // 201 names, numbered 000 to 200, which is one more than the limit.
            string[] names = Enumerable.Range(0, 201).Select(i => p + "-" + i.ToString("000") + ".exe").ToArray();
            try
            {
                foreach (string name in names)
                    Assert.True(app.insertEXE(name, "", 1) > 0);
                frmAppBlocker form = OpenApp(group);
                Move(form, "lvwApp", null, "btnMoveTo_Click", names);
                // Moving all 201 at once raises the limit message once and leaves exactly 200 in
                // the blocked list.
                Assert.Equal(new[] { "Maximum no. of applications can be blocked is 200...!" }, m_messages);
                Assert.Equal(200, Mine(form, "lvwBlockedapp").Length);
                Call(form, "btnApply_Click");
                // The count read back from the database after Apply is also 200.
                Assert.Equal(200, app.getEXEcount(group));
                form.Close();
            }
            finally
            {
                foreach (string name in names)
                    foreach (int id in ExeIds(name))
                        app.removeEXE(id);
                DeleteGroup(group);
            }
        }

        private frmURLfilter OpenUrl(int group)
        {
            frmURLfilter form = new frmURLfilter { m_intURLGroup = group };
            return Open(form);
        }

        private frmAppBlocker OpenApp(int group)
        {
            frmAppBlocker form = new frmAppBlocker { m_intAppGroup = group };
            return Open(form);
        }

        /// <summary>Shows the form and lets its start timer load the first category.</summary>
        private T Open<T>(T form) where T : Form
        {
            // Show is not modal and returns at once; the loop below waits for the form's initial
            // load.
            form.Show();
            var timer = Get<System.Windows.Forms.Timer>(form, "TmrInitial");
            // Runs up to 500 rounds of 10 ms, about 5 seconds. DoEvents lets TmrInitial tick, and
            // the loop ends once the timer has stopped.
            for (int i = 0; i < 500 && timer.Enabled; i++)
            {
                Application.DoEvents();
                Thread.Sleep(10);
            }
            // A timer still running after the wait fails here rather than in a later list check.
            Assert.False(timer.Enabled);
            return form;
        }

        /// <summary>Selects the named items of a list, picks the tab (if any) and runs a handler.</summary>
        private void Move(Form form, string list, string tab, string handler, params string[] items)
        {
            ListView view = Get<ListView>(form, list);
            foreach (ListViewItem item in view.Items)
                item.Selected = items.Contains(item.Text);
            if (tab != null)
                Get<TabControl>(form, "TabBW").SelectedTab = Get<TabPage>(form, tab);
            Call(form, handler);
        }

        /// <summary>Runs a handler whose file dialog is to be given the file.</summary>
        private void Give(Form form, string dialog, string file, string handler)
        {
            m_file = file;
            m_dialog = Get<FileDialog>(form, dialog);
            Call(form, handler);
            // A null value proves that the timer found and answered the dialog while the handler
            // ran.
            Assert.Null(m_dialog);
        }

        /// <summary>This test's items of a list (their names start with p), sorted.</summary>
        private string[] Mine(Form form, string list, string also = "")
        {
            return Get<ListView>(form, list).Items.Cast<ListViewItem>().Select(i => i.Text)
                .Where(s => s.StartsWith(p) || s == also).OrderBy(s => s).ToArray();
        }

        private static void Call(Form form, string handler)
        {
            // Handlers are looked up by name even when private and are called with the form as
            // sender. A wrong name gives a null method and a NullReferenceException.
            form.GetType().GetMethod(handler, Any).Invoke(form, new object[] { form, EventArgs.Empty });
        }

        private static T Get<T>(Form form, string name)
        {
            return (T)Field(form, name);
        }

        private static object Field(object obj, string name, Type type = null)
        {
            // GetField on a derived type does not see private fields declared on a base class, so
            // callers pass the declaring type, FileDialog, for its fields.
            return (type ?? obj.GetType()).GetField(name, Any).GetValue(obj);
        }

        private static string Command(string code, int group)
        {
            // Builds separator, code, separator, group, separator, "0", separator; this is the
            // same shape as the prefix that Sent keeps.
            return config.g_Chr + code + config.g_Chr + group + config.g_Chr + "0" + config.g_Chr;
        }

        /// <summary>The next message on the console's socket, without its timestamp field.</summary>
        private string Sent()
        {
            // Each message starts with an eight-character hex length counted in characters:
            // "0000002A" means 42 characters, which is 84 bytes.
            int length = Convert.ToInt32(Receive(8), 16);
            string plain = "";
            Assert.True(compDecomp.ZDecompressString(Receive(length), ref plain));
            // Trailing separators are trimmed so the last separator found is the one before the
            // timestamp, and the substring keeps everything up to and including it. For sep URL
            // sep 7 sep 0 sep stamp sep, the result is sep URL sep 7 sep 0 sep.
            return plain.Substring(0, plain.TrimEnd(config.g_Chr[0]).LastIndexOf(config.g_Chr) + 1);
        }

        private string Receive(int chars)
        {
            // Two bytes per character, because the text is UTF-16 (Encoding.Unicode).
            byte[] buffer = new byte[chars * 2];
            // A receive that waits more than 10 seconds throws, so a missing message fails instead
            // of hanging.
            m_server.ReceiveTimeout = 10000;
            for (int got = 0; got < buffer.Length;)
            {
                int n = m_server.Receive(buffer, got, buffer.Length - got, SocketFlags.None);
                // Zero bytes means the peer closed the connection before the whole message
                // arrived.
                Assert.True(n > 0);
                got += n;
            }
            return Encoding.Unicode.GetString(buffer);
        }

        private static void SetMode(int mode)
        {
            Sql("UPDATE SETTINGS_TABLE SET BC_SERVERMODE = @P WHERE SETTINGS_ID = 1", mode);
            // Sets the cached config value along with the database row, so the two agree.
            config.g_INTBCMODE = (short)mode;
        }

        private static int NewGroup()
        {
            // Sql flattens the procedure's output into one list; the second value, at index 1, is
            // taken as the new group's id. Parent 1 is the root group.
            return Convert.ToInt32(Sql("EXECUTE PROCEDURE INSERT_GROUP_TABLE(1, @P)", 1)[1]);
        }

        private static void DeleteGroup(int group)
        {
            Sql("EXECUTE PROCEDURE DELETE_GROUP @P", group);
        }

        private static int[] ExeIds(string exe)
        {
            // Returns every row with that name, since more than one row may carry it.
            return Sql("SELECT EXE_ID FROM EXE_TABLE WHERE EXE = @P", exe ?? "").Select(Convert.ToInt32).ToArray();
        }

        /// <summary>All fields of all rows of a statement with one parameter.</summary>
        private static List<object> Sql(string sql, object value)
        {
            // The fields of every row go into one flat list, so multi-column results lose their
            // row boundaries. Callers therefore read single columns or a known index.
            var rows = new List<object>();
            // Opens a new connection for each call and closes it through using, separate from any
            // connection the forms hold.
            using (var cn = new FbConnection(bConnection.connectionString))
            {
                cn.Open();
                using (var cm = new FbCommand(sql, cn))
                {
                    // The single parameter is always named @P, so every statement passed in must
                    // use that name.
                    cm.Parameters.AddWithValue("@P", value);
                    using (FbDataReader dr = cm.ExecuteReader())
                        while (dr.Read())
                            for (int i = 0; i < dr.FieldCount; i++)
                                rows.Add(dr[i]);
                }
            }
            return rows;
        }
    }
}
