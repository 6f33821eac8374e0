/*
 * The main window's commands to clients (internet on/off and its settings, locks and blocks, shutdown,
 * restart, boot, stop service, uninstall, system information) through the form's own handlers, after
 * ConsoleSession's start, with the console's socket joined to a BCServer stand-in of its own (StandIn,
 * SchedulerTests.cs), whose log shows what the console sent and whose answers move the views. Each test
 * works on a group with two computers (users in user mode) of its own and removes them afterwards.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using BrowseControl.comn;
using Xunit;

namespace BrowseControl.Tests
{
    /// <summary>
    /// xUnit builds a new instance for each test, so the constructor and Dispose surround every
    /// single test.
    /// </summary>
    public class CommandTests : IDisposable
    {
        /// <summary>
        /// These flags let reflection reach the private handlers and fields of frmBrowseControl.
        /// </summary>
        private const BindingFlags Any = BindingFlags.Instance | BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic;
        private readonly ConsoleSession m_session = new ConsoleSession();
        private readonly object[] m_aobjSaved;
        private StandIn m_standIn;
        private frmBrowseControl m_frm;
        /// <summary>
        /// m_intMode 1 selects the user and user-group tables; 0 selects the computer and group
        /// tables.
        /// </summary>
        private int m_intMode, m_intGroup;
        /// <summary>
        /// Leaf ids are kept in insert order; Status and the assertions index them by position.
        /// </summary>
        private readonly List<int> m_lstLeaves = new List<int>();

        public CommandTests()
        {
            Assert.True(func.openDB());
            m_aobjSaved = new[] { "BC_SERVERMODE", "BC_MODE", "CONSOLE_PORT" }.Select(c => ConsoleSession.Sql("SELECT " + c + " FROM SETTINGS_TABLE WHERE SETTINGS_ID = 1")).ToArray();
        }

        public void Dispose()
        {
            m_session.Dispose();
            if (m_standIn != null)
                m_standIn.Dispose();
            string strLeaves = m_intMode == 1 ? "USER_TABLE" : "COMPUTER_TABLE";
            // Leaves are deleted before groups. The group delete also matches PARENT_ID, which
            // removes child groups such as the one the last test adds under the test group.
            ConsoleSession.Sql("DELETE FROM " + strLeaves + " WHERE GROUP_ID = @p0", m_intGroup);
            ConsoleSession.Sql("DELETE FROM " + (m_intMode == 1 ? "USERGROUP_TABLE" : "GROUP_TABLE") + " WHERE GROUP_ID = @p0 OR PARENT_ID = @p0", m_intGroup);
            ConsoleSession.Sql("UPDATE SETTINGS_TABLE SET BC_SERVERMODE = @p0, BC_MODE = @p1, CONSOLE_PORT = @p2 WHERE SETTINGS_ID = 1", m_aobjSaved);
        }

        /// <summary>A group with two connected computers (users), a stand-in in the same mode, and the main window joined to it.</summary>
        private void Open(int intMode)
        {
            m_intMode = intMode;
            ConsoleSession.Sql("UPDATE SETTINGS_TABLE SET BC_SERVERMODE = @p0, BC_MODE = @p0 WHERE SETTINGS_ID = 1", intMode);
            // RETURNING hands back the new GROUP_ID; each mode uses a different generator.
            m_intGroup = Convert.ToInt32(ConsoleSession.Sql(intMode == 1
                ? "INSERT INTO USERGROUP_TABLE (GROUP_ID, GROUP_NAME, PARENT_ID) VALUES (GEN_ID(GROUP_TABLE_GROUP_ID_GEN2, 1), 'cmdGroup', 1) RETURNING GROUP_ID"
                : "INSERT INTO GROUP_TABLE (GROUP_ID, GROUP_NAME, PARENT_ID) VALUES (GEN_ID(GROUP_TABLE_GROUP_ID_GEN1, 1), 'cmdGroup', 1) RETURNING GROUP_ID"));
            // Two leaves are made, each with a random 8-hex-digit name. Computers use the name as
            // their alias too and have CONNECTION_STATUS 1; users get LOGIN_COUNT 1.
            for (int i = 0; i < 2; i++)
                m_lstLeaves.Add(Convert.ToInt32(ConsoleSession.Sql(intMode == 1
                    ? "INSERT INTO USER_TABLE (USER_ID, GROUP_ID, USER_NAME, LOGIN_COUNT) VALUES (GEN_ID(USER_TABLE_USER_ID_GEN, 1), @p0, @p1, 1) RETURNING USER_ID"
                    : "INSERT INTO COMPUTER_TABLE (COMPUTER_ID, GROUP_ID, COMPUTER_NAME, ALIAS, CONNECTION_STATUS) VALUES (GEN_ID(COMPUTER_TABLE_COMPUTER_ID_GEN, 1), @p0, @p1, @p1, 1) RETURNING COMPUTER_ID",
                    m_intGroup, "cmd" + Guid.NewGuid().ToString("N").Substring(0, 8))));
            m_standIn = new StandIn();
            ConsoleSession.Sql("UPDATE SETTINGS_TABLE SET CONSOLE_PORT = @p0 WHERE SETTINGS_ID = 1", ((IPEndPoint)m_standIn.Socket.RemoteEndPoint).Port);
            Assert.True(m_session.Connect());
            Assert.True(config.g_blnConnectedCon);
            ConsoleSession.Sql("UPDATE SETTINGS_TABLE SET CONSOLE_PORT = @p0 WHERE SETTINGS_ID = 1", m_aobjSaved[2]);
            m_frm = m_session.OpenMainWindow();
            SelectGroup();
        }

        /// <summary>Runs the handler, answering its message boxes; returns their texts.</summary>
        private List<string> Click(string strHandler, DialogResult dlgAnswer = DialogResult.OK)
        {
            return ConsoleSession.Answering(() => Handler(strHandler), dlgAnswer);
        }

        private void Handler(string strHandler)
        {
            // Every handler gets the form as sender and EventArgs.Empty; an exception inside a
            // handler arrives wrapped in TargetInvocationException.
            typeof(frmBrowseControl).GetMethod(strHandler, Any).Invoke(m_frm, new object[] { m_frm, EventArgs.Empty });
        }

        private void SelectGroup()
        {
            // Both Focus and ActiveControl are set, so any handler that picks its target from the
            // active control sees the tree.
            m_frm.tvwBC.Focus();
            m_frm.ActiveControl = m_frm.tvwBC;
            m_frm.tvwBC.SelectedNode = frmBrowseControl.GetTreenodeGroup(m_frm.tvwBC.Nodes[0], m_intGroup.ToString());
        }

        /// <summary>Selects the group in the tree, then focuses the leaf's row in the list.</summary>
        private ListViewItem Row(int intLeaf)
        {
            // The group is selected first so that the list shows its members.
            SelectGroup();
            m_frm.lvwBC.Focus();
            m_frm.ActiveControl = m_frm.lvwBC;
            ListViewItem item = LeafRow(intLeaf);
            item.Selected = true;
            item.Focused = true;
            return item;
        }

        private string StandInLog()
        {
            return File.ReadAllText(Path.Combine(m_standIn.Dir, "BCServer.log"));
        }

        private T Item<T>(string strField)
        {
            // The field is read by its name; the cast throws if the field's type is not T.
            return (T)typeof(frmBrowseControl).GetField(strField, Any).GetValue(m_frm);
        }

        private object Leaf(string strColumn, int intLeaf)
        {
            // The uninstall test relies on a missing row coming back as null.
            return ConsoleSession.Sql("SELECT " + strColumn + " FROM " + (m_intMode == 1 ? "USER_TABLE WHERE USER_ID" : "COMPUTER_TABLE WHERE COMPUTER_ID") + " = @p0", intLeaf);
        }

        private object Group(string strColumn)
        {
            return ConsoleSession.Sql("SELECT " + strColumn + " FROM " + (m_intMode == 1 ? "USERGROUP_TABLE" : "GROUP_TABLE") + " WHERE GROUP_ID = @p0", m_intGroup);
        }

        /// <summary>Keeps the window's messages moving (the stand-in's answers arrive through Invoke) until the condition holds, at most 10 s.</summary>
        private static bool Until(Func<bool> cond)
        {
            // The loop runs 200 passes of 50 ms; the condition is checked once more at the end, so
            // a change made in the last pass still counts.
            for (int i = 0; i < 200 && !cond(); i++)
            {
                Application.DoEvents();
                Thread.Sleep(50);
            }
            return cond();
        }

        [Theory]
        [InlineData(0)]
        [InlineData(1)]
        public void InternetOnOffStoresTheStateSendsSchAndTheCheckMarksAndStatusFollow(int intMode)
        {
            Open(intMode);
            // Switching the group's internet off shows no message box; the SCH line carries the
            // group id followed by 0.
            Assert.Empty(Click("mnuToolsInternetOFF_Click"));
            Assert.Equal(0, Convert.ToInt32(Group("ON_INTERNET")));
            Assert.Equal(0, Convert.ToInt32(Leaf("ON_INTERNET", m_lstLeaves[0])));
            Assert.True(m_standIn.Logged("Received |SCH|" + m_intGroup + "|0|"));
            Assert.True(Until(() => Status() == "Internet OFF Internet OFF"));
            Assert.Equal("Internet OFF", Leaf("INTERNET_STATUS", m_lstLeaves[1]));
            // toolInternet_Click resets the check marks from the stored state of the current
            // selection.
            Assert.Empty(Click("toolInternet_Click"));
            Assert.True(Item<ToolStripMenuItem>("mnuToolInternetOFF").Checked);
            Assert.False(Item<ToolStripMenuItem>("mnuToolInternetON").Checked);

            Row(m_lstLeaves[1]);
            Assert.Empty(Click("mnuInternetON_Click"));
            Assert.Equal(1, Convert.ToInt32(Leaf("ON_INTERNET", m_lstLeaves[1])));
            // For a single leaf the group field is 0 and the leaf id follows.
            Assert.True(m_standIn.Logged("Received |SCH|0|" + m_lstLeaves[1] + "|"));
            Assert.Empty(Click("toolInternet_Click"));
            Assert.True(Item<ToolStripMenuItem>("mnuToolInternetON").Checked);
            Assert.False(Item<ToolStripMenuItem>("mnuToolInternetOFF").Checked);
            Assert.True(Until(() => Status() == "Internet OFF Internet ON"));
            Assert.Equal(new object[] { "Internet OFF", "Internet ON" }, m_lstLeaves.Select(l => Leaf("INTERNET_STATUS", l)));
        }

        /// <summary>The Internet Status column of the leaves' rows, in the leaves' order.</summary>
        private string Status()
        {
            // SubItems[5] is the Internet Status column of the main list.
            return string.Join(" ", m_lstLeaves.Select(l => LeafRow(l).SubItems[5].Text));
        }

        /// <summary>The list row of the computer (user); a group row may carry the same id (image 1).</summary>
        private ListViewItem LeafRow(int intLeaf)
        {
            // Single throws when there is no matching row or more than one; skipping image index 1
            // leaves out a group row with the same id.
            return m_frm.lvwBC.Items.Cast<ListViewItem>().Single(i => i.Tag.ToString() == intLeaf.ToString() && i.ImageIndex != 1);
        }

        [Theory]
        [InlineData(0)]
        [InlineData(1)]
        public void InternetSettingsApplyInheritAndClearAreStoredAndSent(int intMode)
        {
            Open(intMode);
            // The group is off while both leaves are on and carry their own-settings flag.
            ConsoleSession.Sql("UPDATE " + (intMode == 1 ? "USERGROUP_TABLE" : "GROUP_TABLE") + " SET ON_INTERNET = 0 WHERE GROUP_ID = @p0", m_intGroup);
            string strLeaves = intMode == 1 ? "USER_TABLE SET ON_INTERNET = 1, APPLY_USERWISE_SETTINGS = 1 WHERE USER_ID" : "COMPUTER_TABLE SET ON_INTERNET = 1, APPLY_COMPUTERWISE_SETTINGS = 1 WHERE COMPUTER_ID";
            m_lstLeaves.ForEach(l => ConsoleSession.Sql("UPDATE " + strLeaves + " = @p0", l));

            // Apply on the group overrides the first leaf's own setting, bringing it to the
            // group's 0.
            Assert.Empty(Click("mnuToolsApply_Click"));
            Assert.Equal(0, Convert.ToInt32(Leaf("ON_INTERNET", m_lstLeaves[0])));
            Assert.True(m_standIn.Logged("Received |SCH|" + m_intGroup + "|0|"));

            // The second leaf is put back to on with its own settings, so Inherit has something to
            // change.
            ConsoleSession.Sql("UPDATE " + strLeaves + " = @p0", m_lstLeaves[1]);
            Row(m_lstLeaves[1]);
            Assert.Empty(Click("mnuInherit_Click"));
            Assert.Equal(0, Convert.ToInt32(Leaf("ON_INTERNET", m_lstLeaves[1])));
            Assert.True(m_standIn.Logged("Received |SCH|0|" + m_lstLeaves[1] + "|"));

            SelectGroup();
            // Clear returns both the group and the first leaf to 1.
            Assert.Empty(Click("mnuToolsClear_Click"));
            Assert.Equal(1, Convert.ToInt32(Group("ON_INTERNET")));
            Assert.Equal(1, Convert.ToInt32(Leaf("ON_INTERNET", m_lstLeaves[0])));
        }

        [Theory]
        [InlineData(0)]
        [InlineData(1)]
        public void BlockAndLockChangeOneBitAfterConfirmingAndFlipTheCaptions(int intMode)
        {
            Open(intMode);
            // The first leaf starts with DEVICE_LOCK 2; blocking USB adds 8, giving 10.
            ConsoleSession.Sql("UPDATE " + (intMode == 1 ? "USER_TABLE SET DEVICE_LOCK = 2 WHERE USER_ID" : "COMPUTER_TABLE SET DEVICE_LOCK = 2 WHERE COMPUTER_ID") + " = @p0", m_lstLeaves[0]);
            Row(m_lstLeaves[0]);
            List<string> lstAsked = Click("mnuBlockUSB_Click", DialogResult.Yes);
            Assert.Equal(new[] { "Are you sure you want to block the USB drive?" }, lstAsked);
            Assert.Equal(2 | 8, Convert.ToInt32(Leaf("DEVICE_LOCK", m_lstLeaves[0])));
            // The LCK line carries 0, the leaf id and this machine's name.
            Assert.True(m_standIn.Logged("Received |LCK|0|" + m_lstLeaves[0] + "|" + Environment.MachineName + "|"));

            // The context menu shows the way back; No changes nothing.
            Row(m_lstLeaves[0]);
            // showMenuItems is called directly so that the captions are set from the selected row,
            // as when the context menu opens.
            typeof(frmBrowseControl).GetMethod("showMenuItems", Any).Invoke(m_frm, new object[] { "cmnuContext" });
            Assert.Equal("Unblock USB Drive", Item<ToolStripMenuItem>("mnuBlockUSB").Text);
            Assert.Equal("Unblock Floppy Drive", Item<ToolStripMenuItem>("mnuBlockFloppy").Text);
            Click("mnuBlockUSB_Click", DialogResult.No);
            Assert.Equal(10, Convert.ToInt32(Leaf("DEVICE_LOCK", m_lstLeaves[0])));

            // A group's lock reaches its members.
            SelectGroup();
            // Locking the group sets 1 on the group and ORs 1 into each member: the first leaf
            // goes from 10 to 11 and the second from 0 to 1.
            Click("mnuLock_Click", DialogResult.Yes);
            Assert.Equal(1, Convert.ToInt32(Group("DEVICE_LOCK")));
            Assert.Equal(new[] { 11, 1 }, m_lstLeaves.Select(l => Convert.ToInt32(Leaf("DEVICE_LOCK", l))).ToArray());
        }

        [Fact]
        public void ShutdownBootAndStopServiceMoveTheComputerOfflineAndOnline()
        {
            Open(0);
            ListViewItem item = Row(m_lstLeaves[0]);
            // The row shows image 3 before shutdown and image 4 after, in both the list and the
            // tree.
            Assert.Equal(3, item.ImageIndex);
            Click("mnuToolsShutdown_Click", DialogResult.Yes);
            Assert.True(m_standIn.Logged("Received |SHT|0|" + m_lstLeaves[0] + "|1|"));
            // item is the row captured earlier, so this check needs the row to be updated in place
            // rather than the list rebuilt.
            Assert.True(Until(() => item.ImageIndex == 4));
            Assert.Equal(4, frmBrowseControl.GetTreenodeComputer(m_frm.tvwBC.Nodes[0], m_lstLeaves[0].ToString()).ImageIndex);

            Row(m_lstLeaves[0]);
            Click("mnuBoot_Click", DialogResult.Yes);
            Assert.True(Until(() => item.ImageIndex == 3));

            // Restart and stop service of the whole group.
            SelectGroup();
            Click("mnuRestart_Click", DialogResult.Yes);
            // A single-leaf shutdown was sent as |1| and a group restart as |2| after the two
            // target fields.
            Assert.True(m_standIn.Logged("Received |SHT|" + m_intGroup + "|0|2|"));
            // The group has no subgroups, so its rows are exactly the two computers.
            Assert.True(Until(() => m_frm.lvwBC.Items.Cast<ListViewItem>().All(i => i.ImageIndex == 4)));
            Click("mnuBoot_Click", DialogResult.Yes);
            Assert.True(Until(() => m_frm.lvwBC.Items.Cast<ListViewItem>().All(i => i.ImageIndex == 3)));
            Click("mnuStopService_Click", DialogResult.Yes);
            Assert.True(m_standIn.Logged("Received |TER|" + m_intGroup + "|0|"));
            Assert.True(Until(() => m_frm.lvwBC.Items.Cast<ListViewItem>().All(i => i.ImageIndex == 4)));
        }

        [Fact]
        public void UninstallWithRebootRemovesTheComputerFromTheViews()
        {
            Open(0);
            Row(m_lstLeaves[0]);
            // The callback ticks the frmMsgChk check box and clicks "&Yes"; that caption survives
            // only if the handler asks for YesNo buttons, otherwise Single throws.
            ConsoleSession.Answering(() => Handler("mnuUninstall_Click"), DialogResult.None, f =>
            {
                f.Controls.OfType<CheckBox>().Single().Checked = true;
                f.Controls.OfType<Button>().Single(b => b.Text == "&Yes").PerformClick();
            });
            // The final field reflects the ticked check box.
            Assert.True(m_standIn.Logged("Received |UNI|0|" + m_lstLeaves[0] + "|1|"));
            Assert.True(Until(() => m_frm.lvwBC.Items.Count == 1));
            Assert.Null(frmBrowseControl.GetTreenodeComputer(m_frm.tvwBC.Nodes[0], m_lstLeaves[0].ToString()));
            Assert.Null(Leaf("COMPUTER_ID", m_lstLeaves[0]));
        }

        [Fact]
        public void SystemInformationFillsTheDialogWithItsRows()
        {
            Open(0);
            Row(m_lstLeaves[0]);
            // The global is cleared so that Until waits for a new dialog and not an old one.
            config.g_frmGetSystemInfo = null;
            // The reply's dialog opens modally over the active window (none under a bare Xvfb); it is closed as it opens.
            ConsoleSession.Answering(() =>
            {
                Handler("mnuGSI_Click");
                // The wait happens inside Answering, so the modal dialog is answered with OK only
                // after its 21 rows are filled.
                Until(() => config.g_frmGetSystemInfo != null && config.g_frmGetSystemInfo.lvwGSI.Items.Count == 21);
            }, DialogResult.OK);
            Assert.True(m_standIn.Logged("Received |GSI|" + m_lstLeaves[0] + "|"));
            ListView lvwGSI = config.g_frmGetSystemInfo.lvwGSI;
            Assert.Equal(21, lvwGSI.Items.Count);
            Assert.Equal(new[] { "Computer Name", Environment.MachineName }, new[] { lvwGSI.Items[0].Text, lvwGSI.Items[0].SubItems[1].Text });
            Assert.EndsWith(" - " + Environment.MachineName, config.g_frmGetSystemInfo.Text);
        }

        [Fact]
        public void CommandsWithoutATargetOrForAComputerThatIsGoneAreRefused()
        {
            Open(0);
            // An empty child group is added; menuRefresh reloads the tree so that its node can be
            // found.
            object objEmpty = ConsoleSession.Sql("INSERT INTO GROUP_TABLE (GROUP_ID, GROUP_NAME, PARENT_ID) VALUES (GEN_ID(GROUP_TABLE_GROUP_ID_GEN1, 1), 'cmdEmpty', @p0) RETURNING GROUP_ID", m_intGroup);
            frmBrowseControl.menuRefresh();
            m_frm.tvwBC.SelectedNode = frmBrowseControl.GetTreenodeGroup(m_frm.tvwBC.Nodes[0], objEmpty.ToString());
            m_frm.lvwBC.Focus();
            m_frm.ActiveControl = m_frm.lvwBC;
            Assert.Empty(m_frm.lvwBC.Items);
            // With nothing to target, each handler runs with no message box at all.
            foreach (string strHandler in new[] { "mnuShutdown_Click", "mnuBoot_Click", "mnuStopService_Click", "mnuUninstall_Click", "mnuGSI_Click", "mnuInternetOFF_Click", "mnuLock_Click" })
                Assert.Empty(Click(strHandler, DialogResult.Yes));
            Thread.Sleep(500);
            Assert.DoesNotMatch(@"Received \|(?!CON\|)", StandInLog());

            // A computer removed behind the console's back: the lock is refused and the console reloads without it.
            Row(m_lstLeaves[0]);
            // The row stays shown while its database record is deleted, so the lock finds the
            // computer gone and reloads the console.
            ConsoleSession.Sql("DELETE FROM COMPUTER_TABLE WHERE COMPUTER_ID = @p0", m_lstLeaves[0]);
            Assert.Equal(new[] { "The group/computer you are trying to access is removed...! Press OK to refresh the console." }, Click("mnuLock_Click", DialogResult.OK));
            Assert.Null(frmBrowseControl.GetTreenodeComputer(m_frm.tvwBC.Nodes[0], m_lstLeaves[0].ToString()));
            // The same through the Tools menu.
            Row(m_lstLeaves[1]);
            ConsoleSession.Sql("DELETE FROM COMPUTER_TABLE WHERE COMPUTER_ID = @p0", m_lstLeaves[1]);
            Assert.Equal(new[] { "The group/computer you are trying to access is removed...! Press OK to refresh the console." }, Click("mnuToolsLock_Click", DialogResult.OK));
            Thread.Sleep(500);
            Assert.DoesNotContain("|LCK|", StandInLog());
        }
    }
}
