Module connectwith
    ''' <summary>
    ''' Shared connection created by openDB and released by closeDB; other code can use it between
    ''' those two calls.
    ''' </summary>
    Public Con As FirebirdSql.Data.FirebirdClient.FbConnection

    ''' <summary>
    ''' Clears the cached string so it is rebuilt, then opens. On failure it logs the stack trace,
    ''' writes the stop banner and ends the process with End, so callers never continue without a
    ''' connection.
    ''' </summary>
    Public Sub openDB()
        Try
            BConnection.strPconnection = ""
            Con = New FirebirdSql.Data.FirebirdClient.FbConnection(BConnection.connectionString)
            Con.Open()
        Catch ex As Exception
            clsLogToFile.WriteFile("Invalid database Connection! BCServerManger stopped" & vbCrLf & ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, True)
            logClose()
            End
        End Try
    End Sub

    ''' <summary>
    ''' Expects a prior successful openDB; if Con is Nothing or closing fails, the error is logged
    ''' and End stops the process without the stop banner.
    ''' </summary>
    Public Sub closeDB()
        Try
            Con.Close()
            Con.Dispose()
            logClose()
        Catch ex As Exception
            ' The exception's HRESULT prefixes the message in the log line.
            clsLogToFile.WriteFile(CStr(Runtime.InteropServices.Marshal.GetHRForException(ex)) & ": " & ex.Message & vbNewLine & ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError)
            End
        End Try
    End Sub
    ''' <summary>
    ''' Supplies the password part of the connection string.
    ''' </summary>
    Public Function getLoginCode() As String
        getLoginCode = "YOUR_DB_PASSWORD"
    End Function

    ''' <summary>
    ''' Writes the start banner: a separator line, then the start time, executable path, and version
    ''' with process id as INF lines. WriteFile's timestamp is switched off because each line
    ''' carries its own time.
    ''' </summary>
    Public Sub logOpen()
        ' start of login this log files
        Dim strData As String
        Try
            strData = "==========================================================================="
            clsLogToFile.WriteFile(strData, clsLogToFile.LOGTYPE.bcLogNoHeader, False)
            strData = ""
            strData = "StartingTime=" & DateTime.Now.ToString
            clsLogToFile.WriteFile(strData, clsLogToFile.LOGTYPE.bcLogInfo, False)
            strData = ""
            strData = "AppPath=" & Application.ExecutablePath & ": " & DateTime.Now.ToString
            clsLogToFile.WriteFile(strData, clsLogToFile.LOGTYPE.bcLogInfo, False)
            strData = ""
            strData = "AppVersion=" & Application.ProductVersion & ": ProcessID=" & Process.GetCurrentProcess().Id & ": " & DateTime.Now.ToString
            clsLogToFile.WriteFile(strData, clsLogToFile.LOGTYPE.bcLogInfo, False)
        Catch ex As Exception
            clsLogToFile.WriteFile(CStr(Runtime.InteropServices.Marshal.GetHRForException(ex)) & ": " & ex.Message, clsLogToFile.LOGTYPE.bcLogError)
        End Try

    End Sub

    ''' <summary>
    ''' The extra vbCrLf on the closing separator leaves a blank line between runs in the log.
    ''' </summary>
    Public Sub logClose()
        ' End of log
        Dim strData As String

        Try
            strData = "StoppingTime=" & DateTime.Now.ToString
            clsLogToFile.WriteFile(strData, clsLogToFile.LOGTYPE.bcLogInfo, False)
            strData = ""
            strData = "##########################################################################" & vbCrLf
            clsLogToFile.WriteFile(strData, clsLogToFile.LOGTYPE.bcLogNoHeader, False)
        Catch ex As Exception
            clsLogToFile.WriteFile(CStr(Runtime.InteropServices.Marshal.GetHRForException(ex)) & ": " & ex.Message, clsLogToFile.LOGTYPE.bcLogError)
        End Try
    End Sub
End Module
