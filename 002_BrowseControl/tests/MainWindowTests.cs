/*
 * The main window's jobs (browse, view and sort, add/rename/delete, drag and drop, find, properties,
 * refresh) through the form's own handlers and workers, after ConsoleSession's start, in computer mode
 * (0) and user mode (1). Each test works on groups and computers (users in mode 1) of its own, named
 * "mw...", and removes them afterwards together with the mode it changed.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using BrowseControl.comn;
using Xunit;

namespace BrowseControl.Tests
{
    /// <summary>
    /// xUnit makes a new instance for each case, so each test gets its own console session, its own
    /// list of groups to remove, and the mode they were made in. Dispose closes the session before
    /// it deletes those rows, then writes back the server mode read in the constructor.
    /// </summary>
    public class MainWindowTests : IDisposable
    {
        /// <summary>
        /// These flags reach public and private members, static or instance, so the helpers can
        /// call the form's handlers and read its designer fields.
        /// </summary>
        private const BindingFlags Any = BindingFlags.Instance | BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic;
        /// <summary>
        /// This is a field initializer, so it runs before the constructor body. The registry Server
        /// value is therefore already set when openDB connects below.
        /// </summary>
        private readonly ConsoleSession m_session = new ConsoleSession();
        private readonly object m_objSavedMode;
        /// <summary>
        /// Group ids are kept newest first (see Group).
        /// </summary>
        private readonly List<int> m_lstGroups = new List<int>();
        /// <summary>
        /// This is the last mode set through Mode. Dispose picks the group, user and computer
        /// tables by it, so each test works in one mode only.
        /// </summary>
        private int m_intMode;
        private frmBrowseControl m_frm;

        public MainWindowTests()
        {
            Assert.True(func.openDB());
            // The mode is read before any test changes it, so Dispose can put it back.
            m_objSavedMode = ConsoleSession.Sql("SELECT BC_SERVERMODE FROM SETTINGS_TABLE WHERE SETTINGS_ID = 1");
        }

        public void Dispose()
        {
            // The main window is closed first, then the rows it showed are deleted.
            m_session.Dispose();
            string strGroups = m_intMode == 1 ? "USERGROUP_TABLE" : "GROUP_TABLE";
            foreach (int intGroup in m_lstGroups)
            {
                // For each group, newest first: in user mode the computer links of the group's
                // users go first, in computer mode the group's computers. Then the leaves of the
                // group and of its direct subgroups go, and last the direct subgroups and the
                // group itself. Deeper subgroups are reached too, because each one is in the list
                // and comes before its parent.
                ConsoleSession.Sql(m_intMode == 1 ? "DELETE FROM COMPUTER_USER_TABLE WHERE USER_ID IN (SELECT USER_ID FROM USER_TABLE WHERE GROUP_ID = @p0)"
                    : "DELETE FROM COMPUTER_TABLE WHERE GROUP_ID = @p0", intGroup);
                ConsoleSession.Sql("DELETE FROM " + (m_intMode == 1 ? "USER_TABLE" : "COMPUTER_TABLE") + " WHERE GROUP_ID = @p0 OR GROUP_ID IN (SELECT GROUP_ID FROM " + strGroups + " WHERE PARENT_ID = @p0)", intGroup);
                ConsoleSession.Sql("DELETE FROM " + strGroups + " WHERE PARENT_ID = @p0 OR GROUP_ID = @p0", intGroup);
            }
            ConsoleSession.Sql("UPDATE SETTINGS_TABLE SET BC_SERVERMODE = @p0 WHERE SETTINGS_ID = 1", m_objSavedMode);
        }

        /// <summary>
        /// Stores the mode for the helpers below and writes it to the settings row that
        /// OpenMainWindow reads, so tests call it before Open.
        /// </summary>
        private void Mode(int intMode)
        {
            m_intMode = intMode;
            ConsoleSession.Sql("UPDATE SETTINGS_TABLE SET BC_SERVERMODE = @p0 WHERE SETTINGS_ID = 1", intMode);
        }

        private int Group(string strName, int intParent = 1)
        {
            // Inserts a group under intParent in the current mode's table. The default parent, 1,
            // is the root group, whose tree node has tag "1". Each mode has its own generator, and
            // ExecuteScalar returns the new id from RETURNING.
            int intGroup = Convert.ToInt32(ConsoleSession.Sql(m_intMode == 1
                ? "INSERT INTO USERGROUP_TABLE (GROUP_ID, GROUP_NAME, PARENT_ID) VALUES (GEN_ID(GROUP_TABLE_GROUP_ID_GEN2, 1), @p0, @p1) RETURNING GROUP_ID"
                : "INSERT INTO GROUP_TABLE (GROUP_ID, GROUP_NAME, PARENT_ID) VALUES (GEN_ID(GROUP_TABLE_GROUP_ID_GEN1, 1), @p0, @p1) RETURNING GROUP_ID",
                strName, intParent));
            // Inserted at the front, so a subgroup made after its parent is removed before it in
            // Dispose.
            m_lstGroups.Insert(0, intGroup);
            return intGroup;
        }

        /// <summary>A computer as the BCServer stand-in registers one, or in user mode a user as INSERT_CONN_USER adds one; then put in the group.</summary>
        private int Leaf(string strName, int intGroup, bool blnConnected, int intId = 0)
        {
            int intLeaf;
            if (m_intMode == 1)
            {
                // In user mode the procedure's result is taken as the new user id. The update then
                // moves the user into the group and sets LOGIN_COUNT to 1 or 0, which the browse
                // test's count query reads as connected or not.
                intLeaf = Convert.ToInt32(ConsoleSession.Sql("EXECUTE PROCEDURE INSERT_CONN_USER(@p0, 0, 0, '')", strName));
                ConsoleSession.Sql("UPDATE USER_TABLE SET GROUP_ID = @p0, LOGIN_COUNT = @p1 WHERE USER_ID = @p2", intGroup, blnConnected ? 1 : 0, intLeaf);
            }
            else
            {
                // In computer mode the id comes from the generator unless intId is given; the
                // delete test gives one so a computer shares a group's id. The name is stored as
                // both name and alias, and CONNECTION_STATUS is 1 when connected, 0 otherwise.
                intLeaf = intId != 0 ? intId : Convert.ToInt32(ConsoleSession.Sql("SELECT GEN_ID(COMPUTER_TABLE_COMPUTER_ID_GEN, 1) FROM RDB$DATABASE"));
                ConsoleSession.Sql("INSERT INTO COMPUTER_TABLE (COMPUTER_ID, GROUP_ID, COMPUTER_NAME, ALIAS, CONNECTION_STATUS) VALUES (@p0, @p1, @p2, @p2, @p3)", intLeaf, intGroup, strName, blnConnected ? 1 : 0);
            }
            return intLeaf;
        }

        private string LeafName(int intLeaf)
        {
            // Computer mode reads the alias, the column that the rename and Properties tests
            // expect to change; user mode reads the user name.
            return (string)ConsoleSession.Sql(m_intMode == 1 ? "SELECT USER_NAME FROM USER_TABLE WHERE USER_ID = @p0" : "SELECT ALIAS FROM COMPUTER_TABLE WHERE COMPUTER_ID = @p0", intLeaf);
        }

        private object GroupOf(int intLeaf, bool blnGroup)
        {
            // For a group (blnGroup) returns its parent id, for a leaf its group id. When the row
            // is gone ExecuteScalar yields null, which the delete tests check for.
            return ConsoleSession.Sql(blnGroup ? "SELECT PARENT_ID FROM " + (m_intMode == 1 ? "USERGROUP_TABLE" : "GROUP_TABLE") + " WHERE GROUP_ID = @p0"
                : m_intMode == 1 ? "SELECT GROUP_ID FROM USER_TABLE WHERE USER_ID = @p0" : "SELECT GROUP_ID FROM COMPUTER_TABLE WHERE COMPUTER_ID = @p0", intLeaf);
        }

        private frmBrowseControl Open()
        {
            // Runs the session's start and opens the main window with default settings. It keeps
            // the form for Call, F and the other helpers.
            Assert.True(m_session.Connect());
            m_frm = m_session.OpenMainWindow();
            return m_frm;
        }

        private object Call(string strMethod, params object[] aobjArgs)
        {
            // Finds the form's method of any access by name and argument count, and invokes it on
            // the open form. Single throws when no method or more than one matches, so two
            // overloads with the same count can't be told apart here.
            return typeof(frmBrowseControl).GetMethods(Any).Single(m => m.Name == strMethod && m.GetParameters().Length == aobjArgs.Length).Invoke(m_frm, aobjArgs);
        }

        private T F<T>(string strField)
        {
            // Reads a form field by name, public or private, cast to T. An unknown name gives a
            // null FieldInfo, so the GetValue call throws.
            return (T)typeof(frmBrowseControl).GetField(strField, Any).GetValue(m_frm);
        }

        private void Click(string strHandler)
        {
            // Calls a handler the way a click would, with the form as sender and empty arguments.
            Call(strHandler, m_frm, EventArgs.Empty);
        }

        private TreeNode Node(string strTag, bool blnGroup)
        {
            // Searches the whole tree from the root node using the form's own lookup, the group
            // one or the computer one by blnGroup. A group and a computer can share a tag (see the
            // delete test), so the kind matters. Tests expect null when nothing matches.
            return blnGroup ? frmBrowseControl.GetTreenodeGroup(m_frm.tvwBC.Nodes[0], strTag) : frmBrowseControl.GetTreenodeComputer(m_frm.tvwBC.Nodes[0], strTag);
        }

        private void Select(TreeNode nod)
        {
            // Focus and ActiveControl move to the tree before the selection, so handlers that
            // choose by the focused control act on the tree. Selecting a group then lists its
            // children, as the browse test checks.
            m_frm.tvwBC.Focus();
            m_frm.ActiveControl = m_frm.tvwBC;
            m_frm.tvwBC.SelectedNode = nod;
        }

        private ListViewItem Row(string strTag, bool blnGroup = false)
        {
            // Works like Select, but for the list. It focuses the list, then finds the single row
            // with this tag whose kind matches blnGroup (image index 1 marks a group row). That
            // row becomes the only selected and focused one; callers may select more rows
            // afterwards, as the rename and timer tests do.
            m_frm.lvwBC.Focus();
            m_frm.ActiveControl = m_frm.lvwBC;
            ListViewItem item = m_frm.lvwBC.Items.Cast<ListViewItem>().Single(i => i.Tag.ToString() == strTag && (i.ImageIndex == 1) == blnGroup);
            m_frm.lvwBC.SelectedItems.Clear();
            item.Selected = true;
            item.Focused = true;
            return item;
        }

        /// <summary>A right click on the row (null: below the rows) as the item area gets one from Mono's message loop; returns the menu that opened, closed again.</summary>
        private ContextMenuStrip RightClick(ListViewItem item)
        {
            // Mono's ListView shows its rows on an inner control held in this private field, and
            // that control is what gets the mouse messages.
            var ctlArea = (Control)typeof(ListView).GetField("item_control", Any).GetValue(m_frm.lvwBC);
            // The list reads the click's place from the pointer, so the pointer goes there first.
            Cursor.Position = m_frm.lvwBC.PointToScreen(item != null ? item.Bounds.Location + new Size(4, 4) : new Point(4, m_frm.lvwBC.Height - 8));
            // The same pointer spot, in the inner control's coordinates, as the messages carry it.
            Point pt = ctlArea.PointToClient(Cursor.Position);
            // Sends the press and then the release straight to WndProc. The point packs y in the
            // high 16 bits and x in the low ones, so (10, 20) becomes 20 × 65536 + 10 = 1310730.
            foreach (int intMsg in new[] { 0x204, 0x205 })
                typeof(Control).GetMethod("WndProc", Any).Invoke(ctlArea, new object[] { Message.Create(ctlArea.Handle, intMsg, (IntPtr)(intMsg == 0x204 ? 2 : 0), (IntPtr)(pt.Y << 16 | pt.X)) });
            // Exactly one of the form's two context menus must be showing, or Single fails the
            // test.
            ContextMenuStrip cmnu = new[] { F<ContextMenuStrip>("cmnuContext"), F<ContextMenuStrip>("cmnuLvw") }.Single(c => c.Visible);
            cmnu.Close();
            return cmnu;
        }

        private DragEventArgs Drop(object objData, TreeNode nodTarget)
        {
            // EnsureVisible runs first so the node's bounds are on screen. The point is just
            // inside the node's left edge at half its height, in screen coordinates as drag events
            // carry them.
            nodTarget.EnsureVisible();
            Point pt = m_frm.tvwBC.PointToScreen(new Point(nodTarget.Bounds.Left + 2, nodTarget.Bounds.Top + nodTarget.Bounds.Height / 2));
            // Data that is not already an IDataObject is wrapped in a DataObject. No keys are
            // held, and Move is both offered and asked for.
            return new DragEventArgs(objData as IDataObject ?? new DataObject(objData), 0, pt.X, pt.Y, DragDropEffects.Move, DragDropEffects.Move);
        }

        /// <summary>A drag entering the tree, passing over the target and dropped on it; returns the messages shown.</summary>
        private List<string> DragTo(object objData, TreeNode nodTarget)
        {
            // Each handler gets fresh arguments from Drop. Message boxes are answered OK and their
            // texts returned, so an empty list means the drop showed no message.
            return ConsoleSession.Answering(() =>
            {
                Call("tvwBC_DragEnter", m_frm.tvwBC, Drop(objData, nodTarget));
                Call("tvwBC_DragOver", m_frm.tvwBC, Drop(objData, nodTarget));
                Call("tvwBC_DragDrop", m_frm.tvwBC, Drop(objData, nodTarget));
            }, DialogResult.OK);
        }

        [Theory]
        [InlineData(0)]
        [InlineData(1)]
        public void BrowseListsChildrenOpensGroupsAndCounts(int intMode)
        {
            Mode(intMode);
            int intGroup = Group("mwBrowse" + intMode);
            int intSub = Group("mwSub" + intMode, intGroup);
            int intOff = Leaf("mwOff" + intMode, intGroup, false);
            int intOn = Leaf("mwOn" + intMode, intGroup, true);
            Open();
            // Right after start, the selection is the root node, whose image index is 0.
            Assert.Equal(0, m_frm.tvwBC.SelectedNode.ImageIndex);

            Select(Node(intGroup.ToString(), true));
            // The group's children, each written as image index and tag, sorted as text: 1 is the
            // subgroup, 3 the connected leaf, 4 the leaf not connected.
            Assert.Equal(new[] { "1:" + intSub, "3:" + intOn, "4:" + intOff }, m_frm.lvwBC.Items.Cast<ListViewItem>().Select(i => i.ImageIndex + ":" + i.Tag).OrderBy(t => t));

            // Enter on a group row opens it: the tree selects it and the list shows its (no) children.
            Row(intSub.ToString(), true);
            // '\r' is the character the Enter key gives.
            Call("lvwBC_KeyPress", m_frm.lvwBC, new KeyPressEventArgs('\r'));
            Assert.Equal(intSub.ToString(), m_frm.tvwBC.SelectedNode.Tag.ToString());
            Assert.Empty(m_frm.lvwBC.Items);

            // The status bar counts every leaf in the table, not only this test's, so the expected
            // numbers come from the database. The query joins the connected and the not-connected
            // totals with a space, e.g. "5 12", and the split yields the two numbers.
            string strCounts = intMode == 1
                ? "SELECT SUM(IIF(LOGIN_COUNT > 0, 1, 0)) || ' ' || SUM(IIF(LOGIN_COUNT > 0, 0, 1)) FROM USER_TABLE"
                : "SELECT SUM(IIF(CONNECTION_STATUS = 1, 1, 0)) || ' ' || SUM(IIF(CONNECTION_STATUS = 1, 0, 1)) FROM COMPUTER_TABLE";
            string[] astrCounts = ConsoleSession.Sql(strCounts).ToString().Split(' ');
            // Both status texts start with two spaces.
            Assert.Equal("  " + astrCounts[0] + " Connected", F<ToolStripItem>("statusConnectedClients").Text);
            Assert.Equal("  " + astrCounts[1] + " Not Connected", F<ToolStripItem>("statusDisconnectedClients").Text);
        }

        [Fact]
        public void ViewModesKeepTheirChecksAndListAndTreeSort()
        {
            Mode(0);
            int intGroup = Group("mwSort");
            Leaf("mwB", intGroup, false);
            Leaf("mwC", intGroup, false);
            Leaf("mwA", intGroup, false);
            Open();

            // Small Icons from the toolbar sets the view and checks its item in the view, tool and
            // list menus.
            Click("mnuToolSmall_Click");
            Assert.Equal(View.SmallIcon, m_frm.lvwBC.View);
            Assert.True(F<ToolStripMenuItem>("mnuViewSmall").Checked && F<ToolStripMenuItem>("mnuToolSmall").Checked && F<ToolStripMenuItem>("mnuListSmall").Checked);
            // Details chosen from the list menu then takes the check away from Small in all three
            // menus.
            Click("mnuListDetails_Click");
            Assert.Equal(View.Details, m_frm.lvwBC.View);
            Assert.True(F<ToolStripMenuItem>("mnuViewDetails").Checked && F<ToolStripMenuItem>("mnuToolDetails").Checked && F<ToolStripMenuItem>("mnuListDetails").Checked);
            Assert.False(F<ToolStripMenuItem>("mnuViewSmall").Checked || F<ToolStripMenuItem>("mnuToolSmall").Checked || F<ToolStripMenuItem>("mnuListSmall").Checked);

            // Header clicks on the name column: ascending, then descending.
            Select(Node(intGroup.ToString(), true));
            // Before any sort, rows come in the order the leaves were added.
            Assert.Equal(new[] { "mwB", "mwC", "mwA" }, m_frm.lvwBC.Items.Cast<ListViewItem>().Select(i => i.Text).ToArray());
            // Column 1 is clicked first, so the next click on column 0 starts a fresh ascending
            // sort; a second click on the same column turns it descending.
            Call("lvwBC_ColumnClick", m_frm.lvwBC, new ColumnClickEventArgs(1));
            Call("lvwBC_ColumnClick", m_frm.lvwBC, new ColumnClickEventArgs(0));
            Assert.Equal(new[] { "mwA", "mwB", "mwC" }, m_frm.lvwBC.Items.Cast<ListViewItem>().Select(i => i.Text).ToArray());
            Call("lvwBC_ColumnClick", m_frm.lvwBC, new ColumnClickEventArgs(0));
            Assert.Equal(new[] { "mwC", "mwB", "mwA" }, m_frm.lvwBC.Items.Cast<ListViewItem>().Select(i => i.Text).ToArray());

            // The tree-blank menu's Sort rebuilds the tree sorted, and again unsorted.
            Click("mnuTreeSort_Click");
            // The group node is looked up again after each Sort, since the tree is rebuilt.
            Assert.Equal(new[] { "mwA", "mwB", "mwC" }, Node(intGroup.ToString(), true).Nodes.Cast<TreeNode>().Select(n => n.Text).ToArray());
            Click("mnuTreeSort_Click");
            Assert.Equal(new[] { "mwB", "mwC", "mwA" }, Node(intGroup.ToString(), true).Nodes.Cast<TreeNode>().Select(n => n.Text).ToArray());
        }

        [Fact]
        public void TheOperatorsSavedTreeAndListSortComeBack()
        {
            Mode(0);
            // An operator stored with TREE_SORT 1 and LIST_SORT 2. OpenMainWindow with its id
            // loads them, which shows as a sorted tree and sort column 2.
            int intOperator = Convert.ToInt32(ConsoleSession.Sql("INSERT INTO OPERATOR_TABLE (OPERATOR_ID, OPERATOR_NAME, OPERATOR_PERMISSIONS, TREE_SORT, LIST_SORT) VALUES (GEN_ID(OPERATOR_TABLE_OPERATOR_ID_GEN, 1), 'mwSorter', 0, 1, 2) RETURNING OPERATOR_ID"));
            try
            {
                Assert.True(m_session.Connect());
                m_frm = m_session.OpenMainWindow(intOperator);
                Assert.True(m_frm.blnTreeSort);
                Assert.Equal(2, F<cls.ListViewColumnSorter>("m_lvwColumnSorter").SortColumn);
                // Closed here; the session's Dispose skips a form that is already disposed.
                m_frm.Close();
            }
            finally
            {
                // OpenMainWindow set these statics for the operator. They are reset so later tests
                // open without a login, and then the operator row is deleted.
                config.g_INTUSERROLE = -1;
                config.g_INTOPERATOR = 0;
                ConsoleSession.Sql("DELETE FROM OPERATOR_TABLE WHERE OPERATOR_ID = @p0", intOperator);
            }
        }

        [Theory]
        [InlineData(0)]
        [InlineData(1)]
        public void AddGroupStoresTheTypedNameAndRenamesReachTheOtherView(int intMode)
        {
            Mode(intMode);
            int intGroup = Group("mwAdd" + intMode);
            int intLeaf = Leaf("mwLeaf" + intMode, intGroup, false);
            Open();
            TreeNode nodGroup = Node(intGroup.ToString(), true);
            Select(nodGroup);

            // Add New under the selected group makes a child group node (image 1), selects it and
            // opens its label editor.
            Click("mnuFileAddNew_Click");
            TreeNode nodNew = m_frm.tvwBC.SelectedNode;
            Assert.Same(nodGroup, nodNew.Parent);
            Assert.Equal(1, nodNew.ImageIndex);
            Assert.True(nodNew.IsEditing);
            // The real editor is ended with cancel, so only the label passed to the handler below
            // counts. The spaces around that label are trimmed before it is shown and stored.
            nodNew.EndEdit(true);
            Call("tvwBC_AfterLabelEdit", m_frm.tvwBC, new NodeLabelEditEventArgs(nodNew, " mwTyped" + intMode + " "));
            Assert.Equal("mwTyped" + intMode, nodNew.Text);
            // The stored row must carry the new node's id with the group as its parent.
            Assert.Equal("mwTyped" + intMode, ConsoleSession.Sql("SELECT GROUP_NAME FROM " + (intMode == 1 ? "USERGROUP_TABLE" : "GROUP_TABLE") + " WHERE GROUP_ID = @p0 AND PARENT_ID = @p1", Convert.ToInt32(nodNew.Tag), intGroup));

            // A rename in the list is stored and copied to the tree.
            Select(nodGroup);
            ListViewItem item = Row(nodNew.Tag.ToString(), true);
            // Renamed by row index in the list. The handler writes the name to the database and to
            // the group's tree node.
            Call("lvwBC_AfterLabelEdit", m_frm.lvwBC, new LabelEditEventArgs(item.Index, "mwListed" + intMode));
            Assert.Equal("mwListed" + intMode, nodNew.Text);
            Assert.Equal("mwListed" + intMode, ConsoleSession.Sql("SELECT GROUP_NAME FROM " + (intMode == 1 ? "USERGROUP_TABLE" : "GROUP_TABLE") + " WHERE GROUP_ID = @p0", Convert.ToInt32(nodNew.Tag)));

            if (intMode == 0)
            {
                // With the group's row selected too, a rename of the computer's row renames that computer.
                ListViewItem itemLeaf = Row(intLeaf.ToString());
                item.Selected = true;
                // The edited index decides what is renamed: the computer, not the other selected
                // row.
                Call("lvwBC_AfterLabelEdit", m_frm.lvwBC, new LabelEditEventArgs(itemLeaf.Index, "mwBoth"));
                Assert.Equal("mwBoth", LeafName(intLeaf));
                Assert.Equal("mwListed0", ConsoleSession.Sql("SELECT GROUP_NAME FROM GROUP_TABLE WHERE GROUP_ID = @p0", Convert.ToInt32(nodNew.Tag)));

                // A computer renamed in the tree (F2) is stored and shown in the list.
                TreeNode nodLeaf = Node(intLeaf.ToString(), false);
                Select(nodLeaf);
                // Rename on the selected tree node opens its editor. That editor is again
                // cancelled, so the handler's label is the one used.
                Click("mnuFileRename_Click");
                Assert.True(nodLeaf.IsEditing);
                nodLeaf.EndEdit(true);
                Call("tvwBC_AfterLabelEdit", m_frm.tvwBC, new NodeLabelEditEventArgs(nodLeaf, "mwRenamed"));
                Assert.Equal("mwRenamed", LeafName(intLeaf));
                // The list holds a single row here, and it must show the new name.
                Assert.Equal("mwRenamed", m_frm.lvwBC.Items.Cast<ListViewItem>().Single().Text);
            }
        }

        [Fact]
        public void RenameRefusesEmptyBadAndLongNames()
        {
            Mode(0);
            int intGroup = Group("mwKeep");
            Open();
            TreeNode nodGroup = Node(intGroup.ToString(), true);
            // Three refused labels: blanks only, a name holding the first character of
            // config.g_anyOfGroup, and 31 characters, one over 30.
            foreach (string strLabel in new[] { "  ", "mw" + config.g_anyOfGroup[0], new string('m', 31) })
            {
                nodGroup.BeginEdit();
                var args = new NodeLabelEditEventArgs(nodGroup, strLabel);
                // Each refused label shows exactly one message box, answered OK.
                string strText = ConsoleSession.Answering(() => Call("tvwBC_AfterLabelEdit", m_frm.tvwBC, args), DialogResult.OK).Single();
                // The expected text depends on the label. A blank one expects "valid", one over 30
                // characters expects "30 characters", and any other expects "not allowed". For
                // example, "  " trims to "" and expects "valid".
                Assert.Contains(strLabel.Trim() == "" ? "valid" : strLabel.Length > 30 ? "30 characters" : "not allowed", strText);
                Assert.True(args.CancelEdit);
            }
            Select(Node("1", true));
            // The group's row is found in the root's list. There the list rename is tried with the
            // last character of g_anyOfGroup.
            ListViewItem item = Row(intGroup.ToString(), true);
            var argsList = new LabelEditEventArgs(item.Index, "mw" + config.g_anyOfGroup.Last());
            Assert.Contains("not allowed", ConsoleSession.Answering(() => Call("lvwBC_AfterLabelEdit", m_frm.lvwBC, argsList), DialogResult.OK).Single());
            Assert.True(argsList.CancelEdit);
            // After all four refusals the old name holds in the tree and in the database.
            Assert.Equal("mwKeep", nodGroup.Text);
            Assert.Equal("mwKeep", ConsoleSession.Sql("SELECT GROUP_NAME FROM GROUP_TABLE WHERE GROUP_ID = @p0", intGroup));
        }

        [Theory]
        [InlineData(0)]
        [InlineData(1)]
        public void DeleteRemovesAGroupAndADisconnectedLeafFromBothViews(int intMode)
        {
            Mode(intMode);
            int intHolder = Group("mwHolder" + intMode);
            int intGroup = Group("mwGone" + intMode);
            // Taken from the generator before the twin below takes an id of its own choosing.
            int intOff = Leaf("mwOff" + intMode, intHolder, false);
            // A connected computer whose id equals the group's, met first in the tree: only the group goes.
            int intTwin = intMode == 0 && ConsoleSession.Sql("SELECT 1 FROM COMPUTER_TABLE WHERE COMPUTER_ID = @p0", intGroup) == null ? Leaf("mwTwin", intHolder, true, intGroup) : 0;
            Open();
            // The not-connected count before the deletes, compared at the end.
            string strCount = F<ToolStripItem>("statusDisconnectedClients").Text;

            Select(Node(intGroup.ToString(), true));
            // Yes answers the single confirmation box.
            Assert.Single(ConsoleSession.Answering(() => Click("mnuFileDelete_Click"), DialogResult.Yes));
            Assert.Null(Node(intGroup.ToString(), true));
            Assert.Null(GroupOf(intGroup, true));
            // The connected computer with the group's id, when one was made, must still be in the
            // tree.
            if (intTwin != 0)
                Assert.NotNull(Node(intTwin.ToString(), false));

            Select(Node(intHolder.ToString(), true));
            Row(intOff.ToString());
            // The row is selected in the holder group's list and deleted through the list menu's
            // handler. It must leave the database, the tree and the list, and the not-connected
            // count must change.
            Assert.Single(ConsoleSession.Answering(() => Click("mnuDelete_Click"), DialogResult.Yes));
            Assert.Null(GroupOf(intOff, false));
            Assert.Null(Node(intOff.ToString(), false));
            Assert.DoesNotContain(m_frm.lvwBC.Items.Cast<ListViewItem>(), i => i.Tag.ToString() == intOff.ToString() && i.ImageIndex != 1);
            Assert.NotEqual(strCount, F<ToolStripItem>("statusDisconnectedClients").Text);
        }

        [Fact]
        public void DeleteRefusesTheRootAndConnectedComputersAndAnswerNo()
        {
            Mode(0);
            int intGroup = Group("mwStay");
            int intOn = Leaf("mwOnline", intGroup, true);
            int intOff = Leaf("mwOffline", intGroup, false);
            Open();

            Select(m_frm.tvwBC.Nodes[0]);
            // The root group gives no message and stays.
            Assert.Empty(ConsoleSession.Answering(() => Click("toolDelete_Click"), DialogResult.Yes));
            Assert.Equal(1, Convert.ToInt32(ConsoleSession.Sql("SELECT COUNT(*) FROM GROUP_TABLE WHERE GROUP_ID = 1")));
            Select(Node(intOn.ToString(), false));
            // A connected computer also gives no message and stays.
            Assert.Empty(ConsoleSession.Answering(() => Click("toolDelete_Click"), DialogResult.Yes));
            Assert.NotNull(GroupOf(intOn, false));
            Assert.NotNull(Node(intOn.ToString(), false));
            Select(Node(intOff.ToString(), false));
            // Answering No to the confirmation leaves the disconnected computer in place.
            Assert.Single(ConsoleSession.Answering(() => Click("toolDelete_Click"), DialogResult.No));
            Assert.NotNull(GroupOf(intOff, false));
        }

        [Theory]
        [InlineData(0)]
        [InlineData(1)]
        public void DragMovesGroupsAndLeavesOntoAGroupAndRefusesItsOwnChild(int intMode)
        {
            Mode(intMode);
            int intTarget = Group("mwTarget" + intMode);
            int intMoved = Group("mwMoved" + intMode);
            int intChild = Group("mwChild" + intMode, intMoved);
            int intLeaf = Leaf("mwDragged" + intMode, intMoved, false);
            Open();
            // Nodes are found once and kept; the checks below compare these same objects after the
            // moves.
            TreeNode nodTarget = Node(intTarget.ToString(), true), nodMoved = Node(intMoved.ToString(), true);
            // The moves of computers send REF to the BCServer stand-in.
            var sktSession = config.g_sktConsole;
            using (var standIn = new StandIn())
            {
                // During the drags the form sends to the StandIn socket. The session's socket is
                // put back in finally, before StandIn is disposed.
                config.g_sktConsole = standIn.Socket;
                try
                {
                    // A group onto its own child is refused.
                    Select(nodMoved);
                    Assert.Empty(DragTo(nodMoved, Node(intChild.ToString(), true)));
                    // After the refused drop, the moved group's parent is still the root, 1.
                    Assert.Equal(1, Convert.ToInt32(GroupOf(intMoved, true)));

                    // A leaf from the list onto a tree group.
                    Row(intLeaf.ToString());
                    // The row is handed over the way a list drag carries it: an array holding the
                    // ListViewItem, under this format name.
                    var data = new DataObject("System.Windows.Forms.ListViewItem()", new[] { m_frm.lvwBC.Items.Cast<ListViewItem>().Single(i => i.Tag.ToString() == intLeaf.ToString() && i.ImageIndex != 1) });
                    Assert.Empty(DragTo(data, nodTarget));
                    Assert.Equal(intTarget, Convert.ToInt32(GroupOf(intLeaf, false)));
                    Assert.Same(nodTarget, Node(intLeaf.ToString(), false).Parent);
                    // StandIn's log must show REF with the target group's id and the computer's
                    // id. For target 12 and computer 40 that is "Received |REF|12|40|Normal|".
                    Assert.True(standIn.Logged("Received |REF|" + intTarget + "|" + intLeaf + "|Normal|"));

                    // A group within the tree.
                    Select(nodMoved);
                    Assert.Empty(DragTo(nodMoved, nodTarget));
                    Assert.Equal(intTarget, Convert.ToInt32(GroupOf(intMoved, true)));
                    // The same node object is moved under the target rather than made anew, as
                    // Assert.Same checks.
                    Assert.Same(nodTarget, nodMoved.Parent);
                }
                finally
                {
                    config.g_sktConsole = sktSession;
                }
            }
        }

        [Fact]
        public void DragIsRefusedToAnOperatorWithoutTheMoveRight()
        {
            Mode(0);
            int intGroup = Group("mwNoMove");
            // The operator's operations string is a 1 followed by 31 zeros, 32 characters. With
            // it, DragEnter must refuse the drag.
            int intOperator = Convert.ToInt32(ConsoleSession.Sql("INSERT INTO OPERATOR_TABLE (OPERATOR_ID, OPERATOR_NAME, OPERATOR_OPERATIONS) VALUES (GEN_ID(OPERATOR_TABLE_OPERATOR_ID_GEN, 1), 'mwOperator', @p0) RETURNING OPERATOR_ID", "1" + new string('0', 31)));
            try
            {
                Open();
                // Role and operator are set after Open, so the window loaded with default settings
                // and only the drag check reads them.
                config.g_INTUSERROLE = 1;
                config.g_INTOPERATOR = intOperator;
                TreeNode nodGroup = Node(intGroup.ToString(), true);
                Select(nodGroup);
                // The group is dragged over the root. Only DragEnter runs, and its Effect is read
                // back from the same arguments.
                DragEventArgs args = Drop(nodGroup, m_frm.tvwBC.Nodes[0]);
                Call("tvwBC_DragEnter", m_frm.tvwBC, args);
                Assert.Equal(DragDropEffects.None, args.Effect);
            }
            finally
            {
                config.g_INTUSERROLE = -1;
                config.g_INTOPERATOR = 0;
                ConsoleSession.Sql("DELETE FROM OPERATOR_TABLE WHERE OPERATOR_ID = @p0", intOperator);
            }
        }

        [Theory]
        [InlineData(0)]
        [InlineData(1)]
        public void FindSelectsTheComputerOrSaysNoneMatches(int intMode)
        {
            Mode(intMode);
            int intGroup = Group("mwFind" + intMode);
            int intLeaf = Leaf("mwSought" + intMode, intGroup, false);
            Open();
            Click("mnuViewFind_Click");
            // The Find dialog is kept in config.g_frmFind; the test takes it from there and finds
            // its controls by name.
            frmFind dlg = config.g_frmFind;
            TextBox txt = (TextBox)dlg.Controls.Find("txtName", true).Single();
            Button btn = (Button)dlg.Controls.Find("btnFind", true).Single();

            // Typed in upper case, so the search must match whatever the case.
            txt.Text = "MWSOUGHT" + intMode;
            // A match shows no message and selects the computer's tree node.
            Assert.Empty(ConsoleSession.Answering(() => btn.PerformClick(), DialogResult.OK));
            Assert.Equal(intLeaf.ToString(), m_frm.tvwBC.SelectedNode.Tag.ToString());
            txt.Text = "mwNoSuchName";
            // No match gives one message that contains the typed text.
            Assert.Contains("mwNoSuchName", ConsoleSession.Answering(() => btn.PerformClick(), DialogResult.OK).Single());
            dlg.Close();
            // Closing the dialog clears config.g_frmFind.
            Assert.Null(config.g_frmFind);
        }

        [Theory]
        [InlineData(0)]
        [InlineData(1)]
        public void PropertiesShowTheItemAndRenameBothViews(int intMode)
        {
            Mode(intMode);
            int intGroup = Group("mwProps" + intMode);
            int intLeaf = Leaf("mwShown" + intMode, intGroup, false);
            Open();
            TreeNode nodGroup = Node(intGroup.ToString(), true);
            Select(nodGroup);
            var lstSeen = new List<string>();
            // Answering hands over the properties dialog. The test records its group name and
            // child count, sets a new name and presses Close, which stores the rename in the tree
            // and the database.
            ConsoleSession.Answering(() => Click("mnuFileProperties_Click"), DialogResult.OK, dlg =>
            {
                var prop = (frmProperties)dlg;
                lstSeen.Add(prop.GroupName + "/" + prop.childSystemno);
                prop.GroupName = "mwPropRenamed" + intMode;
                ((Button)prop.Controls.Find("btnClose", true).Single()).PerformClick();
            });
            // The child count reads 1, for the group's single leaf.
            Assert.Equal("mwProps" + intMode + "/1", lstSeen.Single());
            Assert.Equal("mwPropRenamed" + intMode, nodGroup.Text);
            Assert.Equal("mwPropRenamed" + intMode, ConsoleSession.Sql("SELECT GROUP_NAME FROM " + (intMode == 1 ? "USERGROUP_TABLE" : "GROUP_TABLE") + " WHERE GROUP_ID = @p0", intGroup));

            // Right clicks: below the rows the list's menu opens, on the row the row's menu, whose Properties follows.
            ListViewItem item = Row(intLeaf.ToString());
            Assert.Same(F<ContextMenuStrip>("cmnuLvw"), RightClick(null));
            Assert.Same(F<ContextMenuStrip>("cmnuContext"), RightClick(item));
            // Properties from the row menu shows the leaf's name and its group's new name. Only in
            // computer mode does the test change the alias and press Apply before closing.
            ConsoleSession.Answering(() => F<ToolStripMenuItem>("mnuProperties").PerformClick(), DialogResult.OK, dlg =>
            {
                var prop = (frmProperties)dlg;
                lstSeen.Add(prop.SystemAlias + "/" + prop.GroupNameVal);
                if (intMode == 0)
                {
                    prop.SystemAlias = "mwAliased";
                    ((Button)prop.Controls.Find("btnApply", true).Single()).PerformClick();
                }
                prop.Close();
            });
            Assert.Equal("mwShown" + intMode + "/mwPropRenamed" + intMode, lstSeen[1]);
            if (intMode == 0)
            {
                // The new alias is stored and shows in both views.
                Assert.Equal("mwAliased", LeafName(intLeaf));
                Assert.Equal("mwAliased", Node(intLeaf.ToString(), false).Text);
                Assert.Equal("mwAliased", m_frm.lvwBC.Items.Cast<ListViewItem>().Single(i => i.Tag.ToString() == intLeaf.ToString() && i.ImageIndex != 1).Text);
            }
        }

        [Fact]
        public void TimerFromTheListTakesTheSelectedComputersAndNotTheGroups()
        {
            Mode(0);
            int intGroup = Group("mwTimer");
            int intSub = Group("mwTimerSub", intGroup);
            int intLeaf = Leaf("mwTimed", intGroup, true);
            Open();
            Select(Node(intGroup.ToString(), true));
            ListViewItem itmSub = Row(intSub.ToString(), true);
            // Row clears the selection, so the subgroup row is selected again afterwards to have
            // both rows selected.
            Row(intLeaf.ToString());
            itmSub.Selected = true;
            var lstTimed = new List<string>();
            // The timer dialog's m_computerCollection must hold only the computer's tag.
            ConsoleSession.Answering(() => Click("mnuToolsTimer_Click"), DialogResult.OK, dlg =>
            {
                lstTimed.AddRange(((frmTimer)dlg).m_computerCollection.Cast<ListViewItem>().Select(i => i.Tag.ToString()));
                dlg.Close();
            });
            Assert.Equal(new[] { intLeaf.ToString() }, lstTimed);
        }

        [Fact]
        public void CommandsGivenWhileALabelEditorHasTheFocusActOnItsListOrTree()
        {
            Mode(0);
            int intGroup = Group("mwArea");
            int intLeaf = Leaf("mwRow", intGroup, false);
            Open();
            Select(Node(intGroup.ToString(), true));
            // Under Mono a click on the selected row opens its label editor, which takes the form's focus.
            Row(intLeaf.ToString()).BeginEdit();
            // While the row's editor is open, the form's ActiveControl is no longer the list.
            Assert.NotSame(m_frm.lvwBC, ((Form)m_frm).ActiveControl);
            string strShown = null;
            // Properties still acts on the list's row, so the dialog shows that row's alias.
            ConsoleSession.Answering(() => Click("mnuFileProperties_Click"), DialogResult.OK, dlg => { strShown = ((frmProperties)dlg).SystemAlias; dlg.Close(); });
            Assert.Equal("mwRow", strShown);

            // The same for the tree: with its label editor open, the Tools menu still offers the group's commands.
            Select(Node(intGroup.ToString(), true));
            m_frm.tvwBC.SelectedNode.BeginEdit();
            // Builds the Tools menu items as opening that menu would, with the tree's editor open;
            // the Internet item must then be enabled.
            Call("showMenuItems", "mnuTools");
            Assert.True(F<ToolStripMenuItem>("mnuToolsInternet").Enabled);
        }

        [Fact]
        public void RefreshRebuildsTheTreeAndRefreshDataSendsRef()
        {
            Mode(0);
            Open();
            // The group is added after the window opened, so the tree shows it only after View >
            // Refresh rebuilds it. That rebuild also selects the root again.
            int intGroup = Group("mwLater");
            Assert.Null(Node(intGroup.ToString(), true));
            Click("mnuViewRefresh_Click");
            Assert.NotNull(Node(intGroup.ToString(), true));
            Assert.Equal(0, m_frm.tvwBC.SelectedNode.ImageIndex);

            using (var standIn = new StandIn())
            {
                var sktSession = config.g_sktConsole;
                config.g_sktConsole = standIn.Socket;
                try
                {
                    Select(Node(intGroup.ToString(), true));
                    // File > Refresh on the selected group sends REF with the group id and 0 to
                    // the socket held in g_sktConsole.
                    Click("mnuFileRefresh_Click");
                    Assert.True(standIn.Logged("Received |REF|" + intGroup + "|0|Normal|"));
                }
                finally
                {
                    config.g_sktConsole = sktSession;
                }
            }
        }
    }
}
