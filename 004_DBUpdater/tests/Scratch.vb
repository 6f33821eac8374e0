Imports System.Diagnostics
Imports System.IO
Imports FirebirdSql.Data.FirebirdClient

''' <summary>
''' A scratch install of the updater for one test: DBUpdater.exe and its files copied into
''' &lt;root&gt;/app, databases built there by isql-fb from database/CWBCFBDB.sql, a
''' registry of its own (MONO_REGISTRY_PATH) and the BCServer stand-in in &lt;root&gt;/service. The program
''' names its databases "&lt;root&gt;/app\CWBCFBDB.*" to the Firebird server, so links of those names in
''' &lt;root&gt; lead to the files, as the README's set-up does.
''' </summary>
Public Class Scratch
    Implements IDisposable

    ' The rights database/setup.sh gives; the updater logs in to the new database as YOUR_DB_USER.
    Private Const RIGHTS As String = "SET TERM ^ ;" & vbLf & "EXECUTE BLOCK AS DECLARE VARIABLE N VARCHAR(63); BEGIN" & vbLf &
        "  FOR SELECT TRIM(RDB$RELATION_NAME) FROM RDB$RELATIONS WHERE COALESCE(RDB$SYSTEM_FLAG, 0) = 0 INTO :N DO EXECUTE STATEMENT 'GRANT ALL ON ' || N || ' TO PUBLIC';" & vbLf &
        "  FOR SELECT TRIM(RDB$PROCEDURE_NAME) FROM RDB$PROCEDURES WHERE COALESCE(RDB$SYSTEM_FLAG, 0) = 0 INTO :N DO EXECUTE STATEMENT 'GRANT EXECUTE ON PROCEDURE ' || N || ' TO PUBLIC';" & vbLf &
        "END^" & vbLf & "SET TERM ; ^" & vbLf & "GRANT ALTER ANY SEQUENCE TO USER YOUR_DB_USER;" & vbLf

    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "dbupdater-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly App As String = Path.Combine(Root, "app")
    Public ReadOnly Service As String = Path.Combine(Root, "service")
    Private Shared ReadOnly s_strRepo As String = findRepo()

    Public Sub New()
        Dim strConfig As String = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory).Parent.Name
        Directory.CreateDirectory(App)
        Directory.CreateDirectory(Service)
        For Each strFile In Directory.GetFiles(Path.Combine(s_strRepo, "004_DBUpdater", "src", "bin", strConfig, "net48"))
            File.Copy(strFile, Path.Combine(App, Path.GetFileName(strFile)))
        Next
        For Each strFile In Directory.GetFiles(Path.Combine(s_strRepo, "stubs", "BCServer", "bin", strConfig, "net48"))
            If Not strFile.EndsWith(".log") Then File.Copy(strFile, Path.Combine(Service, Path.GetFileName(strFile)))
        Next
        For Each strName In {"CWBCFBDB.GDB", "CWBCFBDB.NEW"}
            run("ln", "-s ""app/" & strName & """ """ & App & "\" & strName & """", Root)
        Next
        run("chmod", "-R 777 """ & Root & """", Root)
    End Sub

    ''' <summary>Stops the BCServer stand-in if a test started it, waits up to 10 s for it to end and
    ''' removes the scratch install.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dim strPid As String = Path.Combine(Service, "BCServer.pid")
        If File.Exists(strPid) Then File.WriteAllText(Path.Combine(Service, "BCServer.stop"), "")
        For intTry As Integer = 1 To 100
            If Not File.Exists(strPid) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        run("rm", "-rf """ & Root & """", Path.GetTempPath())
    End Sub

    ''' <summary>Builds a database from the schema and the updater's procedures, then runs strRows on it.</summary>
    Public Sub CreateDatabase(ByVal strName As String, ByVal strRows As String)
        Dim strScript As String = Path.Combine(Root, strName & ".sql")
        File.WriteAllText(strScript, "CREATE DATABASE '127.0.0.1:" & Path.Combine(App, strName) & "' USER 'SYSDBA' PASSWORD 'YOUR_SYSDBA_PASSWORD';" & vbLf &
            "INPUT '" & Path.Combine(s_strRepo, "database", "CWBCFBDB.sql") & "';" & vbLf & RIGHTS & strRows & vbLf & "COMMIT;" & vbLf)
        Assert.Equal("", run("isql-fb", "-q -b -i """ & strScript & """", Root, True))
    End Sub

    ''' <summary>Writes the Firebird folder (DefaultInstance) into the registry file that Mono reads for the program.</summary>
    Public Sub SetFirebirdFolder(ByVal strFolder As String)
        Dim strKey As String = Path.Combine(Root, "registry", "LocalMachine", "software", "wow6432node", "firebird project", "firebird server", "instances")
        Directory.CreateDirectory(strKey)
        File.WriteAllText(Path.Combine(strKey, "values.xml"), "<values><value name=""DefaultInstance"" type=""string"">" & strFolder & "</value></values>")
    End Sub

    ''' <summary>Starts DBUpdater.exe as the README does and waits for it to end.</summary>
    Public Sub RunUpdater(ByVal strArguments As String)
        run("mono", "DBUpdater.exe " & strArguments, App, False)
    End Sub

    Public Function Query(ByVal strName As String, ByVal strSql As String) As Object
        Using con As New FbConnection("User=SYSDBA;Password=YOUR_SYSDBA_PASSWORD;DataSource=127.0.0.1;Pooling=false;Database=" & Path.Combine(App, strName))
            con.Open()
            Return New FbCommand(strSql, con).ExecuteScalar()
        End Using
    End Function

    ''' <summary>Runs a program to its end. Its error output is read only when blnCapture is set: a service
    ''' that the program starts would hold the stream open.</summary>
    Private Function run(ByVal strProgram As String, ByVal strArguments As String, ByVal strDir As String, Optional ByVal blnCapture As Boolean = False) As String
        Dim psi As New ProcessStartInfo(strProgram, strArguments)
        psi.UseShellExecute = False
        psi.WorkingDirectory = strDir
        psi.RedirectStandardError = blnCapture
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        psi.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(Root, "registry")
        psi.EnvironmentVariables("STUB_SERVICES_DIR") = Service
        Using proc As Process = Process.Start(psi)
            Dim strError As String = If(blnCapture, proc.StandardError.ReadToEnd(), "")
            Assert.True(proc.WaitForExit(120000), strProgram & " did not end")
            Return strError
        End Using
    End Function

    Private Shared Function findRepo() As String
        Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not File.Exists(Path.Combine(dir.FullName, "database", "CWBCFBDB.sql"))
            dir = dir.Parent
        End While
        Return dir.FullName
    End Function
End Class
