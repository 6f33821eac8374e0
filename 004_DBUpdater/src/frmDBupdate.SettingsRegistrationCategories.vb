Imports FirebirdSql.Data.FirebirdClient

Partial Public Class frmDBupdate
    Inherits System.Windows.Forms.Form

#Region " Methods for Validating folders and Enabling operators Completion "

    ''' <summary>
    ''' Maps "0" to "1" and "1" to "0" and returns any other value unchanged, so "x" comes back as
    ''' "x". In Visual Basic string comparison, Nothing compares like an empty string, so Nothing
    ''' matches neither branch and is returned as Nothing.
    ''' </summary>
    Private Function getInverseString(ByVal strVal As String) As String
        Try
            If strVal = "0" Then
                strVal = "1"
            ElseIf strVal = "1" Then
                strVal = "0"
            End If
        Catch ex As Exception
            ' Nothing in the comparison above is expected to throw. The handler still re-raises
            ' the error with the same number, source and description, so the caller sees the
            ' failure instead of a default value.
            Err.Raise(Err.Number, Err.Source, Err.Description)
        End Try
        Return strVal
    End Function

    ''' <summary>
    ''' Flips a single "0" or "1" character in place. strVal is ByRef, so the caller's variable
    ''' receives the rebuilt string. Example: strVal "0110" with intIndex 2 reads "1", removes it to
    ''' get "010", then inserts "0" at 2, giving "0100". A character other than "0" or "1" is
    ''' removed and put back unchanged.
    ''' </summary>
    Private Sub replaceCharByInverse(ByRef strVal As String, ByVal intIndex As Integer)
        Dim strcomparison As String
        Try
            ' Chars throws for an index below zero or at or past the length, including any index
            ' on an empty string. That error reaches the caller through the re-raise below, and
            ' strVal is left unchanged.
            strcomparison = strVal.Chars(intIndex).ToString
            ' Remove and Insert must use the same index so the new character lands exactly where
            ' the old one was and the length stays the same.
            strVal = strVal.Remove(intIndex, 1)
            strVal = strVal.Insert(intIndex, getInverseString(strcomparison))
        Catch ex As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
        End Try
    End Sub

#End Region

#Region " Methods for operator group management "

    ''' <summary>
    ''' Refills the new OPERATOR_GROUP_TABLE from the old database in one pass. The insert procedure
    ''' and its four parameters are built once, the source query is chosen by mode and old version,
    ''' and deleteTable is called for the target table. Each old row is then streamed into the
    ''' procedure, and setMaxID is called last. USER_GROUP_ID is only read and assigned when
    ''' blnUserMode is true; otherwise its parameter is added but never given a value.
    ''' </summary>
    Private Sub updateOperatorGroupTable(Optional ByVal blnUserMode As Boolean = False)
        Dim objCmdRead As FbCommand, objCmdInsert As FbCommand
        Dim objDataRead As FbDataReader = Nothing
        Dim parOperationId As FbParameter, parOperatorID As FbParameter, parGroupID As FbParameter
        Dim parUserGroupID As FbParameter
        Dim strCommand As String = "", strTable As String
        'Prepare the insert command
        objCmdInsert = New FbCommand("INSERT_ALL_OPERATOR_GROUP_TABLE", g_ConNew)
        ' As a stored procedure command, FbCommand passes the parameters in the order they are
        ' added to the collection. The four Add calls below must therefore follow the procedure's
        ' declared inputs.
        objCmdInsert.CommandType = CommandType.StoredProcedure
        parOperationId = New FbParameter("@OPERATIONS_ID", FbDbType.Integer)
        parOperatorID = New FbParameter("@OPERATOR_ID", FbDbType.Integer)
        parGroupID = New FbParameter("@GROUP_ID", FbDbType.Integer)
        parUserGroupID = New FbParameter("@USER_GROUP_ID", FbDbType.Integer)
        objCmdInsert.Parameters.Add(parOperationId)
        objCmdInsert.Parameters.Add(parOperatorID)
        objCmdInsert.Parameters.Add(parGroupID)
        objCmdInsert.Parameters.Add(parUserGroupID)
        Try
            ' User mode reads the extra USER_GROUP_ID column, and the read loop below only touches
            ' that column under the same flag. The flag has to stay consistent between the SELECT
            ' and the loop, or Item would fail on a missing column.
            If blnUserMode Then
                strCommand = "SELECT OPERATIONS_ID,OPERATOR_ID,GROUP_ID, USER_GROUP_ID FROM "
                strTable = "OPERATOR_GROUP_TABLE"
            Else
                strCommand = "SELECT OPERATIONS_ID,OPERATOR_ID,GROUP_ID FROM "
                ' This is a string comparison, not a numeric one. For example, "2.9" sorts before
                ' "3.0" and reads USER_GROUP_TABLE, while "3.0" or "3.1" reads
                ' OPERATOR_GROUP_TABLE. Older databases keep the same three columns under the
                ' other table name.
                If g_strOldVersion < "3.0" Then
                    strTable = "USER_GROUP_TABLE"
                Else
                    strTable = "OPERATOR_GROUP_TABLE"
                End If
            End If
            ' strTable is kept separately from the command text because it is also passed to
            ' setMaxID after the copy. That means the source table name, which may be
            ' USER_GROUP_TABLE, is the one handed over with OPERATIONS_ID.
            strCommand &= strTable
            'Delete the data of the new operator_group_table
            deleteTable("OPERATOR_GROUP_TABLE", "OPERATOR_GROUP_OPERATION_ID_GEN")

            'Prepare the read command of the old database
            objCmdRead = New FbCommand(strCommand, g_ConOld)

            ' The reader runs on g_ConOld while the inserts run on g_ConNew. The reader can
            ' therefore stay open for the whole loop without clashing with the insert command.
            objDataRead = objCmdRead.ExecuteReader

            While objDataRead.Read
                ' Original OPERATIONS_ID values are passed through, not regenerated. This is why
                ' the target table is handled by deleteTable before the loop and the generator is
                ' handed to setMaxID after it.
                parOperationId.Value = objDataRead.Item("OPERATIONS_ID")
                parOperatorID.Value = objDataRead.Item("OPERATOR_ID")
                parGroupID.Value = objDataRead.Item("GROUP_ID")
                If blnUserMode Then
                    parUserGroupID.Value = objDataRead.Item("USER_GROUP_ID")
                End If
                ' The same command and parameter objects are reused for every row; only their
                ' Values change. An empty source table means no insert is ever executed.
                objCmdInsert.ExecuteNonQuery()
            End While
            ' Closing and clearing the reader on the success path keeps the Finally block from
            ' closing it a second time.
            objDataRead.Close()
            objDataRead = Nothing

            'update the generator value
            setMaxID(strTable, "OPERATIONS_ID", "OPERATOR_GROUP_OPERATION_ID_GEN")
        Catch ex As Exception
            ' Any failure, whether in the delete, the read, an insert or setMaxID, is re-raised
            ' with its original number, source and description. Rows already inserted before the
            ' failure are not undone here.
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            ' This reaches an open reader only when an exception left the loop early. It closes
            ' the reader so the old connection is not left with an active cursor.
            If Not objDataRead Is Nothing Then
                If Not objDataRead.IsClosed Then objDataRead.Close()
                objDataRead = Nothing
            End If
            parOperationId = Nothing
            parOperatorID = Nothing
            parGroupID = Nothing
            objCmdInsert = Nothing
            objCmdRead = Nothing
        End Try
    End Sub

