Option Explicit On
Option Strict On
Imports FirebirdSql.Data.FirebirdClient
Partial Public Class frmDBupdate
    Inherits System.Windows.Forms.Form

#Region "Delete Table Contents"

    ''' <summary>
    ''' Copies filter settings row by row from the old Firebird connection g_ConOld into the new one
    ''' g_ConNew, passing each row's original key values to an insert stored procedure. Each copy
    ''' method builds a SELECT on the old database and a stored-procedure command on the new one,
    ''' creates its parameters once, refills their values for every row read, and calls
    ''' ExecuteNonQuery once per row. Group and user-group tables share one method each; blnUserMode
    ''' picks the table, procedure and generator names. Most list methods empty the target through
    ''' deleteTable before reading. All of them call setMaxID once the reader is closed. Any failure
    ''' is re-raised with Err.Raise, which skips the rest of that method and hands the error to the
    ''' caller.
    ''' </summary>
    Private Sub deleteGroupTable(ByVal strTableName As String, ByVal strTableGen As String)
        Dim fbCmd As FbCommand
        Try
            ' Rows with GROUP_ID 1 are kept and every other row is removed. Under SQL comparison
            ' rules, a row whose GROUP_ID is NULL is also kept, because NULL <> 1 is not true. The
            ' names are joined straight into the SQL text, so they must be exact identifiers in
            ' the new database.
            Dim stsSQL As String = "DELETE FROM " & strTableName & " WHERE GROUP_ID <> 1"
            fbCmd = New FbCommand(stsSQL, g_ConNew)
            fbCmd.ExecuteNonQuery()
            ' This runs only after the delete succeeds; if the delete fails, the catch is reached
            ' and the generator is left as it was. With the generator at 1, the next Firebird
            ' GEN_ID call with step 1 returns 2, just above the kept group 1.
            stsSQL = "SET GENERATOR " & strTableGen & " TO 1"
            fbCmd = New FbCommand(stsSQL, g_ConNew)
            fbCmd.ExecuteNonQuery()
        Catch ex As Exception
            'Raise error to caller
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            fbCmd = Nothing
        End Try
    End Sub

#End Region

#Region "Update URL and Categories"
    'Update the URL_TABLE from the old DB to the new one
    Private Sub updateURLTable()

        ' The read has no ORDER BY, so rows reach the insert procedure in whatever order Firebird
        ' returns them. Unlike the group list methods below, no deleteTable call is made before
        ' this copy.
        Dim stsSQL As String = "SELECT URL_ID,URL,CATEGORY_ID FROM URL_TABLE"

        Dim fbCmd As FbCommand = New FbCommand(stsSQL, g_ConOld)
        ' One stored-procedure command on the new connection is reused for every row; only its
        ' parameter values change between calls.
        Dim fbCmdINS As FbCommand = New FbCommand("INSERT_ALL_URL_TABLE", g_ConNew)
        Dim fbURLID As FbParameter
        Dim fbURL As FbParameter
        Dim fbCategoryID As FbParameter
        Dim fbDataReader As FbDataReader = Nothing
        fbCmdINS.CommandType = CommandType.StoredProcedure
        fbURLID = New FbParameter("@URL_ID", FbDbType.Integer)
        ' URLs are sent as VarChar of size 190. The three parameters are added in the same order
        ' as the columns read from the old table.
        fbURL = New FbParameter("@URL", FbDbType.VarChar, 190)
        fbCategoryID = New FbParameter("@CATEGORY_ID", FbDbType.Integer)
        fbCmdINS.Parameters.Add(fbURLID)
        fbCmdINS.Parameters.Add(fbURL)
        fbCmdINS.Parameters.Add(fbCategoryID)
        Try
            'The following is applicable on DB v110 and v120
            fbDataReader = fbCmd.ExecuteReader

            While fbDataReader.Read
                ' Values are copied as Object straight from the reader, so a DBNull in the old row
                ' is passed on as DBNull. Each row's original URL_ID is handed to the procedure,
                ' and the list tables pass the same URL_ID values across.
                fbURLID.Value = fbDataReader.Item("URL_ID")
                fbURL.Value = fbDataReader.Item("URL")
                fbCategoryID.Value = fbDataReader.Item("CATEGORY_ID")
                ' There is one round trip per source row. A failure on any row jumps to the catch,
                ' skipping the remaining rows and setMaxID.
                fbCmdINS.ExecuteNonQuery()
            End While
            ' setMaxID is reached only after the loop ends, that is after every row has been
            ' passed to the insert procedure.
            fbDataReader.Close()
            'Update next ID
            setMaxID("URL_TABLE", "URL_ID", "URL_TABLE_URL_ID_GEN")
        Catch ex As Exception
            'Raise error to caller
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            ' On the error path the reader may still be open. AndAlso stops IsClosed from being
            ' read when ExecuteReader never returned a reader.
            If Not fbDataReader Is Nothing AndAlso Not fbDataReader.IsClosed Then
                fbDataReader.Close()
            End If
            fbDataReader = Nothing
            fbCategoryID = Nothing
            fbURL = Nothing
            fbURLID = Nothing
            fbCmdINS = Nothing
            fbCmd = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Copies whitelist rows for groups (blnUserMode False, the default) or for user groups (True).
    ''' The WHITELIST_ID, GROUP_ID and URL_ID values are passed through unchanged.
    ''' </summary>
    Private Sub updateWhitelistTable(Optional ByVal blnUserMode As Boolean = False)
        Dim strTableName As String = ""

        Dim stsSQL As String = "SELECT WHITELIST_ID,GROUP_ID,URL_ID FROM "

        Dim stsSQL_INS As String = ""

        Dim fbCmd As FbCommand
        Dim fbCmdINS As FbCommand
        Dim fbWhitelistID As FbParameter = New FbParameter("@WHITELIST_ID", FbDbType.Integer)
        Dim fbGroupID As FbParameter = New FbParameter("@GROUP_ID", FbDbType.Integer)
        Dim fbURLID As FbParameter = New FbParameter("@URL_ID", FbDbType.Integer)
        Dim fbDataReader As FbDataReader = Nothing
        Try
            ' Example: with blnUserMode True the read becomes SELECT WHITELIST_ID,GROUP_ID,URL_ID
            ' FROM USERGROUP_WHITELIST_TABLE, and each row goes to INSERT_ALL_USERGROUP_WHITELIST.
            ' With False, both names drop the USER prefix.
            If blnUserMode Then
                strTableName = "USERGROUP_WHITELIST_TABLE"
                stsSQL_INS = "INSERT_ALL_USERGROUP_WHITELIST"
            Else
                strTableName = "GROUP_WHITELIST_TABLE"
                stsSQL_INS = "INSERT_ALL_GROUP_WHITELIST"
            End If


            stsSQL &= strTableName

            fbCmd = New FbCommand(stsSQL, g_ConOld)
            fbCmdINS = New FbCommand(stsSQL_INS, g_ConNew)
            fbCmdINS.CommandType = CommandType.StoredProcedure
            fbCmdINS.Parameters.Add(fbWhitelistID)
            fbCmdINS.Parameters.Add(fbGroupID)
            fbCmdINS.Parameters.Add(fbURLID)

            ' Clearing happens after the commands are prepared but before the old table is read.
            ' Each branch uses the same generator name for the clear and for the ID update. That
            ' name does not follow the table name exactly: USERGROUP_WHITELIST_TABLE uses
            ' USER_GROUP_WHITELIST_ID_GEN.
            If blnUserMode Then
                'Delete table contents from the new DB 
                deleteTable("USERGROUP_WHITELIST_TABLE", "USER_GROUP_WHITELIST_ID_GEN")
            Else
                'Delete table contents from the new DB 
                deleteTable("GROUP_WHITELIST_TABLE", "GROUP_WHITELIST_ID_GEN")
            End If

            ' If the old table is empty, the loop never runs, the new table stays empty after the
            ' clear, and setMaxID is still called.
            fbDataReader = fbCmd.ExecuteReader

            While fbDataReader.Read
                fbWhitelistID.Value = fbDataReader.Item("WHITELIST_ID")
                fbGroupID.Value = fbDataReader.Item("GROUP_ID")
                fbURLID.Value = fbDataReader.Item("URL_ID")

                fbCmdINS.ExecuteNonQuery()
            End While
            fbDataReader.Close()
            ' Setting the variable to Nothing after closing it makes the Finally block skip the
            ' reader entirely on the success path.
            fbDataReader = Nothing

            If blnUserMode Then
                'Update next ID 
                setMaxID("USERGROUP_WHITELIST_TABLE", "WHITELIST_ID", "USER_GROUP_WHITELIST_ID_GEN")
            Else
                'Update next ID 
                setMaxID("GROUP_WHITELIST_TABLE", "WHITELIST_ID", "GROUP_WHITELIST_ID_GEN")
            End If
        Catch ex As Exception
            'Raise error to caller
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            ' The reader is still live here only when a read or insert failed partway through the
            ' loop.
            If Not fbDataReader Is Nothing Then
                If Not fbDataReader.IsClosed Then
                    fbDataReader.Close()
                End If
                fbDataReader = Nothing
            End If
            fbWhitelistID = Nothing
            fbURLID = Nothing
            fbGroupID = Nothing
            fbCmdINS = Nothing
            fbCmd = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same flow as updateWhitelistTable, but for block lists. It picks group or
    ''' user-group names from blnUserMode, empties the new table, copies each BLACKLIST_ID, GROUP_ID
    ''' and URL_ID row, then updates the ID counter.
    ''' </summary>
    Private Sub updateBlacklistTable(Optional ByVal blnUserMode As Boolean = False)
        Dim strTableName As String = ""
        Dim stsSQL As String = "SELECT BLACKLIST_ID,GROUP_ID,URL_ID FROM "

        Dim stsSQL_INS As String = ""

        Dim fbCmd As FbCommand
        Dim fbCmdINS As FbCommand
        Dim fbBlacklistID As FbParameter = New FbParameter("@BLACKLIST_ID", FbDbType.Integer)
        Dim fbGroupID As FbParameter = New FbParameter("@GROUP_ID", FbDbType.Integer)
        Dim fbURLID As FbParameter = New FbParameter("@URL_ID", FbDbType.Integer)
        Dim fbDataReader As FbDataReader = Nothing

        Try
            If blnUserMode Then
                strTableName = "USERGROUP_BLACKLIST_TABLE"
                stsSQL_INS = "INSERT_ALL_USERGROUP_BLACKLIST"
            Else
                strTableName = "GROUP_BLACKLIST_TABLE"
                stsSQL_INS = "INSERT_ALL_GROUP_BLACKLIST"
            End If


            stsSQL &= strTableName

            fbCmd = New FbCommand(stsSQL, g_ConOld)
            fbCmdINS = New FbCommand(stsSQL_INS, g_ConNew)
            fbCmdINS.CommandType = CommandType.StoredProcedure
            fbCmdINS.Parameters.Add(fbBlacklistID)
            fbCmdINS.Parameters.Add(fbGroupID)
            fbCmdINS.Parameters.Add(fbURLID)

            ' The generator names here are USERGROUP_BLACKLIST_ID_GEN and GROUP_BLACKLIST_ID_GEN,
            ' without the extra underscore used by the user whitelist generator. Check each
            ' table's generator name on its own rather than deriving it from another table's.
            If blnUserMode Then
                'Delete table contents from the new DB 
                deleteTable("USERGROUP_BLACKLIST_TABLE", "USERGROUP_BLACKLIST_ID_GEN")
            Else
                'Delete table contents from the new DB 
                deleteTable("GROUP_BLACKLIST_TABLE", "GROUP_BLACKLIST_ID_GEN")
            End If


            fbDataReader = fbCmd.ExecuteReader

            While fbDataReader.Read
                fbBlacklistID.Value = fbDataReader.Item("BLACKLIST_ID")
                fbGroupID.Value = fbDataReader.Item("GROUP_ID")
                fbURLID.Value = fbDataReader.Item("URL_ID")

                ' Each row is passed with its original key; for example, an old row 12 for group 3
                ' and URL 40 is sent as BLACKLIST_ID 12, GROUP_ID 3, URL_ID 40.
                fbCmdINS.ExecuteNonQuery()
            End While
            fbDataReader.Close()
            fbDataReader = Nothing

            If blnUserMode Then
                'Update next ID 
                setMaxID("USERGROUP_BLACKLIST_TABLE", "BLACKLIST_ID", "USERGROUP_BLACKLIST_ID_GEN")
            Else
                'Update next ID 
                setMaxID("GROUP_BLACKLIST_TABLE", "BLACKLIST_ID", "GROUP_BLACKLIST_ID_GEN")
            End If
        Catch ex As Exception
            'Raise error to caller
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            If Not fbDataReader Is Nothing Then
                If Not fbDataReader.IsClosed Then
                    fbDataReader.Close()
                End If
                fbDataReader = Nothing
            End If
            fbBlacklistID = Nothing
            fbURLID = Nothing
            fbGroupID = Nothing
            fbCmdINS = Nothing
            fbCmd = Nothing
        End Try
    End Sub

