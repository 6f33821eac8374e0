Module Config

    ''' <summary>
    ''' Each character of this string becomes one element of g_anyOfOrg.
    ''' </summary>
    Private strNonCharOrg As String = "`~!@#$%^&*()=+[]©{}®\|;:'<>/?,""-"
    Public g_anyOfOrg As Char() = strNonCharOrg.ToCharArray
    ''' <summary>
    ''' Host and port used to build BConnection's connection string.
    ''' </summary>
    Public g_cINTDEFAULTDBPORT As Integer = 3050
    Public g_cSTRDBSYSTEM As String = "127.0.0.1"
    Public g_cSTRMSGTITLE As String = "BrowseControl Server Manager"
End Module
