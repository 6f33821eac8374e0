Option Explicit On
Option Strict Off

Imports FirebirdSql.Data.FirebirdClient

Public Class BConnection
    ''' <summary>
    ''' Cached connection string; empty means it must be rebuilt on the next read of
    ''' connectionString, which openDB forces by resetting it before each connection.
    ''' </summary>
    Public Shared strPconnection As String = ""
    Public Shared ReadOnly Property connectionString() As String
        Get
            ' Built once from Config's host and port plus getLoginCode, then reused unchanged
            ' until something clears strPconnection again.
            If strPconnection = "" Then
                strPconnection = "User=IBA80C03UR;Password=" + getLoginCode() + ";Database=CWBCFBDB;DataSource=" + g_cSTRDBSYSTEM + ";Port=" + CStr(g_cINTDEFAULTDBPORT) + ";Dialect=3;Charset=NONE;Role=;Connection lifetime=5;Pooling=true;MinPoolSize=0;MaxPoolSize=50;Packet Size=8192;ServerType=0"
            End If
            Return strPconnection
        End Get
    End Property
End Class
