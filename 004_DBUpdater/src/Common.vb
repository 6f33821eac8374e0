Imports FirebirdSql.Data.FirebirdClient
Imports Microsoft.VisualBasic
Module Common
    ''' <summary>
    ''' Connections shared by the whole program; each open function replaces its connection rather
    ''' than reusing it.
    ''' </summary>
    Public g_ConNew As FbConnection
    Public g_ConOld As FbConnection
    ''' <summary>
    ''' Returns the milliseconds since Windows started as a 32-bit value, which wraps about every
    ''' 49.7 days.
    ''' </summary>
    Public Declare Function GetTickCount Lib "kernel32" () As Integer

    ''' <summary>
    ''' Opens a fresh connection to the new database. It returns False instead of throwing on any
    ''' failure, so callers see only success or failure.
    ''' </summary>
    Function openDBnew() As Boolean
        Try
            ' Clearing the cached string makes connectionStringNew rebuild it, which picks up any
            ' server name changed in the registry since the last open.
            BConnection.m_strPconnectionNew = ""
            ' An existing connection is closed and disposed only while it is still open; a closed
            ' one is simply overwritten below.
            If g_ConNew IsNot Nothing Then
                If g_ConNew.State <> ConnectionState.Closed Then
                    g_ConNew.Close()
                    g_ConNew.Dispose()
                    g_ConNew = Nothing
                End If
            End If
            ' Lets the form handle pending messages before the connect call, which may block.
            Application.DoEvents()
            g_ConNew = New FbConnection(BConnection.connectionStringNew)
            If g_ConNew.State <> ConnectionState.Open Then
                g_ConNew.Open()
            End If
            Return True
        Catch objError As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Follows the same steps as openDBnew, against the old database file.
    ''' </summary>
    Function openDBold() As Boolean
        Try
            BConnection.m_strPconnectionOld = ""
            If g_ConOld IsNot Nothing Then
                If g_ConOld.State <> ConnectionState.Closed Then
                    g_ConOld.Close()
                    g_ConOld.Dispose()
                    g_ConOld = Nothing
                End If
            End If
            Application.DoEvents()
            g_ConOld = New FbConnection(BConnection.connectionStringOld)
            If g_ConOld.State <> ConnectionState.Open Then
                g_ConOld.Open()
            End If
            Return True
        Catch objError As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Closes and disposes the connection but keeps the reference, so openDBnew checks its State
    ''' again on the next open.
    ''' </summary>
    Sub closeDBnew()
        Try
            If g_ConNew IsNot Nothing Then
                If g_ConNew.State <> ConnectionState.Closed Then
                    g_ConNew.Close()
                    g_ConNew.Dispose()
                End If
            End If
        Catch objError As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Supplies the password placed into connectionStringNew.
    ''' </summary>
    Function getLoginCode() As String
        Dim strRetValue As String
        strRetValue = "YOUR_LOGIN_CODE"
        Return strRetValue
    End Function

    Sub closeDBold()
        Try
            If g_ConOld IsNot Nothing Then
                If g_ConOld.State <> ConnectionState.Closed Then
                    g_ConOld.Close()
                    g_ConOld.Dispose()
                End If
            End If
        Catch objError As Exception

        End Try
    End Sub
End Module
