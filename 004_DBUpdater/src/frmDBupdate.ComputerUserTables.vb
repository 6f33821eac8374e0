Option Strict Off
Option Explicit On

Imports FirebirdSql.Data.FirebirdClient
Imports System.Windows.Forms
Imports Microsoft.Win32

Partial Public Class frmDBupdate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies every COMPUTER_TABLE row from the old database into the new one. It first empties the
    ''' target table and resets its generator. It then feeds each old row through
    ''' INSERT_ALL_COMPUTER with its original COMPUTER_ID. Finally it moves the generator to the
    ''' highest copied ID, so later inserts in the new database get IDs above every copied row. Any
    ''' failure is re-raised to the caller through Err.Raise, after the Finally block has closed the
    ''' reader.
    ''' </summary>
    Private Sub updateComputerTable()
        Dim cmdOldTable As String
        Dim cmdOldDBSelect As FbCommand
        Dim cmdInsertAllComputer As String
        Dim cmdNewDBInsert As FbCommand
        Dim prmComputerID As FbParameter
        Dim prmGroupID As FbParameter
        Dim prmComputerKey As FbParameter
        Dim prmComputerName As FbParameter
        Dim prmInternetStatus As FbParameter
        Dim prmBlockInternet As FbParameter
        Dim prmTimerStartTime As FbParameter
        Dim prmTimerPeriod As FbParameter
        Dim prmApplySettingsComputerWise As FbParameter
        Dim prmMacAddress As FbParameter
        Dim prmIPAddress As FbParameter
        Dim prmLastConnected As FbParameter
        Dim prmLastDisconnected As FbParameter
        Dim prmClientVersion As FbParameter
        Dim prmConnectionStatus As FbParameter
        Dim prmPopupPassword As FbParameter
        Dim prmComputerOperatingSystem As FbParameter
        Dim prmOperatingSystemVersion As FbParameter
        Dim prmLastServiceStatus As FbParameter
        Dim prmLastComputerStatus As FbParameter
        Dim prmAlias As FbParameter
        Dim prmTimeType As FbParameter
        Dim prmScheduleType As FbParameter
        Dim prmInternetStatusString As FbParameter
        Dim prmDeviceLock As FbParameter

        ' Declared outside the Try so the Finally block can still close it when an error stops the
        ' copy part way through.
        Dim rdrOld As FbDataReader

        ' Every column named here is read again by name in the loop below. A name missing from
        ' this list makes that rdrOld.Item lookup fail at run time.
        cmdOldTable = "SELECT COMPUTER_ID,GROUP_ID, COMPUTER_KEY, COMPUTER_NAME,ON_INTERNET,BLOCK_INTERNET,TIMER_STARTTIME,TIMER_PERIOD, " & _
                      "APPLY_COMPUTERWISE_SETTINGS, MAC_ADDRESS, IP_ADDRESS,LAST_CONNECTED, LAST_DISCONNECTED, " &
                      "CLIENT_VERSION,CONNECTION_STATUS,  POPUP_PASSWORD, COMPUTER_OS,OS_VERSION,LAST_SERVICE_STATUS," &
                      "LAST_COMPUTER_STATUS,ALIAS,TIMER_TYPE,SCHEDULE_TYPE,INTERNET_STATUS,DEVICE_LOCK  FROM COMPUTER_TABLE"

        ' Reads from the old database through g_ConOld, while the insert command writes through
        ' g_ConNew. Both connections are in use together for the whole loop.
        cmdOldDBSelect = New FbCommand(cmdOldTable, g_ConOld)

        cmdInsertAllComputer = "INSERT_ALL_COMPUTER"
        cmdNewDBInsert = New FbCommand(cmdInsertAllComputer, g_ConNew)
        ' StoredProcedure makes the provider treat the command text as a procedure name rather
        ' than SQL, so the parameters below become the procedure's inputs.
        cmdNewDBInsert.CommandType = CommandType.StoredProcedure

        ' One parameter object per column is created once and reused for every row; only its Value
        ' changes inside the loop. The types and sizes declared here describe what is sent to the
        ' new database.
        prmComputerID = New FbParameter("@COMPUTER_ID", FbDbType.BigInt)
        prmGroupID = New FbParameter("@GROUP_ID", FbDbType.BigInt)
        prmComputerKey = New FbParameter("@COMPUTER_KEY", FbDbType.VarChar, 50)
        prmComputerName = New FbParameter("@COMPUTER_NAME", FbDbType.VarChar, 50)
        prmInternetStatus = New FbParameter("@ON_INTERNET", FbDbType.Char)
        prmBlockInternet = New FbParameter("@BLOCK_INTERNET", FbDbType.Char)
        prmTimerStartTime = New FbParameter("@TIMER_STARTTIME", FbDbType.Binary)
        prmTimerPeriod = New FbParameter("@TIMER_PERIOD", FbDbType.Binary)
        prmApplySettingsComputerWise = New FbParameter("@APPLY_COMPUTERWISE_SETTINGS", FbDbType.Char)
        prmMacAddress = New FbParameter("@MAC_ADDRESS", FbDbType.VarChar, 20)
        prmIPAddress = New FbParameter("@IP_ADDRESS", FbDbType.VarChar, 15)
        prmLastConnected = New FbParameter("@LAST_CONNECTED", FbDbType.Binary)
        prmLastDisconnected = New FbParameter("@LAST_DISCONNECTED", FbDbType.Binary)
        prmClientVersion = New FbParameter("@CLIENT_VERSION", FbDbType.VarChar, 15)
        prmConnectionStatus = New FbParameter("@CONNECTION_STATUS", FbDbType.Char)
        prmPopupPassword = New FbParameter("@POPUP_PASSWORD", FbDbType.VarChar, 15)
        prmComputerOperatingSystem = New FbParameter("@COMPUTER_OS", FbDbType.VarChar, 50)
        prmOperatingSystemVersion = New FbParameter("@OS_VERSION", FbDbType.VarChar, 50)
        prmLastServiceStatus = New FbParameter("@LAST_SERVICE_STATUS", FbDbType.VarChar, 50)
        prmLastComputerStatus = New FbParameter("@LAST_COMPUTER_STATUS", FbDbType.VarChar, 50)
        prmAlias = New FbParameter("@ALIAS", FbDbType.VarChar, 30)
        prmTimeType = New FbParameter("@TIMER_TYPE", FbDbType.Char)
        prmScheduleType = New FbParameter("@SCHEDULE_TYPE", FbDbType.VarChar, 255)
        prmInternetStatusString = New FbParameter("@INTERNET_STATUS", FbDbType.VarChar, 50)
        prmDeviceLock = New FbParameter("@DEVICE_LOCK", FbDbType.BigInt)

        ' Keep this Add order aligned with the input list of INSERT_ALL_COMPUTER.
        cmdNewDBInsert.Parameters.Add(prmComputerID)
        cmdNewDBInsert.Parameters.Add(prmGroupID)
        cmdNewDBInsert.Parameters.Add(prmComputerKey)
        cmdNewDBInsert.Parameters.Add(prmComputerName)
        cmdNewDBInsert.Parameters.Add(prmInternetStatus)
        cmdNewDBInsert.Parameters.Add(prmBlockInternet)
        cmdNewDBInsert.Parameters.Add(prmTimerStartTime)
        cmdNewDBInsert.Parameters.Add(prmTimerPeriod)
        cmdNewDBInsert.Parameters.Add(prmApplySettingsComputerWise)
        cmdNewDBInsert.Parameters.Add(prmMacAddress)
        cmdNewDBInsert.Parameters.Add(prmIPAddress)
        cmdNewDBInsert.Parameters.Add(prmLastConnected)
        cmdNewDBInsert.Parameters.Add(prmLastDisconnected)
        cmdNewDBInsert.Parameters.Add(prmClientVersion)
        cmdNewDBInsert.Parameters.Add(prmConnectionStatus)
        cmdNewDBInsert.Parameters.Add(prmPopupPassword)
        cmdNewDBInsert.Parameters.Add(prmComputerOperatingSystem)
        cmdNewDBInsert.Parameters.Add(prmOperatingSystemVersion)
        cmdNewDBInsert.Parameters.Add(prmLastServiceStatus)
        cmdNewDBInsert.Parameters.Add(prmLastComputerStatus)
        cmdNewDBInsert.Parameters.Add(prmAlias)
        cmdNewDBInsert.Parameters.Add(prmTimeType)
        cmdNewDBInsert.Parameters.Add(prmScheduleType)
        cmdNewDBInsert.Parameters.Add(prmInternetStatusString)
        cmdNewDBInsert.Parameters.Add(prmDeviceLock)

        Try
            ' Emptying the target and resetting its generator to 0 comes first. A rerun then
            ' starts from an empty table, and copied COMPUTER_ID values cannot clash with rows
            ' left from an earlier attempt.
            deleteTable("COMPUTER_TABLE", "COMPUTER_TABLE_COMPUTER_ID_GEN")

            rdrOld = cmdOldDBSelect.ExecuteReader()
            Do While rdrOld.Read

                ' Values are passed on exactly as the reader returns them. A NULL column arrives
                ' as DBNull and is sent to the procedure as NULL, with no conversion or check
                ' here.
                prmComputerID.Value = rdrOld.Item("COMPUTER_ID")
                prmGroupID.Value = rdrOld.Item("GROUP_ID")
                prmComputerKey.Value = rdrOld.Item("COMPUTER_KEY")
                prmComputerName.Value = rdrOld.Item("COMPUTER_NAME")
                prmInternetStatus.Value = rdrOld.Item("ON_INTERNET")
                prmBlockInternet.Value = rdrOld.Item("BLOCK_INTERNET")
                prmTimerStartTime.Value = rdrOld.Item("TIMER_STARTTIME")
                prmTimerPeriod.Value = rdrOld.Item("TIMER_PERIOD")
                prmApplySettingsComputerWise.Value = rdrOld.Item("APPLY_COMPUTERWISE_SETTINGS")
                prmMacAddress.Value = rdrOld.Item("MAC_ADDRESS")
                prmIPAddress.Value = rdrOld.Item("IP_ADDRESS")
                prmLastConnected.Value = rdrOld.Item("LAST_CONNECTED")
                prmLastDisconnected.Value = rdrOld.Item("LAST_DISCONNECTED")
                prmClientVersion.Value = rdrOld.Item("CLIENT_VERSION")
                prmConnectionStatus.Value = rdrOld.Item("CONNECTION_STATUS")
                prmPopupPassword.Value = rdrOld.Item("POPUP_PASSWORD")
                prmComputerOperatingSystem.Value = rdrOld.Item("COMPUTER_OS")
                prmOperatingSystemVersion.Value = rdrOld.Item("OS_VERSION")
                prmLastServiceStatus.Value = rdrOld.Item("LAST_SERVICE_STATUS")
                prmLastComputerStatus.Value = rdrOld.Item("LAST_COMPUTER_STATUS")
                prmAlias.Value = rdrOld.Item("ALIAS")
                prmTimeType.Value = rdrOld.Item("TIMER_TYPE")
                prmScheduleType.Value = rdrOld.Item("SCHEDULE_TYPE")
                prmInternetStatusString.Value = rdrOld.Item("INTERNET_STATUS")
                prmDeviceLock.Value = rdrOld.Item("DEVICE_LOCK")
                ' One procedure call per old row. With 40 computers in the old table this runs 40
                ' times, each time with the current row's values in the shared parameters.
                cmdNewDBInsert.ExecuteNonQuery()
            Loop
            ' The reader is closed before setMaxID, so the query setMaxID runs on g_ConOld does
            ' not share that connection with an open reader.
            rdrOld.Close()
            ' Runs only after every row was inserted. If an insert fails, the generator stays at
            ' the 0 set by deleteTable.
            setMaxID("COMPUTER_TABLE", "COMPUTER_ID", "COMPUTER_TABLE_COMPUTER_ID_GEN")
        Catch objException As Exception
            ' Re-raises the failure as a VB error carrying the number, source and description
            ' taken from Err. The caller therefore receives a VB-style error rather than the
            ' original exception object.
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            ' Closes the reader when an error left the loop early. On the normal path it is
            ' already closed, and the IsClosed check skips a second Close.
            If rdrOld IsNot Nothing Then
                If (Not rdrOld.IsClosed) Then rdrOld.Close()
                rdrOld = Nothing
            End If
            prmComputerID = Nothing
            prmGroupID = Nothing
            prmComputerKey = Nothing
            prmComputerName = Nothing
            prmInternetStatus = Nothing
            prmBlockInternet = Nothing
            prmTimerStartTime = Nothing
            prmTimerPeriod = Nothing
            prmApplySettingsComputerWise = Nothing
            prmMacAddress = Nothing
            prmIPAddress = Nothing
            prmLastConnected = Nothing
            prmLastDisconnected = Nothing
            prmClientVersion = Nothing
            prmConnectionStatus = Nothing
            prmPopupPassword = Nothing
            prmComputerOperatingSystem = Nothing
            prmOperatingSystemVersion = Nothing
            prmLastServiceStatus = Nothing
            prmLastComputerStatus = Nothing
            prmAlias = Nothing
            prmTimeType = Nothing
            prmScheduleType = Nothing
            prmInternetStatusString = Nothing
            prmDeviceLock = Nothing

            cmdNewDBInsert = Nothing
            cmdOldDBSelect = Nothing
            rdrOld = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Copies USER_TABLE from the old database into the new one in the same steps as
    ''' updateComputerTable. It empties the target and resets USER_TABLE_USER_ID_GEN, then calls
    ''' INSERT_ALL_USER once per old row with its original USER_ID. Last, it raises the generator to
    ''' the highest USER_ID copied.
    ''' </summary>
    Private Sub updateUserTable()
        Dim cmdOldTable As String
        Dim cmdOldDBSelect As FbCommand
        Dim cmdInsertAllUser As String
        Dim cmdNewDBInsert As FbCommand
        Dim prmUserID As FbParameter
        Dim prmUserName As FbParameter
        Dim prmGroupID As FbParameter
        Dim prmUserKey As FbParameter
        Dim prmInternetStatus As FbParameter
        Dim prmBlockInternet As FbParameter
        Dim prmTimerStartTime As FbParameter
        Dim prmTimerPeriod As FbParameter
        Dim prmApplySettingsUserWise As FbParameter
        Dim prmUserDescription As FbParameter
        Dim prmTimeType As FbParameter
        Dim prmScheduleType As FbParameter
        Dim prmInternetStatusString As FbParameter
        Dim prmDeviceLock As FbParameter
        Dim prmLoginCount As FbParameter
        Dim prmLoginDescription As FbParameter


        Dim rdrOld As FbDataReader

        ' Adding a field to the copy means changing four places together: this column list, a new
        ' parameter, its Add call and its assignment in the loop.
        cmdOldTable = "SELECT USER_ID, USER_NAME, GROUP_ID, USER_KEY, ON_INTERNET, " &
                      "BLOCK_INTERNET, TIMER_STARTTIME, TIMER_PERIOD, APPLY_USERWISE_SETTINGS, USER_DESCRIPTION, " &
                      "TIMER_TYPE, SCHEDULE_TYPE, INTERNET_STATUS,DEVICE_LOCK, LOGIN_COUNT, LOGIN_DESCRIPTION  FROM USER_TABLE"
        cmdOldDBSelect = New FbCommand(cmdOldTable, g_ConOld)

        cmdInsertAllUser = "INSERT_ALL_USER"
        cmdNewDBInsert = New FbCommand(cmdInsertAllUser, g_ConNew)
        cmdNewDBInsert.CommandType = CommandType.StoredProcedure

        prmUserID = New FbParameter("@USER_ID", FbDbType.BigInt)
        prmUserName = New FbParameter("@USER_NAME", FbDbType.VarChar, 50)
        prmGroupID = New FbParameter("@GROUP_ID", FbDbType.BigInt)
        prmUserKey = New FbParameter("@USER_KEY", FbDbType.VarChar, 50)
        prmInternetStatus = New FbParameter("@ON_INTERNET", FbDbType.Char)
        prmBlockInternet = New FbParameter("@BLOCK_INTERNET", FbDbType.Char)
        prmTimerStartTime = New FbParameter("@TIMER_STARTTIME", FbDbType.Binary)
        prmTimerPeriod = New FbParameter("@TIMER_PERIOD", FbDbType.Binary)
        prmApplySettingsUserWise = New FbParameter("@APPLY_USERWISE_SETTINGS", FbDbType.Char)
        prmUserDescription = New FbParameter("@USER_DESCRIPTION", FbDbType.VarChar, 100)
        prmTimeType = New FbParameter("@TIMER_TYPE", FbDbType.Char)
        prmScheduleType = New FbParameter("@SCHEDULE_TYPE", FbDbType.VarChar, 255)
        prmInternetStatusString = New FbParameter("@INTERNET_STATUS", FbDbType.VarChar, 50)
        prmDeviceLock = New FbParameter("@DEVICE_LOCK", FbDbType.BigInt)
        prmLoginCount = New FbParameter("@LOGIN_COUNT", FbDbType.BigInt)
        prmLoginDescription = New FbParameter("@LOGIN_DESCRIPTION", FbDbType.VarChar, 100)

        ' Keep this Add order aligned with the input list of INSERT_ALL_USER. The loop assigns
        ' values in a different order, which does not matter, because each value is set on its own
        ' parameter object.
        cmdNewDBInsert.Parameters.Add(prmUserID)
        cmdNewDBInsert.Parameters.Add(prmUserName)
        cmdNewDBInsert.Parameters.Add(prmGroupID)
        cmdNewDBInsert.Parameters.Add(prmUserKey)
        cmdNewDBInsert.Parameters.Add(prmInternetStatus)
        cmdNewDBInsert.Parameters.Add(prmBlockInternet)
        cmdNewDBInsert.Parameters.Add(prmTimerStartTime)
        cmdNewDBInsert.Parameters.Add(prmTimerPeriod)
        cmdNewDBInsert.Parameters.Add(prmApplySettingsUserWise)
        cmdNewDBInsert.Parameters.Add(prmUserDescription)
        cmdNewDBInsert.Parameters.Add(prmTimeType)
        cmdNewDBInsert.Parameters.Add(prmScheduleType)
        cmdNewDBInsert.Parameters.Add(prmInternetStatusString)
        cmdNewDBInsert.Parameters.Add(prmDeviceLock)
        cmdNewDBInsert.Parameters.Add(prmLoginCount)
        cmdNewDBInsert.Parameters.Add(prmLoginDescription)

        Try
            ' Clears the new USER_TABLE before the copy, so running the upgrade again does not
            ' leave duplicate USER_ID rows.
            deleteTable("USER_TABLE", "USER_TABLE_USER_ID_GEN")

            rdrOld = cmdOldDBSelect.ExecuteReader()
            Do While rdrOld.Read
                prmUserID.Value = rdrOld.Item("USER_ID")
                prmGroupID.Value = rdrOld.Item("GROUP_ID")
                prmUserKey.Value = rdrOld.Item("USER_KEY")
                prmUserName.Value = rdrOld.Item("USER_NAME")
                prmInternetStatus.Value = rdrOld.Item("ON_INTERNET")
                prmBlockInternet.Value = rdrOld.Item("BLOCK_INTERNET")
                prmTimerStartTime.Value = rdrOld.Item("TIMER_STARTTIME")
                prmTimerPeriod.Value = rdrOld.Item("TIMER_PERIOD")
                prmApplySettingsUserWise.Value = rdrOld.Item("APPLY_USERWISE_SETTINGS")
                prmUserDescription.Value = rdrOld.Item("USER_DESCRIPTION")
                prmTimeType.Value = rdrOld.Item("TIMER_TYPE")
                prmScheduleType.Value = rdrOld.Item("SCHEDULE_TYPE")
                prmInternetStatusString.Value = rdrOld.Item("INTERNET_STATUS")
                prmDeviceLock.Value = rdrOld.Item("DEVICE_LOCK")
                prmLoginCount.Value = rdrOld.Item("LOGIN_COUNT")
                prmLoginDescription.Value = rdrOld.Item("LOGIN_DESCRIPTION")
                cmdNewDBInsert.ExecuteNonQuery()
            Loop
            rdrOld.Close()
            ' MAX(USER_ID) is read from the old table. That table holds the same IDs that were
            ' just copied, so the new generator ends at the highest copied user ID.
            setMaxID("USER_TABLE", "USER_ID", "USER_TABLE_USER_ID_GEN")
        Catch objException As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            If rdrOld IsNot Nothing Then
                If (Not rdrOld.IsClosed) Then rdrOld.Close()
                rdrOld = Nothing
            End If
            prmUserID = Nothing
            prmGroupID = Nothing
            prmUserKey = Nothing
            prmUserName = Nothing
            prmInternetStatus = Nothing
            prmBlockInternet = Nothing
            prmTimerStartTime = Nothing
            prmTimerPeriod = Nothing
            prmApplySettingsUserWise = Nothing
            prmUserDescription = Nothing
            prmLoginCount = Nothing
            prmLoginDescription = Nothing
            prmTimeType = Nothing
            prmScheduleType = Nothing
            prmInternetStatusString = Nothing
            prmDeviceLock = Nothing

            cmdNewDBInsert = Nothing
            cmdOldDBSelect = Nothing
            rdrOld = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Copies the rows that link computers to users and hold their login status and times.
    ''' COMPUTER_ID and USER_ID pass through unchanged, so each row keeps the same computer and user
    ''' IDs that updateComputerTable and updateUserTable copied. The steps follow the other copy
    ''' routines: clear and reset, one INSERT_ALL_COMPUTER_USER call per old row, then set
    ''' COMPUTER_USER_ID_GEN.
    ''' </summary>
    Private Sub updateComputerUserTable()
        Dim cmdOldTable As String
        Dim cmdOldDBSelect As FbCommand
        Dim cmdInsertAllComputerUser As String
        Dim cmdNewDBInsert As FbCommand
        Dim prmComputerUserID As FbParameter
        Dim prmComputerID As FbParameter
        Dim prmUserID As FbParameter
        Dim prmLoginStatus As FbParameter
        Dim prmLoginTime As FbParameter
        Dim prmLogoffTime As FbParameter

        Dim rdrOld As FbDataReader

        cmdOldTable = "SELECT COMPUTER_USER_ID, COMPUTER_ID, USER_ID, LOGIN_STATUS, LOGIN_TIME, LOGOFF_TIME FROM COMPUTER_USER_TABLE"
        cmdOldDBSelect = New FbCommand(cmdOldTable, g_ConOld)

        cmdInsertAllComputerUser = "INSERT_ALL_COMPUTER_USER"
        cmdNewDBInsert = New FbCommand(cmdInsertAllComputerUser, g_ConNew)
        cmdNewDBInsert.CommandType = CommandType.StoredProcedure

        prmComputerUserID = New FbParameter("@COMPUTER_USER_ID", FbDbType.BigInt)
        prmComputerID = New FbParameter("@COMPUTER_ID", FbDbType.BigInt)
        prmUserID = New FbParameter("@USER_ID", FbDbType.BigInt)
        prmLoginStatus = New FbParameter("@LOGIN_STATUS", FbDbType.Char)
        prmLoginTime = New FbParameter("@LOGIN_TIME", FbDbType.Binary)
        prmLogoffTime = New FbParameter("@LOGOFF_TIME", FbDbType.Binary)

        cmdNewDBInsert.Parameters.Add(prmComputerUserID)
        cmdNewDBInsert.Parameters.Add(prmComputerID)
        cmdNewDBInsert.Parameters.Add(prmUserID)
        cmdNewDBInsert.Parameters.Add(prmLoginStatus)
        cmdNewDBInsert.Parameters.Add(prmLoginTime)
        cmdNewDBInsert.Parameters.Add(prmLogoffTime)

        Try
            ' The generator here is COMPUTER_USER_ID_GEN, which does not repeat the table name the
            ' way the computer and user generators do. The setMaxID call below must use the same
            ' generator name.
            deleteTable("COMPUTER_USER_TABLE", "COMPUTER_USER_ID_GEN")

            rdrOld = cmdOldDBSelect.ExecuteReader()
            Do While rdrOld.Read
                ' LOGIN_TIME and LOGOFF_TIME are passed on as read, including NULL values, which
                ' reach the procedure as NULL.
                prmComputerUserID.Value = rdrOld.Item("COMPUTER_USER_ID")
                prmComputerID.Value = rdrOld.Item("COMPUTER_ID")
                prmUserID.Value = rdrOld.Item("USER_ID")
                prmLoginStatus.Value = rdrOld.Item("LOGIN_STATUS")
                prmLoginTime.Value = rdrOld.Item("LOGIN_TIME")
                prmLogoffTime.Value = rdrOld.Item("LOGOFF_TIME")
                cmdNewDBInsert.ExecuteNonQuery()
            Loop

            rdrOld.Close()
            setMaxID("COMPUTER_USER_TABLE", "COMPUTER_USER_ID", "COMPUTER_USER_ID_GEN")
        Catch objException As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            If rdrOld IsNot Nothing Then
                If (Not rdrOld.IsClosed) Then rdrOld.Close()
                rdrOld = Nothing
            End If
            prmUserID = Nothing
            prmComputerUserID = Nothing
            prmLoginStatus = Nothing
            prmComputerID = Nothing
            prmLoginTime = Nothing
            prmLogoffTime = Nothing
            cmdNewDBInsert = Nothing
            cmdOldDBSelect = Nothing
            rdrOld = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Copies URL categories from the old URL_CATEGORY_TABLE into the new one through
    ''' INSERT_ALL_URL_CATEGORY_TABLE, keeping each CATEGORY_ID. It then moves CATEGORY_ID_GEN to
    ''' the highest copied ID. This routine does not empty the target first; deleteURLcats clears
    ''' that table and resets its generator, so that call has to come first when an empty target is
    ''' needed.
    ''' </summary>
    Private Sub updateURLcategoryTable()
        Dim tmpCatCmd As FbCommand 'read
        Dim catCmd As FbCommand 'write
        Dim cmd As String
        Dim rdr As FbDataReader
        Dim prm1 As FbParameter
        Dim prm2 As FbParameter


        ' The cmd string is reused: first it holds the SELECT for the old database, then the
        ' procedure name for the new one. Each FbCommand keeps the text it was built with.
        cmd = "SELECT CATEGORY_ID,CATEGORY FROM URL_CATEGORY_TABLE"
        tmpCatCmd = New FbCommand(cmd, g_ConOld)

        cmd = "INSERT_ALL_URL_CATEGORY_TABLE"
        catCmd = New FbCommand(cmd, g_ConNew)
        catCmd.CommandType = CommandType.StoredProcedure

        ' prm1 carries the category ID and prm2 the category text, declared as up to 100
        ' characters.
        prm1 = New FbParameter("@CATEGORY_ID", FbDbType.BigInt)
        prm2 = New FbParameter("@CATEGORY", FbDbType.VarChar, 100)

        catCmd.Parameters.Add(prm1)
        catCmd.Parameters.Add(prm2)


        Try
            ' Reads all old rows in one pass. An empty old table skips the loop, and setMaxID then
            ' sets the generator to 0.
            rdr = tmpCatCmd.ExecuteReader

            Do While rdr.Read
                prm1.Value = rdr.Item("CATEGORY_ID")
                prm2.Value = rdr.Item("CATEGORY")
                catCmd.ExecuteNonQuery()
            Loop

            rdr.Close()
            ' Runs only after every category was inserted and the reader was closed. This keeps
            ' the generator in step with the IDs now in the new table.
            setMaxID("URL_CATEGORY_TABLE", "CATEGORY_ID", "CATEGORY_ID_GEN")

        Catch ex As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            ' The reader is closed only if ExecuteReader had returned one and it is still open. A
            ' failure before that point leaves rdr as Nothing.
            If rdr IsNot Nothing Then
                If (Not rdr.IsClosed) Then rdr.Close()
            End If
            rdr = Nothing
            prm1 = Nothing
            prm2 = Nothing
            catCmd = Nothing
            tmpCatCmd = Nothing

        End Try

    End Sub
    ''' <summary>
    ''' Sets a generator in the new database to the largest ID in a table of the old database. Each
    ''' copy routine keeps the old IDs, so after a full copy the old maximum equals the new table's
    ''' maximum. Setting the generator to it makes the next generated ID continue above the copied
    ''' rows.
    ''' </summary>
    Private Sub setMaxID(ByVal strTableName As String, ByVal strIdName As String, ByVal strGeneratorName As String)
        Dim cmd As FbCommand
        Dim strCmd As String
        Dim maxValue As Integer

        Try

            ' Table and column names are concatenated into the SQL text, so callers must pass
            ' exact names as they appear in the old database.
            strCmd = "select max(" + strIdName + ") from " + strTableName
            cmd = New FbCommand(strCmd, g_ConOld)
            ' MAX over an empty table returns NULL, which arrives as DBNull, and that case maps to
            ' 0. For a non-null result, ExecuteScalar runs a second time below, so the query
            ' executes twice.
            If cmd.ExecuteScalar().GetType().ToString = "System.DBNull" Then
                maxValue = 0
            Else
                ' With Option Strict Off, the scalar converts implicitly to Integer. A maximum
                ' above 2,147,483,647 raises an overflow here, which the Catch re-raises.
                maxValue = cmd.ExecuteScalar()
            End If

            cmd = Nothing
            ' Example: if the old table holds IDs 3, 7 and 12, this sends SET GENERATOR with the
            ' value 12. The next increment of that generator then yields 13.
            strCmd = "SET GENERATOR " + strGeneratorName + " TO " + CStr(maxValue)
            cmd = New FbCommand(strCmd, g_ConNew)
            cmd.ExecuteNonQuery()


        Catch objException As Exception
            ' Errors from either the MAX query or the SET GENERATOR statement go to the calling
            ' copy routine, whose own Catch raises them again to its caller.
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            cmd = Nothing
            maxValue = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Empties URL_CATEGORY_TABLE in the new database and resets CATEGORY_ID_GEN to 0. These are
    ''' the same two steps deleteTable performs, but with the names fixed in the code.
    ''' </summary>
    Private Sub deleteURLcats()
        Dim cmd As FbCommand
        Dim strCmd As String

        Try
            strCmd = "DELETE FROM URL_CATEGORY_TABLE"
            cmd = New FbCommand(strCmd, g_ConNew)
            cmd.ExecuteNonQuery()
            ' The reset follows the delete, so the next increment of CATEGORY_ID_GEN returns 1
            ' instead of continuing from the removed rows' numbers.
            strCmd = "SET GENERATOR CATEGORY_ID_GEN TO 0"
            cmd = New FbCommand(strCmd, g_ConNew)
            cmd.ExecuteNonQuery()
        Catch objException As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            cmd = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Empties EXE_CATEGORY_TABLE in the new database and resets EXE_CATEGORY_ID_GEN to 0, in the
    ''' same order as deleteURLcats.
    ''' </summary>
    Private Sub deleteEXEcats()
        Dim cmd As FbCommand
        Dim strCmd As String

        Try
            strCmd = "DELETE FROM EXE_CATEGORY_TABLE"
            cmd = New FbCommand(strCmd, g_ConNew)
            cmd.ExecuteNonQuery()
            strCmd = "SET GENERATOR EXE_CATEGORY_ID_GEN TO 0"
            cmd = New FbCommand(strCmd, g_ConNew)
            cmd.ExecuteNonQuery()
        Catch objException As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            cmd = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Clears a table in the new database and sets its generator back to 0. Each of the computer,
    ''' user and computer-user copies calls this before reading the old rows, so the insert
    ''' procedures write into an empty table.
    ''' </summary>
    Private Sub deleteTable(ByVal strTableName As String, ByVal strTableGen As String)
        Dim cmd As FbCommand
        Dim strCmd As String

        Try
            ' The table name is concatenated into the statement. A wrong name fails in
            ' ExecuteNonQuery, and the Catch re-raises it before the generator is touched.
            strCmd = "DELETE FROM " + strTableName
            cmd = New FbCommand(strCmd, g_ConNew)
            cmd.ExecuteNonQuery()
            'deleted previous data in based tables
            strCmd = "SET GENERATOR " + strTableGen + " TO 0"
            ' Reached only if the DELETE succeeded. A table therefore never has its generator
            ' reset to 0 while its old rows are still in place.
            cmd = New FbCommand(strCmd, g_ConNew)
            cmd.ExecuteNonQuery()
        Catch objException As Exception
            ' Passes the failure up as a VB error. The calling copy routine then skips its reading
            ' loop and raises the error again from its own Catch.
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            cmd = Nothing
        End Try
    End Sub
End Class
