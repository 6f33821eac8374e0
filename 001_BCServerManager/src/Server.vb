Option Explicit On

Imports FirebirdSql.Data.FirebirdClient

''' <summary>
''' Reads and writes the server's ports and mode in SETTINGS_TABLE (row SETTINGS_ID 1) on the shared
''' connection connectwith.Con, which openDB must have opened first.
''' </summary>
Public Class Server

    ''' <summary>
    ''' Returns an open reader with CLIENT_PORT, CONSOLE_PORT and BC_MODE; the caller reads and closes
    ''' it.
    ''' </summary>
    Public Function getServerPortsAndMode() As FbDataReader
        Dim cmdTempCommand As FbCommand

        cmdTempCommand = New FbCommand("SELECT CLIENT_PORT, CONSOLE_PORT, BC_MODE FROM SETTINGS_TABLE WHERE SETTINGS_ID = 1", connectwith.Con)
        cmdTempCommand.CommandType = CommandType.Text
        Try
            getServerPortsAndMode = cmdTempCommand.ExecuteReader()
        Catch ex As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            cmdTempCommand = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Stores both ports and the mode; the mode goes into BC_MODE, which this program reads, and
    ''' into BC_SERVERMODE, which the console reads. A failure reaches the caller.
    ''' </summary>
    Public Sub UpdateSettings(ByVal intClientPort As Integer, ByVal intConsolePort As Integer, ByVal intBCMode As Short)
        Dim cmdTempCommand As FbCommand

        cmdTempCommand = New FbCommand("UPDATE SETTINGS_TABLE SET CLIENT_PORT = @CLIENT_PORT, CONSOLE_PORT = @CONSOLE_PORT, BC_MODE = @BC_MODE, BC_SERVERMODE = @BC_SERVERMODE WHERE SETTINGS_ID = 1", connectwith.Con)
        cmdTempCommand.CommandType = CommandType.Text
        cmdTempCommand.Parameters.Add("@CLIENT_PORT", FbDbType.Integer).Value = intClientPort
        cmdTempCommand.Parameters.Add("@CONSOLE_PORT", FbDbType.Integer).Value = intConsolePort
        cmdTempCommand.Parameters.Add("@BC_MODE", FbDbType.SmallInt).Value = intBCMode
        cmdTempCommand.Parameters.Add("@BC_SERVERMODE", FbDbType.SmallInt).Value = intBCMode
        Try
            cmdTempCommand.ExecuteNonQuery()
        Catch ex As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            cmdTempCommand = Nothing
        End Try
    End Sub
End Class
