Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.ServiceProcess
Imports FirebirdSql.Data.FirebirdClient


''' <summary>
''' Runs a tray window that watches the BCServer Windows service and edits the server's ports and
''' mode held in the database. Main, which is shared, first obtains the service controller and only
''' then opens the log and database and runs the form; when the form closes, the controller is
''' released. A 3000 ms timer refreshes the service state and sets the button and menu captions and
''' enabled states, which is also how controls disabled after a start or stop come back once the
''' service settles. The Change button's caption doubles as the edit-mode flag: Change switches to
''' editing, Apply validates and saves through the Server object and may restart the service, and
''' Cancel reloads from the database. Minimizing hides the window, and the tray icon's menu or a
''' double-click brings it back.
''' </summary>
Public Class frmServer

    ''' <summary>
    ''' Supplies the port and mode reader and the update call; every database read and write of this
    ''' form goes through it.
    ''' </summary>
    Private m_objServer As New Server
    ''' <summary>
    ''' Shared because Main creates it before any form exists; all handlers use this one instance,
    ''' and Main disposes it after Application.Run returns, so while the form runs it is never
    ''' Nothing.
    ''' </summary>
    Shared mycontroller As ServiceProcess.ServiceController
    ''' <summary>
    ''' Tray icon image built from the first entry of ilsIcon.
    ''' </summary>
    Dim m_icoON As Icon

    Public Sub New()
        InitializeComponent()
        ' InitializeComponent must run first, because this reads ilsIcon and cmnuPUIcon, which it
        ' creates.
        initializeIcon()
    End Sub

    Private Sub frmServer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Sets captions and enabled states at once rather than waiting 3000 ms for the first
            ' timer tick.
            serviceStatus()
            ' Polling starts before the settings load, so a failure in loading is reported by the
            ' catch below but polling keeps running.
            TmrService.Enabled = True
            loadServerSettings()
            btnChange.Focus()
        Catch ex As Exception
            ' Logs the HRESULT, message and stack trace; the message box shows only the first two.
            clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(ex) & ": " & ex.Message & vbCrLf & ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, True)
            MsgBox(Runtime.InteropServices.Marshal.GetHRForException(ex) & ": " & ex.Message, MsgBoxStyle.Critical, g_cSTRMSGTITLE)
        End Try
    End Sub

    Private Sub initializeIcon()

        Try
            m_icoON = Icon.FromHandle(CType(ilsIcon.Images.Item(0), Bitmap).GetHicon)
            ' Because NotifyIconBC is declared WithEvents, assigning a new instance moves the
            ' MouseDown and DoubleClick handlers onto this icon.
            NotifyIconBC = New System.Windows.Forms.NotifyIcon
            NotifyIconBC.Icon = m_icoON
            NotifyIconBC.Text = "BrowseControl Server Manager"
            NotifyIconBC.Visible = True
            NotifyIconBC.ContextMenuStrip = cmnuPUIcon
           
        Catch ex As Exception
            clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(ex) & ": " & ex.Message & vbCrLf & ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, True)
            ' Re-raises the caught error with its number, source and description so the caller's
            ' handler reports it; here that is Main, by way of the constructor.
            Err.Raise(Err.Number, Err.Source, Err.Description)
        End Try

    End Sub

    Private Sub showForm()

        Try
            ' Resize hides the window when it is minimized, so this is the way back from the tray;
            ' WindowState is reset so the form does not reopen minimized and hide again.
            If Me.Visible = False Then
                Me.Visible = True
                Me.WindowState = FormWindowState.Normal
            End If
        Catch ex As Exception
            clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(ex) & ": " & ex.Message & vbCrLf & ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, True)
            Err.Raise(Err.Number, Err.Source, Err.Description)
        End Try

    End Sub

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on the UI thread.
    ''' </summary>
    <STAThread()> _
    Public shared Sub Main()
        Dim frm As frmServer
        Try
            ' Sets mycontroller, or leaves it Nothing after showing its own message; in that case
            ' nothing else starts, so no log or database is opened.
            getServiceController()

            If Not mycontroller Is Nothing Then

                ' Open log file
                connectwith.logOpen()

                ' Open connection to database
                connectwith.openDB()

                Application.EnableVisualStyles()

                Application.DoEvents()
                frm = New frmServer
                ' Blocks until the form closes; on this path the FormClosing handler closes the
                ' database, and the Catch below does so only on a startup failure.
                Application.Run(frm)
            End If

        Catch ex As Exception

            clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(ex) & ": " & ex.Message & vbCrLf & ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, True)
            MsgBox(Runtime.InteropServices.Marshal.GetHRForException(ex) & ": " & ex.Message, MsgBoxStyle.Critical, g_cSTRMSGTITLE)
            connectwith.closeDB()
        Finally
            ' Runs on every path, so the controller is released whether the form ran, failed, or
            ' never started.
            If Not mycontroller Is Nothing Then
                mycontroller.Close()
                mycontroller.Dispose()
                mycontroller = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Leaves mycontroller usable only when the name matches and a service handle was obtained;
    ''' every other outcome sets it to Nothing and shows a message, which is what Main tests.
    ''' </summary>
    Private Shared Sub getServiceController()

        Try
            '-get the ServiceController using the service’s name (and optional machine name)
            mycontroller = New ServiceProcess.ServiceController("BCServer")

            ' A name other than BCServer is reported as the service not being installed.
            If Not mycontroller.ServiceName = "BCServer" Then
                mycontroller.Dispose()
                mycontroller = Nothing

                MsgBox("BrowseControl Server Manager cannot run without BrowseControl Server Service! Install BrowseControl Server Service.", MsgBoxStyle.Exclamation, g_cSTRMSGTITLE)
            
            ElseIf Not mycontroller.ServiceHandle Is Nothing Then
                '-if this prop is <> Nothing then user has permission
            Else
                ' A handle of Nothing is reported as the user lacking permission.
                mycontroller.Close()
                mycontroller.Dispose()
                mycontroller = Nothing
                clsLogToFile.WriteFile("No Permission!", clsLogToFile.LOGTYPE.bcLogError, True)
                MsgBox("Current user does not have the permission to run this application!", MsgBoxStyle.Exclamation, g_cSTRMSGTITLE)
            End If
        Catch exnp As System.InvalidOperationException
            ' ServiceName raises this when the service is not installed; ServiceHandle raises it,
            ' wrapping Win32 error 5, when the user may not open the service.
            mycontroller.Close()
            mycontroller.Dispose()
            mycontroller = Nothing
            clsLogToFile.WriteFile(exnp.Message, clsLogToFile.LOGTYPE.bcLogError, True)
            If TypeOf exnp.InnerException Is System.ComponentModel.Win32Exception AndAlso CType(exnp.InnerException, System.ComponentModel.Win32Exception).NativeErrorCode = 5 Then
                MsgBox("Current user does not have the permission to run this application!", MsgBoxStyle.Exclamation, g_cSTRMSGTITLE)
            Else
                MsgBox("BrowseControl Server Manager cannot run without BrowseControl Server Service! Install BrowseControl Server Service.", MsgBoxStyle.Exclamation, g_cSTRMSGTITLE)
            End If
        Catch ex As Exception
            mycontroller = Nothing
            MsgBox("BrowseControl Server Manager cannot run without BrowseControl Server Service! Install BrowseControl Server Service.", MsgBoxStyle.Exclamation, g_cSTRMSGTITLE)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the port boxes and mode buttons from the database and returns the radio buttons and
    ''' Cancel to their view-mode state; used at load and by Cancel to discard edits.
    ''' </summary>
    Private Sub loadServerSettings()

        Dim dblReader As FirebirdSql.Data.FirebirdClient.FbDataReader = Nothing

        Try

            ' Cancel only makes sense while editing, so it is disabled whenever values are
            ' reloaded.
            btnCancel.Enabled = False

            dblReader = m_objServer.getServerPortsAndMode

            ' Each row is applied in turn, so with several rows the last one wins; with none, the
            ' boxes keep what they already showed.
            While dblReader.Read

                txtClientPort.Text = CStr(dblReader.Item("CLIENT_PORT"))
                txtConsolePort.Text = CStr(dblReader.Item("CONSOLE_PORT"))

                ' A mode of 1 selects User and any other value selects Computer; in view mode only
                ' the checked button stays enabled, so the mode is shown but cannot be switched.
                ' For example, 0 leaves Computer checked and enabled and User greyed out.
                If dblReader.Item("BC_MODE") = 1 Then
                    rbUser.Checked = True
                    rbUser.Enabled = True

                    rbComputer.Checked = False
                    rbComputer.Enabled = False
                Else
                    rbUser.Checked = False
                    rbUser.Enabled = False

                    rbComputer.Checked = True
                    rbComputer.Enabled = True

                End If

            End While

            dblReader.Close()
            dblReader = Nothing

            
        Catch ex As Exception
            If Not dblReader Is Nothing Then dblReader.Close()
            clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(ex) & ": " & ex.Message & vbCrLf & ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, True)
            Err.Raise(Err.Number, Err.Source, Err.Description)
        End Try

    End Sub

    'TASKS WHEN CLICKED ON CHANGE BUTTON
    Private Sub btnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChange.Click
        Dim bcMode As Short
        Dim result As DialogResult

        Try

            ' The caption is the mode flag: "Chan&ge" means view mode and "&Apply" means edit
            ' mode, and FormClosing tests the same text, so a caption change must be made
            ' everywhere it is set or compared.
            If btnChange.Text = "Chan&ge" Then
                btnChange.Text = "&Apply"
                btnCancel.Enabled = True
                txtClientPort.ReadOnly = False
                txtConsolePort.ReadOnly = False

                ' Both buttons are enabled so either mode can be picked while editing.
                rbUser.Enabled = True
                rbComputer.Enabled = True
            Else

                If rbUser.Checked = True Then
                    bcMode = 1
                Else
                    bcMode = 0
                End If

                ' On invalid input checkSettings has already shown a message and focused the bad
                ' box; leaving the Sub keeps the form in edit mode for correction.
                If checkSettings() Then
                    m_objServer.UpdateSettings(CInt(txtClientPort.Text), CInt(txtConsolePort.Text), bcMode)

                    result = MsgBox("Server settings have been changed." & vbCrLf & vbCrLf & "Do you want to restart the BrowseControl Server Service automatically for the changes to take effect?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, g_cSTRMSGTITLE)

                    ' Lets the form repaint after the dialog closes, before any restart.
                    Application.DoEvents()

                    If result = DialogResult.No Then
                        btnStopService.Focus()
                    Else
                        ' restartServer disables the service and Change controls; the timer's
                        ' serviceStatus enables them again once the service reaches Stopped or
                        ' Running.
                        restartServer()
                    End If
                Else
                    Exit Sub
                End If

                ' Returns the radio buttons to the view-mode pattern used by loadServerSettings,
                ' matching the mode just saved.
                If bcMode = 1 Then
                    rbUser.Checked = True
                    rbUser.Enabled = True

                    rbComputer.Checked = False
                    rbComputer.Enabled = False
                Else
                    rbUser.Checked = False
                    rbUser.Enabled = False

                    rbComputer.Checked = True
                    rbComputer.Enabled = True
                End If

                txtClientPort.ReadOnly = True
                txtConsolePort.ReadOnly = True
                btnChange.Text = "Chan&ge"
                btnCancel.Enabled = False
            End If
        Catch ex As Exception
            clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(ex) & ": " & ex.Message & vbCrLf & ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, True)
            MsgBox(Runtime.InteropServices.Marshal.GetHRForException(ex) & ": " & ex.Message, MsgBoxStyle.Critical, g_cSTRMSGTITLE)
        End Try

    End Sub

    'TASKS WHEN CLICKED ON THE CANCEL BUTTON
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Dim result As Microsoft.VisualBasic.MsgBoxResult

        Try
            result = MsgBox("Are you sure you want to cancel the changes?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, g_cSTRMSGTITLE)

            ' Answering No leaves the form in edit mode with the typed values intact.
            If result = 7 Then 'no = 7 yes = 6 ok = 1 cancel = 2
                Exit Sub
            End If

            ' Reloading discards the typed values and also disables Cancel and resets the radio
            ' buttons, so only the text boxes and caption are restored here.
            loadServerSettings()

            txtClientPort.ReadOnly = True
            txtConsolePort.ReadOnly = True
            btnChange.Text = "Chan&ge"

        Catch ex As Exception
            clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(ex) & ": " & ex.Message & vbCrLf & ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, True)
            MsgBox(Runtime.InteropServices.Marshal.GetHRForException(ex) & ": " & ex.Message, MsgBoxStyle.Critical, g_cSTRMSGTITLE)
        End Try

    End Sub

    'CHECK CLIENT PORT IS BETWEEN 1 AND 32767 AND CONSOLE PORT IS BETWEEN 1 AND 65535
    Private Function checkSettings() As Boolean
        Dim lngClientPort As Integer
        Dim lngConsolePort As Integer

        ' Starts as False so every early Exit Function reports failure.
        checkSettings = False

        Try

            If txtClientPort.Text = "" Then
                MsgBox("Port Number cannot be empty!", MsgBoxStyle.Exclamation, g_cSTRMSGTITLE)
                txtClientPort.Focus()
                Exit Function
            Else
                ' KeyPress admits only digits and control keys and MaxLength is 5, so typed text
                ' converts to at most 99999. For example, 40000 fails the 32767 limit for the
                ' client port but passes as a console port.
                lngClientPort = CInt(Trim(txtClientPort.Text))
                If lngClientPort > 32767 OrElse lngClientPort < 1 Then
                    MsgBox("Port Number should be in the range 1 and 32767.", MsgBoxStyle.Exclamation, g_cSTRMSGTITLE)
                    txtClientPort.Focus()
                    Exit Function
                End If
            End If


            If txtConsolePort.Text = "" Then
                MsgBox("Port Number cannot be empty!", MsgBoxStyle.Exclamation, g_cSTRMSGTITLE)
                txtConsolePort.Focus()
                Exit Function
            Else
                lngConsolePort = CInt(Trim(txtConsolePort.Text))
                If lngConsolePort > 65535 OrElse lngConsolePort < 1 Then
                    MsgBox("Port Number should be in the range 1 and 65535.", MsgBoxStyle.Exclamation, g_cSTRMSGTITLE)
                    txtConsolePort.Focus()
                    Exit Function
                End If
            End If

            checkSettings = True

        Catch ex As Exception
            clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(ex) & ": " & ex.Message & vbCrLf & ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, True)
            ' A failed conversion lands here and is re-raised to btnChange_Click, which logs and
            ' shows it.
            Err.Raise(Err.Number, Err.Source, Err.Description)
        End Try

    End Function

    'tasks when chicked on service start/stop
    Private Sub btnStopService_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStopService.Click

        Try

            ' Status holds the value from the last Refresh in serviceStatus, so it can be up to
            ' one timer interval old; pending states match neither branch and nothing happens.
            If mycontroller.Status = ServiceControllerStatus.Stopped Then
                mycontroller.Start()
                ' Start and Stop return without waiting, so the controls stay disabled until the
                ' timer sees Stopped or Running and enables them again.
                btnStopService.Enabled = False
                btnChange.Enabled = False
                mnuService.Enabled = False
            ElseIf mycontroller.Status = ServiceControllerStatus.Running Then
                mycontroller.Stop()
                btnStopService.Enabled = False
                btnChange.Enabled = False
                mnuService.Enabled = False
            End If
        Catch ex As Exception
            clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(ex) & ": " & ex.Message & vbCrLf & ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, True)
            MsgBox(Runtime.InteropServices.Marshal.GetHRForException(ex) & ": " & ex.Message, MsgBoxStyle.Critical, g_cSTRMSGTITLE)
        End Try

    End Sub

    ''' <summary>
    ''' Called after Apply; the controls are disabled first so no second request can be sent while
    ''' the service changes state.
    ''' </summary>
    Private Sub restartServer()

        Try
            btnStopService.Enabled = False
            btnChange.Enabled = False
            mnuService.Enabled = False

            ' Case Else covers running and pending states: stop, then wait up to 5000 ms. If
            ' Stopped is not reached, WaitForStatus throws a timeout exception, so Start is
            ' skipped and the catch reports the error.
            Select Case mycontroller.Status
                Case ServiceControllerStatus.Stopped
                    mycontroller.Start()

                Case Else
                    mycontroller.Stop()
                    mycontroller.WaitForStatus(ServiceControllerStatus.Stopped, TimeSpan.FromMilliseconds(5000))

                    mycontroller.Start()
            End Select

        Catch ex As Exception
            clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(ex) & ": " & ex.Message & vbCrLf & ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, True)
            MsgBox(Runtime.InteropServices.Marshal.GetHRForException(ex) & ": " & ex.Message, MsgBoxStyle.Critical, g_cSTRMSGTITLE)
        End Try

    End Sub

    Private Sub serviceStatus()

        'this function is updating service status and controls depending on that
        ' and it is called at form load and every tmrservice tick
        mycontroller.Refresh()

        ' Only these four states are handled; in any other state the captions and enabled states
        ' stay as they were.
        If mycontroller.Status = ServiceControllerStatus.Stopped Then
            btnStopService.Text = "Start Ser&vice"
            mnuService.Text = "Start Ser&vice"
            mnuService.Enabled = True
            btnStopService.Enabled = True
            btnChange.Enabled = True
        ElseIf mycontroller.Status = ServiceControllerStatus.StopPending Then
            ' Change is not touched in the pending states, so after a start or stop click it stays
            ' disabled until the service settles.
            btnStopService.Text = "Service Stopping"
            mnuService.Text = "Service Stopping"
            mnuService.Enabled = False
            btnStopService.Enabled = False
        ElseIf mycontroller.Status = ServiceControllerStatus.Running Then
            btnStopService.Text = "Stop Ser&vice"
            mnuService.Text = "Stop Ser&vice"
            mnuService.Enabled = True
            btnStopService.Enabled = True
            btnChange.Enabled = True
        ElseIf mycontroller.Status = ServiceControllerStatus.StartPending Then
            btnStopService.Text = "Service Starting"
            mnuService.Text = "Service Starting"
            mnuService.Enabled = False
            btnStopService.Enabled = False
        End If

    End Sub

    Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpen.Click
        showForm()
    End Sub


    ''' <summary>
    ''' Same logic as btnStopService_Click, reached from the tray menu even while the window is
    ''' hidden.
    ''' </summary>
    Private Sub mnuService_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuService.Click

        Try
            If mycontroller.Status = ServiceControllerStatus.Stopped Then
                mycontroller.Start()
                btnStopService.Enabled = False
                btnChange.Enabled = False
                mnuService.Enabled = False
            ElseIf mycontroller.Status = ServiceControllerStatus.Running Then
                mycontroller.Stop()
                btnStopService.Enabled = False
                btnChange.Enabled = False
                mnuService.Enabled = False
            End If


        Catch ex As Exception
            clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(ex) & ": " & ex.Message & vbCrLf & ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, True)
            MsgBox(Runtime.InteropServices.Marshal.GetHRForException(ex) & ": " & ex.Message, MsgBoxStyle.Critical, g_cSTRMSGTITLE)
        End Try
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click

        Try
            ' Closing runs through FormClosing, which may cancel it when edits are pending.
            Me.Close()
        Catch ex As Exception
            clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(ex) & ": " & ex.Message & vbCrLf & ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, True)
            MsgBox(Runtime.InteropServices.Marshal.GetHRForException(ex) & ": " & ex.Message, MsgBoxStyle.Critical, g_cSTRMSGTITLE)
            End
        End Try

    End Sub

    Private Sub frmServer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Dim result As Microsoft.VisualBasic.MsgBoxResult

        Try
            ' Edit mode means unapplied values are on screen; answering No cancels the close and
            ' keeps the form open.
            If btnChange.Text = "&Apply" Then
                result = MsgBox("Are you sure you want to exit BrowseControl Server Manager without Applying the changes?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, g_cSTRMSGTITLE)
                If result = 7 Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If

            ' The timer is stopped before the database is closed, so no tick runs after it; hiding
            ' the icon removes it from the tray at once.
            TmrService.Enabled = False
            NotifyIconBC.Visible = False
            connectwith.closeDB()

        Catch ex As Exception
            clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(ex) & ": " & ex.Message & vbCrLf & ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, True)
            MsgBox(Runtime.InteropServices.Marshal.GetHRForException(ex) & ": " & ex.Message, MsgBoxStyle.Critical, g_cSTRMSGTITLE)
        End Try
    End Sub

    Private Sub frmServer_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.WindowState = FormWindowState.Minimized Then
            ' Hiding keeps the minimized window off the taskbar; showForm brings it back.
            Me.Visible = False
        End If
    End Sub


    Private Sub TmrService_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TmrService.Tick

        Try
            serviceStatus()
        Catch ex As Exception
            clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(ex) & ": " & ex.Message & vbCrLf & ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, True)
            ' On a polling failure this runs the same cleanup as FormClosing, because the End
            ' below stops the process at once without raising FormClosing.
            TmrService.Enabled = False
            NotifyIconBC.Visible = False
            connectwith.closeDB()
            End
        End Try

    End Sub

    Private Sub NotifyIconBC_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIconBC.MouseDown

        Try

            ' Open is enabled only while the window is hidden; Activate brings a visible form to
            ' the front before the menu opens.
            If e.Button = MouseButtons.Right Then
                mnuOpen.Enabled = Not Me.Visible
                Me.Activate()
            End If

        Catch ex As Exception
            clsLogToFile.WriteFile(Runtime.InteropServices.Marshal.GetHRForException(ex) & ": " & ex.Message & vbCrLf & ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, True)
            MsgBox(Runtime.InteropServices.Marshal.GetHRForException(ex) & ": " & ex.Message, MsgBoxStyle.Critical, g_cSTRMSGTITLE)
        End Try

    End Sub

    Private Sub NotifyIconBC_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyIconBC.DoubleClick
        showForm()
    End Sub

    Private Sub txtClientPort_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtClientPort.KeyPress
        ' Digits and control characters such as Backspace pass through; every other key is
        ' swallowed by setting Handled.
        If Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same filter as the client port box, so checkSettings can rely on typed text being digits.
    ''' </summary>
    Private Sub txtConsolePort_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtConsolePort.KeyPress
        If Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' Closing runs FormClosing, so OK does not apply pending edits; in edit mode the user is asked
    ''' before the form exits.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'TASKS WHEN CLICKED ON OK

        Me.Close()

    End Sub

    Private Sub txtClientPort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtClientPort.TextChanged

    End Sub

    Private Sub txtConsolePort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtConsolePort.TextChanged

    End Sub
End Class