#End Region

#Region " Methods for settings table management "

    ''' <summary>
    ''' Copies the settings row with SETTINGS_ID 1 from the old database into the new one through an
    ''' update procedure. Non-user mode moves four values through UPDATE_SETTINGS. User mode also
    ''' moves BC_MODE, BC_SERVERMODE and ADDTOGROUP_USER and calls UPDATE_SETTINGS_USER. If the old
    ''' table has no row with SETTINGS_ID 1, the loop never runs and the new settings are not
    ''' touched.
    ''' </summary>
    Private Sub updateSettingsTable(Optional ByVal blnUserMode As Boolean = False)
        Dim parAddToGroup As FbParameter, parClientPort As FbParameter, parConsolePort As FbParameter
        Dim parEnablePWd As FbParameter, parBCMode As FbParameter, parBCServerMode As FbParameter
        Dim objCmdRead As FbCommand, objCmdInsert As FbCommand
        Dim parAddToGroupUser As FbParameter
        Dim objDataRead As FbDataReader = Nothing
        Dim strCommand As String
        ' The column list chosen here must match the parameters added below for the same mode.
        ' Each extra column read in user mode has a matching seventh-parameter path.
        If blnUserMode Then
            strCommand = "SELECT ADDTOGROUP, CLIENT_PORT, CONSOLE_PORT, ENABLE_PASSWORD, BC_MODE, BC_SERVERMODE, ADDTOGROUP_USER FROM SETTINGS_TABLE WHERE SETTINGS_ID=1"
        Else
            strCommand = "SELECT ADDTOGROUP, CLIENT_PORT, CONSOLE_PORT, ENABLE_PASSWORD FROM SETTINGS_TABLE WHERE SETTINGS_ID=1"
        End If
        objCmdRead = New FbCommand(strCommand, g_ConOld)

        parAddToGroup = New FbParameter("@ADDTOGROUP", FbDbType.Integer)
        parClientPort = New FbParameter("@CLIENT_PORT", FbDbType.Integer)
        parConsolePort = New FbParameter("@CONSOLE_PORT", FbDbType.Integer)
        ' ENABLE_PASSWORD and the two BC_ flags are sent as SmallInt, while the group and port
        ' values are sent as Integer. These types must match the procedure's inputs.
        parEnablePWd = New FbParameter("@ENABLE_PASSWORD", FbDbType.SmallInt)
        ' The BC_ parameters and parAddToGroupUser are created in both modes but only added to the
        ' command in user mode. In non-user mode they are never sent.
        parBCMode = New FbParameter("@BC_MODE", FbDbType.SmallInt)
        parBCServerMode = New FbParameter("@BC_SERVERMODE", FbDbType.SmallInt)
        parAddToGroupUser = New FbParameter("@ADDTOGROUP_USER", FbDbType.Integer)
        Try
            If blnUserMode Then
                objCmdInsert = New FbCommand("UPDATE_SETTINGS_USER", g_ConNew)
                objCmdInsert.CommandType = CommandType.StoredProcedure
                ' The add order is the order the values are passed to UPDATE_SETTINGS_USER:
                ' ADDTOGROUP, CLIENT_PORT, CONSOLE_PORT, ENABLE_PASSWORD, BC_MODE, BC_SERVERMODE,
                ' ADDTOGROUP_USER.
                objCmdInsert.Parameters.Add(parAddToGroup)
                objCmdInsert.Parameters.Add(parClientPort)
                objCmdInsert.Parameters.Add(parConsolePort)
                objCmdInsert.Parameters.Add(parEnablePWd)
                objCmdInsert.Parameters.Add(parBCMode)
                objCmdInsert.Parameters.Add(parBCServerMode)
                objCmdInsert.Parameters.Add(parAddToGroupUser)
            Else
                objCmdInsert = New FbCommand("UPDATE_SETTINGS", g_ConNew)
                objCmdInsert.CommandType = CommandType.StoredProcedure
                ' UPDATE_SETTINGS receives only the first four values, in the same order as the
                ' user-mode call.
                objCmdInsert.Parameters.Add(parAddToGroup)
                objCmdInsert.Parameters.Add(parClientPort)
                objCmdInsert.Parameters.Add(parConsolePort)
                objCmdInsert.Parameters.Add(parEnablePWd)
            End If

            objDataRead = objCmdRead.ExecuteReader
            While objDataRead.Read
                parAddToGroup.Value = objDataRead.Item("ADDTOGROUP")
                parClientPort.Value = objDataRead.Item("CLIENT_PORT")
                parConsolePort.Value = objDataRead.Item("CONSOLE_PORT")
                parEnablePWd.Value = objDataRead.Item("ENABLE_PASSWORD")
                If blnUserMode Then
                    parBCMode.Value = objDataRead.Item("BC_MODE")
                    parBCServerMode.Value = objDataRead.Item("BC_SERVERMODE")
                    parAddToGroupUser.Value = objDataRead.Item("ADDTOGROUP_USER")
                End If
                ' The procedure is called once for each row returned. With the SETTINGS_ID filter,
                ' that is normally one call per upgrade.
                objCmdInsert.ExecuteNonQuery()
            End While
            objDataRead.Close()
            objDataRead = Nothing
        Catch ex As Exception
            ' A failed read or update is re-raised unchanged to the caller after the reader is
            ' closed in Finally.
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            If Not objDataRead Is Nothing Then
                If Not objDataRead.IsClosed Then objDataRead.Close()
                objDataRead = Nothing
            End If
            parAddToGroup = Nothing
            parClientPort = Nothing
            parConsolePort = Nothing
            parEnablePWd = Nothing
            objCmdInsert = Nothing
            objCmdRead = Nothing
        End Try
    End Sub

#End Region

#Region " Methods for server table management "

    ''' <summary>
    ''' Pushes the ports from every SERVER_TABLE row of the old database into UPDATE_SERVER on the
    ''' new one. The query has no WHERE or ORDER BY, so several rows produce several calls in an
    ''' unspecified order. An empty table produces no call at all.
    ''' </summary>
    Private Sub updateServerTable()
        Dim parClientPort As FbParameter, parConsolePort As FbParameter
        Dim objCmdRead As FbCommand, objCmdInsert As FbCommand
        Dim objDataRead As FbDataReader = Nothing
        Dim strCommand As String = "SELECT CLIENT_PORT,CONSOLE_PORT FROM SERVER_TABLE"
        objCmdRead = New FbCommand(strCommand, g_ConOld)
        objCmdInsert = New FbCommand("UPDATE_SERVER", g_ConNew)
        objCmdInsert.CommandType = CommandType.StoredProcedure

        parClientPort = New FbParameter("@CLIENT_PORT", FbDbType.Integer)
        parConsolePort = New FbParameter("@CONSOLE_PORT", FbDbType.Integer)
        ' CLIENT_PORT is added before CONSOLE_PORT, which is the order the procedure receives
        ' them.
        objCmdInsert.Parameters.Add(parClientPort)
        objCmdInsert.Parameters.Add(parConsolePort)
        Try
            objDataRead = objCmdRead.ExecuteReader
            While objDataRead.Read
                parClientPort.Value = objDataRead.Item("CLIENT_PORT")
                parConsolePort.Value = objDataRead.Item("CONSOLE_PORT")
                ' One procedure call is made per old row, reusing the same two parameter objects.
                objCmdInsert.ExecuteNonQuery()
            End While
            objDataRead.Close()
            objDataRead = Nothing
        Catch ex As Exception
            ' The error is re-raised with its original details; the reader is closed in Finally
            ' first.
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            If Not objDataRead Is Nothing Then
                If Not objDataRead.IsClosed Then objDataRead.Close()
                objDataRead = Nothing
            End If
            parClientPort = Nothing
            parConsolePort = Nothing
            objCmdInsert = Nothing
            objCmdRead = Nothing
        End Try
    End Sub

