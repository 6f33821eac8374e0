' Checks DBUpdater.exe's command-line jobs end to end. Each test builds a fresh Scratch install,
' prepares databases or plain files, runs the program with one switch, and then inspects the new
' database, the files left in app, or the aliases file. Disposing the Scratch stops the service
' and removes the install, so tests share no files or databases.
Imports System.IO

''' <summary>
''' The updater's jobs, each run as DBUpdater.exe with its switch in a scratch install (see Scratch) against
''' databases made from the schema with rows of these tests.
''' </summary>
Public Class UpdaterJobTests

    ' An old 3.3 database: a renamed root, a group under it, a computer in it, a URL and an operator, whose
    ' operations keep the 3.3 layout.
    Private Const OLD_ROWS As String = "UPDATE SETTINGS_TABLE SET PRESENTVERSION = '3.3.1100', BC_MODE = 0, BC_SERVERMODE = 0;" & vbLf &
        "UPDATE GROUP_TABLE SET GROUP_NAME = 'School' WHERE GROUP_ID = 1;" & vbLf &
        "INSERT INTO GROUP_TABLE (GROUP_ID, GROUP_NAME, PARENT_ID) VALUES (7, 'Lab', 1);" & vbLf &
        "INSERT INTO COMPUTER_TABLE (COMPUTER_ID, GROUP_ID, COMPUTER_NAME) VALUES (12, 7, 'LAB-PC-1');" & vbLf &
        "INSERT INTO URL_TABLE (URL_ID, URL, CATEGORY_ID) VALUES (30, 'www.example.org', 1);" & vbLf &
        "INSERT INTO OPERATOR_TABLE (OPERATOR_ID, OPERATOR_NAME, OPERATOR_PERMISSIONS, OPERATOR_OPERATIONS) VALUES (4, 'teacher', 1, '00111100001111111111111111100001');"

    <Fact>
    Public Sub Silent_update_copies_group_computer_url_and_operator()
        Using s As New Scratch
            ' The old database gets OLD_ROWS and the new one only the schema. Every row checked
            ' below must therefore have been copied by the silent computer-mode run.
            s.CreateDatabase("CWBCFBDB.GDB", OLD_ROWS)
            s.CreateDatabase("CWBCFBDB.NEW", "")
            s.RunUpdater("-silent -mode computer")
            Assert.Equal("Lab", s.Query("CWBCFBDB.NEW", "SELECT GROUP_NAME FROM GROUP_TABLE WHERE GROUP_ID = 7"))
            ' The root group was renamed only in the old database, so this shows existing rows are
            ' updated as well as new ones added.
            Assert.Equal("School", s.Query("CWBCFBDB.NEW", "SELECT GROUP_NAME FROM GROUP_TABLE WHERE GROUP_ID = 1"))
            Assert.Equal(7, s.Query("CWBCFBDB.NEW", "SELECT GROUP_ID FROM COMPUTER_TABLE WHERE COMPUTER_NAME = 'LAB-PC-1'"))
            Assert.Equal("www.example.org", s.Query("CWBCFBDB.NEW", "SELECT URL FROM URL_TABLE WHERE URL_ID = 30"))
            Assert.Equal("00111100001111111111111111100001", s.Query("CWBCFBDB.NEW", "SELECT OPERATOR_OPERATIONS FROM OPERATOR_TABLE WHERE OPERATOR_NAME = 'teacher'"))
            ' A backup of the old database is expected under app/Backup.
            Assert.True(File.Exists(Path.Combine(s.App, "Backup", "CWBCFBDB.bak")))
        End Using
    End Sub

    <Fact>
    Public Sub Without_old_database_mode_user_is_written_to_the_new_one()
        Using s As New Scratch
            ' With no old database present, mode user must set both mode columns to 1, and no
            ' Backup folder may be made.
            s.CreateDatabase("CWBCFBDB.NEW", "UPDATE SETTINGS_TABLE SET BC_MODE = 0, BC_SERVERMODE = 0;")
            s.RunUpdater("-silent -mode user")
            Assert.Equal(1, CInt(s.Query("CWBCFBDB.NEW", "SELECT BC_MODE FROM SETTINGS_TABLE WHERE SETTINGS_ID = 1")))
            Assert.Equal(1, CInt(s.Query("CWBCFBDB.NEW", "SELECT BC_SERVERMODE FROM SETTINGS_TABLE WHERE SETTINGS_ID = 1")))
            Assert.False(Directory.Exists(Path.Combine(s.App, "Backup")))
        End Using
    End Sub

    <Fact>
    Public Sub Start_puts_the_new_database_in_place_and_starts_the_service()
        Using s As New Scratch
            ' Only file contents are checked here. Afterwards CWBCFBDB.BRD alone must remain,
            ' holding what CWBCFBDB.NEW held.
            File.WriteAllText(Path.Combine(s.App, "CWBCFBDB.GDB"), "old")
            File.WriteAllText(Path.Combine(s.App, "CWBCFBDB.NEW"), "new")
            s.RunUpdater("-start")
            Assert.False(File.Exists(Path.Combine(s.App, "CWBCFBDB.GDB")))
            Assert.False(File.Exists(Path.Combine(s.App, "CWBCFBDB.NEW")))
            Assert.Equal("new", File.ReadAllText(Path.Combine(s.App, "CWBCFBDB.BRD")))
            ' The started service writes BCServer.log, and the test allows up to 10 s for it to
            ' appear.
            Assert.True(Threading.SpinWait.SpinUntil(Function() File.Exists(Path.Combine(s.Service, "BCServer.log")), 10000))
        End Using
    End Sub

    <Fact>
    Public Sub Aliases_points_the_alias_at_the_new_folder()
        Using s As New Scratch
            Dim strConf As String = Path.Combine(s.Root, "firebird")
            Directory.CreateDirectory(strConf)
            File.WriteAllText(Path.Combine(strConf, "aliases.conf"), "# aliases" & vbLf & "CWBCFBDB = /old/CWBCFBDB.BRD" & vbLf)
            s.SetFirebirdFolder(strConf & "/")
            ' The argument is quoted because it holds '|'. Only its last part, the folder, shows
            ' up in the expected alias line, which is written without spaces around '='.
            s.RunUpdater("-aliases ""|x|/srv/bc/""")
            Assert.Contains("CWBCFBDB=/srv/bc/CWBCFBDB.BRD", File.ReadAllText(Path.Combine(strConf, "aliases.conf")))
            Assert.DoesNotContain("/old/", File.ReadAllText(Path.Combine(strConf, "aliases.conf")))
        End Using
    End Sub
End Class