#End Region

#Region "Blockable Files and Categories"
    ''' <summary>
    ''' Opens a reader over EXE_ID, EXE and EXEDESC of the old EXE_TABLE and returns it still open,
    ''' so the caller must read and close it. If ExecuteReader fails, Err.Raise throws, so Return is
    ''' never reached.
    ''' </summary>
    Private Function getExes() As FbDataReader
        Dim stsSQL As String = "SELECT EXE_ID, EXE, EXEDESC FROM EXE_TABLE"

        Dim fbCmd As FbCommand = New FbCommand(stsSQL, g_ConOld)
        Dim fbDataReader As FbDataReader = Nothing

        Try
            fbDataReader = fbCmd.ExecuteReader

        Catch ex As Exception
            'Raise error to caller
            Err.Raise(Err.Number, Err.Source, Err.Description)
        End Try
        Return fbDataReader
    End Function
    ''' <summary>
    ''' Copies program categories with their original EXE_CATEGORY_ID values, then updates
    ''' EXE_CATEGORY_ID_GEN. No deleteTable call precedes this copy.
    ''' </summary>
    Private Sub updateEXECategoryTable()

        Dim stsSQL As String = "SELECT EXE_CATEGORY_ID, EXE_CATEGORY FROM EXE_CATEGORY_TABLE"

        Dim fbCmd As FbCommand = New FbCommand(stsSQL, g_ConOld)
        Dim fbCmdINSEXECategory As FbCommand = New FbCommand("INSERT_ALL_EXE_CATEGORY_TABLE", g_ConNew)
        Dim fbEXECategoryID As FbParameter
        Dim fbEXECategory As FbParameter
        Dim fbDataReader As FbDataReader = Nothing
        fbCmdINSEXECategory.CommandType = CommandType.StoredProcedure
        fbEXECategoryID = New FbParameter("@EXE_CATEGORY_ID", FbDbType.Integer)
        ' Category names are sent as VarChar of size 100.
        fbEXECategory = New FbParameter("@EXE_CATEGORY", FbDbType.VarChar, 100)
        fbCmdINSEXECategory.Parameters.Add(fbEXECategoryID)
        fbCmdINSEXECategory.Parameters.Add(fbEXECategory)
        Try
            fbDataReader = fbCmd.ExecuteReader

            While fbDataReader.Read
                ' The category is assigned before the ID. The order does not matter, because both
                ' values are set before ExecuteNonQuery sends the row.
                fbEXECategory.Value = fbDataReader.Item("EXE_CATEGORY")
                fbEXECategoryID.Value = fbDataReader.Item("EXE_CATEGORY_ID")
                fbCmdINSEXECategory.ExecuteNonQuery()
            End While
            fbDataReader.Close()
            fbDataReader = Nothing
            'Update next ID
            setMaxID("EXE_CATEGORY_TABLE", "EXE_CATEGORY_ID", "EXE_CATEGORY_ID_GEN")
        Catch ex As Exception
            'Raise error to caller
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            If Not fbDataReader Is Nothing Then
                If Not fbDataReader.IsClosed Then
                    fbDataReader.Close()
                End If
                fbDataReader = Nothing
            End If
            fbEXECategoryID = Nothing
            fbEXECategory = Nothing
            fbCmd = Nothing
            fbCmdINSEXECategory = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Copies blockable programs with their ID, name, description and EXE_CATEGORY_ID. Each program
    ''' keeps the same category ID value that updateEXECategoryTable passes across. No clearing
    ''' precedes this copy.
    ''' </summary>
    Private Sub updateEXETable()
        Dim stsSQL As String = "SELECT EXE_ID, EXE, EXEDESC, EXE_CATEGORY_ID FROM EXE_TABLE"

        Dim fbCmd As FbCommand = New FbCommand(stsSQL, g_ConOld)
        Dim fbCmdINSEXE As FbCommand = New FbCommand("INSERT_ALL_EXE_TABLE", g_ConNew)
        Dim fbEXECategoryID As FbParameter
        Dim fbEXEID As FbParameter
        Dim fbEXE As FbParameter
        Dim fbEXEDESC As FbParameter
        Dim fbDataReader As FbDataReader = Nothing
        fbCmdINSEXE.CommandType = CommandType.StoredProcedure
        fbEXEID = New FbParameter("@EXE_ID", FbDbType.Integer)
        ' Name and description both go as VarChar of size 256. The four parameters are added in
        ' the same order as the columns are read.
        fbEXE = New FbParameter("@EXE", FbDbType.VarChar, 256)
        fbEXEDESC = New FbParameter("@EXEDESC", FbDbType.VarChar, 256)
        fbEXECategoryID = New FbParameter("@EXE_CATEGORY_ID", FbDbType.Integer)
        fbCmdINSEXE.Parameters.Add(fbEXEID)
        fbCmdINSEXE.Parameters.Add(fbEXE)
        fbCmdINSEXE.Parameters.Add(fbEXEDESC)
        fbCmdINSEXE.Parameters.Add(fbEXECategoryID)
        Try
            fbDataReader = fbCmd.ExecuteReader

            ' A row with a NULL category in the old table reaches the procedure as DBNull rather
            ' than failing here.
            While fbDataReader.Read
                fbEXEID.Value = fbDataReader.Item("EXE_ID")
                fbEXE.Value = fbDataReader.Item("EXE")
                fbEXEDESC.Value = fbDataReader.Item("EXEDESC")
                fbEXECategoryID.Value = fbDataReader.Item("EXE_CATEGORY_ID")
                fbCmdINSEXE.ExecuteNonQuery()
            End While
            fbDataReader.Close()
            fbDataReader = Nothing
            'Update next ID
            setMaxID("EXE_TABLE", "EXE_ID", "EXE_TABLE_EXE_ID_GEN")
        Catch ex As Exception
            'Raise error to caller
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            If Not fbDataReader Is Nothing Then
                If Not fbDataReader.IsClosed Then
                    fbDataReader.Close()
                End If
                fbDataReader = Nothing
            End If
            fbEXEID = Nothing
            fbEXE = Nothing
            fbEXEDESC = Nothing
            fbCmd = Nothing
            fbCmdINSEXE = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Copies which programs are assigned to each group, or to each user group when blnUserMode is
    ''' True. Each row is a GROUPEXE_ID, GROUP_ID and EXE_ID triple, passed through unchanged.
    ''' </summary>
    Private Sub updateGroupEXETable(Optional ByVal blnUserMode As Boolean = False)

        Dim stsSQL As String = "SELECT GROUPEXE_ID,GROUP_ID,EXE_ID FROM "
        Dim stsSQL_INS As String = ""

        Dim fbCmd As FbCommand
        Dim fbCmdINS As FbCommand
        Dim fbGroupEXEID As FbParameter = New FbParameter("@GROUPEXE_ID", FbDbType.Integer)
        Dim fbGroupID As FbParameter = New FbParameter("@GROUP_ID", FbDbType.Integer)
        Dim fbEXEID As FbParameter = New FbParameter("@EXE_ID", FbDbType.Integer)

        Dim fbDataReader As FbDataReader = Nothing

        Try
            Dim strTableName As String
            ' False selects GROUP_EXE_TABLE, INSERT_ALL_GROUP_EXE_TABLE and generator
            ' GROUP_EXE_TABLE_GROUPEXE_ID_GEN. True selects USERGROUP_EXE_TABLE,
            ' INSERT_ALL_USERGROUP_EXE_TABLE and USER_GROUPEXE_ID_GEN.
            If blnUserMode Then
                strTableName = "USERGROUP_EXE_TABLE"

                stsSQL_INS = "INSERT_ALL_USERGROUP_EXE_TABLE"
            Else
                strTableName = "GROUP_EXE_TABLE"

                stsSQL_INS = "INSERT_ALL_GROUP_EXE_TABLE"
            End If
            stsSQL &= strTableName

            fbCmd = New FbCommand(stsSQL, g_ConOld)
            fbCmdINS = New FbCommand(stsSQL_INS, g_ConNew)
            fbCmdINS.CommandType = CommandType.StoredProcedure
            fbCmdINS.Parameters.Add(fbGroupEXEID)
            fbCmdINS.Parameters.Add(fbGroupID)
            fbCmdINS.Parameters.Add(fbEXEID)

            ' Clearing must come before the reader loop; doing it afterwards would remove the rows
            ' just copied.
            If blnUserMode Then
                'Delete table contents from the new DB 
                deleteTable("USERGROUP_EXE_TABLE", "USER_GROUPEXE_ID_GEN")
            Else
                'Delete table contents from the new DB 
                deleteTable("GROUP_EXE_TABLE", "GROUP_EXE_TABLE_GROUPEXE_ID_GEN")
            End If

            fbDataReader = fbCmd.ExecuteReader

            While fbDataReader.Read
                fbGroupEXEID.Value = fbDataReader.Item("GROUPEXE_ID")
                fbGroupID.Value = fbDataReader.Item("GROUP_ID")
                fbEXEID.Value = fbDataReader.Item("EXE_ID")

                fbCmdINS.ExecuteNonQuery()
            End While
            fbDataReader.Close()
            fbDataReader = Nothing
            ' The generator passed here must be the same one cleared above in the matching branch,
            ' so both places must change together.
            If blnUserMode Then
                'Update next ID 
                setMaxID("USERGROUP_EXE_TABLE", "GROUPEXE_ID", "USER_GROUPEXE_ID_GEN")
            Else
                'Update next ID 
                setMaxID("GROUP_EXE_TABLE", "GROUPEXE_ID", "GROUP_EXE_TABLE_GROUPEXE_ID_GEN")
            End If
        Catch ex As Exception
            'Raise error to caller
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            If Not fbDataReader Is Nothing Then
                If Not fbDataReader.IsClosed Then
                    fbDataReader.Close()
                End If
                fbDataReader = Nothing
            End If
            fbGroupEXEID = Nothing
            fbEXEID = Nothing
            fbGroupID = Nothing
            fbCmdINS = Nothing
            fbCmd = Nothing
        End Try

    End Sub
