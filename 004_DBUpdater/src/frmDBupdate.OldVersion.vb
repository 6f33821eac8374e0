Imports FirebirdSql.Data.FirebirdClient
Imports System.ServiceProcess

Partial Public Class frmDBupdate
    Inherits System.Windows.Forms.Form

#Region " Methods for the old database version "

    ''' <summary>
    ''' Reads PRESENTVERSION from the old database's settings row and keeps its first two parts in
    ''' g_strOldVersion, the "major.minor" form the copy steps compare: "3.3.1100" gives "3.3". A
    ''' NULL version gives "", the oldest layout. Returns False when the row cannot be read.
    ''' </summary>
    Private Function oldDBUpdate() As Boolean
        Dim objCmdRead As FbCommand
        Dim objVersion As Object
        Dim strParts() As String
        Dim blnResult As Boolean = False

        objCmdRead = New FbCommand("SELECT PRESENTVERSION FROM SETTINGS_TABLE WHERE SETTINGS_ID = 1", g_ConOld)
        Try
            objVersion = objCmdRead.ExecuteScalar
            If objVersion IsNot Nothing Then
                strParts = Trim(objVersion & "").Split("."c)
                If strParts.Length > 1 Then
                    g_strOldVersion = strParts(0) & "." & strParts(1)
                Else
                    g_strOldVersion = strParts(0)
                End If
                blnResult = True
            End If
        Catch ex As Exception
            blnResult = False
        Finally
            objCmdRead = Nothing
        End Try
        Return blnResult
    End Function

#End Region

#Region " Methods for programs and URLs of old databases "

    ''' <summary>
    ''' Inserts one program with its old ID into the new database's EXE_TABLE, as the loop of
    ''' updateEXETable does.
    ''' </summary>
    Private Sub insertEXE(ByVal intEXEID As Integer, ByVal strEXE As String, ByVal strEXEDesc As String, ByVal intCategoryID As Integer)
        Dim fbCmdINSEXE As FbCommand = New FbCommand("INSERT_ALL_EXE_TABLE", g_ConNew)
        Dim fbEXEID As FbParameter
        Dim fbEXE As FbParameter
        Dim fbEXEDESC As FbParameter
        Dim fbEXECategoryID As FbParameter
        fbCmdINSEXE.CommandType = CommandType.StoredProcedure
        fbEXEID = New FbParameter("@EXE_ID", FbDbType.Integer)
        fbEXE = New FbParameter("@EXE", FbDbType.VarChar, 256)
        fbEXEDESC = New FbParameter("@EXEDESC", FbDbType.VarChar, 256)
        fbEXECategoryID = New FbParameter("@EXE_CATEGORY_ID", FbDbType.Integer)
        fbCmdINSEXE.Parameters.Add(fbEXEID)
        fbCmdINSEXE.Parameters.Add(fbEXE)
        fbCmdINSEXE.Parameters.Add(fbEXEDESC)
        fbCmdINSEXE.Parameters.Add(fbEXECategoryID)
        Try
            fbEXEID.Value = intEXEID
            fbEXE.Value = strEXE
            fbEXEDESC.Value = strEXEDesc
            fbEXECategoryID.Value = intCategoryID
            fbCmdINSEXE.ExecuteNonQuery()
        Catch ex As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            fbEXEID = Nothing
            fbEXE = Nothing
            fbEXEDESC = Nothing
            fbEXECategoryID = Nothing
            fbCmdINSEXE = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Inserts one URL with its old ID into the new database's URL_TABLE, as the loop of
    ''' updateURLTable does.
    ''' </summary>
    Private Sub insertURL(ByVal intURLID As Integer, ByVal strURL As String, ByVal intCategoryID As Integer)
        Dim fbCmdINS As FbCommand = New FbCommand("INSERT_ALL_URL_TABLE", g_ConNew)
        Dim fbURLID As FbParameter
        Dim fbURL As FbParameter
        Dim fbCategoryID As FbParameter
        fbCmdINS.CommandType = CommandType.StoredProcedure
        fbURLID = New FbParameter("@URL_ID", FbDbType.Integer)
        fbURL = New FbParameter("@URL", FbDbType.VarChar, 190)
        fbCategoryID = New FbParameter("@CATEGORY_ID", FbDbType.Integer)
        fbCmdINS.Parameters.Add(fbURLID)
        fbCmdINS.Parameters.Add(fbURL)
        fbCmdINS.Parameters.Add(fbCategoryID)
        Try
            fbURLID.Value = intURLID
            fbURL.Value = strURL
            fbCategoryID.Value = intCategoryID
            fbCmdINS.ExecuteNonQuery()
        Catch ex As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            fbURLID = Nothing
            fbURL = Nothing
            fbCategoryID = Nothing
            fbCmdINS = Nothing
        End Try
    End Sub

#End Region

#Region " Methods for the server service "

    ''' <summary>
    ''' Starts the BCServer service so it opens the database now in place: a stopped service is
    ''' started, any other is stopped, awaited for up to 5000 ms and started again. Errors go to
    ''' the caller, which hands them to HandleException.
    ''' </summary>
    Private Sub StartServerService()
        Dim objController As ServiceController = Nothing
        Try
            objController = New ServiceController("BCServer")
            Select Case objController.Status
                Case ServiceControllerStatus.Stopped
                    objController.Start()

                Case Else
                    objController.Stop()
                    objController.WaitForStatus(ServiceControllerStatus.Stopped, TimeSpan.FromMilliseconds(5000))

                    objController.Start()
            End Select
        Catch ex As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            If objController IsNot Nothing Then
                objController.Close()
                objController = Nothing
            End If
        End Try
    End Sub

#End Region

End Class
