Imports FirebirdSql.Data.FirebirdClient
Partial Public Class frmDBupdate
    Inherits System.Windows.Forms.Form

#Region "Events"
    ''' <summary>
    ''' Closes the form and then ends the application. If either call throws, the HRESULT and
    ''' message are shown and End stops the process at once.
    ''' </summary>
    Private Sub btnExit_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles btnExit.Click

        Try
            Me.Close()
            Application.Exit()
        Catch ex As Exception
            ' GetHRForException turns the exception into its HRESULT, which appears before the
            ' message text.
            MsgBox(Runtime.InteropServices.Marshal.GetHRForException(ex) & " - " & ex.Message, MsgBoxStyle.Critical, g_cSTRMSGTITLE)
            End
        End Try

    End Sub
#End Region
    ''' <summary>
    ''' Runs the whole upgrade on the UI thread: oldDBUpdate must return True before any table is
    ''' copied, and then every step runs in a fixed order, each followed by one progress bar step.
    ''' The steps that run depend on g_strOldVersion, which is compared as a string character by
    ''' character, so "2.0" &lt; "2.1" holds but "3.10" sorts below "3.3". Returns False only when
    ''' oldDBUpdate fails.
    ''' </summary>
    Private Function UpdateDatabases() As Boolean
        Try
            ' The percentage uses floating division and Math.Round, which rounds halves to even:
            ' Value 1 of Maximum 8 gives 12.5, which shows as 12%.
            lblInfo.Text = "Retrieving Versions... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
            ' DoEvents lets the label repaint and also runs any pending input, so a click on
            ' btnExit can be handled while the update is still in progress.
            Application.DoEvents()
            If oldDBUpdate() = True Then
                lblInfo.Text = "Updating groups... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                Application.DoEvents()

                ' Every table copy runs with False first, and installations from 3.0 upward get a
                ' second pass with True.
                UpdateGroupTable(False)
                If g_strOldVersion >= "3.0" Then
                    UpdateGroupTable(True)
                End If
                ' Setting a ProgressBar Value above Maximum throws ArgumentOutOfRangeException, so
                ' Maximum must cover every increment on the longest version path.
                PbrUpdate.Value += 1
                lblInfo.Text = "Updating computers... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                Application.DoEvents()

                updateComputerTable()
                PbrUpdate.Value += 1
                If g_strOldVersion >= "3.0" Then
                    lblInfo.Text = "Updating users... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                    Application.DoEvents()

                    updateUserTable()
                    PbrUpdate.Value += 1
                    Application.DoEvents()

                    updateComputerUserTable()
                    PbrUpdate.Value += 1
                End If
                ' Installations older than 2.1 have their program categories built by
                ' ExeCategoryManagement. Newer ones run deleteEXEcats and then copy the categories
                ' and programs.
                If g_strOldVersion < "2.1" Then
                    'Create EXE categories
                    lblInfo.Text = "Creating EXE categories... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                    Application.DoEvents()

                    ExeCategoryManagement()
                    PbrUpdate.Value += 1
                Else
                    ' deleteEXEcats runs before updateEXECategoryTable and updateEXETable, so the
                    ' copies follow the deletion.
                    deleteEXEcats()

                    lblInfo.Text = "Updating Program categories... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                    Application.DoEvents()

                    updateEXECategoryTable()
                    PbrUpdate.Value += 1

                    lblInfo.Text = "Updating programs... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                    Application.DoEvents()

                    updateEXETable()
                    PbrUpdate.Value += 1
                End If
                ' Bypassed applications are copied only from 3.1 onward, always in both passes,
                ' and the bar moves only when this step runs.
                If g_strOldVersion >= "3.1" Then
                    lblInfo.Text = "Updating bypassed applications... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                    Application.DoEvents()

                    updateGroupBypassEXETable(False)
                    updateGroupBypassEXETable(True)
                    PbrUpdate.Value += 1
                End If
                ' The URL categories take the same branch as the program categories, split at
                ' version 2.1.
                If g_strOldVersion < "2.1" Then
                    'Create URL categories
                    lblInfo.Text = "Creating URL categories... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                    Application.DoEvents()

                    URLcategoryManagement()
                    PbrUpdate.Value += 1
                Else
                    deleteURLcats()

                    lblInfo.Text = "Updating URL categories... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                    Application.DoEvents()

                    updateURLcategoryTable()
                    PbrUpdate.Value += 1

                    lblInfo.Text = "Updating URLs... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                    Application.DoEvents()

                    updateURLTable()
                    PbrUpdate.Value += 1
                End If

                lblInfo.Text = "Updating AllowedList... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                Application.DoEvents()

                updateWhitelistTable(False)
                If g_strOldVersion >= "3.0" Then
                    updateWhitelistTable(True)
                End If
                PbrUpdate.Value += 1

                lblInfo.Text = "Updating BlockedList... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                Application.DoEvents()

                updateBlacklistTable(False)
                If g_strOldVersion >= "3.0" Then
                    updateBlacklistTable(True)
                End If
                PbrUpdate.Value += 1

                lblInfo.Text = "Updating group program relations... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                Application.DoEvents()

                updateGroupEXETable(False)
                If g_strOldVersion >= "3.0" Then
                    updateGroupEXETable(True)
                End If
                PbrUpdate.Value += 1

                lblInfo.Text = "Updating group port relations... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                Application.DoEvents()

                updateGroupPortTable(False)
                If g_strOldVersion >= "3.0" Then
                    updateGroupPortTable(True)
                End If
                PbrUpdate.Value += 1

                lblInfo.Text = "Updating group scheduler relations... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                Application.DoEvents()

                updateGroupSCHTable(False)
                If g_strOldVersion >= "3.0" Then
                    updateGroupSCHTable(True)
                End If
                PbrUpdate.Value += 1

                If g_strOldVersion >= "3.3" Then
                    lblInfo.Text = "Updating Custom AllowedList... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                    Application.DoEvents()
                    updateCustomAllowedListTable()
                End If
                ' This increment sits outside the version check, so the bar advances even when the
                ' custom AllowedList copy is skipped.
                PbrUpdate.Value += 1

                If g_strOldVersion >= "3.1" Then
                    lblInfo.Text = "Updating group shutdown scheduler relations... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                    Application.DoEvents()

                    updateGroupSHTSCHTable(False)
                    updateGroupSHTSCHTable(True)
                    PbrUpdate.Value += 1
                End If

                ' Before 2.1 there is one operator pass with True and no operator group step.
                ' Otherwise operators are copied with False, and the group relations use True only
                ' from 3.0 onward.
                If g_strOldVersion < "2.1" Then
                    lblInfo.Text = "Updating operators... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                    Application.DoEvents()
                    updateOperatorTable(True)
                    PbrUpdate.Value += 1
                Else
                    lblInfo.Text = "Updating operators... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                    Application.DoEvents()
                    updateOperatorTable(False)
                    PbrUpdate.Value += 1

                    lblInfo.Text = "Updating operator group relations... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                    Application.DoEvents()
                    If g_strOldVersion >= "3.0" Then
                        updateOperatorGroupTable(True)
                    Else
                        updateOperatorGroupTable(False)
                    End If
                    PbrUpdate.Value += 1
                End If

                lblInfo.Text = "Updating settings... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                Application.DoEvents()

                If g_strOldVersion >= "3.0" Then
                    updateSettingsTable(True)
                Else
                    updateSettingsTable(False)
                End If
                PbrUpdate.Value += 1

                lblInfo.Text = "Updating server... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                Application.DoEvents()

                updateServerTable()
                PbrUpdate.Value += 1

                ' Versions up to and including "3.3" end here with True and skip both registration
                ' steps.
                If g_strOldVersion <= "3.3" Then
                    Return True
                End If

                lblInfo.Text = "Updating registration... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                Application.DoEvents()

                updatePrevRegTable()
                PbrUpdate.Value += 1

                lblInfo.Text = "Updating registration... " & Math.Round(PbrUpdate.Value / PbrUpdate.Maximum * 100) & "%"
                Application.DoEvents()
                updateRegTable(False)
                PbrUpdate.Value += 1

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' The Err object holds the caught exception's number, source and description. Raising
            ' from it gives the caller a new exception without the original stack trace.
            Err.Raise(Err.Number, Err.Source, Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Writes m_intBCmode into both mode columns of every SETTINGS_TABLE row, because the statement
    ''' has no WHERE clause. It runs on g_ConNew, which must already be open. With a value of 2 the
    ''' command is "UPDATE SETTINGS_TABLE SET BC_MODE = 2, BC_SERVERMODE = 2".
    ''' </summary>
    Private Sub updateBCMode()
        Dim strSQL As String
        Dim cmdTempCommand As FbCommand

        ' The integer is joined into the SQL text as digits.
        strSQL = "UPDATE SETTINGS_TABLE SET BC_MODE = " & m_intBCmode & ", BC_SERVERMODE = " & m_intBCmode
        cmdTempCommand = New FbCommand(strSQL, g_ConNew)
        cmdTempCommand.CommandType = CommandType.Text

        Try
            cmdTempCommand.ExecuteNonQuery()
        Catch ex As Exception
            ' Failures reach the caller as a new exception built from the Err number, source and
            ' description.
            Err.Raise(Err.Number, Err.Source, Err.Description)
        Finally
            cmdTempCommand.Dispose()
            cmdTempCommand = Nothing
        End Try
    End Sub
End Class
