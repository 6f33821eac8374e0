Option Strict Off
Option Explicit On
Imports FirebirdSql.Data.FirebirdClient
Imports System.Runtime
Imports System.threading
Imports System.Runtime.InteropServices.Marshal
Imports System.IO

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmDBupdate
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.lblCobyright = New System.Windows.Forms.Label()
        Me.PbrUpdate = New System.Windows.Forms.ProgressBar()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.TmrUpdater = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'lblInfo
        '
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Location = New System.Drawing.Point(6, 7)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(305, 13)
        Me.lblInfo.TabIndex = 0
        Me.lblInfo.Text = "Please click the update button to update the existing database "
        '
        'lblCobyright
        '
        Me.lblCobyright.AutoSize = True
        Me.lblCobyright.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCobyright.Location = New System.Drawing.Point(0, 81)
        Me.lblCobyright.Name = "lblCobyright"
        Me.lblCobyright.Size = New System.Drawing.Size(159, 13)
        Me.lblCobyright.TabIndex = 1
        Me.lblCobyright.Text = "Copyright © to Dorvavik Limited"
        '
        'PbrUpdate
        '
        Me.PbrUpdate.ForeColor = System.Drawing.Color.LimeGreen
        Me.PbrUpdate.Location = New System.Drawing.Point(6, 40)
        Me.PbrUpdate.Name = "PbrUpdate"
        Me.PbrUpdate.Size = New System.Drawing.Size(366, 21)
        Me.PbrUpdate.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.PbrUpdate.TabIndex = 2
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(298, 69)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(75, 21)
        Me.btnExit.TabIndex = 3
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(218, 69)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(75, 21)
        Me.btnUpdate.TabIndex = 4
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'frmDBupdate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(378, 96)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.PbrUpdate)
        Me.Controls.Add(Me.lblCobyright)
        Me.Controls.Add(Me.lblInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmDBupdate"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BrowseControl Databade Updater"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents lblCobyright As System.Windows.Forms.Label
    Friend WithEvents PbrUpdate As System.Windows.Forms.ProgressBar
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents TmrUpdater As System.Windows.Forms.Timer

#End Region
    ''' <summary>
    ''' Becomes True only after the old database has been copied, so later calls to backupDB skip
    ''' the copy and just report success.
    ''' </summary>
    Dim m_blnBackedUp As Boolean = False
    ''' <summary>
    ''' Holds the space-padded command line. putAliases trims it again before splitting on '|'.
    ''' </summary>
    Dim m_strCommandLine As String
    Dim m_cSTRDEFAULTUSEROPERATION As String = "00111100001111111111111111100001"
    Dim m_cINTLIMITEDURLCOUNT As Integer = 10000
    Dim m_englishCulture As New System.Globalization.CultureInfo("en-US")
    ''' <summary>
    ''' frmDBupdate_Load sets this to True for the -start switch. It gates DeleteAndRenameDB and
    ''' StartServerService.
    ''' </summary>
    Dim m_blnStartServer As Boolean = False

    Dim m_strDefaultLicenceCode As String = "EVBC42D458A6311FB67E7E618FB911CFEF74"
    Dim m_intDefaultNoOfdays As Integer = 30
    Dim m_intNOL As Integer = 50
    ''' <summary>
    ''' frmDBupdate_Load sets it to 1 for " user" and 0 for " computer". It stays 0 when no -mode
    ''' switch is given.
    ''' </summary>
    Dim m_intBCmode As Integer = 0

    ''' <summary>
    ''' Picks the run mode from the command line and checks the switches in a fixed order: -normal,
    ''' -auto, -silent, -start, -aliases. The first switch found wins. If none matches, execution
    ''' reaches End and the process terminates at once. The mode word is searched for across the
    ''' whole command line, not just after -mode, and " user" is tested before " computer".
    ''' </summary>
    Private Sub frmDBupdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Padding both ends with a space lets every switch match as " -name ", even as the
            ' first or last argument. For example, "-auto -mode user" becomes " -auto -mode user
            ' ", which contains both " -auto " and " user".
            m_strCommandLine = Space(1) & Command() & Space(1)

            If InStr(1, m_strCommandLine, " -normal ") Then

                If InStr(1, m_strCommandLine, " -mode ") Then
                    If InStr(1, m_strCommandLine, " user") Then
                        m_intBCmode = 1
                    ElseIf InStr(1, m_strCommandLine, " computer") Then
                        m_intBCmode = 0
                    End If

                End If
                ' Interactive mode only shows the form; the update waits for the Update button.
                Me.Show()
                Exit Sub
            End If

            If InStr(1, m_strCommandLine, " -auto ") Then

                If InStr(1, m_strCommandLine, " -mode ") Then
                    If InStr(1, m_strCommandLine, " user") Then
                        m_intBCmode = 1
                    ElseIf InStr(1, m_strCommandLine, " computer") Then
                        m_intBCmode = 0
                    End If

                End If

                ' Auto mode shows the form with an empty caption and runs the whole update
                ' straight away, still inside Load.
                TmrUpdater.Interval = 100
                TmrUpdater.Enabled = True
                Me.Text = vbNullString
                Me.Show()
                btnUpdate_Click(sender, e)

                Exit Sub
            End If
            ' Silent mode runs the same update as -auto but does not call Me.Show here.
            ' HandleException also shows no message box for it.
            If InStr(1, m_strCommandLine, " -silent ") Then
                If InStr(1, m_strCommandLine, " -mode ") Then
                    If InStr(1, m_strCommandLine, " user") Then
                        m_intBCmode = 1
                    ElseIf InStr(1, m_strCommandLine, " computer") Then
                        m_intBCmode = 0
                    End If

                End If
                TmrUpdater.Interval = 100
                TmrUpdater.Enabled = True
                Me.Text = vbNullString
                btnUpdate_Click(sender, e)
                Exit Sub
            End If

            ' Moves or starts the database files without migrating any data; m_blnStartServer
            ' makes startService also call StartServerService.
            If InStr(1, m_strCommandLine, " -start ") Then
                m_blnStartServer = True
                Me.Visible = False
                Me.Text = vbNullString
                startService()
                Exit Sub
            End If

            ' Rewrites the server alias file from the path given after the '|' separators.
            If InStr(1, m_strCommandLine, " -aliases ") Then
                Me.Visible = False
                Me.Text = vbNullString
                putAliases()
                Exit Sub
            End If
            End

        Catch exp As Exception
            ' HandleException closes the connections and ends the process itself.
            HandleException(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Show raises Load, where all the mode handling happens. Application.Run is given no form, so
    ''' closing the window does not stop the message loop; the process ends only through Final or
    ''' HandleException.
    ''' </summary>
    <STAThread()>
    Public Shared Sub Main()
        Try
            Dim frmDBUpdate As New frmDBupdate()
            frmDBUpdate.Show()

            Application.Run()
        Catch exp As Exception
            MsgBox(exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Needs at least two '|' separators. The third field is split with a limit of 3, so it keeps
    ''' any further '|'. It is the folder of the new database, and CWBCFBDB.BRD is appended
    ''' directly. For example, "-aliases |x|C:\Data\" gives "CWBCFBDB=C:\Data\CWBCFBDB.BRD". With
    ''' fewer fields nothing is written, but Final still ends the process.
    ''' </summary>
    Private Sub putAliases()
        Dim objAliasFile As FileInfo
        Dim strTextWriter As IO.StreamReader
        Dim strAliasPath As String
        Dim strNewDBPath As String
        Dim strDBPath As String
        Dim strdata() As String
        Dim strReadData As String
        Dim strOldAlias As String
        Dim strByte As String
        Try

            m_strCommandLine = Trim(m_strCommandLine)
            strdata = m_strCommandLine.Split("|".ToCharArray, 3)
            If strdata.Length > 2 Then

                strDBPath = Registry.FirebirdPath
                ' The file name is concatenated directly, so Registry.FirebirdPath must end with a
                ' separator.
                strAliasPath = strDBPath & "aliases.conf"
                strNewDBPath = Trim(strdata(2)) & "CWBCFBDB.BRD"

                objAliasFile = New FileInfo(strAliasPath)
                If objAliasFile.Exists Then
                    ' Every non-empty line containing "CWBCFBDB" anywhere is replaced by the new
                    ' alias. strOldAlias keeps the last original line that matched. All lines,
                    ' changed or not, are rebuilt into strByte.
                    strTextWriter = New StreamReader(strAliasPath)
                    Do
                        strReadData = strTextWriter.ReadLine
                        If strReadData <> vbNullString Then
                            If strReadData.IndexOf("CWBCFBDB") <> -1 Then
                                strOldAlias = strReadData
                                strReadData = "CWBCFBDB=" & strNewDBPath
                            End If
                        End If


                        ' Each line is prefixed with CRLF, so the rebuilt text starts with a blank
                        ' line. The Nothing returned at end of file is appended as an empty string
                        ' before the loop stops.
                        strByte = strByte & vbCrLf & strReadData
                    Loop Until strReadData Is Nothing
                    strTextWriter.Close()
                    strTextWriter = Nothing
                    ' The file is rewritten only when an alias existed and differs after trimming.
                    ' FileMode.Create truncates it first; an unchanged alias leaves the file
                    ' untouched.
                    If strOldAlias <> vbNullString Then
                        strNewDBPath = "CWBCFBDB=" & strNewDBPath

                        If Trim(strOldAlias) <> Trim(strNewDBPath) Then
                            If strByte <> vbNullString Then
                                CreateFile(strByte, strAliasPath, FileMode.Create)
                            End If
                        End If
                    Else
                        ' No alias line exists, so one is appended at the end. The surrounding
                        ' CRLFs keep it on its own line even if the last line had no line break.
                        strNewDBPath = "CWBCFBDB=" & strNewDBPath
                        strNewDBPath = vbCrLf & strNewDBPath & vbCrLf
                        CreateFile(strNewDBPath, strAliasPath, FileMode.OpenOrCreate)
                    End If

                Else
                    ' The alias file is missing, and OpenOrCreate creates it containing only the
                    ' new alias.
                    strNewDBPath = "CWBCFBDB=" & strNewDBPath
                    strNewDBPath = vbCrLf & strNewDBPath & vbCrLf

                    CreateFile(strNewDBPath, strAliasPath, FileMode.OpenOrCreate)
                End If
                objAliasFile = Nothing
            End If
            ' Final ends the process whether or not anything was written.
            Final()
        Catch exp As Exception
            ' Releases the reader if the failure happened while reading, then leaves the reporting
            ' and shutdown to HandleException.
            If strTextWriter IsNot Nothing Then
                strTextWriter.Close()
                strTextWriter = Nothing
            End If
            If objAliasFile IsNot Nothing Then
                objAliasFile = Nothing
            End If
            HandleException(exp)
        End Try
    End Sub

    ''' <summary>
    ''' FileMode chooses between overwrite and append. Create truncates, so writing starts at offset
    ''' 0. OpenOrCreate seeks to the end, so the text is appended after any existing content.
    ''' </summary>
    Private Sub CreateFile(ByVal strWriteData As String, ByVal strAliasPath As String, ByVal Fmode As FileMode)
        Dim fFileWrite As FileStream
        Dim fWriteFile As StreamWriter
        Try
            fFileWrite = New FileStream(strAliasPath, Fmode, FileAccess.ReadWrite)
            fWriteFile = New StreamWriter(fFileWrite)

            If Fmode = FileMode.OpenOrCreate Then
                fWriteFile.BaseStream.Seek(0, SeekOrigin.End)
            End If

            fWriteFile.Write(strWriteData)
            fWriteFile.Flush()
            fWriteFile.Close()
            fFileWrite.Close()
            fFileWrite = Nothing
        Catch exp As Exception
            ' Both writers are closed before HandleException, which ends the process.
            If fWriteFile IsNot Nothing Then
                fWriteFile.Flush()
                fWriteFile.Close()
                fWriteFile = Nothing
            End If
            If fFileWrite IsNot Nothing Then
                fFileWrite.Close()
                fFileWrite = Nothing
            End If
            HandleException(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Used only by -start. Neither file present: Final ends the process, so the lines after it are
    ''' not reached. Only the new file: it is moved into place and nothing is deleted. Only the old
    ''' file: the server is started as is. Both files: the old file is deleted and the new one moved
    ''' in.
    ''' </summary>
    Private Sub startService()
        Try
            If Config.m_oldDBFile.Exists = False Then
                If Config.m_newDBFile.Exists = False Then
                    Final()
                End If


                DeleteAndRenameDB(False)
                If m_blnStartServer = True Then
                    StartServerService()
                End If

                Final()
                Exit Sub
            End If

            If Config.m_newDBFile.Exists = False Then
                If m_blnStartServer = True Then
                    StartServerService()
                End If
                Final()
                Exit Sub
            End If

            DeleteAndRenameDB(True)
            If m_blnStartServer = True Then
                StartServerService()
            End If

            Final()
        Catch exp As Exception
            HandleException(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Drives the full migration against a progress bar of 0–30. The bar advances by single steps
    ''' and then jumps to the maximum. So the labels read "Backing up... 0%", then 1/30 rounds to
    ''' "3%", then a value of 3 gives "Closing... 10%", and finally "Cleaning up... 100%".
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Try
            PbrUpdate.Minimum = 0
            PbrUpdate.Maximum = 30
            PbrUpdate.Value = PbrUpdate.Minimum
            PbrUpdate.Visible = True
            ' The elapsed tick difference is integer-divided by 1000 for display, so 2500 becomes
            ' "2secs".
            Dim lngStartTime As Integer = GetTickCount
            Dim blnResult As Boolean = True
            lblInfo.Text = "Updating Database..."
            Application.DoEvents()
            btnUpdate.Enabled = False
            btnExit.Enabled = False

            ' If the old file is not at its configured path, aliases.conf is consulted. When the
            ' alias points to an existing file, Config.m_oldDBFile is repointed and the normal
            ' migration below runs with it.
            If Config.m_oldDBFile.Exists = False Then
                blnResult = getCurrentDBDetails()
                ' No old database anywhere: only the new database's mode is updated, with no
                ' backup and no data migration.
                If blnResult = False Then
                    lblInfo.Text = "Old database not found..."
                    PbrUpdate.Value += 1
                    Application.DoEvents()

                    ' Neither database exists, so there is nothing to do and Final ends the
                    ' process.
                    If Config.m_newDBFile.Exists = False Then
                        lblInfo.Text = "New database not found..."
                        PbrUpdate.Value = PbrUpdate.Maximum
                        Application.DoEvents()
                        Final()
                        Exit Sub
                    End If


                    If openDBnew() Then

                        lblInfo.Text = "Updating Server Mode... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                        Application.DoEvents()
                        updateBCMode()
                        PbrUpdate.Value = PbrUpdate.Maximum
                        closeDBnew()
                    Else
                        Throw New Exception("The new database could not be opened.")
                    End If
                    PbrUpdate.Value = PbrUpdate.Maximum

                    lngStartTime = GetTickCount() - lngStartTime
                    lblInfo.Text = "Successfully updated the database. Elapsed Time:" & lngStartTime \ 1000 & "secs."
                    Application.DoEvents()

                    If m_blnStartServer = True Then
                        ' False because there is no old file to delete; the new file is only moved
                        ' into the startup folder.
                        DeleteAndRenameDB(False)
                        Application.DoEvents()
                        StartServerService()
                    End If
                    Final()
                    Exit Sub
                End If
            End If

            ' The new database is missing. The server is started if requested, and Final ends the
            ' process before any backup.
            If Config.m_newDBFile.Exists = False Then
                lblInfo.Text = "New database not found..."
                PbrUpdate.Value = PbrUpdate.Maximum
                Application.DoEvents()
                PbrUpdate.Value = PbrUpdate.Maximum
                Application.DoEvents()
                If m_blnStartServer = True Then
                    StartServerService()
                End If
                Final()
            End If

            lblInfo.Text = "Backing up... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
            Application.DoEvents()
            ' The backup is taken before either database is opened, so the copy is of the
            ' untouched old file. Copy failures are re-raised into this method's Catch.
            If backupDB() = False Then
                Final()
            End If
            PbrUpdate.Value += 1
            lblInfo.Text = "Initialize Updating... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
            Application.DoEvents()
            ' The new database is opened and its mode updated first. Data is copied only when both
            ' databases opened. A failed open or version read is reported as an error.
            blnResult = openDBnew()
            If blnResult Then
                lblInfo.Text = "Updating Server Mode... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                Application.DoEvents()
                updateBCMode()
                PbrUpdate.Value += 1
                blnResult = openDBold()
                If blnResult Then
                    PbrUpdate.Value += 1
                    blnResult = UpdateDatabases()
                End If

            End If
            If blnResult = False Then Throw New Exception("The databases could not be opened or the old database version could not be read.")

            ' Both connections are closed here, before DeleteAndRenameDB deletes and moves the
            ' database files.
            lblInfo.Text = "Closing... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
            Application.DoEvents()
            closeDBnew()
            closeDBold()
            PbrUpdate.Value += 1
            Application.DoEvents()
            PbrUpdate.Value += 1
            PbrUpdate.Value = PbrUpdate.Maximum

            lblInfo.Text = "Cleaning up... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
            Application.DoEvents()


            If m_blnStartServer = True Then
                DeleteAndRenameDB(True)
                Application.DoEvents()
                StartServerService()
            End If
            lngStartTime = GetTickCount() - lngStartTime
            lblInfo.Text = "Successfully updated the database. Elapsed Time:" & lngStartTime \ 1000 & "secs."
            Application.DoEvents()
            ' Keeps the success message on screen for a second before Final ends the process.
            Thread.Sleep(1000)
            Final()

        Catch exp As Exception
            HandleException(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the first line in aliases.conf containing "CWBCFBDB=" and takes the text between the
    ''' first and second '='. For example, "CWBCFBDB=C:\Data\CWBCFBDB.BRD" yields
    ''' "C:\Data\CWBCFBDB.BRD". Returns True only if that file exists. In that case it also replaces
    ''' Config.m_cSTROLDDBPATH and Config.m_oldDBFile and clears BConnection.m_strPconnectionOld.
    ''' </summary>
    Private Function getCurrentDBDetails() As Boolean
        Dim blnResult As Boolean = False
        Dim strResult As String
        Dim strNewData() As String
        Dim strReadData As String
        Dim strNewDBPath As String
        Dim strAliasPath As String
        Dim objAliasFile As FileInfo
        Dim strTextWriter As IO.StreamReader

        Try
            strNewDBPath = Registry.FirebirdPath
            If Trim(strNewDBPath) <> "" Then
                strAliasPath = strNewDBPath & "aliases.conf"
                objAliasFile = New FileInfo(strAliasPath)

                If objAliasFile.Exists Then
                    strTextWriter = New StreamReader(strAliasPath)
                    Do
                        strReadData = strTextWriter.ReadLine
                        If strReadData <> vbNullString Then
                            If strReadData.IndexOf("CWBCFBDB=") <> -1 Then
                                strResult = Trim(strReadData)
                                Exit Do
                            End If
                        End If

                    Loop Until strReadData Is Nothing
                    strTextWriter.Close()
                    strTextWriter = Nothing
                    If strResult <> vbNullString Then
                        strNewData = strResult.Split("="c)
                        If strNewData.Length > 1 Then

                            strResult = Trim(strNewData(1))
                            If Trim(strResult) <> "" Then
                                Dim FileOldDatabase As FileInfo = New FileInfo(strResult)

                                If FileOldDatabase.Exists Then
                                    BConnection.m_strPconnectionOld = ""
                                    Config.m_cSTROLDDBPATH = strResult
                                    Config.m_oldDBFile = New FileInfo(Config.m_cSTROLDDBPATH)
                                    blnResult = True
                                End If
                                FileOldDatabase = Nothing
                            End If
                        End If
                    End If
                    objAliasFile = Nothing
                Else
                    objAliasFile = Nothing
                    ' A missing alias file or an empty Firebird path returns False without
                    ' touching the configuration.
                    Return blnResult
                End If
            Else

                Return blnResult
            End If
        Catch exp As Exception
            HandleException(exp)

        End Try
        Return blnResult
    End Function

    ''' <summary>
    ''' Deletes the old database only when blnDelete is True. It always moves the new database to
    ''' CWBCFBDB.BRD in the startup folder. FileInfo.MoveTo fails if that file already exists, so on
    ''' the False path the destination must be free.
    ''' </summary>
    Private Function DeleteAndRenameDB(ByVal blnDelete As Boolean) As Boolean
        Dim blnResult As Boolean = False
        Try
            If blnDelete = True Then
                ' Refresh updates the cached file information before deleting; the old connection
                ' reference is dropped first.
                Config.m_oldDBFile.Refresh()
                g_ConOld = Nothing
                Config.m_oldDBFile.Delete()

            End If
            g_ConNew = Nothing
            Config.m_newDBFile.MoveTo(Application.StartupPath & "\CWBCFBDB.BRD")

            blnResult = True
        Catch exp As Exception
            ' Errors are re-raised so the caller's Catch, and through it HandleException, deals
            ' with them.
            Err.Raise(Err.Number, Err.Source, Err.Description)
        End Try
        Return blnResult
    End Function

    Private Function backupDB() As Boolean
        Dim strBackuppath As String

        Try
            If m_blnBackedUp = False Then
                strBackuppath = getBackUPName()
                ' Overwrites any earlier backup, so only one backup copy is ever kept.
                Config.m_oldDBFile.CopyTo(strBackuppath, True)
                m_blnBackedUp = True
            End If
        Catch exp As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
        End Try
        Return m_blnBackedUp
    End Function

    Private Function getBackUPName() As String
        Try
            If Config.m_backupDBDir.Exists = False Then
                Config.m_backupDBDir.Create()
            End If
            ' The path is built from StartupPath on its own, independently of
            ' Config.m_backupDBDir, which is only used to make sure the folder exists.
            getBackUPName = Application.StartupPath & "\Backup\CWBCFBDB.bak"
        Catch exp As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Shows a message box only in -normal and -auto modes; silent, -start and -aliases fail
    ''' quietly. Either way both connections are closed and the process ends.
    ''' </summary>
    Private Sub HandleException(ByVal exp As Exception)
        Try
            lblInfo.Text = "Error in updating. Please contact your administrator."

            If InStr(1, m_strCommandLine, " -normal ") Then
                MsgBox(GetHRForException(exp) & " - " & exp.Message, MsgBoxStyle.Critical, g_cSTRMSGTITLE)
            ElseIf InStr(1, m_strCommandLine, " -auto ") Then
                MsgBox(GetHRForException(exp) & " - " & exp.Message, MsgBoxStyle.Critical, g_cSTRMSGTITLE)
            End If

            closeDBnew()
            closeDBold()
            Final()
            End
        Catch exp1 As Exception
            ' If cleanup itself fails, the original error is shown whatever the mode, and the
            ' process exits anyway.
            MsgBox(GetHRForException(exp) & " - " & exp.Message, MsgBoxStyle.Critical, g_cSTRMSGTITLE)
            Application.Exit()
            End
        End Try
    End Sub

    ''' <summary>
    ''' Never returns normally: Application.Exit is followed by End, which terminates the process.
    ''' Every caller relies on this to stop at the point where Final is called. btnExit_Click
    ''' receives an EventArgs that was never assigned.
    ''' </summary>
    Private Sub Final()
        Dim e As System.EventArgs
        Try
            PbrUpdate.Visible = False
            btnExit.Enabled = True
            Call btnExit_Click(Me, e)

            Application.Exit()
            End
        Catch exp As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
        End Try
    End Sub

End Class
