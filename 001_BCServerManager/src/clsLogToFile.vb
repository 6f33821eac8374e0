Imports System.IO

Public Class clsLogToFile
    ''' <summary>
    ''' Size limit in bytes (5 x 1024 x 1024); a log longer than this is moved to the backup file
    ''' before the next write.
    ''' </summary>
    Private Const clngFiveMB As Long = 5242880
    ''' <summary>
    ''' Both paths are fixed once, from the application's startup folder, when the type is first
    ''' used.
    ''' </summary>
    Private Shared m_strFilePath As String = Application.StartupPath & "\BCSM.log"
    Private Shared m_strBackupfilePath As String = Application.StartupPath & "\BCSM.bak"
    Public Enum LOGTYPE
        bcLogNoHeader = 0 'default
        bcLogInfo = 1
        bcLogError = 2
        bcLogWarning = 3
    End Enum
    ''' <summary>
    ''' Appends one line to the log, rotating first if needed; e.g. WriteFile("x", bcLogError)
    ''' writes "ERR::x: " followed by the current time. Any exception is caught and dropped, so a
    ''' logging failure never reaches the caller.
    ''' </summary>
    Public Shared Sub WriteFile(ByVal strData As String, Optional ByVal intLogType As LOGTYPE = LOGTYPE.bcLogNoHeader, Optional ByVal blnLogTime As Boolean = True)
        Dim IOLogfile As FileInfo
        Dim fsTo As FileStream = Nothing
        Dim swTo As StreamWriter
        Dim IOBackupfile As FileInfo
        Dim fsTob As FileStream
        Dim swTob As StreamWriter
        Try
            IOLogfile = New FileInfo(m_strFilePath)
            IOBackupfile = New FileInfo(m_strBackupfilePath)
            ' Rotation only happens once the file already exceeds the limit, so one write can
            ' carry it past 5 MB; the copy overwrites any older backup and the deletion makes the
            ' next open start an empty log.
            If (IOLogfile.Exists AndAlso IOLogfile.Length > clngFiveMB) Then
                If IOBackupfile.Exists = False Then
                    fsTob = New FileStream(m_strBackupfilePath, FileMode.OpenOrCreate, FileAccess.ReadWrite)
                    swTob = New StreamWriter(fsTob)
                    swTob.Close()
                    fsTob.Close()
                End If
                IOLogfile.CopyTo(m_strBackupfilePath, True)
                IOLogfile.Delete()
            End If
            ' bcLogNoHeader matches none of these branches, so its text gets no prefix.
            If intLogType = LOGTYPE.bcLogInfo Then
                strData = "INF::" & strData
            ElseIf intLogType = LOGTYPE.bcLogWarning Then
                strData = "WAR::" & strData
            ElseIf intLogType = LOGTYPE.bcLogError Then
                strData = "ERR::" & strData
            End If

            ' The timestamp follows the text rather than leading it.
            If blnLogTime Then
                strData = strData & ": " & DateTime.Now.ToString
            End If
            ' OpenOrCreate keeps the existing content, and the seek to the end makes this write an
            ' append.
            fsTo = New FileStream(m_strFilePath, FileMode.OpenOrCreate, FileAccess.ReadWrite)
            swTo = New StreamWriter(fsTo)
            swTo.BaseStream.Seek(0, SeekOrigin.End)
            swTo.Write(strData & vbNewLine)
            swTo.Flush()
            swTo.Close()
            swTo = Nothing
        Catch ex As Exception
            strData = ""
        Finally
            If fsTo IsNot Nothing Then fsTo.Close()
            IOLogfile = Nothing
            IOBackupfile = Nothing
        End Try
    End Sub
End Class
