#Region "Imports"

Imports FirebirdSql.Data.FirebirdClient

#End Region

Partial Public Class frmDBupdate
    Inherits System.Windows.Forms.Form

#Region "Class level member variables"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Copies every CUSTOM_ALLOWEDLIST_TABLE row from g_ConOld into the new database through the
    ''' INSERT_ALL_CUSTOM_ALLOWEDLIST procedure on g_ConNew, keeping each row's ALLOWEDLIST_ID, so
    ''' both connections must already be open.
    ''' </summary>
    Private Sub updateCustomAllowedListTable()
        Dim fbCmdSelect As FbCommand
        Dim fbCmdInsert As FbCommand

        Dim fbdrSelect As FbDataReader

        Dim fbParamID As FbParameter
        Dim fbParamGroupSCHID As FbParameter
        Dim fbParamUserGroupSCHID As FbParameter
        Dim fbParamURLID As FbParameter

        Dim cSQLString As String
        Dim cSQLInsertProcedureName As String

        ' The same four columns are read regardless of the old version, so every source database
        ' is expected to have all four.
        cSQLString = "SELECT ALLOWEDLIST_ID,GROUP_SCHEDULER_ID," & _
                "USERGROUP_SCHEDULER_ID,URL_ID FROM CUSTOM_ALLOWEDLIST_TABLE"
        cSQLInsertProcedureName = ""

        fbCmdSelect = New FbCommand(cSQLString, g_ConOld)
        fbCmdInsert = New FbCommand("INSERT_ALL_CUSTOM_ALLOWEDLIST", g_ConNew)
        fbCmdInsert.CommandType = CommandType.StoredProcedure

        ' The two scheduler references differ in width: GROUP_SCHEDULER_ID is passed as Integer,
        ' while USERGROUP_SCHEDULER_ID and URL_ID are SmallInt, which only hold values from -32768
        ' to 32767.
        fbParamID = New FbParameter("@ALLOWEDLIST_ID", FbDbType.Integer)
        fbParamGroupSCHID = New FbParameter("@GROUP_SCHEDULER_ID", FbDbType.Integer)
        fbParamUserGroupSCHID = New FbParameter("@USERGROUP_SCHEDULER_ID", FbDbType.SmallInt)
        fbParamURLID = New FbParameter("@URL_ID", FbDbType.SmallInt)

        Try
            'new commands
            fbCmdInsert = New FbCommand("INSERT_ALL_CUSTOM_ALLOWEDLIST", g_ConNew)
            fbCmdInsert.CommandType = CommandType.StoredProcedure
            'new commands
            fbCmdInsert.Parameters.Add(fbParamID)
            fbCmdInsert.Parameters.Add(fbParamGroupSCHID)
            fbCmdInsert.Parameters.Add(fbParamUserGroupSCHID)
            fbCmdInsert.Parameters.Add(fbParamURLID)

            ' deleteTable gets the target table and its generator before any row is read, and
            ' setMaxID later receives the same generator name, so the two calls must stay paired
            ' if a name changes.
            deleteTable("CUSTOM_ALLOWEDLIST_TABLE", "CUSTOM_ALLOWEDLIST_ID_GEN")

            ' The reader stays open on g_ConOld while every insert runs on g_ConNew, so reading
            ' and writing never share a connection.
            fbdrSelect = fbCmdSelect.ExecuteReader()

            ' One procedure call per source row; an empty source table simply skips the loop and
            ' still reaches setMaxID.
            Do While fbdrSelect.Read
                fbParamID.Value = fbdrSelect("ALLOWEDLIST_ID")
                fbParamGroupSCHID.Value = fbdrSelect("GROUP_SCHEDULER_ID")
                fbParamUserGroupSCHID.Value = fbdrSelect("USERGROUP_SCHEDULER_ID")
                fbParamURLID.Value = fbdrSelect("URL_ID")

                fbCmdInsert.ExecuteNonQuery()
            Loop

            ' Closing the reader here, before setMaxID, releases the old connection's cursor; the
            ' Finally block checks IsClosed so it will not close it twice.
            fbdrSelect.Close()
            fbdrSelect = Nothing

            ' Runs only after every row was copied; if any insert fails, control jumps to the
            ' Catch and this call is skipped.
            setMaxID("CUSTOM_ALLOWEDLIST_TABLE", "ALLOWEDLIST_ID", "CUSTOM_ALLOWEDLIST_ID_GEN")

        Catch exc As Exception
            ' The caller receives a new error built from Err's number, source and description, not
            ' the original exception object, so its type and stack trace do not travel upward.
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            ' If ExecuteReader was never reached, fbdrSelect is still Nothing and the close is
            ' skipped; if an insert failed mid-loop, the still-open reader is closed here.
            If Not fbdrSelect Is Nothing Then
                If Not fbdrSelect.IsClosed Then
                    fbdrSelect.Close()
                End If
                fbdrSelect = Nothing
            End If

            fbParamID = Nothing
            fbParamGroupSCHID = Nothing
            fbParamUserGroupSCHID = Nothing
            fbParamURLID = Nothing
            fbCmdInsert = Nothing
            fbCmdSelect = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Copies one family of scheduler rows from g_ConOld to g_ConNew: with blnUserMode False it
    ''' handles GROUP_SCHEDULER_TABLE and SCHEDULER_ID_GEN, with True it handles
    ''' USERGROUP_SCHEDULER_TABLE and USER_SCHEDULER_ID_GEN, using the matching insert procedure.
    ''' </summary>
    Private Sub updateGroupSCHTable(Optional ByVal blnUserMode As Boolean = False)
        Dim fbCmdSelect As FbCommand
        Dim fbCmdInsert As FbCommand

        Dim fbdrSelect As FbDataReader

        Dim fbParamGroupSCHID As FbParameter
        Dim fbParamGroupID As FbParameter
        Dim fbParamDailyWeeklyMonthly As FbParameter
        Dim fbParamWeekdays As FbParameter
        Dim fbParamMonths As FbParameter
        Dim fbParamSCHFor As FbParameter
        Dim fbParamInternetState As FbParameter
        Dim fbParamStartTime As FbParameter
        Dim fbParamStopTime As FbParameter
        Dim fbParamCustomSCH As FbParameter

        Dim cSQLString As String
        Dim cSQLStringTable As String
        Dim cSQLInsertProcedureName As String

        cSQLString = ""
        cSQLStringTable = ""
        cSQLInsertProcedureName = ""

        fbParamGroupSCHID = New FbParameter("@GROUP_SCHEDULER_ID", FbDbType.Integer)
        fbParamGroupID = New FbParameter("@GROUP_ID", FbDbType.Integer)
        fbParamDailyWeeklyMonthly = New FbParameter("@DAILY_WEEKLY_MONTHLY", FbDbType.SmallInt)
        fbParamWeekdays = New FbParameter("@WEEKDAYS", FbDbType.SmallInt)
        fbParamMonths = New FbParameter("@MONTHS", FbDbType.SmallInt)
        fbParamSCHFor = New FbParameter("@SCHEDULER_FOR", FbDbType.SmallInt)
        fbParamInternetState = New FbParameter("@INTERNET_STATE", FbDbType.SmallInt)
        ' START_TIME and STOP_TIME are passed as Firebird TIME values, taken directly from the
        ' reader without conversion.
        fbParamStartTime = New FbParameter("@START_TIME", FbDbType.Time)
        fbParamStopTime = New FbParameter("@STOP_TIME", FbDbType.Time)
        fbParamCustomSCH = New FbParameter("@CUSTOM_SCHEDULE", FbDbType.SmallInt)

        Try
            ' The version is compared as a string, so "3.3" or "3.4" select the extra
            ' CUSTOM_SCHEDULE column, while "3.2", "3.0" or an empty version use the shorter
            ' column list.
            If g_strOldVersion >= "3.3" Then
                cSQLString = "SELECT GROUP_SCHEDULER_ID,GROUP_ID," & _
                        "DAILY_WEEKLY_MONTHLY,WEEKDAYS,MONTHS,SCHEDULER_FOR," & _
                        "INTERNET_STATE,START_TIME,STOP_TIME, CUSTOM_SCHEDULE FROM "
            Else
                cSQLString = "SELECT GROUP_SCHEDULER_ID,GROUP_ID," & _
                      "DAILY_WEEKLY_MONTHLY,WEEKDAYS,MONTHS,SCHEDULER_FOR," & _
                      "INTERNET_STATE,START_TIME,STOP_TIME FROM "
            End If

            ' The table name, insert procedure and generator are all chosen from the same flag, so
            ' a call copies only one of the two scheduler tables; both must be run separately to
            ' copy both.
            If blnUserMode Then
                cSQLStringTable = "USERGROUP_SCHEDULER_TABLE"
                cSQLInsertProcedureName = "INSERT_USERGROUP_SCH_TABLE"

            Else
                cSQLStringTable = "GROUP_SCHEDULER_TABLE"
                cSQLInsertProcedureName = "INSERT_GROUP_SCH_TABLE"
            End If

            ' The table name is appended after the trailing "FROM " left by either column list
            ' above.
            cSQLString &= cSQLStringTable
            fbCmdSelect = New FbCommand(cSQLString, g_ConOld)
            fbCmdInsert = New FbCommand(cSQLInsertProcedureName, g_ConNew)
            fbCmdInsert.CommandType = CommandType.StoredProcedure

            fbCmdInsert.Parameters.Add(fbParamGroupSCHID)
            fbCmdInsert.Parameters.Add(fbParamGroupID)
            fbCmdInsert.Parameters.Add(fbParamDailyWeeklyMonthly)
            fbCmdInsert.Parameters.Add(fbParamWeekdays)
            fbCmdInsert.Parameters.Add(fbParamMonths)
            fbCmdInsert.Parameters.Add(fbParamSCHFor)
            fbCmdInsert.Parameters.Add(fbParamInternetState)
            fbCmdInsert.Parameters.Add(fbParamStartTime)
            fbCmdInsert.Parameters.Add(fbParamStopTime)
            ' The CUSTOM_SCHEDULE parameter is always attached, even for sources read without that
            ' column, because the insert procedure receives it in both cases and the loop fills it
            ' with 0 instead.
            fbCmdInsert.Parameters.Add(fbParamCustomSCH)

            ' The generator passed here must match the one given to setMaxID below for the same
            ' mode.
            If blnUserMode Then
                deleteTable(cSQLStringTable, "USER_SCHEDULER_ID_GEN")
            Else
                deleteTable(cSQLStringTable, "SCHEDULER_ID_GEN")
            End If

            fbdrSelect = fbCmdSelect.ExecuteReader()

            Do While fbdrSelect.Read
                fbParamGroupSCHID.Value = fbdrSelect("GROUP_SCHEDULER_ID")
                fbParamGroupID.Value = fbdrSelect("GROUP_ID")
                fbParamDailyWeeklyMonthly.Value = fbdrSelect("DAILY_WEEKLY_MONTHLY")
                fbParamWeekdays.Value = fbdrSelect("WEEKDAYS")
                fbParamMonths.Value = fbdrSelect("MONTHS")
                ' verson 2.0
                If g_strOldVersion = "" OrElse g_strOldVersion = "2.0" Then
                    fbParamSCHFor.Value = 1
                Else
                    fbParamSCHFor.Value = fbdrSelect("SCHEDULER_FOR")
                End If
                fbParamInternetState.Value = fbdrSelect("INTERNET_STATE")
                fbParamStartTime.Value = fbdrSelect("START_TIME")
                fbParamStopTime.Value = fbdrSelect("STOP_TIME")

                ' Same string test as the SELECT above, so the column is read only when it was
                ' actually selected; older rows get 0.
                If g_strOldVersion >= "3.3" Then
                    fbParamCustomSCH.Value = fbdrSelect("CUSTOM_SCHEDULE")
                Else
                    fbParamCustomSCH.Value = 0
                End If
                fbCmdInsert.ExecuteNonQuery()
            Loop

            fbdrSelect.Close()
            fbdrSelect = Nothing

            ' Both modes use GROUP_SCHEDULER_ID as the ID column, since user and group scheduler
            ' tables share that column name.
            If blnUserMode Then
                setMaxID(cSQLStringTable, "GROUP_SCHEDULER_ID", "USER_SCHEDULER_ID_GEN")
            Else
                setMaxID(cSQLStringTable, "GROUP_SCHEDULER_ID", "SCHEDULER_ID_GEN")
            End If

        Catch exc As Exception
            ' Rethrows through Err, so the caller gets the number, source and description but not
            ' the original exception.
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            ' Closes a reader left open by a failure inside the loop; Nothing means ExecuteReader
            ' never ran.
            If Not fbdrSelect Is Nothing Then
                If Not fbdrSelect.IsClosed Then
                    fbdrSelect.Close()
                End If
                fbdrSelect = Nothing
            End If

            fbParamGroupSCHID = Nothing
            fbParamDailyWeeklyMonthly = Nothing
            fbParamGroupID = Nothing
            fbParamWeekdays = Nothing
            fbParamMonths = Nothing
            fbParamSCHFor = Nothing
            fbParamInternetState = Nothing
            fbParamStartTime = Nothing
            fbParamStopTime = Nothing

            fbCmdInsert = Nothing
            fbCmdSelect = Nothing
            fbParamCustomSCH = Nothing
        End Try
    End Sub 'updateGroupSCHTable

    '''<summary>
    ''' Updates GROUP_SHT_SCHEDULER_TABLE or USERGROUP_SHT_SCHEDULER_TABLE
    '''</summary>
    Private Sub updateGroupSHTSCHTable(Optional ByVal blnUserMode As Boolean = False)
        Dim fbCmdSelect As FbCommand
        Dim fbCmdInsert As FbCommand

        Dim fbdrSelect As FbDataReader

        Dim fbParamGroupSHTSCHID As FbParameter
        Dim fbParamGroupID As FbParameter
        Dim fbParamDailyWeekly As FbParameter
        Dim fbParamWeekdays As FbParameter
        Dim fbParamSCHType As FbParameter
        Dim fbParamSCHTime As FbParameter

        ' These six columns are read the same way for every old version; unlike
        ' updateGroupSCHTable there is no version branching here.
        Dim cSQLString As String = "SELECT GROUP_SCHEDULER_ID,GROUP_ID," & _
                         "DAILY_WEEKLY,WEEKDAYS,SCHEDULER_TYPE,SCH_TIME FROM "
        Dim cSQLStringTable As String = ""
        Dim cSQLInsertProcedureName As String = ""

        fbParamGroupSHTSCHID = New FbParameter("@GROUP_SCHEDULER_ID", FbDbType.Integer)
        fbParamGroupID = New FbParameter("@GROUP_ID", FbDbType.Integer)
        fbParamDailyWeekly = New FbParameter("@DAILY_WEEKLY", FbDbType.SmallInt)
        ' WEEKDAYS is Integer in this table, while the regular scheduler tables pass it as
        ' SmallInt.
        fbParamWeekdays = New FbParameter("@WEEKDAYS", FbDbType.Integer)
        fbParamSCHType = New FbParameter("@SCHEDULER_TYPE", FbDbType.SmallInt)
        fbParamSCHTime = New FbParameter("@SCH_TIME", FbDbType.Time)

        Try
            ' The flag picks the user or group table and its insert procedure together, mirroring
            ' updateGroupSCHTable.
            If blnUserMode Then
                cSQLStringTable = "USERGROUP_SHT_SCHEDULER_TABLE"
                cSQLInsertProcedureName = "INSERT_USERGROUP_SHT_SCH_TABLE"

            Else
                cSQLStringTable = "GROUP_SHT_SCHEDULER_TABLE"
                cSQLInsertProcedureName = "INSERT_GROUP_SHT_SCH_TABLE"

            End If

            cSQLString &= cSQLStringTable
            fbCmdSelect = New FbCommand(cSQLString, g_ConOld)
            fbCmdInsert = New FbCommand(cSQLInsertProcedureName, g_ConNew)
            fbCmdInsert.CommandType = CommandType.StoredProcedure

            fbCmdInsert.Parameters.Add(fbParamGroupSHTSCHID)
            fbCmdInsert.Parameters.Add(fbParamGroupID)
            fbCmdInsert.Parameters.Add(fbParamDailyWeekly)
            fbCmdInsert.Parameters.Add(fbParamWeekdays)
            fbCmdInsert.Parameters.Add(fbParamSCHType)
            fbCmdInsert.Parameters.Add(fbParamSCHTime)

            ' Each mode has its own generator, which must match the name passed to setMaxID after
            ' the copy.
            If blnUserMode Then
                deleteTable(cSQLStringTable, "USERGROUP_SHT_SCHEDULER_ID_GEN")

            Else
                deleteTable(cSQLStringTable, "GROUP_SHT_SCHEDULER_ID_GEN")

            End If

            fbdrSelect = fbCmdSelect.ExecuteReader()

            ' Every row is copied field for field with no conversion; the same six parameter
            ' objects are reused on each insert.
            Do While fbdrSelect.Read
                fbParamGroupSHTSCHID.Value = fbdrSelect("GROUP_SCHEDULER_ID")
                fbParamGroupID.Value = fbdrSelect("GROUP_ID")
                fbParamDailyWeekly.Value = fbdrSelect("DAILY_WEEKLY")
                fbParamWeekdays.Value = fbdrSelect("WEEKDAYS")
                fbParamSCHType.Value = fbdrSelect("SCHEDULER_TYPE")
                fbParamSCHTime.Value = fbdrSelect("SCH_TIME")

                fbCmdInsert.ExecuteNonQuery()
            Loop

            fbdrSelect.Close()
            fbdrSelect = Nothing

            ' Only reached after all rows were inserted and the reader was closed.
            If blnUserMode Then
                setMaxID(cSQLStringTable, "GROUP_SCHEDULER_ID", "USERGROUP_SHT_SCHEDULER_ID_GEN")
            Else
                setMaxID(cSQLStringTable, "GROUP_SCHEDULER_ID", "GROUP_SHT_SCHEDULER_ID_GEN")
            End If

        Catch exc As Exception
            ' Failures reach the caller as an Err-raised error with the original number and
            ' description.
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            ' Ensures the old-database reader is closed when the loop ended early through an
            ' exception.
            If Not fbdrSelect Is Nothing Then
                If Not fbdrSelect.IsClosed Then
                    fbdrSelect.Close()
                End If
                fbdrSelect = Nothing
            End If

            fbParamGroupSHTSCHID = Nothing
            fbParamDailyWeekly = Nothing
            fbParamGroupID = Nothing
            fbParamWeekdays = Nothing
            fbParamSCHType = Nothing
            fbParamSCHTime = Nothing

            fbCmdInsert = Nothing
            fbCmdSelect = Nothing
        End Try

    End Sub 'updateGroupSHTSCHTable

    '''<summary>
    ''' Updates Operator Table according to operator file version
    '''</summary>
    Private Sub updateOperatorTable(Optional ByVal blnOldDB As Boolean = False)
        Dim fbCmdSelect As FbCommand
        Dim fbCmdInsert As FbCommand

        Dim fbdrSelect As FbDataReader

        Dim fbParamOperatorID As FbParameter
        Dim fbParamOName As FbParameter
        Dim fbParamODescription As FbParameter
        Dim fbParamOPassword As FbParameter
        Dim fbParamOPermission As FbParameter
        Dim fbParamShowInSystray As FbParameter
        Dim fbParamAskPassword As FbParameter
        Dim fbParamWLeft As FbParameter
        Dim fbParamWTop As FbParameter
        Dim fbParamWWidth As FbParameter
        Dim fbParamWHeight As FbParameter
        Dim fbParamTVWidth As FbParameter
        Dim fbParamAWidth As FbParameter
        Dim fbParamCWidth As FbParameter
        Dim fbParamGWidth As FbParameter
        Dim fbParamIPWidth As FbParameter
        Dim fbParamCOWidth As FbParameter
        Dim fbParamSTWidth As FbParameter
        Dim fbParamLanguage As FbParameter
        Dim fbParamLastWState As FbParameter
        Dim fbParamViewType As FbParameter
        Dim fbParamSelectedTreeNode As FbParameter
        Dim fbParamSelectedTreeItem As FbParameter
        Dim fbParamOperations As FbParameter

        Dim cSQLString As String

        ' With blnOldDB the SELECT omits OPERATOR_OPERATIONS, so that column must never be read
        ' from the reader in that mode; the loop builds the value instead.
        If blnOldDB Then
            cSQLString = "SELECT OPERATOR_ID,OPERATOR_NAME,OPERATOR_DESCRIPTION,OPERATOR_PASSWORD,OPERATOR_PERMISSIONS, " & _
                    "SHOW_IN_SYSTRAY,ASK_PASSWORD,WINDOW_LEFT,WINDOW_TOP,WINDOW_WIDTH,WINDOW_HEIGHT,TREEVIEW_WIDTH, " & _
                    "ALIAS_WIDTH, COMPUTER_WIDTH, GROUP_WIDTH, IP_WIDTH, CONNECTION_WIDTH, STATUS_WIDTH," & _
                    "SELECTED_LANGUAGE, LAST_WINDOW_STATE, LISTVIEW_VIEW_TYPE, SELECTED_TREE_NODE, SELECTED_TREE_ITEM " & _
                    "FROM OPERATOR_TABLE"
        Else
            cSQLString = "SELECT OPERATOR_ID,OPERATOR_NAME,OPERATOR_DESCRIPTION,OPERATOR_PASSWORD,OPERATOR_PERMISSIONS, " & _
                    "SHOW_IN_SYSTRAY,ASK_PASSWORD,WINDOW_LEFT,WINDOW_TOP,WINDOW_WIDTH,WINDOW_HEIGHT,TREEVIEW_WIDTH, " & _
                    "ALIAS_WIDTH, COMPUTER_WIDTH, GROUP_WIDTH, IP_WIDTH, CONNECTION_WIDTH, STATUS_WIDTH," & _
                    "SELECTED_LANGUAGE, LAST_WINDOW_STATE, LISTVIEW_VIEW_TYPE, SELECTED_TREE_NODE, SELECTED_TREE_ITEM, OPERATOR_OPERATIONS" & _
                    " FROM OPERATOR_TABLE"
        End If


        ' Commands and parameters are created outside the Try, so failures here are not routed
        ' through the Catch below.
        fbCmdSelect = New FbCommand(cSQLString, g_ConOld)

        fbCmdInsert = New FbCommand("INSERT_ALL_OPERATOR_TABLE", g_ConNew)
        fbCmdInsert.CommandType = CommandType.StoredProcedure

        fbParamOperatorID = New FbParameter("@OPERATOR_ID", FbDbType.Integer)
        ' Text limits: name 30, description 50, password and operations 256 characters each.
        fbParamOName = New FbParameter("@OPERATOR_NAME", FbDbType.VarChar, 30)
        fbParamODescription = New FbParameter("@OPERATOR_DESCRIPTION", FbDbType.VarChar, 50)
        fbParamOPassword = New FbParameter("@OPERATOR_PASSWORD", FbDbType.VarChar, 256)
        fbParamOPermission = New FbParameter("@OPERATOR_PERMISSIONS", FbDbType.Integer)
        fbParamShowInSystray = New FbParameter("@SHOW_IN_SYSTRAY", FbDbType.SmallInt)
        fbParamAskPassword = New FbParameter("@ASK_PASSWORD", FbDbType.SmallInt)
        fbParamWLeft = New FbParameter("@WINDOW_LEFT", FbDbType.Integer)
        fbParamWTop = New FbParameter("@WINDOW_TOP", FbDbType.Integer)
        fbParamWWidth = New FbParameter("@WINDOW_WIDTH", FbDbType.Integer)
        fbParamWHeight = New FbParameter("@WINDOW_HEIGHT", FbDbType.Integer)
        fbParamTVWidth = New FbParameter("@TREEVIEW_WIDTH", FbDbType.Integer)
        fbParamAWidth = New FbParameter("@ALIAS_WIDTH", FbDbType.Integer)
        fbParamCWidth = New FbParameter("@COMPUTER_WIDTH", FbDbType.Integer)
        fbParamGWidth = New FbParameter("@GROUP_WIDTH", FbDbType.Integer)
        fbParamIPWidth = New FbParameter("@IP_WIDTH", FbDbType.Integer)
        fbParamCOWidth = New FbParameter("@CONNECTION_WIDTH", FbDbType.Integer)
        fbParamSTWidth = New FbParameter("@STATUS_WIDTH", FbDbType.Integer)
        fbParamLanguage = New FbParameter("@SELECTED_LANGUAGE", FbDbType.Integer)
        fbParamLastWState = New FbParameter("@LAST_WINDOW_STATE", FbDbType.Integer)
        fbParamViewType = New FbParameter("@LISTVIEW_VIEW_TYPE", FbDbType.Integer)
        fbParamSelectedTreeNode = New FbParameter("@SELECTED_TREE_NODE", FbDbType.Integer)
        fbParamSelectedTreeItem = New FbParameter("@SELECTED_TREE_ITEM", FbDbType.SmallInt)
        fbParamOperations = New FbParameter("@OPERATOR_OPERATIONS", FbDbType.VarChar, 256)

        ' All 24 parameters are attached in both modes; OPERATOR_OPERATIONS is always filled
        ' before each insert, either derived or copied.
        fbCmdInsert.Parameters.Add(fbParamOperatorID)
        fbCmdInsert.Parameters.Add(fbParamOName)
        fbCmdInsert.Parameters.Add(fbParamODescription)
        fbCmdInsert.Parameters.Add(fbParamOPassword)
        fbCmdInsert.Parameters.Add(fbParamOPermission)
        fbCmdInsert.Parameters.Add(fbParamShowInSystray)
        fbCmdInsert.Parameters.Add(fbParamAskPassword)
        fbCmdInsert.Parameters.Add(fbParamWLeft)
        fbCmdInsert.Parameters.Add(fbParamWTop)
        fbCmdInsert.Parameters.Add(fbParamWWidth)
        fbCmdInsert.Parameters.Add(fbParamWHeight)
        fbCmdInsert.Parameters.Add(fbParamTVWidth)
        fbCmdInsert.Parameters.Add(fbParamAWidth)
        fbCmdInsert.Parameters.Add(fbParamCWidth)
        fbCmdInsert.Parameters.Add(fbParamGWidth)
        fbCmdInsert.Parameters.Add(fbParamIPWidth)
        fbCmdInsert.Parameters.Add(fbParamCOWidth)
        fbCmdInsert.Parameters.Add(fbParamSTWidth)
        fbCmdInsert.Parameters.Add(fbParamLanguage)
        fbCmdInsert.Parameters.Add(fbParamLastWState)
        fbCmdInsert.Parameters.Add(fbParamViewType)
        fbCmdInsert.Parameters.Add(fbParamSelectedTreeNode)
        fbCmdInsert.Parameters.Add(fbParamSelectedTreeItem)
        fbCmdInsert.Parameters.Add(fbParamOperations)

        Try

            ' The operator table and its generator are handed to deleteTable before reading,
            ' paired with the setMaxID call after the loop.
            deleteTable("OPERATOR_TABLE", "OPERATOR_TABLE_OPERATOR_ID_GEN")

            fbdrSelect = fbCmdSelect.ExecuteReader()

            ' retreive each row from FBDRSelect 
            Do While fbdrSelect.Read()
                ' OPERATOR_ID is copied as is, so account IDs in the new table match the old ones.
                fbParamOperatorID.Value = fbdrSelect("OPERATOR_ID")
                fbParamOName.Value = fbdrSelect("OPERATOR_NAME")
                fbParamODescription.Value = fbdrSelect("OPERATOR_DESCRIPTION")
                fbParamOPermission.Value = fbdrSelect("OPERATOR_PERMISSIONS")
                fbParamShowInSystray.Value = fbdrSelect("SHOW_IN_SYSTRAY")
                fbParamAskPassword.Value = fbdrSelect("ASK_PASSWORD")
                fbParamWLeft.Value = fbdrSelect("WINDOW_LEFT")
                fbParamWTop.Value = fbdrSelect("WINDOW_TOP")
                fbParamWWidth.Value = fbdrSelect("WINDOW_WIDTH")
                fbParamWHeight.Value = fbdrSelect("WINDOW_HEIGHT")
                fbParamTVWidth.Value = fbdrSelect("TREEVIEW_WIDTH")
                fbParamAWidth.Value = fbdrSelect("ALIAS_WIDTH")
                fbParamCWidth.Value = fbdrSelect("COMPUTER_WIDTH")
                fbParamGWidth.Value = fbdrSelect("GROUP_WIDTH")
                fbParamIPWidth.Value = fbdrSelect("IP_WIDTH")
                fbParamCOWidth.Value = fbdrSelect("CONNECTION_WIDTH")
                fbParamSTWidth.Value = fbdrSelect("STATUS_WIDTH")
                fbParamLanguage.Value = fbdrSelect("SELECTED_LANGUAGE")

                fbParamLastWState.Value = fbdrSelect("LAST_WINDOW_STATE")
                fbParamViewType.Value = fbdrSelect("LISTVIEW_VIEW_TYPE")
                fbParamSelectedTreeNode.Value = fbdrSelect("SELECTED_TREE_NODE")
                fbParamSelectedTreeItem.Value = fbdrSelect("SELECTED_TREE_ITEM")

                ' Old-format sources carry no operations string and a password that is not yet
                ' encrypted, so both are produced here; newer sources are converted by version
                ' below.
                If blnOldDB Then
                    ' Accounts with permission 1 receive the default operations string; every
                    ' other account gets an empty string.
                    If fbParamOPermission.Value = 1 Then 'ADMIN
                        fbParamOperations.Value = m_cSTRDEFAULTUSEROPERATION
                    Else
                        fbParamOperations.Value = ""
                    End If
                    ' The stored password is passed through Crypto.EncryptString, so only
                    ' old-format rows are transformed; newer rows keep their stored value.
                    fbParamOPassword.Value = Crypto.EncryptString(fbdrSelect("OPERATOR_PASSWORD"))
                Else
                    ' For newer sources the password is copied unchanged.
                    fbParamOPassword.Value = fbdrSelect("OPERATOR_PASSWORD")

                    ' Assigning the reader value to a String means a null OPERATOR_OPERATIONS
                    ' cannot be converted, so the whole copy stops through the Catch.
                    Dim strTemp As String = fbdrSelect("OPERATOR_OPERATIONS")
                    ' A "3.0" string goes through positions 0 to 9, then 30, then 2, and gains one
                    ' trailing "1"; for example, a 40-character string becomes 41 characters.
                    If g_strOldVersion = "3.0" Then
                        refineOperationString(strTemp)
                        replaceCharByInverse(strTemp, 30)
                        replaceCharByInverse(strTemp, 2)
                        fbParamOperations.Value = strTemp & "1"
                    ElseIf g_strOldVersion = "3.1" Then
                        replaceCharByInverse(strTemp, 2)
                        fbParamOperations.Value = strTemp
                    ElseIf g_strOldVersion = "3.2" Then
                        replaceCharByInverse(strTemp, 2)
                        fbParamOperations.Value = strTemp
                    ElseIf g_strOldVersion >= "3.3" Then
                        fbParamOperations.Value = strTemp
                    Else
                        refineOperationString(strTemp)
                        replaceCharByInverse(strTemp, 2)
                        fbParamOperations.Value = strTemp & "00001"
                    End If
                End If
                ' One procedure call per operator row, run on g_ConNew while the reader on
                ' g_ConOld stays open.
                fbCmdInsert.ExecuteNonQuery()
            Loop

            fbdrSelect.Close()
            fbdrSelect = Nothing

            ' Runs only after every operator row was inserted and the reader was closed.
            setMaxID("OPERATOR_TABLE", "OPERATOR_ID", "OPERATOR_TABLE_OPERATOR_ID_GEN")

        Catch exc As Exception
            ' The caller gets an error carrying Err's number, source and description rather than
            ' the exception object itself.
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            ' Closes the reader if the loop was left through an exception.
            If Not fbdrSelect Is Nothing Then
                If Not fbdrSelect.IsClosed Then
                    fbdrSelect.Close()
                End If
                fbdrSelect = Nothing
            End If

            ' Unlike the other copy methods, this clears each parameter's Value instead of
            ' dropping the parameter variable.
            fbParamOperatorID.Value = Nothing
            fbParamOName.Value = Nothing
            fbParamODescription.Value = Nothing
            fbParamOPassword.Value = Nothing
            fbParamOPermission.Value = Nothing
            fbParamShowInSystray.Value = Nothing
            fbParamAskPassword.Value = Nothing
            fbParamWLeft.Value = Nothing
            fbParamWTop.Value = Nothing
            fbParamWWidth.Value = Nothing
            fbParamWHeight.Value = Nothing
            fbParamTVWidth.Value = Nothing
            fbParamAWidth.Value = Nothing
            fbParamCWidth.Value = Nothing
            fbParamGWidth.Value = Nothing
            fbParamIPWidth.Value = Nothing
            fbParamCOWidth.Value = Nothing
            fbParamSTWidth.Value = Nothing
            fbParamLanguage.Value = Nothing
            fbParamLastWState.Value = Nothing
            fbParamViewType.Value = Nothing
            fbParamSelectedTreeNode.Value = Nothing
            fbParamSelectedTreeItem.Value = Nothing
            fbParamOperations.Value = Nothing


            fbCmdInsert = Nothing
            fbCmdSelect = Nothing
        End Try
    End Sub 'updateOperatorTable

    ''' <summary>
    ''' Calls replaceCharByInverse on positions 0 through 9 of the ByRef string, so the caller's
    ''' string is modified in place.
    ''' </summary>
    Private Sub refineOperationString(ByRef strOperations As String)
        Try
            ' Needs at least 10 characters so that position 9 exists; shorter strings, including
            ' empty ones, are returned untouched.
            If strOperations.Length > 9 Then
                Dim intCounter As Integer
                For intCounter = 0 To 9 Step 1
                    replaceCharByInverse(strOperations, intCounter)
                Next intCounter
            End If
        Catch exc As Exception
            ' Errors from replaceCharByInverse reach the caller as an Err-raised error with the
            ' same number and description.
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
        End Try
    End Sub

#End Region

End Class