#End Region

#Region "Bypass Exe Table"

    'Update the GROUP_BYPASS_EXE_TABLE from the old DB to the new one
    Private Sub updateGroupBypassEXETable(Optional ByVal blnUserMode As Boolean = False)

        ' The bypass tables carry the program name and description themselves (EXE_NAME, EXE_DESC)
        ' together with GROUP_ID. EXE_ID is the row's own key, and it is the column setMaxID is
        ' run on.
        Dim strTableName As String
        Dim stsSQL As String = "SELECT EXE_ID, EXE_NAME, EXE_DESC, GROUP_ID FROM "

        Dim stsSQL_INS As String

        Dim fbCmd As FbCommand
        Dim fbCmdINS As FbCommand
        Dim fbDataReader As FbDataReader = Nothing

        Dim fbEXEID As FbParameter = New FbParameter("@EXE_ID", FbDbType.Integer)
        ' EXE_NAME is sent as VarChar of size 100 and EXE_DESC as size 200.
        Dim fbEXEName As FbParameter = New FbParameter("@EXE_NAME", FbDbType.VarChar, 100)
        Dim fbEXEDESC As FbParameter = New FbParameter("@EXE_DESC", FbDbType.VarChar, 200)
        Dim fbGroupID As FbParameter = New FbParameter("@GROUP_ID", FbDbType.Integer)

        Try
            ' strTableName and stsSQL_INS have no initial value, but both branches assign them, so
            ' they are always set before use.
            If blnUserMode Then
                strTableName = "USERGROUP_BYPASS_EXE_TABLE"
                stsSQL_INS = "INSERT_ALL_USERBYPASSEXE_TABLE"
            Else
                strTableName = "GROUP_BYPASS_EXE_TABLE"
                stsSQL_INS = "INSERT_ALL_GROUPBYPASSEXE_TABLE"
            End If

            stsSQL &= strTableName

            fbCmd = New FbCommand(stsSQL, g_ConOld)
            fbCmdINS = New FbCommand(stsSQL_INS, g_ConNew)
            fbCmdINS.CommandType = CommandType.StoredProcedure
            fbCmdINS.Parameters.Add(fbEXEID)
            fbCmdINS.Parameters.Add(fbEXEName)
            fbCmdINS.Parameters.Add(fbEXEDESC)
            fbCmdINS.Parameters.Add(fbGroupID)

            ' USERGROUP_BYPASS_EXE_GEN and GROUP_BYPASS_EXE_GEN are each used for both the clear
            ' and the ID update in their branch.
            If blnUserMode Then
                'Delete table contents from the new DB 
                deleteTable("USERGROUP_BYPASS_EXE_TABLE", "USERGROUP_BYPASS_EXE_GEN")
            Else
                'Delete table contents from the new DB 
                deleteTable("GROUP_BYPASS_EXE_TABLE", "GROUP_BYPASS_EXE_GEN")
            End If

            fbDataReader = fbCmd.ExecuteReader

            ' The group column is read last but sent as the fourth parameter, matching the order
            ' the parameters were added.
            While fbDataReader.Read
                fbEXEID.Value = fbDataReader.Item("EXE_ID")
                fbEXEName.Value = fbDataReader.Item("EXE_NAME")
                fbEXEDESC.Value = fbDataReader.Item("EXE_DESC")
                fbGroupID.Value = fbDataReader.Item("GROUP_ID")

                fbCmdINS.ExecuteNonQuery()
            End While
            fbDataReader.Close()
            fbDataReader = Nothing
            If blnUserMode Then
                'Update next ID 
                setMaxID("USERGROUP_BYPASS_EXE_TABLE", "EXE_ID", "USERGROUP_BYPASS_EXE_GEN")
            Else
                'Update next ID 
                setMaxID("GROUP_BYPASS_EXE_TABLE", "EXE_ID", "GROUP_BYPASS_EXE_GEN")
            End If
        Catch ex As Exception
            'Raise error to caller
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            If Not fbDataReader Is Nothing Then
                If Not fbDataReader.IsClosed Then
                    fbDataReader.Close()
                End If
                fbDataReader = Nothing
            End If
            fbEXEName = Nothing
            fbEXEDESC.Value = Nothing
            fbEXEID = Nothing
            fbGroupID = Nothing

            fbCmdINS = Nothing
            fbCmd = Nothing
        End Try
    End Sub
