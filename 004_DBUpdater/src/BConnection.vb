Imports FirebirdSql.Data.FirebirdClient
Imports Microsoft.VisualBasic
Imports System

''' <summary>
''' Builds three Firebird connection strings the first time each is read, then keeps each one in a
''' shared field. An empty field means the string is built again, and openDBnew and openDBold use
''' that to force a fresh read of the server name from the registry.
''' </summary>
Public Class BConnection
    Private Shared m_cINTDEFAULTDATABASEPORT As Int32 = 3050
    ''' <summary>
    ''' Cleared by openDBnew before every open, so the next read of connectionStringNew is built
    ''' again.
    ''' </summary>
    Public Shared m_strPconnectionNew As String = ""
    Public Shared m_strPconnectionOld As String = ""
    Public Shared m_strPconnection As String = ""
    'Properties--------------------------------------------------------------------------------
    Public Shared ReadOnly Property connectionStringNew() As String
        Get
            ' Database points at the new file path from Config, and the password comes from
            ' getLoginCode.
            If m_strPconnectionNew = "" Then
                m_strPconnectionNew = "User=" & "YOUR_DB_USER" & ";Password=" & getLoginCode() & _
                ";Database=" & m_cSTRNEWDBPATH & _
                ";DataSource=" & Trim(Registry.serverName) & _
                ";Port=" & g_cINTDEFAULTDBPORT & _
                ";Dialect=3;Charset=NONE;Role=;Connection lifetime=0;Pooling=false;MinPoolSize=0;MaxPoolSize=50;Packet Size=8192;ServerType=0"

            End If
            Return m_strPconnectionNew
        End Get
    End Property

    ''' <summary>
    ''' Laid out like connectionStringNew but for the old database file. The port comes from
    ''' Config's g_cINTDEFAULTDBPORT, while connectionString uses this class's own port field; both
    ''' are set to 3050.
    ''' </summary>
    Public Shared ReadOnly Property connectionStringOld() As String
        Get
            If m_strPconnectionOld = "" Then
                m_strPconnectionOld = "User=" & "SYSDBA" & ";Password=" & "YOUR_SYSDBA_PASSWORD" & _
        ";Database=" & m_cSTROLDDBPATH & _
        ";DataSource=" & Trim(Registry.serverName) & _
        ";Port=" & g_cINTDEFAULTDBPORT & _
        ";Dialect=3;Charset=NONE;Role=;Connection lifetime=0;Pooling=false;MinPoolSize=0;MaxPoolSize=50;Packet Size=8192;ServerType=0"

            End If
            Return m_strPconnectionOld
        End Get
    End Property

    ''' <summary>
    ''' Names the database by a server-side alias instead of a file path, and sets MaxPoolSize to
    ''' 100 instead of 50, although all three strings set Pooling=false.
    ''' </summary>
    Public Shared ReadOnly Property connectionString() As String
        Get
            If m_strPconnection = "" Then
                m_strPconnection = "User=" & "SYSDBA" & ";Password=" & "YOUR_SYSDBA_PASSWORD" & _
                ";Database=" & "CWBCFBDB" & _
                ";DataSource=" & Trim(Registry.serverName) & _
                ";Port=" & m_cINTDEFAULTDATABASEPORT & _
                ";Dialect=3;Charset=NONE;Role=;Connection lifetime=0;Pooling=false;MinPoolSize=0;MaxPoolSize=100;Packet Size=8192;ServerType=0"
            End If
            Return m_strPconnection
        End Get
    End Property
End Class
