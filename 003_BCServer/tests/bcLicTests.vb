' Tests of the licence check ChkEval: no key is made or looked for; made-up and wrong inputs only.
Public Class bcLicTests
    Private Const CheckValue As Long = -1073741822

    <Fact>
    Public Sub ChkEval_MadeUpCode_IsNotValid()
        Dim lic As New bcLic()
        Assert.True(lic.ChkEval(CheckValue, "Dorvavik", "Some Org", 10, "ABCD0123456789ABCDEF0123456789ABCDEF", "3.3.1100") <= 0)
    End Sub

    <Fact>
    Public Sub ChkEval_WrongCheckValue_IsNotValid()
        Dim lic As New bcLic()
        Assert.True(lic.ChkEval(12345, "Dorvavik", "Some Org", 10, "ABCD0123456789ABCDEF0123456789ABCDEF", "3.3.1100") <= 0)
    End Sub
End Class