#End Region


#Region "Port Tables"
    'Update Group Port tables (GROUP_PORT_TABLE and USERGROUP_PORT_TABLE)

    Private Sub updateGroupPortTable(Optional ByVal blnUserMode As Boolean = False)

        ' Copies port rules. Each row has its key, owning group, port number, an integer
        ' FILTER_TYPE and a text PORT_TYPE of up to 30 characters, all passed through unchanged.
        Dim stsSQL As String = "SELECT GROUP_PORT_ID,GROUP_ID,PORT_NUMBER,FILTER_TYPE,PORT_TYPE FROM "

        Dim strTableName As String = ""
        Dim stsSQL_INS As String = ""
        Dim fbCmd As FbCommand
        Dim fbCmdINS As FbCommand

        Dim fbGroupPortID As FbParameter = New FbParameter("@GROUP_PORT_ID", FbDbType.Integer)
        Dim fbGroupID As FbParameter = New FbParameter("@GROUP_ID", FbDbType.Integer)
        Dim fbPortNumber As FbParameter = New FbParameter("@PORT_NUMBER", FbDbType.Integer)
        Dim fbFilterType As FbParameter = New FbParameter("@FILTER_TYPE", FbDbType.Integer)
        Dim fbPortType As FbParameter = New FbParameter("@PORT_TYPE", FbDbType.VarChar, 30)
        Dim fbDataReader As FbDataReader = Nothing
        Try
            ' With blnUserMode True the finished query is SELECT
            ' GROUP_PORT_ID,GROUP_ID,PORT_NUMBER,FILTER_TYPE,PORT_TYPE FROM USERGROUP_PORT_TABLE
            ' ORDER BY GROUP_PORT_ID ASC. Rows go through INSERT_ALL_USERGROUP_PORT_TABLE, and the
            ' generator is USERPORT_ID_GEN. False uses GROUP_PORT_TABLE,
            ' INSERT_ALL_GROUP_PORT_TABLE and PORT_ID_GEN.
            If blnUserMode Then
                strTableName = "USERGROUP_PORT_TABLE"
                stsSQL_INS = "INSERT_ALL_USERGROUP_PORT_TABLE"
            Else
                strTableName = "GROUP_PORT_TABLE"
                stsSQL_INS = "INSERT_ALL_GROUP_PORT_TABLE"
            End If
            'ORDER BY GROUP_PORT_ID ASC is very important.
            stsSQL &= strTableName & " ORDER BY GROUP_PORT_ID ASC"

            fbCmd = New FbCommand(stsSQL, g_ConOld)
            fbCmdINS = New FbCommand(stsSQL_INS, g_ConNew)
            fbCmdINS.CommandType = CommandType.StoredProcedure
            fbCmdINS.Parameters.Add(fbGroupPortID)
            fbCmdINS.Parameters.Add(fbGroupID)
            fbCmdINS.Parameters.Add(fbPortNumber)
            fbCmdINS.Parameters.Add(fbFilterType)
            fbCmdINS.Parameters.Add(fbPortType)
            ' The user and group port tables use generator names that share no prefix with their
            ' table names, so keep this pair in step with the setMaxID pair below.
            If blnUserMode Then
                'Delete table contents from the new DB 
                deleteTable("USERGROUP_PORT_TABLE", "USERPORT_ID_GEN")
            Else
                'Delete table contents from the new DB 
                deleteTable("GROUP_PORT_TABLE", "PORT_ID_GEN")
            End If

            fbDataReader = fbCmd.ExecuteReader

            ' Because of the ORDER BY, inserts arrive in ascending key order; for example, IDs 3,
            ' 7 and 9 are sent as 3, then 7, then 9. The other copy methods leave the read order
            ' to the database.
            While fbDataReader.Read
                fbGroupPortID.Value = fbDataReader.Item("GROUP_PORT_ID")
                fbGroupID.Value = fbDataReader.Item("GROUP_ID")
                fbPortNumber.Value = fbDataReader.Item("PORT_NUMBER")
                fbFilterType.Value = fbDataReader.Item("FILTER_TYPE")
                fbPortType.Value = fbDataReader.Item("PORT_TYPE")
                fbCmdINS.ExecuteNonQuery()
            End While
            fbDataReader.Close()
            fbDataReader = Nothing
            If blnUserMode Then
                'Update next ID 
                setMaxID("USERGROUP_PORT_TABLE", "GROUP_PORT_ID", "USERPORT_ID_GEN")
            Else
                'Update next ID 
                setMaxID("GROUP_PORT_TABLE", "GROUP_PORT_ID", "PORT_ID_GEN")
            End If
        Catch ex As Exception
            'Raise error to caller
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            ' Closes a reader left open by a failure in the loop; on success the variable is
            ' already Nothing and this block is skipped.
            If Not fbDataReader Is Nothing Then
                If Not fbDataReader.IsClosed Then
                    fbDataReader.Close()
                End If
                fbDataReader = Nothing
            End If
            fbGroupPortID = Nothing
            fbPortNumber = Nothing
            fbGroupID = Nothing
            fbFilterType = Nothing
            fbPortType = Nothing
            fbCmdINS = Nothing
            fbCmd = Nothing
        End Try
    End Sub

#End Region

End Class
