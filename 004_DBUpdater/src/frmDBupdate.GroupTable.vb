#Region "Imports"

Imports FirebirdSql.Data.FirebirdClient

#End Region

Partial Public Class frmDBupdate
    Inherits System.Windows.Forms.Form

#Region "Funtion to Update Group Table Details"

    'DESCRIPTION	:This function is used to update the Group Details

    Private Sub UpdateGroupTable(Optional ByVal blnUserMode As Boolean = False)
        'Group Details
        Dim rdrGroup As FbDataReader = Nothing
        ' One FbParameter object is kept per group column and added to gNewComnd below, so
        ' assigning its Value once per reader row feeds the insert. A parameter can belong to one
        ' command only, so gUdgComnd holds copies that take this row's values before it runs. The
        ' two follow-up UPDATE commands also read their values back from these same objects.
        Dim fbParamGroupID, fbParamGroupKey, fbParamGroupName As FbParameter
        Dim fbParamBlockInternet As FbParameter
        Dim fbParamTimerStartTime, fbParamTimerPeriod As FbParameter
        Dim fbParamApplyGroupwiseSettings As FbParameter
        Dim fbParamBlankScreen As FbParameter
        Dim fbParamOwnerID, fbParamParentID As FbParameter
        Dim fbParamGroupTime As FbParameter
        Dim fbParamPrevScheduleType As FbParameter
        Dim fbParamAppBlockerMsg As FbParameter
        Dim fbParamOnInternet As FbParameter
        Dim fbParamScheduleType As FbParameter
        Dim fbParamTimerType As FbParameter
        Dim fbParamRunAtStartup As FbParameter
        Dim fbParamShowSystemTray As FbParameter
        Dim fbParamSetInternetOn As FbParameter
        Dim fbParamProtectClient As FbParameter
        Dim fbParamClientPassword As FbParameter
        Dim fbParamEnableAppBlocker As FbParameter
        Dim fbParamBlockedURLMsg As FbParameter
        Dim fbParamDeviceLock As FbParameter
        Dim fbParamEnableUrlFilter As FbParameter
        Dim fbParamEnableAppFilter As FbParameter
        Dim fbParamEnableAppSch As FbParameter
        Dim fbParamBlockDownloads As FbParameter
        Dim fbParamAudioDownloads As FbParameter
        Dim fbParamVideoDownloads As FbParameter
        Dim fbParamAlwaysBlockPort As FbParameter
        Dim fbParamDisableStyleFilter As FbParameter
        Dim fbParamDisableAppMsg As FbParameter
        Dim fbParamDisableURLMsg As FbParameter
        Dim fbParamEnableShutdownSchedule As FbParameter
        Dim fbParamShutdownMsg As FbParameter
        Dim fbParamShutdownTimer As FbParameter
        Dim fbParamDisplayURL As FbParameter
        Dim fbParamAvoid_Image_Filter As FbParameter
        ' gComnd reads from the old database. gNewComnd and gUdgComnd call stored procedures on
        ' the new one. fbComnd and gComndBlockDwnlds are rebuilt for every inserted group to write
        ' the columns set after the insert.
        Dim gComnd As FbCommand
        Dim gNewComnd As FbCommand
        Dim gUdgComnd As FbCommand
        Dim fbComnd As FbCommand
        Dim gComndBlockDwnlds As FbCommand
        ' Filled by the version switch below. When the old version is not recognised it is never
        ' used, because the method returns first.
        Dim strGroupQry As String = ""
        ''30-AUG-2012
        Dim strDurationQry As String = ""
        ' Holds the text of the second follow-up UPDATE. Like strDurationQry, it is rebuilt for
        ' each inserted group even though its text never changes within one run.
        Dim strAVIFilterQry As String = ""
        '' NAME OF THE TABLE THAT IS UPDATED
        ''Mod-USERGROUP PER-PC 11 JULY 2014
        Dim strGroupTable As String = "GROUP_TABLE"

        ' Everything from choosing the query to resetting the generator sits in one Try. A failure
        ' at any row stops the copy at that row, and the Finally block still closes the reader.
        Try

            ' g_strOldVersion selects the column list to read, and each newer version adds columns
            ' to the same base list. Blank and 2.0 read 23 columns. 2.1 adds the three enable
            ' flags (26), 2.2 the download, port and image columns (29), 3.0 the two
            ' disable-message columns (31), 3.1 the shutdown and display URL columns (35), and 3.2
            ' the protect, audio, video and style columns (39).
            Select Case g_strOldVersion
                Case ""
                    ' Rows come back sorted by PARENT_ID ascending, so groups are written to the
                    ' new database in that order rather than by GROUP_ID. Every variant ends with
                    ' the same ORDER BY.
                    strGroupQry = "SELECT GROUP_ID, GROUP_KEY, GROUP_NAME,BLOCK_INTERNET," & _
                                "TIMER_STARTTIME,TIMER_PERIOD, APPLY_GROUPWISE_SETTINGS," & _
                                " BLANK_SCREEN, OWNER_ID,PARENT_ID, GROUP_TIME, PREV_SCHEDULE_TYPE," & _
                                "APPBLOCKER_MESSAGE, ON_INTERNET, SCHEDULE_TYPE, TIMER_TYPE," & _
                                "RUN_STARTUP,SHOW_SYSTEM_TRAY,SET_INTERNET_ON,CLIENT_PASSWORD," & _
                                "ENABLE_APP_BLOCKER,BLOCKED_URL_MESSAGE,DEVICE_LOCK " & _
                                " FROM GROUP_TABLE ORDER BY PARENT_ID ASC"
                ' Same column list as a blank version. The second Select Case below also sends 2.0
                ' to its Case Else, which fills every newer setting with defaults.
                Case "2.0"
                    strGroupQry = "SELECT GROUP_ID, GROUP_KEY, GROUP_NAME,BLOCK_INTERNET," & _
                                "TIMER_STARTTIME,TIMER_PERIOD, APPLY_GROUPWISE_SETTINGS," & _
                                " BLANK_SCREEN, OWNER_ID,PARENT_ID, GROUP_TIME, PREV_SCHEDULE_TYPE," & _
                                "APPBLOCKER_MESSAGE, ON_INTERNET, SCHEDULE_TYPE, TIMER_TYPE," & _
                                "RUN_STARTUP,SHOW_SYSTEM_TRAY,SET_INTERNET_ON,CLIENT_PASSWORD," & _
                                "ENABLE_APP_BLOCKER,BLOCKED_URL_MESSAGE,DEVICE_LOCK " & _
                                " FROM GROUP_TABLE ORDER BY PARENT_ID ASC"
                ' The 2.1 branch of the reader loop reads ENABLE_URL_FILTER, ENABLE_APP and
                ' ENABLE_APP_SCH by name, so these three columns must be in this list.
                Case "2.1"
                    strGroupQry = "SELECT GROUP_ID, GROUP_KEY, GROUP_NAME,BLOCK_INTERNET," & _
                                "TIMER_STARTTIME,TIMER_PERIOD, APPLY_GROUPWISE_SETTINGS," & _
                                " BLANK_SCREEN, OWNER_ID,PARENT_ID, GROUP_TIME, PREV_SCHEDULE_TYPE," & _
                                "APPBLOCKER_MESSAGE, ON_INTERNET, SCHEDULE_TYPE, TIMER_TYPE," & _
                                "RUN_STARTUP,SHOW_SYSTEM_TRAY,SET_INTERNET_ON,CLIENT_PASSWORD," & _
                                "ENABLE_APP_BLOCKER,BLOCKED_URL_MESSAGE,DEVICE_LOCK, ENABLE_URL_FILTER, " & _
                                "ENABLE_APP, ENABLE_APP_SCH FROM GROUP_TABLE ORDER BY PARENT_ID ASC"
                ' From 2.2 the download, port and image-filter columns exist in the source, so the
                ' loop copies them instead of defaulting them.
                Case "2.2"
                    strGroupQry = "SELECT GROUP_ID, GROUP_KEY, GROUP_NAME,BLOCK_INTERNET," & _
                    "TIMER_STARTTIME,TIMER_PERIOD, APPLY_GROUPWISE_SETTINGS," & _
                    " BLANK_SCREEN, OWNER_ID,PARENT_ID, GROUP_TIME, PREV_SCHEDULE_TYPE," & _
                    "APPBLOCKER_MESSAGE, ON_INTERNET, SCHEDULE_TYPE, TIMER_TYPE," & _
                    "RUN_STARTUP,SHOW_SYSTEM_TRAY,SET_INTERNET_ON,CLIENT_PASSWORD," & _
                    "ENABLE_APP_BLOCKER,BLOCKED_URL_MESSAGE,DEVICE_LOCK, ENABLE_URL_FILTER, " & _
                    "ENABLE_APP, ENABLE_APP_SCH, BLOCK_DOWNLOADS, ALWAYS_BLOCK_PORT," & _
                    " AVOID_IMAGE_FILTER" & _
                    " FROM GROUP_TABLE ORDER BY PARENT_ID ASC"
                ' From 3.0 on, the source table depends on blnUserMode: USERGROUP_TABLE in user
                ' mode, GROUP_TABLE otherwise. The chosen name is also used later to build the
                ' follow-up UPDATE statements on the new database, so it names both the source and
                ' the target table. For versions before 3.0 it keeps its initial GROUP_TABLE value
                ' whatever blnUserMode is.
                Case "3.0"
                    'Mod-USERGROUP PER-PC 11 JULY 2014
                    If blnUserMode = True Then
                        strGroupTable = "USERGROUP_TABLE"   ''3.0 Version
                    Else
                        strGroupTable = "GROUP_TABLE"
                    End If
                    ' The table name is concatenated into the SQL because an identifier cannot be
                    ' bound as a parameter. It is always one of the two fixed literals set just
                    ' above.
                    strGroupQry = "SELECT GROUP_ID, GROUP_KEY, GROUP_NAME,BLOCK_INTERNET," & _
                     "TIMER_STARTTIME,TIMER_PERIOD, APPLY_GROUPWISE_SETTINGS," & _
                     " BLANK_SCREEN, OWNER_ID,PARENT_ID, GROUP_TIME, PREV_SCHEDULE_TYPE," & _
                     "APPBLOCKER_MESSAGE, ON_INTERNET, SCHEDULE_TYPE, TIMER_TYPE," & _
                     "RUN_STARTUP,SHOW_SYSTEM_TRAY,SET_INTERNET_ON,CLIENT_PASSWORD," & _
                     "ENABLE_APP_BLOCKER,BLOCKED_URL_MESSAGE,DEVICE_LOCK, ENABLE_URL_FILTER, " & _
                     "ENABLE_APP, ENABLE_APP_SCH, BLOCK_DOWNLOADS, ALWAYS_BLOCK_PORT," & _
                     " AVOID_IMAGE_FILTER, DISABLE_APP_MESSAGE, DISABLE_URL_MESSAGE" & _
                     " FROM " & strGroupTable & " ORDER BY PARENT_ID ASC"
                ' 3.1 adds the shutdown schedule flag, its message and time, and the display URL,
                ' which the loop then copies instead of defaulting.
                Case "3.1"
                    'Mod-USERGROUP PER-PC 11 JULY 2014
                    If blnUserMode = True Then
                        strGroupTable = "USERGROUP_TABLE"   ''3.0 Version
                    Else
                        strGroupTable = "GROUP_TABLE"
                    End If
                    strGroupQry = "SELECT GROUP_ID, GROUP_KEY, GROUP_NAME,BLOCK_INTERNET," & _
                  "TIMER_STARTTIME,TIMER_PERIOD, APPLY_GROUPWISE_SETTINGS," & _
                  " BLANK_SCREEN, OWNER_ID,PARENT_ID, GROUP_TIME, PREV_SCHEDULE_TYPE," & _
                  "APPBLOCKER_MESSAGE, ON_INTERNET, SCHEDULE_TYPE, TIMER_TYPE," & _
                  "RUN_STARTUP,SHOW_SYSTEM_TRAY,SET_INTERNET_ON,CLIENT_PASSWORD," & _
                  "ENABLE_APP_BLOCKER,BLOCKED_URL_MESSAGE,DEVICE_LOCK, ENABLE_URL_FILTER, " & _
                  "ENABLE_APP, ENABLE_APP_SCH, BLOCK_DOWNLOADS, ALWAYS_BLOCK_PORT," & _
                  " AVOID_IMAGE_FILTER, DISABLE_APP_MESSAGE, DISABLE_URL_MESSAGE, " & _
                  "ENABLE_SHT_SCH, GROUP_SHT_MESSAGE, GROUP_SHT_TIME, GROUP_DISPLAY_URL" & _
                  " FROM " & strGroupTable & " ORDER BY PARENT_ID ASC"
                ' 3.2 and 3.3 are the newest sources handled here. Their 39 columns cover every
                ' setting, so their loop branch assigns no defaults.
                Case "3.2", "3.3"
                    'Mod-USERGROUP PER-PC 11 JULY 2014
                    If blnUserMode = True Then
                        strGroupTable = "USERGROUP_TABLE"   ''3.0 Version
                    Else
                        strGroupTable = "GROUP_TABLE"
                    End If
                    strGroupQry = "SELECT GROUP_ID, GROUP_KEY, GROUP_NAME,BLOCK_INTERNET," & _
                 "TIMER_STARTTIME,TIMER_PERIOD, APPLY_GROUPWISE_SETTINGS," & _
                 " BLANK_SCREEN, OWNER_ID, PARENT_ID, GROUP_TIME, PREV_SCHEDULE_TYPE," & _
                 "APPBLOCKER_MESSAGE, ON_INTERNET, SCHEDULE_TYPE, TIMER_TYPE," & _
                 "RUN_STARTUP,SHOW_SYSTEM_TRAY,SET_INTERNET_ON,CLIENT_PASSWORD," & _
                 "ENABLE_APP_BLOCKER,BLOCKED_URL_MESSAGE,DEVICE_LOCK, ENABLE_URL_FILTER, " & _
                 "ENABLE_APP, ENABLE_APP_SCH, BLOCK_DOWNLOADS, ALWAYS_BLOCK_PORT," & _
                 " AVOID_IMAGE_FILTER, DISABLE_APP_MESSAGE, DISABLE_URL_MESSAGE, " & _
                 "ENABLE_SHT_SCH, GROUP_SHT_MESSAGE, GROUP_SHT_TIME, GROUP_DISPLAY_URL," & _
                 " PROTECT_CLIENT, BLOCK_AUDIO_DOWNLOADS, BLOCK_VIDEO_DOWNLOADS," & _
                 " DISABLE_STYLE_FILTER" & _
                 " FROM " & strGroupTable & " ORDER BY PARENT_ID ASC"
                ' An unrecognised old version returns before either delete call, so the new
                ' database's group and port tables are left untouched. The Finally block still
                ' runs but finds no reader.
                Case Else
                    Exit Sub
            End Select

            'Mod-USERGROUP PER-PC 11 JULY 2014
            If blnUserMode = True Then
                'DELETE THE EXISTING USERGROUP_PORT_TABLE
                deleteTable("USERGROUP_PORT_TABLE", "USERPORT_ID_GEN")

                'DELETE THE EXISTING USERGROUP TABLE
                deleteGroupTable("USERGROUP_TABLE", "GROUP_TABLE_GROUP_ID_GEN2")

                'command to execute INSERT_ALL_USERGROUP PROCEDURE
                gNewComnd = New FbCommand("INSERT_ALL_USERGROUP", g_ConNew)

                '-- Mod : 27-FEB-2012
                'A separate command (gUdgComnd) is used for the update to avoid running the insert twice
                'command to execute UPDATE_USERGROUP_DETAILS PROCEDURE
                gUdgComnd = New FbCommand("UPDATE_USERGROUP_DETAILS", g_ConNew)

            Else

                'DELETE THE EXISTING GROUP_PORT TABLE
                deleteTable("GROUP_PORT_TABLE", "PORT_ID_GEN")

                'DELETE THE EXISTING GROUP TABLE
                deleteGroupTable("GROUP_TABLE", "GROUP_TABLE_GROUP_ID_GEN1")

                'command to execute INSERT_ALL_GROUP PROCEDURE
                gNewComnd = New FbCommand("INSERT_ALL_GROUP", g_ConNew)


                '-- Mod : 27-FEB-2012
                'A separate command (gUdgComnd) is used for the update to avoid running the insert twice
                'command to execute UPDATE_GROUP_DETAILS PROCEDURE
                gUdgComnd = New FbCommand("UPDATE_GROUP_DETAILS", g_ConNew)
            End If


            'command to execute SQL Query  
            gComnd = New FbCommand(strGroupQry, g_ConOld)
            ' Runs the version-specific SELECT against g_ConOld; this is the only command that
            ' touches the old database.
            gComnd.CommandType = CommandType.Text

            ' The update procedure receives copies of the insert's parameter objects except
            ' GROUP_ID, so the reader's GROUP_ID never reaches it. It runs only for the row whose
            ' GROUP_ID is 1.
            gUdgComnd.CommandType = CommandType.StoredProcedure

            ' The insert procedure takes its arguments from the collection built below. The Add
            ' order there decides the order of the collection, so keep it in step with the
            ' procedure's inputs when adding a setting.
            gNewComnd.CommandType = CommandType.StoredProcedure

            ' Each parameter carries its Firebird type and, for strings, a size. The values later
            ' assigned from the reader are untyped Objects, including DBNull.Value for NULL
            ' columns, and they are passed on as they are.
            fbParamGroupID = New FbParameter("@GROUP_ID", FbDbType.Integer)
            fbParamGroupKey = New FbParameter("@GROUP_KEY", FbDbType.VarChar, 50)
            fbParamGroupName = New FbParameter("@GROUP_NAME", FbDbType.VarChar, 50)
            fbParamBlockInternet = New FbParameter("@BLOCK_INTERNET", FbDbType.SmallInt)
            ' TIMER_PERIOD is declared as a timestamp like TIMER_STARTTIME, so the period is
            ' carried as whatever date-time the old column holds rather than as a number.
            fbParamTimerStartTime = New FbParameter("@TIMER_STARTTIME", FbDbType.TimeStamp)
            fbParamTimerPeriod = New FbParameter("@TIMER_PERIOD", FbDbType.TimeStamp)
            fbParamApplyGroupwiseSettings = New FbParameter("@APPLY_GROUPWISE_SETTINGS", FbDbType.SmallInt)
            fbParamBlankScreen = New FbParameter("@BLANK_SCREEN", FbDbType.SmallInt)
            fbParamOwnerID = New FbParameter("@OWNER_ID", FbDbType.Integer)
            fbParamParentID = New FbParameter("@PARENT_ID", FbDbType.Integer)
            fbParamGroupTime = New FbParameter("@GROUP_TIME", FbDbType.TimeStamp)
            fbParamPrevScheduleType = New FbParameter("@PREV_SCHEDULE_TYPE", FbDbType.Integer)
            fbParamAppBlockerMsg = New FbParameter("@APPBLOCKER_MESSAGE", FbDbType.VarChar, 255)
            fbParamOnInternet = New FbParameter("@ON_INTERNET", FbDbType.SmallInt)
            fbParamScheduleType = New FbParameter("@SCHEDULE_TYPE", FbDbType.SmallInt)
            fbParamTimerType = New FbParameter("@TIMER_TYPE", FbDbType.SmallInt)
            fbParamRunAtStartup = New FbParameter("@RUN_STARTUP", FbDbType.SmallInt)
            fbParamShowSystemTray = New FbParameter("@SHOW_SYSTEM_TRAY", FbDbType.SmallInt)
            fbParamSetInternetOn = New FbParameter("@SET_INTERNET_ON", FbDbType.SmallInt)
            ' PROTECT_CLIENT is read only from 3.2 databases; for every older source the loop sets
            ' it to 1.
            fbParamProtectClient = New FbParameter("@PROTECT_CLIENT", FbDbType.SmallInt)
            fbParamClientPassword = New FbParameter("@CLIENT_PASSWORD", FbDbType.VarChar, 20)
            fbParamEnableAppBlocker = New FbParameter("@ENABLE_APP_BLOCKER", FbDbType.SmallInt)
            fbParamBlockedURLMsg = New FbParameter("@BLOCKED_URL_MESSAGE", FbDbType.VarChar, 255)
            fbParamDeviceLock = New FbParameter("@DEVICE_LOCK", FbDbType.Integer)
            fbParamEnableUrlFilter = New FbParameter("@ENABLE_URL_FILTER", FbDbType.SmallInt)
            fbParamEnableAppFilter = New FbParameter("@ENABLE_APP", FbDbType.SmallInt)
            fbParamEnableAppSch = New FbParameter("@ENABLE_APP_SCH", FbDbType.SmallInt)
            fbParamAvoid_Image_Filter = New FbParameter("@AVOID_IMAGE_FILTER", FbDbType.SmallInt)
            fbParamBlockDownloads = New FbParameter("@BLOCK_DOWNLOADS", FbDbType.SmallInt)
            fbParamAudioDownloads = New FbParameter("@BLOCK_AUDIO_DOWNLOADS", FbDbType.SmallInt)
            fbParamVideoDownloads = New FbParameter("@BLOCK_VIDEO_DOWNLOADS", FbDbType.SmallInt)
            fbParamAlwaysBlockPort = New FbParameter("@ALWAYS_BLOCK_PORT", FbDbType.SmallInt)
            fbParamDisableStyleFilter = New FbParameter("@DISABLE_STYLE_FILTER", FbDbType.SmallInt)
            fbParamDisableAppMsg = New FbParameter("@DISABLE_APP_MESSAGE", FbDbType.SmallInt)
            fbParamDisableURLMsg = New FbParameter("@DISABLE_URL_MESSAGE", FbDbType.SmallInt)
            fbParamEnableShutdownSchedule = New FbParameter("@ENABLE_SHT_SCH", FbDbType.SmallInt)
            fbParamShutdownMsg = New FbParameter("@GROUP_SHT_MESSAGE", FbDbType.VarChar, 255)
            fbParamShutdownTimer = New FbParameter("@GROUP_SHT_TIME", FbDbType.Integer)
            fbParamDisplayURL = New FbParameter("@GROUP_DISPLAY_URL", FbDbType.VarChar, 200)

            ' The insert list starts with GROUP_ID and omits DISABLE_APP_MESSAGE and
            ' DISABLE_URL_MESSAGE. This is why inserted groups receive those two columns only
            ' through the follow-up UPDATE in the loop.
            gNewComnd.Parameters.Add(fbParamGroupID)
            gNewComnd.Parameters.Add(fbParamGroupKey)
            gNewComnd.Parameters.Add(fbParamGroupName)
            gNewComnd.Parameters.Add(fbParamBlockInternet)
            gNewComnd.Parameters.Add(fbParamTimerStartTime)
            gNewComnd.Parameters.Add(fbParamTimerPeriod)
            gNewComnd.Parameters.Add(fbParamApplyGroupwiseSettings)
            gNewComnd.Parameters.Add(fbParamBlankScreen)
            gNewComnd.Parameters.Add(fbParamOwnerID)
            gNewComnd.Parameters.Add(fbParamParentID)
            gNewComnd.Parameters.Add(fbParamGroupTime)
            gNewComnd.Parameters.Add(fbParamPrevScheduleType)
            gNewComnd.Parameters.Add(fbParamAppBlockerMsg)
            gNewComnd.Parameters.Add(fbParamOnInternet)
            gNewComnd.Parameters.Add(fbParamScheduleType)
            gNewComnd.Parameters.Add(fbParamTimerType)
            gNewComnd.Parameters.Add(fbParamRunAtStartup)
            gNewComnd.Parameters.Add(fbParamShowSystemTray)
            gNewComnd.Parameters.Add(fbParamSetInternetOn)
            gNewComnd.Parameters.Add(fbParamProtectClient)
            gNewComnd.Parameters.Add(fbParamClientPassword)
            gNewComnd.Parameters.Add(fbParamEnableAppBlocker)
            gNewComnd.Parameters.Add(fbParamBlockedURLMsg)
            gNewComnd.Parameters.Add(fbParamDeviceLock)
            gNewComnd.Parameters.Add(fbParamEnableUrlFilter)
            gNewComnd.Parameters.Add(fbParamEnableAppFilter)
            gNewComnd.Parameters.Add(fbParamEnableAppSch)
            gNewComnd.Parameters.Add(fbParamBlockDownloads)
            gNewComnd.Parameters.Add(fbParamAudioDownloads)
            gNewComnd.Parameters.Add(fbParamVideoDownloads)
            gNewComnd.Parameters.Add(fbParamAlwaysBlockPort)
            ' Here DISABLE_STYLE_FILTER comes before AVOID_IMAGE_FILTER, the reverse of the order
            ' used for gUdgComnd. A change to one list therefore cannot be copied line for line to
            ' the other.
            gNewComnd.Parameters.Add(fbParamDisableStyleFilter)
            gNewComnd.Parameters.Add(fbParamAvoid_Image_Filter)
            gNewComnd.Parameters.Add(fbParamEnableShutdownSchedule)
            gNewComnd.Parameters.Add(fbParamShutdownMsg)
            gNewComnd.Parameters.Add(fbParamShutdownTimer)
            gNewComnd.Parameters.Add(fbParamDisplayURL)

            '-------For Update---------------

            gUdgComnd.Parameters.Add(CType(fbParamGroupKey, ICloneable).Clone())
            ' This list begins with GROUP_KEY, added just above, and has no GROUP_ID. Unlike the
            ' insert list, it includes DISABLE_APP_MESSAGE and DISABLE_URL_MESSAGE, so group 1
            ' receives those values directly through the procedure.
            gUdgComnd.Parameters.Add(CType(fbParamGroupName, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamBlockInternet, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamTimerStartTime, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamTimerPeriod, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamApplyGroupwiseSettings, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamBlankScreen, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamOwnerID, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamParentID, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamGroupTime, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamPrevScheduleType, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamAppBlockerMsg, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamOnInternet, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamScheduleType, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamTimerType, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamRunAtStartup, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamShowSystemTray, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamSetInternetOn, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamProtectClient, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamClientPassword, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamEnableAppBlocker, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamBlockedURLMsg, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamDeviceLock, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamEnableUrlFilter, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamEnableAppFilter, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamEnableAppSch, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamBlockDownloads, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamAudioDownloads, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamVideoDownloads, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamAlwaysBlockPort, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamAvoid_Image_Filter, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamDisableStyleFilter, ICloneable).Clone())
            ' These two are passed only to the update procedure; inserted groups get them from the
            ' first follow-up UPDATE instead.
            gUdgComnd.Parameters.Add(fbParamDisableAppMsg)
            gUdgComnd.Parameters.Add(fbParamDisableURLMsg)
            gUdgComnd.Parameters.Add(CType(fbParamEnableShutdownSchedule, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamShutdownMsg, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamShutdownTimer, ICloneable).Clone())
            gUdgComnd.Parameters.Add(CType(fbParamDisplayURL, ICloneable).Clone())

            ' The reader keeps g_ConOld in use for the whole loop while every write goes through
            ' g_ConNew. Both connections must already be open when this method is called.
            rdrGroup = gComnd.ExecuteReader

            ' One pass is made per old group. An empty source table skips the loop entirely and
            ' still reaches the generator reset after it.
            While rdrGroup.Read()
                'SET THE COMMAND PARAMETERS
                fbParamGroupID.Value = rdrGroup("GROUP_ID")
                ' The common columns are copied straight from the reader for every version. A NULL
                ' in the old row therefore reaches the stored procedures as DBNull.
                fbParamGroupKey.Value = rdrGroup("GROUP_KEY")
                fbParamGroupName.Value = rdrGroup("GROUP_NAME")
                fbParamBlockInternet.Value = rdrGroup("BLOCK_INTERNET")
                fbParamTimerStartTime.Value = rdrGroup("TIMER_STARTTIME")
                fbParamTimerPeriod.Value = rdrGroup("TIMER_PERIOD")
                fbParamApplyGroupwiseSettings.Value = rdrGroup("APPLY_GROUPWISE_SETTINGS")
                fbParamBlankScreen.Value = rdrGroup("BLANK_SCREEN")
                fbParamOwnerID.Value = rdrGroup("OWNER_ID")
                fbParamParentID.Value = rdrGroup("PARENT_ID")
                fbParamGroupTime.Value = rdrGroup("GROUP_TIME")
                fbParamPrevScheduleType.Value = rdrGroup("PREV_SCHEDULE_TYPE")
                fbParamAppBlockerMsg.Value = rdrGroup("APPBLOCKER_MESSAGE")
                fbParamOnInternet.Value = rdrGroup("ON_INTERNET")
                fbParamScheduleType.Value = rdrGroup("SCHEDULE_TYPE")
                fbParamTimerType.Value = rdrGroup("TIMER_TYPE")
                fbParamRunAtStartup.Value = rdrGroup("RUN_STARTUP")
                fbParamShowSystemTray.Value = rdrGroup("SHOW_SYSTEM_TRAY")
                fbParamSetInternetOn.Value = rdrGroup("SET_INTERNET_ON")
                fbParamClientPassword.Value = rdrGroup("CLIENT_PASSWORD")
                fbParamEnableAppBlocker.Value = rdrGroup("ENABLE_APP_BLOCKER")
                fbParamBlockedURLMsg.Value = rdrGroup("BLOCKED_URL_MESSAGE")
                fbParamDeviceLock.Value = rdrGroup("DEVICE_LOCK")

                ' This switch fills the settings the source version may lack. Each branch copies
                ' what its SELECT read and assigns fixed defaults for the rest, using the same
                ' numbers in every branch: for example DISABLE_APP_MESSAGE 3, DISABLE_URL_MESSAGE
                ' 1, shutdown time 10 and PROTECT_CLIENT 1. Blank and 2.0 fall to Case Else.
                Select Case g_strOldVersion
                    Case "2.1"
                        fbParamEnableUrlFilter.Value = rdrGroup("ENABLE_URL_FILTER")
                        fbParamEnableAppFilter.Value = rdrGroup("ENABLE_APP")
                        fbParamEnableAppSch.Value = rdrGroup("ENABLE_APP_SCH")
                        'Specify the default value for avoid image filter
                        fbParamAvoid_Image_Filter.Value = 1
                        ' Every value from here down is a default, because a 2.1 SELECT reads none
                        ' of these columns.
                        fbParamBlockDownloads.Value = 0
                        fbParamAlwaysBlockPort.Value = 1
                        fbParamDisableAppMsg.Value = 3
                        fbParamDisableURLMsg.Value = 1
                        fbParamEnableShutdownSchedule.Value = 0
                        ' The shutdown message and display URL defaults are literal strings
                        ' written as-is into the new row. Changing one default means changing it
                        ' in every branch that sets it.
                        fbParamShutdownMsg.Value = "Windows is shutting down..."
                        fbParamShutdownTimer.Value = 10
                        fbParamDisplayURL.Value = "http://"
                        fbParamProtectClient.Value = 1
                        fbParamAudioDownloads.Value = 0
                        fbParamVideoDownloads.Value = 0
                        fbParamDisableStyleFilter.Value = 1
                    Case "2.2"
                        fbParamEnableUrlFilter.Value = rdrGroup("ENABLE_URL_FILTER")
                        fbParamEnableAppFilter.Value = rdrGroup("ENABLE_APP")
                        fbParamEnableAppSch.Value = rdrGroup("ENABLE_APP_SCH")
                        fbParamAvoid_Image_Filter.Value = rdrGroup("AVOID_IMAGE_FILTER")
                        fbParamBlockDownloads.Value = rdrGroup("BLOCK_DOWNLOADS")
                        fbParamAlwaysBlockPort.Value = rdrGroup("ALWAYS_BLOCK_PORT")
                        ' 2.2 has no disable-message columns, so these take 3 and 1. These are the
                        ' same values the 3.0 remapping below produces for any stored value other
                        ' than 1.
                        fbParamDisableAppMsg.Value = 3
                        fbParamDisableURLMsg.Value = 1
                        fbParamEnableShutdownSchedule.Value = 0
                        fbParamShutdownMsg.Value = "Windows is shutting down..."
                        fbParamShutdownTimer.Value = 10
                        fbParamDisplayURL.Value = "http://"
                        fbParamProtectClient.Value = 1
                        fbParamAudioDownloads.Value = 0
                        fbParamVideoDownloads.Value = 0
                        fbParamDisableStyleFilter.Value = 1
                    Case "3.0"
                        fbParamEnableUrlFilter.Value = rdrGroup("ENABLE_URL_FILTER")
                        fbParamEnableAppFilter.Value = rdrGroup("ENABLE_APP")
                        fbParamEnableAppSch.Value = rdrGroup("ENABLE_APP_SCH")
                        fbParamAvoid_Image_Filter.Value = rdrGroup("AVOID_IMAGE_FILTER")
                        fbParamBlockDownloads.Value = rdrGroup("BLOCK_DOWNLOADS")
                        fbParamAlwaysBlockPort.Value = rdrGroup("ALWAYS_BLOCK_PORT")
                        ' 3.0 values are remapped before writing: a stored 1 becomes 0 and any
                        ' other value becomes 3. For example, DISABLE_APP_MESSAGE 1 is written as
                        ' 0, and 0 is written as 3.
                        fbParamDisableAppMsg.Value = rdrGroup("DISABLE_APP_MESSAGE")
                        ' The comparison is made on the Object held in Value, so it is late-bound
                        ' and relies on Option Strict being off for this file.
                        If (fbParamDisableAppMsg.Value = 1) Then
                            fbParamDisableAppMsg.Value = 0
                        Else
                            fbParamDisableAppMsg.Value = 3
                        End If

                        ' The URL setting follows the same pattern with a different result: a
                        ' stored 1 becomes 0 and anything else becomes 1. For example, 0 and 2 are
                        ' both written as 1.
                        fbParamDisableURLMsg.Value = rdrGroup("DISABLE_URL_MESSAGE")
                        If (fbParamDisableURLMsg.Value = 1) Then
                            fbParamDisableURLMsg.Value = 0
                        Else
                            fbParamDisableURLMsg.Value = 1
                        End If

                        fbParamEnableShutdownSchedule.Value = 0
                        fbParamShutdownMsg.Value = "Windows is shutting down..."
                        fbParamShutdownTimer.Value = 10
                        fbParamDisplayURL.Value = "http://"
                        fbParamProtectClient.Value = 1
                        fbParamAudioDownloads.Value = 0
                        fbParamVideoDownloads.Value = 0
                        fbParamDisableStyleFilter.Value = 1
                    Case "3.1"
                        ' 3.1 values are copied unchanged, so only a 3.0 source goes through the
                        ' remapping above. Here only the four columns first read from 3.2 get
                        ' defaults.
                        fbParamEnableUrlFilter.Value = rdrGroup("ENABLE_URL_FILTER")
                        fbParamEnableAppFilter.Value = rdrGroup("ENABLE_APP")
                        fbParamEnableAppSch.Value = rdrGroup("ENABLE_APP_SCH")
                        fbParamAvoid_Image_Filter.Value = rdrGroup("AVOID_IMAGE_FILTER")
                        fbParamBlockDownloads.Value = rdrGroup("BLOCK_DOWNLOADS")
                        fbParamAlwaysBlockPort.Value = rdrGroup("ALWAYS_BLOCK_PORT")
                        fbParamDisableAppMsg.Value = rdrGroup("DISABLE_APP_MESSAGE")
                        fbParamDisableURLMsg.Value = rdrGroup("DISABLE_URL_MESSAGE")
                        fbParamEnableShutdownSchedule.Value = rdrGroup("ENABLE_SHT_SCH")
                        fbParamShutdownMsg.Value = rdrGroup("GROUP_SHT_MESSAGE")
                        fbParamShutdownTimer.Value = rdrGroup("GROUP_SHT_TIME")
                        fbParamDisplayURL.Value = rdrGroup("GROUP_DISPLAY_URL")
                        fbParamProtectClient.Value = 1
                        fbParamAudioDownloads.Value = 0
                        fbParamVideoDownloads.Value = 0
                        fbParamDisableStyleFilter.Value = 1
                    Case "3.2", "3.3"
                        ' Every setting comes from the reader, so a 3.2 source leaves no default
                        ' values in the new row.
                        fbParamEnableUrlFilter.Value = rdrGroup("ENABLE_URL_FILTER")
                        fbParamEnableAppFilter.Value = rdrGroup("ENABLE_APP")
                        fbParamEnableAppSch.Value = rdrGroup("ENABLE_APP_SCH")
                        fbParamAvoid_Image_Filter.Value = rdrGroup("AVOID_IMAGE_FILTER")
                        fbParamBlockDownloads.Value = rdrGroup("BLOCK_DOWNLOADS")
                        fbParamAlwaysBlockPort.Value = rdrGroup("ALWAYS_BLOCK_PORT")
                        fbParamDisableAppMsg.Value = rdrGroup("DISABLE_APP_MESSAGE")
                        fbParamDisableURLMsg.Value = rdrGroup("DISABLE_URL_MESSAGE")
                        fbParamEnableShutdownSchedule.Value = rdrGroup("ENABLE_SHT_SCH")
                        fbParamShutdownMsg.Value = rdrGroup("GROUP_SHT_MESSAGE")
                        fbParamShutdownTimer.Value = rdrGroup("GROUP_SHT_TIME")
                        fbParamDisplayURL.Value = rdrGroup("GROUP_DISPLAY_URL")
                        fbParamProtectClient.Value = rdrGroup("PROTECT_CLIENT")
                        fbParamAudioDownloads.Value = rdrGroup("BLOCK_AUDIO_DOWNLOADS")
                        fbParamVideoDownloads.Value = rdrGroup("BLOCK_VIDEO_DOWNLOADS")
                        fbParamDisableStyleFilter.Value = rdrGroup("DISABLE_STYLE_FILTER")
                    ' This branch is reached for blank and 2.0, whose SELECT lacks every column
                    ' below. The three enable flags default to URL filter 1, application filter 1
                    ' and application schedule 0.
                    Case Else
                        fbParamEnableUrlFilter.Value = 1
                        fbParamEnableAppFilter.Value = 1
                        fbParamEnableAppSch.Value = 0
                        fbParamAvoid_Image_Filter.Value = 1
                        fbParamBlockDownloads.Value = 0
                        fbParamAlwaysBlockPort.Value = 1
                        fbParamDisableAppMsg.Value = 3
                        fbParamDisableURLMsg.Value = 1
                        fbParamEnableShutdownSchedule.Value = 0
                        fbParamShutdownMsg.Value = "Windows is shutting down..."
                        fbParamShutdownTimer.Value = 10
                        fbParamDisplayURL.Value = "http://"
                        fbParamProtectClient.Value = 1
                        fbParamAudioDownloads.Value = 0
                        fbParamVideoDownloads.Value = 0
                        fbParamDisableStyleFilter.Value = 1
                End Select

                ' A late-bound check on the reader's GROUP_ID. Group 1 goes only through the
                ' update procedure and skips both follow-up UPDATEs. Every other group is inserted
                ' and then patched.
                If fbParamGroupID.Value = 1 Then
                    For Each fbParamCopy As FbParameter In gUdgComnd.Parameters
                        If gNewComnd.Parameters.Contains(fbParamCopy.ParameterName) Then fbParamCopy.Value = gNewComnd.Parameters(fbParamCopy.ParameterName).Value
                    Next
                    gUdgComnd.ExecuteNonQuery()
                Else
                    ' Runs INSERT_ALL_GROUP or INSERT_ALL_USERGROUP with every parameter set for
                    ' this row. The updates that follow find the row by this same GROUP_ID, so
                    ' they reach this group only if the inserted row keeps that ID.
                    gNewComnd.ExecuteNonQuery()
                    ''30-AUG-2012
                    'AMD FOR AVOID IMAGE QUALITY & DURATION
                    strDurationQry = "UPDATE " & strGroupTable & " SET APPBLOCKER_MESSAGE = @APPBLOCKER_MESSAGE, " & _
                                         "BLOCKED_URL_MESSAGE = @BLOCKED_URL_MESSAGE, " & _
                                         "DISABLE_APP_MESSAGE = @DISABLE_APP_MESSAGE, " & _
                                         "DISABLE_URL_MESSAGE = @DISABLE_URL_MESSAGE, " & _
                                         "ENABLE_SHT_SCH = @ENABLE_SHT_SCH, " & _
                                         "GROUP_SHT_MESSAGE = @GROUP_SHT_MESSAGE, " & _
                                         "GROUP_SHT_TIME = @GROUP_SHT_TIME, " & _
                                         "GROUP_DISPLAY_URL = @GROUP_DISPLAY_URL, " & _
                                         "PROTECT_CLIENT = @PROTECT_CLIENT " & _
                                         " WHERE GROUP_ID = @GROUP_ID"

                    ' The first follow-up statement writes the message, disable-message, shutdown,
                    ' display URL and protect settings straight into the table named by
                    ' strGroupTable, over whatever the insert procedure stored. A new command is
                    ' created for each inserted group.
                    fbComnd = New FbCommand(strDurationQry, g_ConNew)
                    fbComnd.CommandType = CommandType.Text
                    ' Appending an empty string turns a DBNull message into an empty string,
                    ' because VB's & operator treats DBNull as empty. The numeric values below are
                    ' passed exactly as the version branch left them.
                    fbComnd.Parameters.AddWithValue("@APPBLOCKER_MESSAGE", fbParamAppBlockerMsg.Value & "")
                    fbComnd.Parameters.AddWithValue("@BLOCKED_URL_MESSAGE", fbParamBlockedURLMsg.Value & "")
                    ' AddWithValue infers each parameter's type from the value it is given. These
                    ' therefore carry the .NET type of the reader value or default, not the
                    ' FbDbType declared on the procedure parameters.
                    fbComnd.Parameters.AddWithValue("@DISABLE_APP_MESSAGE", fbParamDisableAppMsg.Value)
                    fbComnd.Parameters.AddWithValue("@DISABLE_URL_MESSAGE", fbParamDisableURLMsg.Value)
                    fbComnd.Parameters.AddWithValue("@ENABLE_SHT_SCH", fbParamEnableShutdownSchedule.Value)
                    fbComnd.Parameters.AddWithValue("@GROUP_SHT_MESSAGE", fbParamShutdownMsg.Value & "")
                    fbComnd.Parameters.AddWithValue("@GROUP_SHT_TIME", fbParamShutdownTimer.Value)
                    fbComnd.Parameters.AddWithValue("@GROUP_DISPLAY_URL", fbParamDisplayURL.Value & "")
                    fbComnd.Parameters.AddWithValue("@PROTECT_CLIENT", fbParamProtectClient.Value)
                    fbComnd.Parameters.AddWithValue("@GROUP_ID", fbParamGroupID.Value)
                    fbComnd.ExecuteNonQuery()
                    fbComnd.Dispose()

                    ' The second follow-up statement writes the image-filter, download, port,
                    ' audio, video and style settings. Like the first, it targets the row by
                    ' GROUP_ID and runs only for inserted groups.
                    strAVIFilterQry = "UPDATE " & strGroupTable & " SET AVOID_IMAGE_FILTER = @AVOID_IMAGE_FILTER" & _
                                      ", BLOCK_DOWNLOADS = @BLOCK_DOWNLOADS, " & _
                                      "ALWAYS_BLOCK_PORT = @ALWAYS_BLOCK_PORT, " & _
                                      "BLOCK_AUDIO_DOWNLOADS = @BLOCK_AUDIO_DOWNLOADS, " & _
                                      "BLOCK_VIDEO_DOWNLOADS = @BLOCK_VIDEO_DOWNLOADS, " & _
                                      " DISABLE_STYLE_FILTER = @DISABLE_STYLE_FILTER" & _
                                      " WHERE GROUP_ID = @GROUP_ID"

                    gComndBlockDwnlds = New FbCommand(strAVIFilterQry, g_ConNew)
                    gComndBlockDwnlds.CommandType = CommandType.Text
                    ' Values are read back from the shared parameter objects, so they are whatever
                    ' the version branch above assigned for this row, defaults included.
                    gComndBlockDwnlds.Parameters.AddWithValue("@AVOID_IMAGE_FILTER", fbParamAvoid_Image_Filter.Value)
                    gComndBlockDwnlds.Parameters.AddWithValue("@BLOCK_DOWNLOADS", fbParamBlockDownloads.Value)
                    gComndBlockDwnlds.Parameters.AddWithValue("@ALWAYS_BLOCK_PORT", fbParamAlwaysBlockPort.Value)
                    gComndBlockDwnlds.Parameters.AddWithValue("@BLOCK_AUDIO_DOWNLOADS", fbParamAudioDownloads.Value)
                    gComndBlockDwnlds.Parameters.AddWithValue("@BLOCK_VIDEO_DOWNLOADS", fbParamVideoDownloads.Value)
                    gComndBlockDwnlds.Parameters.AddWithValue("@DISABLE_STYLE_FILTER", fbParamDisableStyleFilter.Value)
                    gComndBlockDwnlds.Parameters.AddWithValue("@GROUP_ID", fbParamGroupID.Value)
                    gComndBlockDwnlds.ExecuteNonQuery()
                    gComndBlockDwnlds.Dispose()
                    '------------------
                End If
            End While
            ' The reader is closed here before the generator reset. If a row fails, the Finally
            ' block closes it instead.
            rdrGroup.Close()

            'Mod-USERGROUP PER-PC 11 JULY 2014
            'UPDATE THE GROUP ID GENERATOR TO THE LAST INSERTED ID
            If blnUserMode = True Then
                ' The generator passed here is the same one handed to deleteGroupTable for this
                ' table at the start, so both names must change together if either is renamed.
                setMaxID("USERGROUP_TABLE", "GROUP_ID", "GROUP_TABLE_GROUP_ID_GEN2")
            Else
                setMaxID("GROUP_TABLE", "GROUP_ID", "GROUP_TABLE_GROUP_ID_GEN1")
            End If

        Catch ex As Exception
            ' Inside a Catch block, Err holds the caught exception, so this raises its number,
            ' source and description again to the caller. This method undoes none of the rows
            ' already written to the new database.
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            ' The reader is Nothing when the method returned on an unknown version or failed
            ' before ExecuteReader. It is still open when a row failed mid-loop. The checks here
            ' cover both cases.
            If Not rdrGroup Is Nothing Then
                If Not rdrGroup.IsClosed Then rdrGroup.Close()
            End If
            ' Setting the locals to Nothing only drops references. It neither disposes the
            ' commands nor closes g_ConOld or g_ConNew, which stay as the caller left them.
            rdrGroup = Nothing
            fbParamGroupID = Nothing
            fbParamGroupKey = Nothing
            fbParamGroupName = Nothing
            fbParamBlockInternet = Nothing
            fbParamTimerStartTime = Nothing
            fbParamTimerPeriod = Nothing
            fbParamApplyGroupwiseSettings = Nothing
            fbParamBlankScreen = Nothing
            fbParamOwnerID = Nothing
            fbParamParentID = Nothing
            fbParamGroupTime = Nothing
            fbParamPrevScheduleType = Nothing
            fbParamAppBlockerMsg = Nothing
            fbParamOnInternet = Nothing
            fbParamScheduleType = Nothing
            fbParamTimerType = Nothing
            fbParamRunAtStartup = Nothing
            fbParamShowSystemTray = Nothing
            fbParamSetInternetOn = Nothing
            fbParamClientPassword = Nothing
            fbParamEnableAppBlocker = Nothing
            fbParamBlockedURLMsg = Nothing
            fbParamDeviceLock = Nothing
            fbParamEnableUrlFilter = Nothing
            fbParamEnableAppFilter = Nothing
            fbParamEnableAppSch = Nothing
            fbParamAvoid_Image_Filter = Nothing
            fbParamBlockDownloads = Nothing
            fbParamAlwaysBlockPort = Nothing
            fbParamDisableAppMsg = Nothing
            fbParamDisableURLMsg = Nothing
            fbParamEnableShutdownSchedule = Nothing
            fbParamShutdownMsg = Nothing
            fbParamShutdownTimer = Nothing
            fbParamDisplayURL = Nothing
            gComnd = Nothing
            gNewComnd = Nothing
            gUdgComnd = Nothing
            fbComnd = Nothing
            gComndBlockDwnlds = Nothing
        End Try

    End Sub

#End Region

End Class
