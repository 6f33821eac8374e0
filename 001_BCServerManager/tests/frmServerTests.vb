' Drives the server manager's settings and service jobs by calling frmServer's private handlers
' through reflection, on a real Firebird connection placed in connectwith.Con. The constructor
' sets the shared account's password, opens that connection and saves the current ports and mode.
' Dispose stops the BCServer service, writes the saved values back, closes the connection and
' resets the password. Most tests build the form with newForm, press buttons through click and
' answering, and then check the stored settings or whether a TCP port accepts connections.
Imports System.Collections.Generic
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.ServiceProcess
Imports System.Windows.Forms
Imports FirebirdSql.Data.FirebirdClient

''' <summary>
''' The server manager's jobs through frmServer's own handlers, against the CWBCFBDB database and the BCServer
''' stand-in that the ServiceProcess stand-in starts. Message boxes are answered Yes and their texts collected.
''' </summary>
Public Class frmServerTests
    Implements IDisposable

    ''' <summary>
    ''' Widened lookups let reflection reach private handlers, controls, private methods and the
    ''' Shared getServiceController alike.
    ''' </summary>
    Private Const ANY As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static
    Private ReadOnly m_objServer As Server
    ''' <summary>
    ''' CLIENT_PORT, CONSOLE_PORT and BC_MODE in the reader's column order, kept so that Dispose can
    ''' restore them after a test changes them.
    ''' </summary>
    Private ReadOnly m_aobjSaved(2) As Object

    Public Sub New()
        ' The manager sends its own password for the account that the console shares, as its README start does.
        setAccountPassword("YOUR_DB_PASSWORD")
        ' The connection that Main opens through openDB, which would end the process on a failure.
        Dim con As New FbConnection(BConnection.connectionString)
        con.Open()
        ' connectwith is found by name in frmServer's assembly and its Shared Con is set here, so
        ' Server and the form both use this open connection.
        GetType(frmServer).Assembly.GetType("BCServerManager.connectwith").GetField("Con").SetValue(Nothing, con)
        m_objServer = New Server
        Using rdr = m_objServer.getServerPortsAndMode
            ' Read is not checked, so this relies on the settings row SETTINGS_ID 1 existing.
            rdr.Read()
            rdr.GetValues(m_aobjSaved)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim ctl As New ServiceController("BCServer")
        ' Stop is requested only while the service runs, and WaitForStatus throws if it has not
        ' stopped within 5 s.
        If ctl.Status = ServiceControllerStatus.Running Then ctl.Stop()
        ctl.WaitForStatus(ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(5))
        ' The saved values are Objects and are converted implicitly to the Integer, Integer and
        ' Short parameters.
        m_objServer.UpdateSettings(m_aobjSaved(0), m_aobjSaved(1), m_aobjSaved(2))
        GetType(frmServer).Assembly.GetType("BCServerManager.connectwith").GetField("Con").GetValue(Nothing).Close()
        setAccountPassword("LOGIN_CODE_PLACEHOLDER")
    End Sub

    Private Shared Sub setAccountPassword(strPassword As String)
        ' Pooling is off, so the ALTER USER runs on a fresh SYSDBA login.
        Using con As New FbConnection("User=SYSDBA;Password=YOUR_SYSDBA_PASSWORD;Database=CWBCFBDB;DataSource=127.0.0.1;Pooling=false")
            con.Open()
            Using cmd As New FbCommand("ALTER USER IBA80C03UR PASSWORD '" & strPassword & "'", con)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        ' Pooled connections opened with the old password are dropped, so the next Open
        ' authenticates with the new one.
        FbConnection.ClearAllPools()
    End Sub

    <Fact>
    Public Sub Server_stores_ports_and_mode_in_both_mode_columns()
        ' Mode 1 is written to both BC_MODE and BC_SERVERMODE. The reader covers three columns,
        ' and the scalar query below checks the fourth.
        m_objServer.UpdateSettings(4001, 4002, 1)
        Using rdr = m_objServer.getServerPortsAndMode
            Assert.True(rdr.Read())
            Assert.Equal({4001, 4002, 1}, {CInt(rdr("CLIENT_PORT")), CInt(rdr("CONSOLE_PORT")), CInt(rdr("BC_MODE"))})
        End Using
        Dim con = GetType(frmServer).Assembly.GetType("BCServerManager.connectwith").GetField("Con").GetValue(Nothing)
        Assert.Equal(1, CInt(New FbCommand("SELECT BC_SERVERMODE FROM SETTINGS_TABLE WHERE SETTINGS_ID = 1", con).ExecuteScalar()))
    End Sub

    <Fact>
    Public Sub Apply_with_bad_ports_is_refused_and_stores_nothing()
        Dim frm = newForm()
        ' The first click puts the form into edit mode (button text &Apply). Each case then clicks
        ' again and must get one message while the button still reads &Apply.
        click(frm, "btnChange")
        ' Each case holds the client port, the console port and text that the single message must
        ' contain. The cases are an empty port on either side, a client port above 32767 and a
        ' console port above 65535.
        For Each astrCase In {({"", "4002", "Port Number cannot be empty!"}), ({"40000", "4002", "range 1 and 32767"}), ({"4001", "", "Port Number cannot be empty!"}), ({"4001", "70000", "range 1 and 65535"})}
            control(frm, "txtClientPort").Text = astrCase(0)
            control(frm, "txtConsolePort").Text = astrCase(1)
            Dim lstTexts = answering(Sub() click(frm, "btnChange"))
            Assert.Contains(astrCase(2), Assert.Single(lstTexts))
            Assert.Equal("&Apply", control(frm, "btnChange").Text)
        Next
        ' Only CONSOLE_PORT is compared, against the value saved before any case ran.
        Using rdr = m_objServer.getServerPortsAndMode
            rdr.Read()
            Assert.Equal(m_aobjSaved(1), rdr("CONSOLE_PORT"))
        End Using
    End Sub

    <Fact>
    Public Sub Start_and_stop_service_buttons_start_and_stop_the_stand_in()
        ' Where the service is not installed, the manager says so.
        Dim strSaved = Environment.GetEnvironmentVariable("STUB_SERVICES_DIR")
        ' With STUB_SERVICES_DIR pointing at a new empty directory, getServiceController must show
        ' the install message. The old value is put back in Finally.
        Environment.SetEnvironmentVariable("STUB_SERVICES_DIR", IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "nosvc-" & Guid.NewGuid().ToString("N"))).FullName)
        Try
            Dim lstTexts = answering(Sub() GetType(frmServer).GetMethod("getServiceController", ANY).Invoke(Nothing, Nothing))
            Assert.Contains("Install BrowseControl Server Service", Assert.Single(lstTexts))
        Finally
            Environment.SetEnvironmentVariable("STUB_SERVICES_DIR", strSaved)
        End Try
        Dim intPort = freePort()
        ' Storing a free port as CONSOLE_PORT lets listening tell whether the started service
        ' opened it.
        m_objServer.UpdateSettings(m_aobjSaved(0), intPort, m_aobjSaved(2))
        Dim frm = newForm()
        ' The service is stopped at first, so the button offers Start and one click starts it.
        Assert.Equal("Start Ser&vice", control(frm, "btnStopService").Text)
        click(frm, "btnStopService")
        Assert.True(listening(intPort, True))
        ' serviceStatus is called directly so that the button text follows the now running
        ' service.
        frm.GetType().GetMethod("serviceStatus", ANY).Invoke(frm, Nothing)
        Assert.Equal("Stop Ser&vice", control(frm, "btnStopService").Text)
        click(frm, "btnStopService")
        Dim ctl As New ServiceController("BCServer")
        ' Waits up to 3 s for the stop, then listening allows up to 15 s for the port to refuse
        ' connections.
        ctl.WaitForStatus(ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(3))
        Assert.False(listening(intPort, False))
    End Sub

    <Fact>
    Public Sub Apply_with_new_ports_restarts_the_stand_in_on_the_new_console_port()
        Dim intOldPort = freePort()
        m_objServer.UpdateSettings(m_aobjSaved(0), intOldPort, m_aobjSaved(2))
        Dim frm = newForm()
        Dim ctl As New ServiceController("BCServer")
        ' Started directly, not through the form, and it must accept on the old console port
        ' before Apply.
        ctl.Start()
        Assert.True(listening(intOldPort, True))
        Dim intPort = freePort()
        click(frm, "btnChange")
        control(frm, "txtConsolePort").Text = CStr(intPort)
        ' This second click applies the new console port. Its one confirmation is the restart
        ' question, which answering answers Yes.
        Dim lstTexts = answering(Sub() click(frm, "btnChange"))
        Assert.Contains("Do you want to restart", Assert.Single(lstTexts))
        ' Chan&ge shows the form left edit mode after a stored Apply.
        Assert.Equal("Chan&ge", control(frm, "btnChange").Text)
        Assert.True(listening(intPort, True))
    End Sub

    ' The form as Main and frmServer_Load prepare it: service controller first, then the settings.
    Private Shared Function newForm() As frmServer
        Dim frm As New frmServer
        GetType(frmServer).GetMethod("getServiceController", ANY).Invoke(Nothing, Nothing)
        frm.GetType().GetMethod("serviceStatus", ANY).Invoke(frm, Nothing)
        frm.GetType().GetMethod("loadServerSettings", ANY).Invoke(frm, Nothing)
        Return frm
    End Function

    Private Shared Function control(ByVal frm As frmServer, ByVal strName As String) As Object
        ' The result is Object, so callers set Text through late binding.
        Return GetType(frmServer).GetProperty(strName, ANY).GetValue(frm)
    End Function

    Private Shared Sub click(ByVal frm As frmServer, ByVal strButton As String)
        ' The handler runs on the test thread with Nothing as sender, so any message box it shows
        ' blocks until answering's timer closes it.
        GetType(frmServer).GetMethod(strButton & "_Click", ANY).Invoke(frm, {Nothing, EventArgs.Empty})
    End Sub

    ' Runs the action while a timer answers each message box Yes; returns the texts shown.
    Private Shared Function answering(ByVal action As Action) As List(Of String)
        Dim lstTexts As New List(Of String)
        ' A Windows Forms timer ticks on this thread only while a message loop runs, which a modal
        ' message box provides. Boxes are therefore answered while action runs, and if action
        ' shows none the list stays empty.
        Using tmr As New Timer With {.Interval = 100}
            AddHandler tmr.Tick, Sub()
                                     ' OpenForms is copied first because closing a box changes the
                                     ' collection during the loop.
                                     For Each frm As Form In New ArrayList(Application.OpenForms)
                                         If frm.GetType().Name = "MessageBoxForm" Then
                                             ' The message box's form type and text field are
                                             ' internal, so they are matched by name and read by
                                             ' reflection. Setting DialogResult closes the box
                                             ' with Yes.
                                             lstTexts.Add(CStr(frm.GetType().GetField("msgbox_text", ANY).GetValue(frm)))
                                             frm.DialogResult = DialogResult.Yes
                                         End If
                                     Next
                                 End Sub
            tmr.Start()
            action()
        End Using
        Return lstTexts
    End Function

    ' Whether something accepts on the port, waiting up to 15 s for it to become as expected.
    Private Shared Function listening(ByVal intPort As Integer, ByVal blnExpected As Boolean) As Boolean
        Dim dtmEnd = DateTime.Now.AddSeconds(15)
        ' Polls every 250 ms. It returns as soon as the outcome matches blnExpected, or after 15 s
        ' with whatever the last attempt gave.
        Do
            Try
                Using client As New TcpClient("127.0.0.1", intPort)
                End Using
                listening = True
            Catch ex As SocketException
                listening = False
            End Try
            If listening = blnExpected OrElse DateTime.Now > dtmEnd Then Exit Function
            Threading.Thread.Sleep(250)
        Loop
    End Function

    Private Shared Function freePort() As Integer
        ' Port 0 makes the system choose a free loopback port. Stopping the listener releases it,
        ' so nothing holds the port between this call and its use.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        freePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function
End Class