#End Region

#Region " Methods for Registration Table management "

    '"About the Prev. reg. data management"
    '   In previous program version (3.0 and below) the data stored in a table called PREVIOUS_REGISTRATION_TABLE
    '   had multiple references to the information entered in the REGISTRATION_TABLE as it contained duplicate entries
    '   of the ACTIVATION_CODE field (Activation code) of the record that was entered.
    '   This method has removed and the reason is mentioned next
    ' 
    '   The installation program deletes the entry for the Activation code from the file stored in the documents and settings
    '   directory and additionally the key information stored in the registry. As a result if an updation is done, where the
    '   installation program is forced to remove the older version, all reg. data is erased and can lead to problems in the case
    '   of a scenario mentioned below.

    'Step 1: Install version 3.0
    'Step 2: Disable system from internet thereby getting a code from the vendor's site to enter as an activation key
    'Step 3: Install version "(version to be used to test this tool with)"
    'Step 4: In the installer you choose automatic update thereby the main files are overwritten.
    'Result: If we had duplicate entries, then we would lose the earlier activation code entered in step 2

    '           We eliminated duplicate entries of Activation code in version 3.1 and hence the new code would work fine.

    '       Now you have activated the registration process, try the same as above with the only change being you choose
    '       the type of installation as custom. Assuming all other setting remain the same, it will force the un-installation
    '       of the older package and the registration and all other information will be lost. In version 3.0 or below the system
    '       will need to be re-registered. In such a situation the usage of the PREVIOUS_REGISTRATION_TABLE is used to
    '       determine if the system was registered or not and as stated the earlier info would be lost and this is wrong!

    '       In version 3.1 this information is therefore encrypted in the PREVIOUS_REGISTRATION_Table (as a different file
    '       & encryption procedure is used it is important that back compatibility is maintained!). At any point if any
    '       tampering in the registration table is identified a reg. data entry cannot be made by the user as the
    '       PREVIOUS_REGISTRATION_TABLE would have an entry.

    '       Also this table is encrypted so a field with a combination of the ACTIVATION_CODE and the PREVIOUS_REGISTRATION_TABLE
    '       data makes today (3.1) a system as we can use this information on subsequent registration to see if an existing
    '       registration entry is not tampered with. Note since the tampering could take place on this during the un-install
    '       process this procedure was only handled from version 3.1. A later changes to combine this procedure with the upgrade
    '       procedure would make the check more robust but then new code would be needed.

    Private Sub updatePrevRegTable()
        ' Copies every REG_CODE from the old PREVIOUS_REGISTRATION_TABLE into
        ' INSERT_ALL_PREV_REG_TABLE exactly as stored, with no transformation.
        Dim objCmdRead As FbCommand, objCmdInsert As FbCommand
        Dim objDataRead As FbDataReader = Nothing
        Dim parRegCode As FbParameter
        Dim strCommand As String = "SELECT REG_CODE_ID,REG_CODE FROM PREVIOUS_REGISTRATION_TABLE"
        objCmdRead = New FbCommand(strCommand, g_ConOld)
        objCmdInsert = New FbCommand("INSERT_ALL_PREV_REG_TABLE", g_ConNew)
        objCmdInsert.CommandType = CommandType.StoredProcedure
        ' The parameter is declared as VarChar with size 256, so the procedure receives values of
        ' up to that length.
        parRegCode = New FbParameter("@REG_CODE", FbDbType.VarChar, 256)
        objCmdInsert.Parameters.Add(parRegCode)
        Try
            objDataRead = objCmdRead.ExecuteReader
            While objDataRead.Read
                ' The raw column value, including a DBNull, is handed straight to the parameter.
                parRegCode.Value = objDataRead.Item("REG_CODE")
                objCmdInsert.ExecuteNonQuery()
            End While
            objDataRead.Close()
            objDataRead = Nothing
        Catch ex As Exception
            ' A failure partway through leaves the earlier rows inserted and re-raises the error
            ' to the caller.
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            If Not objDataRead Is Nothing Then
                If Not objDataRead.IsClosed Then objDataRead.Close()
                objDataRead = Nothing
            End If
            parRegCode = Nothing
            objCmdInsert = Nothing
            objCmdRead = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Same copy as updatePrevRegTable, except that each REG_CODE goes through EncryptString before
    ''' the insert. Only the encrypted text reaches the new table.
    ''' </summary>
    Private Sub updatePrevRegTable2()
        Dim objCmdRead As FbCommand, objCmdInsert As FbCommand
        Dim objDataRead As FbDataReader = Nothing
        Dim parRegCode As FbParameter
        Dim strRegCode As String
        Dim strCommand As String = "SELECT REG_CODE_ID,REG_CODE FROM PREVIOUS_REGISTRATION_TABLE"
        objCmdRead = New FbCommand(strCommand, g_ConOld)
        objCmdInsert = New FbCommand("INSERT_ALL_PREV_REG_TABLE", g_ConNew)
        objCmdInsert.CommandType = CommandType.StoredProcedure
        parRegCode = New FbParameter("@REG_CODE", FbDbType.VarChar, 256)
        objCmdInsert.Parameters.Add(parRegCode)
        Try
            objDataRead = objCmdRead.ExecuteReader
            While objDataRead.Read
                ' ToString turns a DBNull into an empty string instead of failing, so every row,
                ' null or not, reaches EncryptString.
                strRegCode = objDataRead.Item("REG_CODE").ToString
                ' Encryption happens on the client per row. The result is assigned to the same
                ' 256-wide VarChar parameter, so the encrypted text has to fit within it.
                parRegCode.Value = EncryptString(strRegCode)
                objCmdInsert.ExecuteNonQuery()
            End While
            objDataRead.Close()
            objDataRead = Nothing
        Catch ex As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            If Not objDataRead Is Nothing Then
                If Not objDataRead.IsClosed Then objDataRead.Close()
                objDataRead = Nothing
            End If
            parRegCode = Nothing
            objCmdInsert = Nothing
            objCmdRead = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Moves every REGISTRATION_TABLE row from the old database into UPDATE_REGISTRATION_DETAILS on
    ''' the new one, one procedure call per row. STOP_DATE travels as a timestamp, and every other
    ''' field travels as VarChar text.
    ''' </summary>
    Private Sub updateRegTable(Optional ByVal blnRequireUpdate As Boolean = False)
        Dim objCmdRead As FbCommand, objCmdInsert As FbCommand
        Dim objDataRead As FbDataReader = Nothing
        Dim parOrganization As FbParameter, parNoOfLicences As FbParameter, parActivationCode As FbParameter
        Dim parLastAccessed As FbParameter, parDate As FbParameter, parDaysMore As FbParameter
        Dim strCommand As String = "SELECT ORGANIZATION,NO_OF_LICENCES,ACTIVATION_CODE, LAST_ACCESSED, STOP_DATE, DAYS_MORE FROM REGISTRATION_TABLE"
        objCmdRead = New FbCommand(strCommand, g_ConOld)
        objCmdInsert = New FbCommand("UPDATE_REGISTRATION_DETAILS", g_ConNew)
        objCmdInsert.CommandType = CommandType.StoredProcedure


        parOrganization = New FbParameter("@ORGANIZATION", FbDbType.VarChar, 100)
        ' NO_OF_LICENCES and DAYS_MORE are sent as VarChar with size 100, not as numbers. Whatever
        ' the old column holds is passed on as text.
        parNoOfLicences = New FbParameter("@NO_OF_LICENCES", FbDbType.VarChar, 100)
        parActivationCode = New FbParameter("@ACTIVATION_CODE", FbDbType.VarChar, 256)
        parLastAccessed = New FbParameter("@LAST_ACCESSED", FbDbType.VarChar, 100)
        ' STOP_DATE is the only typed date value. Its reader value is passed through directly, so
        ' a DBNull stays null.
        parDate = New FbParameter("@STOP_DATE", FbDbType.TimeStamp)
        parDaysMore = New FbParameter("@DAYS_MORE", FbDbType.VarChar, 100)

        ' The add order puts STOP_DATE second, after ORGANIZATION, which differs from the SELECT
        ' column order. Values are passed in the order they are added, so this sequence must match
        ' the procedure's inputs, not the query.
        objCmdInsert.Parameters.Add(parOrganization)
        objCmdInsert.Parameters.Add(parDate)
        objCmdInsert.Parameters.Add(parNoOfLicences)
        objCmdInsert.Parameters.Add(parActivationCode)
        objCmdInsert.Parameters.Add(parLastAccessed)
        objCmdInsert.Parameters.Add(parDaysMore)
        Try
            objDataRead = objCmdRead.ExecuteReader
            While objDataRead.Read
                parOrganization.Value = objDataRead.Item("ORGANIZATION")
                parNoOfLicences.Value = objDataRead.Item("NO_OF_LICENCES")
                parActivationCode.Value = objDataRead.Item("ACTIVATION_CODE")
                parLastAccessed.Value = objDataRead.Item("LAST_ACCESSED")
                parDate.Value = objDataRead.Item("STOP_DATE")
                parDaysMore.Value = objDataRead.Item("DAYS_MORE")
                ' Each old row results in one update call. An empty old table leaves the new
                ' registration data as it was.
                objCmdInsert.ExecuteNonQuery()
            End While
            objDataRead.Close()
            objDataRead = Nothing
        Catch ex As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            If Not objDataRead Is Nothing Then
                If Not objDataRead.IsClosed Then objDataRead.Close()
                objDataRead = Nothing
            End If
            ' Finally clears the parameter Values rather than the parameter references. This works
            ' because all six parameters are always created before the Try block.
            parOrganization.Value = Nothing
            parNoOfLicences.Value = Nothing
            parActivationCode.Value = Nothing
            parLastAccessed.Value = Nothing
            parDate.Value = Nothing
            parDaysMore.Value = Nothing
            objCmdInsert = Nothing
            objCmdRead = Nothing
        End Try
    End Sub

#End Region

#Region " Methods for category management "

    ''' <summary>
    ''' Ensures an EXE category exists in the new database and then recopies all programs into it.
    ''' The default category is checked with type 1. If it is missing, "General" is added and the
    ''' returned ID is used; otherwise ID 1 is assumed. Only when that ID is above zero is EXE_TABLE
    ''' handed to deleteTable and refilled from getExes, with every row put in that one category.
    ''' setMaxID is called for EXE_TABLE in every case that reaches it.
    ''' </summary>
    Private Sub ExeCategoryManagement()
        Dim intId As Integer
        Dim objExes As FbDataReader = Nothing
        Dim strDefaultCategory As String = "General"
        Try
            If Not defaultCategoryExists(1) Then
                ' Example: if addEXECategory returns 4, every copied program is inserted with
                ' category 4. If it returns 0, the copy is skipped.
                intId = addEXECategory(strDefaultCategory)
            Else
                ' The existing default category is taken to have ID 1; the ID is not looked up.
                intId = 1
            End If
            If intId > 0 Then 'Successfully added the category
                deleteTable("EXE_TABLE", "EXE_TABLE_EXE_ID_GEN")
                'Prepare the read command of the old database
                objExes = getExes()
                While objExes.Read
                    ' Each row's EXE_ID is passed through so IDs are kept. A DBNull in EXE or
                    ' EXEDESC makes the CType to String throw, which aborts the loop and is
                    ' re-raised. Programs inserted before that point remain.
                    insertEXE(CType(objExes.Item("EXE_ID"), Integer), CType(objExes.Item("EXE"), String), CType(objExes.Item("EXEDESC"), String), intId)
                End While
                objExes.Close()
                objExes = Nothing
            End If
            ' This runs even when intId is zero or below and nothing was copied.
            setMaxID("EXE_TABLE", "EXE_ID", "EXE_TABLE_EXE_ID_GEN")
        Catch ex As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            ' This closes the reader from getExes if an insert failed while the loop was still
            ' reading.
            If Not objExes Is Nothing Then
                If Not objExes.IsClosed Then objExes.Close()
                objExes = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Does the same job as ExeCategoryManagement for URLs. It checks the default URL category with
    ''' type 0, adds "General" through addCategory when it is missing, and otherwise uses ID 1. It
    ''' then recopies every old URL into that category and calls setMaxID for URL_TABLE.
    ''' </summary>
    Private Sub URLcategoryManagement()
        Dim intId As Integer, strDefaultCategory As String
        Dim objURL As FbDataReader = Nothing
        Try
            If Not defaultCategoryExists(0) Then
                strDefaultCategory = "General"
                intId = addCategory(strDefaultCategory)
            Else
                intId = 1
            End If
            ' A returned ID of zero or below skips both the delete and the copy, leaving the new
            ' URL_TABLE as it was.
            If intId > 0 Then 'Successfully added the category
                deleteTable("URL_TABLE", "URL_TABLE_URL_ID_GEN")
                'Prepare the read command of the old database
                objURL = getURLs()
                While objURL.Read
                    ' URL_ID values are kept from the old database. A DBNull URL fails the CType
                    ' to String and stops the copy.
                    insertURL(CType(objURL.Item("URL_ID"), Integer), CType(objURL.Item("URL"), String), intId)
                End While
                objURL.Close()
            End If
            ' The reference is dropped on every path, including when no reader was opened. After
            ' this point the Finally block only finds a reader if an exception occurred first.
            objURL = Nothing
            setMaxID("URL_TABLE", "URL_ID", "URL_TABLE_URL_ID_GEN")
        Catch ex As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            If Not objURL Is Nothing Then
                If Not objURL.IsClosed Then objURL.Close()
                objURL = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Asks the new database whether a default category exists, using DEFAULTURLCATEGORYEXISTS for
    ''' 0 and DEFAULTEXECATEGORYEXISTS for 1. Only a scalar result of exactly 1 counts as existing,
    ''' so 0 or 2 both return False.
    ''' </summary>
    Private Function defaultCategoryExists(ByVal intCatType As Int16) As Boolean
        Dim objCmdDefaultCatExists As FbCommand = Nothing
        Dim blnDefaultExists As Boolean = False
        If intCatType = 0 Then 'URL category
            objCmdDefaultCatExists = New FbCommand("DEFAULTURLCATEGORYEXISTS", g_ConNew)
        ElseIf intCatType = 1 Then
            objCmdDefaultCatExists = New FbCommand("DEFAULTEXECATEGORYEXISTS", g_ConNew) 'EXE
        End If

        Try
            objCmdDefaultCatExists.CommandType = CommandType.StoredProcedure
            ' ExecuteScalar reads the first column of the first result row. CType converts it to
            ' Integer, so the procedure must return a value convertible to a number.
            Dim intVal As Integer = CType(objCmdDefaultCatExists.ExecuteScalar, Integer)
            If intVal = 1 Then
                blnDefaultExists = True
            End If
        Catch ex As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            objCmdDefaultCatExists = Nothing
        End Try
        Return blnDefaultExists
    End Function

    ''' <summary>
    ''' Counts URL rows in the old database, not the new one. COUNT over URL_ID skips rows whose
    ''' URL_ID is null. An empty table returns 0.
    ''' </summary>
    Private Function getURLcount() As Integer
        Dim strCommand As String, objCmdCount As FbCommand
        Dim intCount As Integer
        strCommand = "select count(URL_ID) from URL_TABLE"
        objCmdCount = New FbCommand(strCommand, g_ConOld)

        Try
            intCount = CType(objCmdCount.ExecuteScalar, Integer)
        Catch ex As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            objCmdCount = Nothing
            strCommand = Nothing
        End Try

        Return intCount
    End Function

    ''' <summary>
    ''' Returns an open reader over all old URLs. Ownership passes to the caller, who must read it
    ''' to the end and close it, as URLcategoryManagement does. Dropping the command reference here
    ''' does not close the reader.
    ''' </summary>
    Private Function getURLs() As FbDataReader
        Dim strCommand As String = "SELECT URL_ID, URL FROM URL_TABLE"
        Dim objCmdRead As FbCommand, objDataRead As FbDataReader = Nothing

        objCmdRead = New FbCommand(strCommand, g_ConOld)
        Try
            objDataRead = objCmdRead.ExecuteReader
        Catch ex As Exception
            ' Err.Raise throws, so a failed query never reaches the Return line with Nothing.
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            objCmdRead = Nothing
            strCommand = Nothing
        End Try

        Return objDataRead
    End Function

    ''' <summary>
    ''' Creates a URL category in the new database and returns the ID that ADD_URL_CATEGORY writes
    ''' to its RET_VAL output parameter. Callers treat a value above zero as success.
    ''' </summary>
    Public Function addCategory(ByVal strCategory As String) As Integer
        Dim objCmdAddCat As New FbCommand("ADD_URL_CATEGORY", g_ConNew)

        Dim parCategory As FbParameter
        Dim parRetVal As FbParameter
        Dim intID As Integer
        objCmdAddCat.CommandType = CommandType.StoredProcedure
        parCategory = New FbParameter("@CATEGORY", FbDbType.VarChar, 100)
        parRetVal = New FbParameter("@RET_VAL", FbDbType.Integer)
        ' Marking RET_VAL as Output lets the procedure fill it in. It is read back only after
        ' ExecuteNonQuery has completed.
        parRetVal.Direction = ParameterDirection.Output
        objCmdAddCat.Parameters.Add(parCategory)
        objCmdAddCat.Parameters.Add(parRetVal)

        Try
            parCategory.Value = strCategory
            objCmdAddCat.ExecuteNonQuery()
            ' CInt converts the output value. If the call fails, the re-raise exits before Return,
            ' so 0 is never returned for a failed call.
            intID = CInt(parRetVal.Value)
        Catch ex As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            objCmdAddCat = Nothing
            parCategory = Nothing
            parRetVal = Nothing
        End Try
        Return intID
    End Function

    Public Function addEXECategory(ByVal strCategory As String) As Integer
        Dim objCmdAddCat As New FbCommand("ADD_EXE_CATEGORY", g_ConNew)

        Dim parCategory As FbParameter
        Dim parRetVal As FbParameter
        Dim intID As Integer
        objCmdAddCat.CommandType = CommandType.StoredProcedure
        parCategory = New FbParameter("@EXE_CATEGORY", FbDbType.VarChar, 100)
        parRetVal = New FbParameter("@RET_VAL", FbDbType.Integer)
        parRetVal.Direction = ParameterDirection.Output
        objCmdAddCat.Parameters.Add(parCategory)
        objCmdAddCat.Parameters.Add(parRetVal)

        Try
            parCategory.Value = strCategory
            objCmdAddCat.ExecuteNonQuery()
            ' The returned ID is taken only from the output parameter after the procedure runs,
            ' with the same above-zero success rule the caller applies.
            intID = CInt(parRetVal.Value)
        Catch ex As Exception
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            objCmdAddCat = Nothing
            parCategory = Nothing
            parRetVal = Nothing
        End Try
        Return intID
    End Function

#End Region

End Class
