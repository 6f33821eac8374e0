/*
 * Group settings (frmSettings), client settings (frmClient), copy settings (frmCopy) and the options
 * (frmOptions), opened as the main window opens them and worked through their own handlers, against the
 * CWBCFBDB database in computer and user mode and the BCServer stand-in, whose log shows what the console
 * sent. Each test works on groups of its own and removes them afterwards.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using BrowseControl.cls;
using BrowseControl.comn;
using Xunit;

namespace BrowseControl.Tests
{
    /// <summary>
    /// xUnit builds a new SettingsTests for each test but shares one StandIn for the class. So
    /// m_lstGroups and m_intMode belong to a single test, while the StandIn's log grows across
    /// tests, which is why the assertions look for the group's own id in it.
    /// </summary>
    public class SettingsTests : IClassFixture<StandIn>, IDisposable
    {
        private readonly StandIn m_standIn;
        /// <summary>
        /// Ids of the groups Group created in this test, in creation order. Dispose deletes them,
        /// and Group returns the last one.
        /// </summary>
        private readonly List<int> m_lstGroups = new List<int>();
        private readonly object[] m_aobjSettings;
        /// <summary>
        /// Mode of the last Group call. 1 selects the USER-prefixed tables and any other value the
        /// plain ones; it stays 0 in a test that makes no group.
        /// </summary>
        private int m_intMode;

        public SettingsTests(StandIn standIn)
        {
            // The global settings below are set before any dialog opens, because the forms and
            // func read them from config rather than taking them as arguments.
            SchedulerTests.UseDatabase();
            config.g_cLOCALCULTURE = Application.CurrentCulture;
            func.getCultureInfo();
            // OptionsChangeTheOperatorsPasswordOnlyWithTheOldOne sets this to 0 for its operator
            // and puts -1 back in its finally block.
            config.g_INTUSERROLE = -1;
            // Whatever the console sends goes to the StandIn's socket, so m_standIn.Logged can
            // check it afterwards.
            config.g_sktConsole = standIn.Socket;
            m_standIn = standIn;
            // The snapshot must be taken here, before any test writes to SETTINGS_TABLE, or
            // Dispose would restore changed values.
            m_aobjSettings = new[] { "BC_SERVERMODE", "CONSOLE_PORT", "ADDTOGROUP", "ADDTOGROUP_USER" }
                .Select(c => Sql("SELECT " + c + " FROM SETTINGS_TABLE WHERE SETTINGS_ID = 1")).ToArray();
        }

        /// <summary>Puts the database and the console in the mode and makes a group of the current tree.</summary>
        private int Group(int intMode)
        {
            m_intMode = intMode;
            // The mode goes both to the database and to config.g_INTBCMODE, so code reading either
            // one sees the same mode.
            Sql("UPDATE SETTINGS_TABLE SET BC_SERVERMODE = @P0 WHERE SETTINGS_ID = 1", intMode);
            config.g_INTBCMODE = (short)intMode;
            // Mode 1 inserts into USERGROUP_TABLE through generator GEN2, any other mode into
            // GROUP_TABLE through GEN1, always under parent 1. The name is "set" plus 8 hex digits
            // of a new GUID, so it stays unique across runs, and RETURNING hands back the new id.
            m_lstGroups.Add(Convert.ToInt32(Sql(intMode == 1
                ? "INSERT INTO USERGROUP_TABLE (GROUP_ID, GROUP_NAME, PARENT_ID) VALUES (GEN_ID(GROUP_TABLE_GROUP_ID_GEN2, 1), @P0, 1) RETURNING GROUP_ID"
                : "INSERT INTO GROUP_TABLE (GROUP_ID, GROUP_NAME, PARENT_ID) VALUES (GEN_ID(GROUP_TABLE_GROUP_ID_GEN1, 1), @P0, 1) RETURNING GROUP_ID",
                "set" + Guid.NewGuid().ToString("N").Substring(0, 8))));
            return m_lstGroups.Last();
        }

        /// <summary>
        /// Reads from the table of m_intMode, so it gives the right name only after Group has set
        /// the mode.
        /// </summary>
        private string Name(int intGroup)
        {
            return (string)Sql("SELECT GROUP_NAME FROM " + Table + " WHERE GROUP_ID = @P0", intGroup);
        }

        private string Table
        {
            get { return m_intMode == 1 ? "USERGROUP_TABLE" : "GROUP_TABLE"; }
        }

        /// <summary>
        /// Runs after each test. For every recorded group it deletes rows from the port, bypass-exe
        /// and group tables, in that order, prefixing "USER" in mode 1 (for example
        /// USERGROUP_PORT_TABLE), so child rows go before the group row.
        /// </summary>
        public void Dispose()
        {
            string strPrefix = m_intMode == 1 ? "USER" : "";
            foreach (int intGroup in m_lstGroups)
                foreach (string strTable in new[] { "GROUP_PORT_TABLE", "GROUP_BYPASS_EXE_TABLE", "GROUP_TABLE" })
                    Sql("DELETE FROM " + strPrefix + strTable + " WHERE GROUP_ID = @P0", intGroup);
            // Puts back all four captured settings, undoing both Group's mode change and the
            // options test's port and default group.
            Sql("UPDATE SETTINGS_TABLE SET BC_SERVERMODE = @P0, CONSOLE_PORT = @P1, ADDTOGROUP = @P2, ADDTOGROUP_USER = @P3 WHERE SETTINGS_ID = 1", m_aobjSettings);
            // Keeps the in-memory mode equal to the restored BC_SERVERMODE for the next test.
            config.g_INTBCMODE = Convert.ToInt16(m_aobjSettings[0]);
        }

        /// <summary>
        /// Fills every tab of the group settings in one session and applies once. It checks the SET
        /// command, then reopens the dialog to read every value back from storage.
        /// </summary>
        [Theory]
        [InlineData(0)]
        [InlineData(1)]
        public void GroupSettingsOfEveryTabAreStoredSentAndShownAgain(int intMode)
        {
            int intGroup = Group(intMode);
            // A program without version information is bypassed under its checksum, described by its path.
            string strProgram = Path.Combine(m_standIn.Dir, "game.exe");
            File.WriteAllText(strProgram, "not a PE image");
            // Assert.Empty means no message box appears in the whole script, so none of these
            // inputs is refused.
            Assert.Empty(Dialog<frmSettings>(() => func.showSettings(intGroup, "G"), f => new Action[]
            {
                () =>
                {
                    // Each step runs on its own timer tick, so the form's handlers react to one
                    // group of changes before the next.
                    Field<RadioButton>(f, "rbWeb").Checked = true;
                    Field<TextBox>(f, "txtURL").Text = "http://example.org/blocked";
                    Field<TextBox>(f, "txtBlockedMessage").Text = "No, thanks";
                    Field<RadioButton>(f, "rbAppPrompt").Checked = true;
                    Field<TextBox>(f, "txtappMessage").Text = "Not now";
                },
                () => { Field<ComboBox>(f, "cmbPortType").Text = "HTTP"; Field<TextBox>(f, "txtPortNo").Text = "8080"; Field<ComboBox>(f, "CmbFilterType").SelectedItem = "HTTP Filter"; },
                () => Click(f, "btnAdd"),
                () => { Field<TreeView>(f, "tvwOptions").Nodes[0].Checked = false; Field<TreeView>(f, "tvwOptions").Nodes[2].Checked = true; Field<NumericUpDown>(f, "nudSeconds").Value = 30; Field<TextBox>(f, "txtShtMsg").Text = "Bye"; },
                () => { Field<TextBox>(f, "txtApp").Text = "chat.exe"; Field<TextBox>(f, "txtDesc").Text = "Chat"; },
                () => Click(f, "btnBypassAdd"),
                () => Browse(f, strProgram),
                () => Click(f, "btnApply"),
                () => f.Close(),
            }));
            // The console must have sent SET, the group id and 0 in both modes.
            Assert.True(m_standIn.Logged("Received |SET|" + intGroup + "|0|"));

            // getCheckSum is private, so it is reached through reflection on a separate
            // frmSettings. A non-empty result makes the expected bypass row "checksum path"
            // meaningful.
            string strSum = (string)typeof(frmSettings).GetMethod("getCheckSum", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(new frmSettings(), new object[] { strProgram });
            Assert.NotEqual("", strSum);
            Dialog<frmSettings>(() => func.showSettings(intGroup, "G"), f => new Action[]
            {
                () =>
                {
                    Assert.True(Field<RadioButton>(f, "rbWeb").Checked);
                    Assert.Equal("http://example.org/blocked No, thanks Not now", Field<TextBox>(f, "txtURL").Text + " " + Field<TextBox>(f, "txtBlockedMessage").Text + " " + Field<TextBox>(f, "txtappMessage").Text);
                    Assert.True(Field<RadioButton>(f, "rbAppPrompt").Checked);
                    // Rows joins the subitems with spaces: port, port type, filter type.
                    Assert.Equal(new[] { "8080 HTTP HTTP Filter" }, Rows(Field<ListView>(f, "lvwPorts")));
                    // One flag per option node, six in all. Node 0 was unticked and node 2 ticked
                    // in the first session.
                    Assert.Equal(new[] { false, true, true, false, false, false }, Field<TreeView>(f, "tvwOptions").Nodes.Cast<TreeNode>().Select(n => n.Checked));
                    Assert.Equal("30 Bye", Field<NumericUpDown>(f, "nudSeconds").Value + " " + Field<TextBox>(f, "txtShtMsg").Text);
                    // The typed program comes first, then the browsed file, listed by its checksum
                    // with its path as the description.
                    Assert.Equal(new[] { "chat.exe Chat", strSum + " " + strProgram }, Rows(Field<ListView>(f, "lvwApplication")));
                },
                () => f.Close(),
            });
        }

        /// <summary>
        /// Each refused input raises exactly one message box, answered by Dialog, and the messages
        /// must come in script order.
        /// </summary>
        [Fact]
        public void GroupSettingsRefuseBadPortsAndAnEmptyProgramNameAndAddAfterARemove()
        {
            // The first Add has an empty port number, 70000 is out of range, the first 21 is
            // accepted and the second one is a duplicate. An empty bypass entry is refused, and
            // the removal asks for confirmation, which is answered Yes.
            int intGroup = Group(0);
            List<string> lstMessages = Dialog<frmSettings>(() => func.showSettings(intGroup, "G"), f => new Action[]
            {
                () => Click(f, "btnAdd"),
                () => Field<TextBox>(f, "txtPortNo").Text = "70000",
                () => Click(f, "btnAdd"),
                () => Field<TextBox>(f, "txtPortNo").Text = "21",
                () => Click(f, "btnAdd"),
                () => Field<TextBox>(f, "txtPortNo").Text = "21",
                () => Click(f, "btnAdd"),
                () => Click(f, "btnBypassAdd"),
                // A port removed, the next one is added with the default filter type.
                () => { Field<TabControl>(f, "TabSettings").SelectedTab = Field<TabPage>(f, "tabPort"); Field<ListView>(f, "lvwPorts").Items[0].Selected = true; },
                () => Click(f, "btnDelete"),
                () => Field<TextBox>(f, "txtPortNo").Text = "25",
                () => Click(f, "btnAdd"),
                () => Assert.Equal(new[] { "25  Blocked" }, Rows(Field<ListView>(f, "lvwPorts"))),
                () => { Field<Button>(f, "btnApply").Enabled = false; f.Close(); },
            });
            // The port added after the delete shows as "25  Blocked": the port-type subitem is
            // empty, hence the two spaces.
            Assert.Equal(new[]
            {
                "Please enter the port number to blocked!",
                "Port Number should be in the range 1 and 65535.",
                "The Port Number is already blocked.",
                "Please enter the exe name to be bypassed!",
                "Are you sure you want to remove the Port(s)?",
            }, lstMessages);
            // Apply is disabled before Close and the script never clicks it, and after the session
            // no row for the group is in GROUP_PORT_TABLE.
            Assert.Equal(0, Convert.ToInt32(Sql("SELECT COUNT(*) FROM GROUP_PORT_TABLE WHERE GROUP_ID = @P0", intGroup)));
        }

        [Theory]
        [InlineData(0)]
        [InlineData(1)]
        public void ClientSettingsAreStoredSentAndShownAgain(int intMode)
        {
            // showClientSettings takes the group id as a string.
            int intGroup = Group(intMode);
            List<string> lstMessages = Dialog<frmClient>(() => func.showClientSettings(intGroup.ToString(), "G"), f => new Action[]
            {
                () =>
                {
                    // The new password and its confirmation differ, so the first Apply must stop
                    // at "Password mismatch...!". The second Apply, with a matching confirmation,
                    // shows no message.
                    Field<CheckBox>(f, "chkRun").Checked = true;
                    Field<CheckBox>(f, "chkInternet").Checked = true;
                    Field<RadioButton>(f, "rbApply").Checked = true;
                    Field<CheckBox>(f, "chkProtect").Checked = false;
                    Field<CheckBox>(f, "chkShowinTray").Checked = false;
                    Field<TextBox>(f, "txtNewPassword").Text = "secret1";
                    Field<TextBox>(f, "txtConfirm").Text = "secret2";
                },
                () => Click(f, "btnApply"),
                () => Field<TextBox>(f, "txtConfirm").Text = "secret1",
                () => Click(f, "btnApply"),
                () => f.Close(),
            });
            Assert.Equal(new[] { "Password mismatch...!" }, lstMessages);
            // The CST command carries the group id, 0 and the new password.
            Assert.True(m_standIn.Logged("Received |CST|" + intGroup + "|0|secret1|"));
            // The password is compared with the column value exactly as typed.
            Assert.Equal("secret1", Sql("SELECT CLIENT_PASSWORD FROM " + Table + " WHERE GROUP_ID = @P0", intGroup));
            // Read-back order is chkRun, chkShowinTray, chkInternet, chkApp, chkProtect; chkApp is
            // expected ticked though the script never set it.
            Dialog<frmClient>(() => func.showClientSettings(intGroup.ToString(), "G"), f => new Action[]
            {
                () => Assert.Equal(new[] { true, false, true, true, false }, new[] { "chkRun", "chkShowinTray", "chkInternet", "chkApp", "chkProtect" }.Select(c => Field<CheckBox>(f, c).Checked)),
                () => Assert.True(Field<RadioButton>(f, "rbApply").Checked),
                () => f.Close(),
            });
        }

        [Theory]
        [InlineData(0)]
        [InlineData(1)]
        public void CopySettingsMakesTheTickedTargetsEqualToTheSource(int intMode)
        {
            // One source, two targets to tick and one group that must stay untouched.
            int intSource = Group(intMode), intFirst = Group(intMode), intSecond = Group(intMode), intOther = Group(intMode);
            // Log length before the copy, so the final check only looks at what was sent after
            // this point.
            int intLogged = m_standIn.Log().Length;
            settings objSettings = new settings();
            // The source is filled through the settings and client classes directly, not through
            // the dialog: a 45-second shutdown with a message, one port, and the client flags.
            objSettings.UpdateShutdownOptions(45, "Closing time", intSource);
            ListView lvwPorts = new ListView();
            lvwPorts.Items.Add(new ListViewItem(new[] { "25", "SMTP", "Blocked" }));
            objSettings.applyPorts(lvwPorts, intSource);
            // The stored flags read back as 1, 1, 2, 1, 0. Together with "Blocked" being stored as
            // 4, this gives the source string "45Closing time1121025SMTP4".
            new client().updateClientSettings(intSource, 1, 1, 2, 1, 0);

            // The script provokes the three missing-choice messages in turn: no source, no setting
            // ticked, no destination ticked. Then it copies the setting items tagged 4 and 5 to
            // two groups.
            List<string> lstMessages = Dialog<frmCopy>(() => func.showCopy(0), f => new Action[]
            {
                () => Click(f, "btnCopy"),
                () => Item(f, "lvwSource", intSource).Selected = true,
                () => Click(f, "btnCopy"),
                () => { Item(f, "lvwSetting", 4).Checked = true; Item(f, "lvwSetting", 5).Checked = true; },
                () => Click(f, "btnCopy"),
                () => { Item(f, "lvwDest", intFirst).Checked = true; Item(f, "lvwDest", intSecond).Checked = true; },
                () => Click(f, "btnCopy"),
                () => f.Close(),
            });
            Assert.Equal(new[]
            {
                "Please select the source group...!",
                "Please select the setting to copy...!",
                "Please select the destination group/groups...!",
                "Settings successfully copied.",
            }, lstMessages);
            // All compared columns and the LIST of the group's port rows are joined into one
            // string, so one Equal compares everything that was copied.
            string strColumns = "GROUP_SHT_TIME || GROUP_SHT_MESSAGE || RUN_STARTUP || SHOW_SYSTEM_TRAY || SET_INTERNET_ON || ENABLE_APP_BLOCKER || PROTECT_CLIENT"
                + " || (SELECT LIST(PORT_NUMBER || PORT_TYPE || FILTER_TYPE) FROM " + (intMode == 1 ? "USERGROUP_PORT_TABLE" : "GROUP_PORT_TABLE") + " P WHERE P.GROUP_ID = G.GROUP_ID)";
            string strSource = (string)Sql("SELECT " + strColumns + " FROM " + Table + " G WHERE GROUP_ID = @P0", intSource);
            Assert.Equal("45Closing time1121025SMTP4", strSource);
            foreach (int intGroup in new[] { intFirst, intSecond })
            {
                Assert.Equal(strSource, Sql("SELECT " + strColumns + " FROM " + Table + " G WHERE GROUP_ID = @P0", intGroup));
                Assert.True(m_standIn.Logged("Received |SET|" + intGroup + "|0|"));
                // The empty field after "|0|" shows the targets' client password stays empty after
                // the copy.
                Assert.True(m_standIn.Logged("Received |CST|" + intGroup + "|0||"));
            }
            // The unticked group keeps its own values, and nothing after intLogged sent it a SET.
            Assert.NotEqual(strSource, Sql("SELECT " + strColumns + " FROM " + Table + " G WHERE GROUP_ID = @P0", intOther));
            Assert.DoesNotContain("|SET|" + intOther + "|", m_standIn.Log().Substring(intLogged));
        }

        [Theory]
        [InlineData(0)]
        [InlineData(1)]
        public void OptionsStoreTheServerPortAndDefaultGroupOfTheMode(int intMode)
        {
            int intGroup = Group(intMode);
            // Apply writes the server name to the registry, so the old name is kept and put back
            // in finally.
            string strServer = conn.registry.serverName;
            // One more than the stored port, so a successful Apply visibly changes CONSOLE_PORT.
            int intPort = Convert.ToInt32(m_aobjSettings[1]) + 1;
            try
            {
                // The second Apply still has port 70000 but reports only the empty server name, so
                // the server name is checked before the port. The third Apply succeeds and asks
                // for a restart.
                List<string> lstMessages = Dialog<frmOptions>(() => new func().getOptions(), f => new Action[]
                {
                    () => Field<TextBox>(f, "txtConsolePort").Text = "70000",
                    () => Click(f, "btnApply"),
                    () => Field<TextBox>(f, "txtDBserver").Text = "",
                    () => Click(f, "btnApply"),
                    () =>
                    {
                        Field<TextBox>(f, "txtDBserver").Text = "LOCALHOST";
                        Field<TextBox>(f, "txtConsolePort").Text = intPort.ToString();
                        Field<ComboBox>(f, "CmbNew").SelectedItem = Name(intGroup);
                    },
                    () => Click(f, "btnApply"),
                    () => f.Close(),
                });
                Assert.Equal(new[]
                {
                    "Port Number should be in the range 1 and 65535...!",
                    "Server name cannot be empty...!",
                    "Please restart BrowseControl Console for the connection changes to take effect.",
                }, lstMessages);
                Assert.Equal("LOCALHOST", conn.registry.serverName);
                // Only the default-group column of the current mode takes the chosen group.
                Assert.Equal(intGroup, Convert.ToInt32(Sql("SELECT " + (intMode == 1 ? "ADDTOGROUP_USER" : "ADDTOGROUP") + " FROM SETTINGS_TABLE WHERE SETTINGS_ID = 1")));
                // The other mode's column must keep its captured value: index 2 is ADDTOGROUP and
                // index 3 is ADDTOGROUP_USER.
                Assert.Equal(m_aobjSettings[intMode == 1 ? 2 : 3], Sql("SELECT " + (intMode == 1 ? "ADDTOGROUP" : "ADDTOGROUP_USER") + " FROM SETTINGS_TABLE WHERE SETTINGS_ID = 1"));
                Dialog<frmOptions>(() => new func().getOptions(), f => new Action[]
                {
                    () => Assert.Equal("LOCALHOST " + intPort + " " + Name(intGroup), Field<TextBox>(f, "txtDBserver").Text + " " + Field<TextBox>(f, "txtConsolePort").Text + " " + Field<ComboBox>(f, "CmbNew").SelectedItem),
                    () => f.Close(),
                });
            }
            finally
            {
                // Runs even when an assertion fails, so later tests still connect to the original
                // server.
                conn.registry.setRegistryEntry("Server", strServer);
            }
        }

        [Fact]
        public void OptionsChangeTheOperatorsPasswordOnlyWithTheOldOne()
        {
            user objUsers = new user();
            // "o" plus 12 hex digits of a GUID keeps the operator name unique, and delUser removes
            // it in finally.
            string strName = "o" + Guid.NewGuid().ToString("N").Substring(0, 12);
            Assert.True(objUsers.addUser(strName, "old1", 0, "test operator"));
            int intOperator = objUsers.getUserId(strName);
            // The options dialog changes the password of config.g_INTOPERATOR, and role 0 is the
            // value this test sets for it.
            config.g_INTOPERATOR = intOperator;
            config.g_INTUSERROLE = 0;
            try
            {
                List<string> lstMessages = Dialog<frmOptions>(() => new func().getOptions(), f => new Action[]
                {
                    () => { Field<TextBox>(f, "txtOldPassword").Text = "wrong"; Field<TextBox>(f, "txtNewPassword").Text = "new2"; Field<TextBox>(f, "txtConfirm").Text = "new2"; },
                    () => Click(f, "btnApply"),
                    () => Field<TextBox>(f, "txtOldPassword").Text = "old1",
                    () => Click(f, "btnApply"),
                    () => f.Close(),
                });
                Assert.Equal(new[] { "Invalid password...!" }, lstMessages);
                // A successful login with "new2" that returns the same id shows that the second
                // Apply stored the new password.
                Assert.Equal(intOperator, new bcLogin().UserLogin(strName, "new2"));
            }
            finally
            {
                config.g_INTOPERATOR = 0;
                config.g_INTUSERROLE = -1;
                objUsers.delUser(intOperator);
            }
        }

        // ---- helpers ------------------------------------------------------------------------------------

        /// <summary>Clicks Browse and, in the file dialog that opens, opens the file.</summary>
        private static void Browse(frmSettings f, string strFile)
        {
            // The file has to be registered for the OFD dialog before the click, because
            // btnBrowse_Click shows that dialog and waits on it.
            ConsoleSession.OpeningFile(Field<OpenFileDialog>(f, "OFD"), strFile);
            Click(f, "btnBrowse");
        }

        private static ListViewItem Item(Form f, string strList, int intTag)
        {
            // Finds the row by its Tag, which holds a group id or a setting number. Single throws
            // when none or several rows match.
            return Field<ListView>(f, strList).Items.Cast<ListViewItem>().Single(i => Convert.ToInt32(i.Tag) == intTag);
        }

        private static IEnumerable<string> Rows(ListView lvw)
        {
            // One string per row, with the subitems joined by single spaces, so an empty subitem
            // leaves two spaces.
            return lvw.Items.Cast<ListViewItem>().Select(i => string.Join(" ", i.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(s => s.Text)));
        }

        /// <summary>
        /// Opens a dialog the way the main window does and runs the steps one per timer tick inside its modal
        /// loop. A second timer answers every message box Yes (OK) and returns its text, since Mono fires no
        /// timer again while its own Tick runs. The last step closes the dialog.
        /// </summary>
        private static List<string> Dialog<T>(Action open, Func<T, Action[]> script) where T : Form
        {
            var lstMessages = new List<string>();
            Exception error = null;
            Queue<Action> steps = null;
            // Checks for an open message box every 100 ms.
            var boxes = new Timer { Interval = 100 };
            boxes.Tick += (s, e) =>
            {
                // The box is found by its type name, and its text is read from the private field
                // msgbox_text.
                Form box = Application.OpenForms.Cast<Form>().FirstOrDefault(x => x.GetType().Name == "MessageBoxForm");
                if (box != null)
                {
                    lstMessages.Add((string)box.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(box));
                    // Setting DialogResult ends the box's modal loop, so the handler that showed
                    // it continues as if Yes was pressed.
                    box.DialogResult = DialogResult.Yes;
                }
            };
            // Runs the script one step every 100 ms.
            var timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                T form = Application.OpenForms.OfType<T>().FirstOrDefault();
                // Ticks that fire before the dialog is shown are skipped.
                if (form == null || !form.Visible)
                    return;
                // The script is built on the first tick with a visible form, because the steps
                // need that form instance.
                steps = steps ?? new Queue<Action>(script(form));
                try
                {
                    // After a failed step the dialog is closed instead of running later steps, so
                    // open() returns rather than waiting forever.
                    if (error != null)
                        form.Close();
                    else if (steps.Count > 0)
                        steps.Dequeue()();
                }
                catch (Exception ex)
                {
                    // Kept and rethrown after open() returns, because an exception thrown inside a
                    // timer tick would not reach the test method.
                    error = ex;
                }
            };
            boxes.Start();
            timer.Start();
            try
            {
                // Returns only after the dialog closes, which the script's last step or a failure
                // does.
                open();
            }
            finally
            {
                timer.Dispose();
                boxes.Dispose();
            }
            // Wraps the failed step's exception, so the assertion message survives as the inner
            // exception.
            if (error != null)
                throw new Exception("Dialog step failed", error);
            return lstMessages;
        }

        private static TField Field<TField>(object obj, string strName)
        {
            Type t = obj.GetType();
            FieldInfo fi = null;
            // Walks up the base types because a private field declared on a base class is not
            // found on the derived type. If no type declares the name, fi stays null.
            for (; fi == null && t != null; t = t.BaseType)
                fi = t.GetField(strName, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public);
            return (TField)fi.GetValue(obj);
        }

        private static void Click(Form form, string strButton)
        {
            // Calls the button's "_Click" handler directly, with a null sender and empty event
            // args.
            form.GetType().GetMethod(strButton + "_Click", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(form, new object[] { null, EventArgs.Empty });
        }

        private static object Sql(string strSql, params object[] aobjValues)
        {
            // Values bind in order as @P0, @P1 and so on, as the SQL strings in this class expect.
            return SchedulerTests.Sql(strSql, aobjValues);
        }
    }
}
