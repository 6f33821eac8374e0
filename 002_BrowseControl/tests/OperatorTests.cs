/*
 * Operators, their permissions, login and logout, and the imports from the Windows domain (the stand-in's
 * directory.txt: EXAMPLE with administrator/Admin123, alice, bob, carol). Each test works on operators and users
 * that it creates and removes, and leaves password security off.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using BrowseControl.cls;
using BrowseControl.comn;
using Xunit;

namespace BrowseControl.Tests
{
    public class OperatorTests
    {
        /// <summary>
        /// Searches nested controls too, so text boxes inside group boxes are found. Single throws
        /// when the name matches no control or more than one, so a renamed or duplicated control
        /// fails at the lookup rather than later.
        /// </summary>
        private static T find<T>(Form frm, string strName) where T : Control
        {
            return (T)frm.Controls.Find(strName, true).Single();
        }

        /// <summary>
        /// Polls up to 300 times, 20 ms apart, which is roughly six seconds plus handler time.
        /// DoEvents pumps the message queue on this thread, so work posted back to the form can run
        /// and update controls. The final assert checks the condition once more, so running out of
        /// rounds fails the test instead of passing silently.
        /// </summary>
        private static void waitFor(Func<bool> blnDone)
        {
            for (int i = 0; i < 300 && !blnDone(); i++)
            {
                Application.DoEvents();
                Thread.Sleep(20);
            }
            Assert.True(blnDone());
        }

        /// <summary>
        /// Cleanup helper for the finally blocks. The tests treat an id of 0 as "no such operator",
        /// so only positive ids are deleted. Names that were never created, such as ones a check
        /// refused, are simply skipped.
        /// </summary>
        private static void dropOperators(params string[] astrNames)
        {
            foreach (string strName in astrNames)
            {
                int intId = config.g_objUser.getUserId(strName);
                if (intId > 0)
                    config.g_objUser.delUser(intId);
            }
        }

        /// <summary>
        /// Fills the three fields and clicks Add inside ConsoleSession.Closing, returning the texts
        /// it collected during the click. Callers expect exactly one text for a refusal and an
        /// empty list for a successful add.
        /// </summary>
        private static List<string> clickAdd(frmUsers frm, string strName, string strPassword, string strConfirm)
        {
            find<TextBox>(frm, "txtUsername").Text = strName;
            find<TextBox>(frm, "txtPassword").Text = strPassword;
            find<TextBox>(frm, "txtRepassword").Text = strConfirm;
            return ConsoleSession.Closing(find<Button>(frm, "btnAddUser").PerformClick);
        }

        /// <summary>Selects the operator's row as a click on it does.</summary>
        private static void select(frmUsers frm, string strName)
        {
            // Setting Selected alone does not run the form's click handler, so the private handler
            // is invoked through reflection. It receives a null sender, so the handler must not
            // depend on it. If the handler is renamed, GetMethod returns null and Invoke throws.
            find<ListView>(frm, "lvwUsers").Items.Cast<ListViewItem>().Single(i => i.Text == strName).Selected = true;
            typeof(frmUsers).GetMethod("lvwUsers_Click", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(frm, new object[] { null, EventArgs.Empty });
        }

        /// <summary>
        /// Drives the Add checks in order: a name of one space counts as blank, '@' is refused,
        /// then an empty password, then a mismatch. After that comes a success and a duplicate.
        /// optest0 gives the list a second row that sorts next to optest.
        /// </summary>
        [Fact]
        public void OperatorsDialogChecksAddsEditsAndRemoves()
        {
            using (new ConsoleSession())
            {
                Assert.True(func.openDB());
                var frm = new frmUsers();
                config.g_frmUser = frm;
                frm.Show();
                try
                {
                    // btnAdd is clicked once before any btnAddUser attempt.
                    find<Button>(frm, "btnAdd").PerformClick();
                    Assert.Contains("enter Operator Name", clickAdd(frm, " ", "pw1", "pw1").Single());
                    Assert.Contains("not allowed", clickAdd(frm, "op@test", "pw1", "pw1").Single());
                    Assert.Contains("enter Password", clickAdd(frm, "optest", "", "").Single());
                    Assert.Equal("Password mismatch...!", clickAdd(frm, "optest", "pw1", "pw2").Single());
                    Assert.Empty(clickAdd(frm, "optest", "pw1", "pw1"));
                    Assert.Equal("Operator Name already exists...!", clickAdd(frm, "optest", "pw1", "pw1").Single());
                    Assert.Empty(clickAdd(frm, "optest0", "pw0", "pw0"));

                    // The new row carries the operator id in Tag and image 1. Role 1 is the value
                    // addUser receives for the ordinary operator in the security test, and the
                    // password reads back unchanged.
                    ListViewItem itmNew = find<ListView>(frm, "lvwUsers").Items.Cast<ListViewItem>().Single(i => i.Text == "optest");
                    int intId = config.g_objUser.getUserId("optest");
                    Assert.Equal(intId, Convert.ToInt32(itmNew.Tag));
                    Assert.Equal(1, itmNew.ImageIndex);
                    Assert.Equal(1, config.g_objUser.userAdmin(intId));
                    Assert.Equal("pw1", config.g_objOptions.getPassword(intId));

                    // Select it, rename it; a change of role is refused.
                    select(frm, "optest");
                    Assert.Equal("optest", find<TextBox>(frm, "txtUsername").Text);
                    // A sort after the selection moves the row; Update still changes that row.
                    int intIndex = itmNew.Index;
                    for (int i = 0; i < 2 && itmNew.Index == intIndex; i++)
                        typeof(frmUsers).GetMethod("lvwUsers_ColumnClick", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(frm, new object[] { find<ListView>(frm, "lvwUsers"), new ColumnClickEventArgs(0) });
                    Assert.NotEqual(intIndex, itmNew.Index);
                    // Trying to make the operator an admin is refused, and the radio buttons go
                    // back to rbUser.
                    find<RadioButton>(frm, "rbAdmin").Checked = true;
                    find<TextBox>(frm, "txtDesc").Text = "first operator";
                    Assert.Equal("Operator role can't be edited...!", ConsoleSession.Closing(find<Button>(frm, "btnUpdate").PerformClick).Single());
                    Assert.True(find<RadioButton>(frm, "rbUser").Checked);
                    // A rename keeps the same id and role and changes the existing ListViewItem in
                    // place, not a new row.
                    find<TextBox>(frm, "txtUsername").Text = "optest2";
                    Assert.Equal("Operator details updated.", ConsoleSession.Closing(find<Button>(frm, "btnUpdate").PerformClick).Single());
                    Assert.Equal("optest2", itmNew.Text);
                    Assert.Equal(intId, config.g_objUser.getUserId("optest2"));
                    Assert.Equal(1, config.g_objUser.userAdmin(intId));

                    select(frm, "optest2");
                    // Answering supplies Yes to the remove confirmation. Afterwards the name
                    // resolves to id 0 and its row is gone.
                    ConsoleSession.Answering(find<Button>(frm, "btnRemove").PerformClick, DialogResult.Yes);
                    Assert.Equal(0, config.g_objUser.getUserId("optest2"));
                    Assert.DoesNotContain(find<ListView>(frm, "lvwUsers").Items.Cast<ListViewItem>(), i => i.Text == "optest2");
                }
                finally
                {
                    frm.Close();
                    dropOperators("optest", "optest2", "op@test", "optest0");
                }
            }
        }

        /// <summary>
        /// Security cannot be switched on while the only operator has role 1. Once a role-0
        /// operator exists it can. Removing that operator while signed in as opuser shows a
        /// message, turns security off, and disables Logout in the main window.
        /// </summary>
        [Fact]
        public void SecurityNeedsAnAdministratorAndRemovingTheLastOneTurnsItOff()
        {
            using (var s = new ConsoleSession())
            {
                // Connect is used here instead of func.openDB because OpenMainWindow follows and
                // needs that session.
                Assert.True(s.Connect());
                Assert.True(config.g_objUser.addUser("opuser", "pw", 1));
                try
                {
                    Assert.False(config.g_objUser.updateSecurity(1));
                    Assert.False(config.g_objUser.getSecurity());
                    Assert.True(config.g_objUser.addUser("opadmin", "pw", 0));
                    Assert.True(config.g_objUser.updateSecurity(1));
                    // The main window is opened as the non-admin so that removing opadmin leaves
                    // no admin at all.
                    s.OpenMainWindow(config.g_objUser.getUserId("opuser"));

                    var frm = new frmUsers();
                    config.g_frmUser = frm;
                    frm.Show();
                    Assert.True(find<CheckBox>(frm, "chkSecurity").Checked);
                    select(frm, "opadmin");
                    var lstTexts = ConsoleSession.Answering(find<Button>(frm, "btnRemove").PerformClick, DialogResult.Yes);
                    frm.Close();

                    Assert.Contains("disbale the password security", lstTexts.Single());
                    Assert.Equal(0, config.g_objUser.getUserId("opadmin"));
                    Assert.False(config.g_objUser.getSecurity());
                    Assert.False(config.g_frmBC.mnuFileLogout.Enabled);
                }
                finally
                {
                    // Security is switched off before the operators are dropped. The database is
                    // therefore left with it off even when an assert failed partway through.
                    config.g_objUser.updateSecurity(0);
                    dropOperators("opuser", "opadmin");
                }
            }
        }

        /// <summary>
        /// Round-trips a permission change. Operation nodes are matched by their Tag, which is also
        /// the index of the character in the string getUserOperations returns. Group nodes are
        /// matched by text one level below the first root.
        /// </summary>
        [Fact]
        public void PermissionsAreStoredAndComeBack()
        {
            using (new ConsoleSession())
            {
                Assert.True(func.openDB());
                Assert.True(config.g_objUser.addUser("opperm", "pw", 1));
                int intId = config.g_objUser.getUserId("opperm");
                // Fixed id 9711 so the finally block can delete exactly this group. Parent 1 is
                // meant to place it among the children of the first group root checked below.
                ConsoleSession.Sql("INSERT INTO GROUP_TABLE (GROUP_ID, GROUP_NAME, PARENT_ID) VALUES (9711, @p0, 1)", "Perm Lab");
                try
                {
                    var frm = new frmOperations { m_intUserId = intId, m_strUserName = "opperm" };
                    frm.Show();
                    TreeView tvwOp = find<TreeView>(frm, "tvwOperations");
                    TreeView tvwGrp = find<TreeView>(frm, "tvwGroups");
                    TreeNode nodUrl = tvwOp.Nodes.Cast<TreeNode>().Single(n => Convert.ToInt32(n.Tag) == 10);
                    // A new role-1 operator starts with node 10 already ticked.
                    Assert.True(nodUrl.Checked);
                    nodUrl.Checked = false;
                    TreeNode nodInternet = tvwOp.Nodes.Cast<TreeNode>().Single(n => Convert.ToInt32(n.Tag) == 3);
                    nodInternet.Checked = true;
                    tvwGrp.Nodes[0].Nodes.Cast<TreeNode>().Single(n => n.Text == "Perm Lab").Checked = true;
                    find<Button>(frm, "btnOK").PerformClick();

                    string strOps = new operations().getUserOperations(intId);
                    // Only node 10 was unticked, yet index 11 must also read '0', so saving clears
                    // both characters.
                    Assert.Equal('0', strOps[10]);
                    Assert.Equal('0', strOps[11]);
                    Assert.Equal('1', strOps[3]);

                    // A fresh form reads the saved state from the database, and only the id is set
                    // this time. This shows the ticks come back from storage, not from the first
                    // form.
                    frm = new frmOperations { m_intUserId = intId };
                    frm.Show();
                    tvwOp = find<TreeView>(frm, "tvwOperations");
                    Assert.False(tvwOp.Nodes.Cast<TreeNode>().Single(n => Convert.ToInt32(n.Tag) == 10).Checked);
                    Assert.True(tvwOp.Nodes.Cast<TreeNode>().Single(n => Convert.ToInt32(n.Tag) == 3).Checked);
                    Assert.True(find<TreeView>(frm, "tvwGroups").Nodes[0].Nodes.Cast<TreeNode>().Single(n => n.Text == "Perm Lab").Checked);
                    frm.Close();
                }
                finally
                {
                    dropOperators("opperm");
                    ConsoleSession.Sql("DELETE FROM GROUP_TABLE WHERE GROUP_ID = 9711");
                }
            }
        }

        /// <summary>What the Tools menu does as it opens.</summary>
        private static void openToolsMenu(frmBrowseControl frm)
        {
            // Invokes the private handler with the menu's name, which enables or disables the
            // Tools items for the current operator and selection.
            typeof(frmBrowseControl).GetMethod("showMenuItems", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(frm, new object[] { "mnuTools" });
        }

        /// <summary>
        /// Opens the main window twice under two operation strings for the same operator. They
        /// differ only at index 10, the character the permission test ties to node 10. Only the URL
        /// filter item changes, while mnuToolsApp stays enabled.
        /// </summary>
        [Fact]
        public void UserWithoutTheUrlFilterRightDoesNotGetThatMenuItem()
        {
            using (var s = new ConsoleSession())
            {
                Assert.True(s.Connect());
                Assert.True(config.g_objUser.addUser("opnourl", "pw", 1));
                int intId = config.g_objUser.getUserId("opnourl");
                try
                {
                    // Root access (6) lets the Tools menu offer its items for the root node.
                    ConsoleSession.Sql("EXECUTE PROCEDURE UPDATE_OPERATOR_OPERATIONS(@p0, @p1)", intId, "00111110001111111111111111100001");
                    frmBrowseControl frm = null;
                    // OpenMainWindow runs inside Closing so that any message shown during startup
                    // is collected and does not block the test.
                    ConsoleSession.Closing(() => frm = s.OpenMainWindow(intId));
                    openToolsMenu(frm);
                    Assert.True(frm.mnuToolsURLfilter.Enabled);
                    frm.Close();

                    ConsoleSession.Sql("EXECUTE PROCEDURE UPDATE_OPERATOR_OPERATIONS(@p0, @p1)", intId, "00111110000111111111111111100001");
                    ConsoleSession.Closing(() => frm = s.OpenMainWindow(intId));
                    openToolsMenu(frm);
                    Assert.False(frm.mnuToolsURLfilter.Enabled);
                    Assert.True(frm.mnuToolsApp.Enabled);
                    // This role-1 operator never sees mnuAdvUsers.
                    Assert.False(frm.mnuAdvUsers.Visible);
                }
                finally
                {
                    dropOperators("opnourl");
                }
            }
        }

        /// <summary>
        /// Passwords compare case-sensitively, and an unknown name also returns 0. A match returns
        /// the operator's id. The list view mode and tree width set before logout are restored when
        /// the same operator opens the window again, so logout stores them per operator.
        /// </summary>
        [Fact]
        public void LoginOpensTheOperatorsLayoutAndLogoutSavesIt()
        {
            using (var s = new ConsoleSession())
            {
                Assert.True(s.Connect());
                Assert.True(config.g_objUser.addUser("oplogin", "secret", 0));
                int intId = config.g_objUser.getUserId("oplogin");
                try
                {
                    Assert.Equal(0, new bcLogin().UserLogin("oplogin", "Secret"));
                    Assert.Equal(0, new bcLogin().UserLogin("nobody", "secret"));
                    Assert.Equal(intId, new bcLogin().UserLogin("oplogin", "secret"));

                    frmBrowseControl frm = null;
                    ConsoleSession.Closing(() => frm = s.OpenMainWindow(intId));
                    Assert.EndsWith(" - oplogin", frm.Text);
                    frm.mnuViewList_Click(frm, EventArgs.Empty);
                    frm.tvwBC.Width = 250;
                    // Answering Yes to the logout question ends the window with
                    // DialogResult.Retry. The window is then hidden or disposed.
                    ConsoleSession.Answering(() => new func().getLogout(), DialogResult.Yes);
                    Assert.Equal(DialogResult.Retry, frm.DialogResult);
                    Assert.True(frm.IsDisposed || !frm.Visible);

                    ConsoleSession.Closing(() => frm = s.OpenMainWindow(intId));
                    Assert.Equal(View.List, frm.lvwBC.View);
                    Assert.Equal(250, frm.tvwBC.Width);
                }
                finally
                {
                    dropOperators("oplogin");
                }
            }
        }

        /// <summary>
        /// An empty password is refused with a message before any lookup. With a password, the
        /// import fills the list, and btnAdd becomes usable once it is done. Adding the ticked
        /// accounts closes the dialog and adds rows to the open operators form.
        /// </summary>
        [Fact]
        public void ImportOperatorsRefusesAnEmptyFieldAndAddsTheTickedAccounts()
        {
            using (new ConsoleSession())
            {
                Assert.True(func.openDB());
                var frmUser = new frmUsers();
                config.g_frmUser = frmUser;
                frmUser.Show();
                var frm = new frmDomainOperators();
                // The import dialog is registered in config alongside the operators form it adds
                // rows to.
                config.g_frmDomainOp = frm;
                frm.Show();
                try
                {
                    find<TextBox>(frm, "txtDomain").Text = "EXAMPLE";
                    find<TextBox>(frm, "txtUserName").Text = "administrator";
                    Assert.Equal("Invalid Password...!", ConsoleSession.Closing(find<Button>(frm, "btnImport").PerformClick).Single());

                    find<TextBox>(frm, "txtPassword").Text = "Admin123";
                    find<Button>(frm, "btnImport").PerformClick();
                    waitFor(() => find<Button>(frm, "btnAdd").Enabled);
                    // The accounts are sorted before comparing, so the order in which the import
                    // fills the list does not matter.
                    Assert.Equal(new[] { "administrator", "alice", "bob", "carol" }, find<ListView>(frm, "lvwUsers").Items.Cast<ListViewItem>().Select(i => i.Text).OrderBy(t => t));
                    foreach (ListViewItem itm in find<ListView>(frm, "lvwUsers").Items)
                        itm.Checked = itm.Text == "alice" || itm.Text == "bob";
                    Assert.Equal("Users are successfully added to Operator List.", ConsoleSession.Closing(find<Button>(frm, "btnAdd").PerformClick).Single());

                    Assert.True(frm.IsDisposed);
                    Assert.Contains(frmUser.lvwUsers.Items.Cast<ListViewItem>(), i => i.Text == "alice" && i.ImageIndex == 1);
                    int intAlice = config.g_objUser.getUserId("alice");
                    // An imported operator logs in with its own name as password and gets role 1,
                    // the same as an operator added by hand without admin.
                    Assert.Equal(intAlice, new bcLogin().UserLogin("alice", "alice"));
                    Assert.Equal(1, config.g_objUser.userAdmin(intAlice));
                    Assert.True(config.g_objUser.getUserId("bob") > 0);
                }
                finally
                {
                    frmUser.Close();
                    dropOperators("alice", "bob");
                }
            }
        }

        /// <summary>
        /// Switches the stored server mode to 1 for the duration. The prior value is read first and
        /// written back through a parameter in the finally block. Users added this way go into
        /// USER_TABLE and appear under the main window's tree.
        /// </summary>
        [Fact]
        public void ImportUsersInUserModeAddsTheTickedAccounts()
        {
            using (var s = new ConsoleSession())
            {
                Assert.True(s.Connect());
                object objMode = ConsoleSession.Sql("SELECT BC_SERVERMODE FROM SETTINGS_TABLE WHERE SETTINGS_ID = 1");
                ConsoleSession.Sql("UPDATE SETTINGS_TABLE SET BC_SERVERMODE = 1 WHERE SETTINGS_ID = 1");
                try
                {
                    frmBrowseControl frmMain = null;
                    ConsoleSession.Closing(() => frmMain = s.OpenMainWindow());
                    var frm = new frmDomainUsers();
                    config.frmDomain = frm;
                    frm.Show();
                    find<TextBox>(frm, "txtDomain").Text = "nowhere.example";
                    find<TextBox>(frm, "txtUserName").Text = "administrator";
                    find<TextBox>(frm, "txtPassword").Text = "Admin123";
                    // The wait runs inside Closing because the "not available" message appears
                    // while the import finishes. GBDomain becoming enabled again marks that end.
                    List<string> lstTexts = ConsoleSession.Closing(() =>
                    {
                        find<Button>(frm, "btnImport").PerformClick();
                        waitFor(() => find<GroupBox>(frm, "GBDomain").Enabled);
                    });
                    Assert.Equal("The Domain 'nowhere.example' is not available...!", lstTexts.Single());

                    find<TextBox>(frm, "txtDomain").Text = "example.local";
                    find<Button>(frm, "btnImport").PerformClick();
                    waitFor(() => find<Button>(frm, "btnAdd").Enabled);
                    foreach (ListViewItem itm in find<ListView>(frm, "lvwUsers").Items)
                        itm.Checked = itm.Text == "bob" || itm.Text == "carol";
                    Assert.Equal("Users are successfully added to BrowseControl Console.", ConsoleSession.Closing(find<Button>(frm, "btnAdd").PerformClick).Single());

                    // A count of 2 shows that each ticked account was inserted exactly once.
                    Assert.Equal(2, Convert.ToInt32(ConsoleSession.Sql("SELECT COUNT(*) FROM USER_TABLE WHERE USER_NAME IN ('bob', 'carol')")));
                    // The main window is refreshed without reopening: carol appears under the
                    // first root node.
                    Assert.Contains(frmMain.tvwBC.Nodes[0].Nodes.Cast<TreeNode>(), n => n.Text == "carol");
                }
                finally
                {
                    // Rows are removed by name, since their ids are never read.
                    ConsoleSession.Sql("DELETE FROM USER_TABLE WHERE USER_NAME IN ('bob', 'carol')");
                    ConsoleSession.Sql("UPDATE SETTINGS_TABLE SET BC_SERVERMODE = @p0 WHERE SETTINGS_ID = 1", objMode);
                }
            }
        }
    }
}
