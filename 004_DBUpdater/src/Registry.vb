Imports Microsoft.Win32

''' <summary>
''' Reads and writes the server name under a fixed key in HKEY_LOCAL_MACHINE and finds the Firebird
''' instance registration; writing there needs administrator rights.
''' </summary>
Public Class Registry

    ''' <summary>
    ''' Opens the key for writing, creating it when it is absent, and stores strServer as the Server
    ''' value. It returns True or raises the caught error, so it never returns False.
    ''' </summary>
    Public Shared Function setRegistryEntry(ByVal strServer As String) As Boolean
        Dim bolRetValue As Boolean = False

        Try
            Dim regKey As RegistryKey

            regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\Dorvavik\\BrowseControl\\BCConsole", True)
            If regKey Is Nothing Then
                regKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\\Dorvavik\\BrowseControl\\BCConsole")
                regKey.SetValue("Server", strServer)
            Else
                regKey.SetValue("Server", strServer)
            End If
            regKey.Close()
            bolRetValue = True

        Catch ex As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
        End Try

        Return bolRetValue
    End Function

    ''' <summary>
    ''' All three connection strings in BConnection read this property.
    ''' </summary>
    Public Shared ReadOnly Property serverName() As String
        Get
            Dim regKey As RegistryKey
            regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\Dorvavik\\BrowseControl\\BCConsole")
            Dim strServer As String

            Try
                ' If the key is missing, regKey is Nothing and this line throws, which leads to
                ' the fallback below. If only the value is missing, strServer becomes Nothing and
                ' is returned unchanged.
                strServer = regKey.GetValue("Server")
                regKey.Close()
                ' "LOOPBACK" is accepted as another name for the local address.
                If Trim(strServer) = "LOOPBACK" Then
                    strServer = "127.0.0.1"
                End If
            Catch ex As Exception
                ' Falls back to the local machine and tries to write that value, so later reads find it.
                strServer = "127.0.0.1"
                Try
                    setRegistryEntry(strServer)
                Catch
                End Try
            End Try

            Return strServer
        End Get
    End Property

    Public Shared ReadOnly Property FirebirdPath() As String
        Get
            Dim regKey As RegistryKey

            ' A 32-bit process reads the native key, while a 64-bit process reads the Wow6432Node
            ' copy, where a 32-bit Firebird install registers.
            If IntPtr.Size = 4 Then
                regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\Firebird Project\\Firebird Server\\Instances")
            ElseIf IntPtr.Size = 8 Then
                regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\Wow6432Node\\Firebird Project\\Firebird Server\\Instances")
            End If

            Dim strPath As String
            Try
                ' If the chosen key does not exist, regKey is Nothing, this call throws and an
                ' empty string is returned.
                strPath = regKey.GetValue("DefaultInstance")
                regKey.Close()
            Catch ex As Exception
                strPath = ""
            End Try

            Return strPath
        End Get
    End Property
End Class
