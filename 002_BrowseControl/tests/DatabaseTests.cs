/*
 * The console's database steps against the CWBCFBDB database that database/setup.sh builds, through
 * the console's own classes: the version check at start, the server mode, the group tree and the
 * operator login.
 */
using System;
using System.Windows.Forms;
using BrowseControl.cls;
using BrowseControl.comn;
using BrowseControl.conn;
using Microsoft.Win32;
using Xunit;

namespace BrowseControl.Tests
{
    public class DatabaseTests
    {
        public DatabaseTests()
        {
            // The server the console connects to is the registry setting its connect dialog writes.
            using (RegistryKey key = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\Dorvavik\BrowseControl\BCConsole"))
                key.SetValue("Server", "localhost");
            bConnection.strPconnection = "";
        }

        [Fact]
        public void StoredVersionIsTheConsolesVersion()
        {
            Assert.True(new registration().checkVersion());
        }

        [Fact]
        public void ServerModeIsTheStoredComputerMode()
        {
            Assert.Equal(0, func.getBCSERVERmode());
        }

        [Fact]
        public void TreeIsBuiltUnderTheRootGroup()
        {
            config.g_INTBCMODE = func.getBCSERVERmode();
            config.g_INTUSERROLE = -1;
            TreeView tree = new TreeView();
            new bcNode().getTreeDetails(ref tree, false);

            Assert.Equal("1", tree.Nodes[0].Tag);
            Assert.Equal("Computers", tree.Nodes[0].Text);
        }

        [Fact]
        public void AddedOperatorLogsInWithItsPasswordOnly()
        {
            user users = new user();
            string name = "t" + Guid.NewGuid().ToString("N").Substring(0, 12);
            Assert.True(users.addUser(name, "secret", 0, "test operator"));
            int id = users.getUserId(name);
            try
            {
                bcLogin login = new bcLogin();
                Assert.True(id > 0);
                Assert.Equal(id, login.UserLogin(name, "secret"));
                Assert.Equal(0, login.UserLogin(name, "wrong"));
                Assert.Equal(0, login.UserLogin(name + "x", "secret"));
            }
            finally
            {
                users.delUser(id);
            }
        }
    }
}
