Module Crypto
    ''' <summary>
    ''' Turns a string into hex digits. Each character code is raised by one random offset from 1 to
    ''' 9 and written in hex, and the offset times 10 goes in before the third character. For "ab"
    ''' with offset 2, padding gives "ab  ", so the output is "63", "64", "20", "22", "22", which
    ''' join to "6364202222".
    ''' </summary>
    Function EncryptString(ByVal strSource As String) As String
        Dim intCount As Integer
        Dim intRandom As Integer
        Dim strReturn As String
        Dim strWork As String

        Try
            intRandom = Int(9 * Rnd() + 1) '   Generate a number between 1 and 9
            '   Padd the source out to 4 characters if required
            If Len(strSource) < 4 Then
                intCount = 4 - Len(strSource)
                strSource = strSource & Space(intCount)
            End If

            For intCount = 1 To Len(strSource)
                If intCount = 3 Then
                    strWork = strWork & intRandom * 10
                End If

                strWork = strWork & Hex(AscW(Mid$(strSource, intCount, 1)) + intRandom)
            Next
            strReturn = Trim$(strWork)
        Catch ex As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
        End Try
        Return strReturn
    End Function
End Module
