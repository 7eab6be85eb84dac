' Saves the search-definition form's settings to the repository by filling SQL text templates from
' resources and running each one through gExecuteQueryAndReturnDataReader. The method first
' deletes every search criterion for the project. It then adds back the one criterion picked by
' the radio buttons, plus an optional date filter. The case, tables and views flags and the name
' are written only when they differ from values the form already holds in members. Each template
' comes in a tempdb variant or a standard one, chosen by gstrRepositoryDatabaseName. Placeholders
' are filled by plain string replacement, and ReloadFormData runs only if every statement
' succeeds.
Imports System
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Windows.Forms

Partial Public Class FrmSearchDefinition
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Statements run strictly in sequence and the order carries meaning: the delete of all search
    ''' criteria must come before the adds, or saving twice would pile up duplicate criteria. If any
    ''' step throws, the Catch block skips every later statement and ReloadFormData, so the
    ''' repository can be left holding only the statements that ran before the failure.
    ''' </summary>
    Private Sub SaveAllFormChanges()

        Try

            ' The wait cursor is set inside the Try so that the Finally block always restores it,
            ' whether the save succeeds or fails.
            Me.Cursor = Cursors.WaitCursor

            ' The maximum-search settings go only into global variables and are never written to
            ' the repository here. When the box is unchecked, the globals keep whatever values
            ' they held before.
            If chkMaxSearch.Checked Then
                ' NumericUpDown.Value is a Decimal, and Convert.ToInt32 rounds it to the nearest
                ' integer with ties going to the even number: 2.5 becomes 2 and 3.5 becomes 4.
                gintMaximumSearchTimeQuantity = Convert.ToInt32(numMaxSearchQuantity.Value)
                gintMaximumSearchTimeUnitListIndex = cmbMaxSearchUnit.SelectedIndex
            End If

            ' CStr formats the picker's DateTime using the current culture, so the stored strings
            ' follow the user's regional date and time format, not a fixed one.
            If chkSchedule.Checked Then
                gstrScheduleDate = CStr(pickerScheduleDate.Value)
                gstrScheduleTime = CStr(pickerScheduleTime.Value)
            End If

            ' Every statement repeats this test: tempdb selects the Tempdb variant of the resource
            ' template, and any other repository name selects the standard one.
            If (gstrRepositoryDatabaseName = "tempdb") Then
                QueryString = Replace(My.Resources.ProjectConfigurationMaintTempdb, "<<QUERYTYPE>>", _
                    "N'DeleteAllSearchFor'")
            Else
                QueryString = Replace(My.Resources.ProjectConfigurationMaint, "<<QUERYTYPE>>", _
                    "N'DeleteAllSearchFor'")
            End If
            ' The project ID is inserted as raw text with no quotes added, so the template itself
            ' must supply any quoting it needs around <<PROJECTID>>.
            QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)

            ' Every ProjectConfigurationMaint call must replace all four setting placeholders, or
            ' literal <<...>> markers would remain in the SQL text. Settings a query type does not
            ' use are set to NULL.
            QueryString = Replace(QueryString, "<<SETTINGVALUE1>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGVALUE2>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGDATEVALUE1>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGDATEVALUE2>>", "NULL")
            ' The statement runs for its effect alone, and the returned reader is closed at once
            ' so gconnRepository is free for the next statement.
            DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
            If Not DataReader.IsClosed Then DataReader.Close()

            ' At most one of these three branches runs. If no radio button is checked, the project
            ' is left with no criterion at all after the delete above.
            If rdoSearchText.Checked Then

                ' The mode is matched by the combo box's exact display text. If the item wording
                ' changes, no branch matches and no text criterion is saved, even though the old
                ' ones were already deleted.
                If cboWordSearch.Text.ToString = "Search for this exact wording or phrase:" Then
                    If (gstrRepositoryDatabaseName = "tempdb") Then
                        QueryString = Replace(My.Resources.ProjectConfigurationMaintTempdb, "<<QUERYTYPE>>", _
                            "N'AddSearchForExactPhrase'")
                    Else
                        QueryString = Replace(My.Resources.ProjectConfigurationMaint, "<<QUERYTYPE>>", _
                            "N'AddSearchForExactPhrase'")
                    End If
                    QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)

                    ' Single quotes are doubled to keep the text inside the N'...' literal; for
                    ' example, O'Brien becomes N'O''Brien'. An empty text box still saves an empty
                    ' criterion, N''.
                    QueryString = Replace(QueryString, "<<SETTINGVALUE1>>", "N'" & Replace(txtText.Text, "'", "''") & "'")
                    QueryString = Replace(QueryString, "<<SETTINGVALUE2>>", "NULL")
                    QueryString = Replace(QueryString, "<<SETTINGDATEVALUE1>>", "NULL")
                    QueryString = Replace(QueryString, "<<SETTINGDATEVALUE2>>", "NULL")
                    DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
                    If Not DataReader.IsClosed Then DataReader.Close()

                End If
                ' Only the query type differs from the exact-phrase branch. The whole text box is
                ' passed as one value, not split into words here.
                If cboWordSearch.Text.ToString = "Search for all of these words:" Then
                    If (gstrRepositoryDatabaseName = "tempdb") Then
                        QueryString = Replace(My.Resources.ProjectConfigurationMaintTempdb, "<<QUERYTYPE>>", _
                            "N'AddSearchForAllTheseWords'")
                    Else
                        QueryString = Replace(My.Resources.ProjectConfigurationMaint, "<<QUERYTYPE>>", _
                            "N'AddSearchForAllTheseWords'")
                    End If
                    QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)

                    QueryString = Replace(QueryString, "<<SETTINGVALUE1>>", "N'" & Replace(txtText.Text, "'", "''") & "'")
                    QueryString = Replace(QueryString, "<<SETTINGVALUE2>>", "NULL")
                    QueryString = Replace(QueryString, "<<SETTINGDATEVALUE1>>", "NULL")
                    QueryString = Replace(QueryString, "<<SETTINGDATEVALUE2>>", "NULL")
                    DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
                    If Not DataReader.IsClosed Then DataReader.Close()

                End If
                ' Same shape again, with the one-or-more-words query type.
                If cboWordSearch.Text.ToString = "Search for one or more of these words:" Then
                    If (gstrRepositoryDatabaseName = "tempdb") Then
                        QueryString = Replace(My.Resources.ProjectConfigurationMaintTempdb, "<<QUERYTYPE>>", _
                            "N'AddSearchForOneOrMoreOfTheseWords'")
                    Else
                        QueryString = Replace(My.Resources.ProjectConfigurationMaint, "<<QUERYTYPE>>", _
                            "N'AddSearchForOneOrMoreOfTheseWords'")
                    End If
                    QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)

                    QueryString = Replace(QueryString, "<<SETTINGVALUE1>>", "N'" & Replace(txtText.Text, "'", "''") & "'")
                    QueryString = Replace(QueryString, "<<SETTINGVALUE2>>", "NULL")
                    QueryString = Replace(QueryString, "<<SETTINGDATEVALUE1>>", "NULL")
                    QueryString = Replace(QueryString, "<<SETTINGDATEVALUE2>>", "NULL")
                    DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
                    If Not DataReader.IsClosed Then DataReader.Close()

                End If
            ElseIf rdoSearchNumbers.Checked Then
                ' A numeric range fills both value placeholders and leaves the date placeholders
                ' NULL. No check is made that the From value is not above the To value.
                If (gstrRepositoryDatabaseName = "tempdb") Then
                    QueryString = Replace(My.Resources.ProjectConfigurationMaintTempdb, "<<QUERYTYPE>>", _
                        "N'AddSearchNumericRange'")
                Else
                    QueryString = Replace(My.Resources.ProjectConfigurationMaint, "<<QUERYTYPE>>", _
                        "N'AddSearchNumericRange'")
                End If
                QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)

                ' CStr formats the Decimal with the current culture, so under a culture that uses
                ' a decimal comma, 1.5 is sent as N'1,5'. The numbers are always sent as Unicode
                ' strings, not numeric literals.
                QueryString = Replace(QueryString, "<<SETTINGVALUE1>>", "N'" & Replace(CStr(NumFromNumber.Value), "'", "''") & "'")
                QueryString = Replace(QueryString, "<<SETTINGVALUE2>>", "N'" & Replace(CStr(NumToNumber.Value), "'", "''") & "'")
                QueryString = Replace(QueryString, "<<SETTINGDATEVALUE1>>", "NULL")
                QueryString = Replace(QueryString, "<<SETTINGDATEVALUE2>>", "NULL")
                DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
                If Not DataReader.IsClosed Then DataReader.Close()

            ElseIf rdoSearchDates.Checked Then

                If (gstrRepositoryDatabaseName = "tempdb") Then
                    QueryString = Replace(My.Resources.ProjectConfigurationMaintTempdb, "<<QUERYTYPE>>", _
                        "N'AddSearchDateRange'")
                Else
                    QueryString = Replace(My.Resources.ProjectConfigurationMaint, "<<QUERYTYPE>>", _
                        "N'AddSearchDateRange'")
                End If
                QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)

                ' For a date range, the roles swap: the value placeholders are NULL and the two
                ' date placeholders carry the bounds.
                QueryString = Replace(QueryString, "<<SETTINGVALUE1>>", "NULL")
                QueryString = Replace(QueryString, "<<SETTINGVALUE2>>", "NULL")
                ' The date is built by hand in a culture-independent yyyy-MM-ddTHH:mm:ss shape.
                ' Each part is padded with Right("00" & n, 2), so day 5, month 3, hour 9, minute 7
                ' give -03-05T09:07:00. Seconds are always written as 00, so they are dropped from
                ' the picker value.
                QueryString = Replace(QueryString, "<<SETTINGDATEVALUE1>>", _
                        "N'" & _
                        Year(Me.pickFromDate1.Value).ToString & "-" & _
                        Microsoft.VisualBasic.Right("00" & Month(Me.pickFromDate1.Value).ToString, 2) & "-" & _
                        Microsoft.VisualBasic.Right("00" & DatePart(DateInterval.Day, _
                        Me.pickFromDate1.Value).ToString, 2).ToString _
                        & "T" & _
                        Microsoft.VisualBasic.Right("00" & DatePart(DateInterval.Hour, Me.pickFromDate1.Value), 2) & _
                        ":" & Microsoft.VisualBasic.Right("00" & DatePart(DateInterval.Minute, Me.pickFromDate1.Value), 2) & _
                        ":00'")

                ' The upper bound is built the same way from pickToDate1. Nothing checks that it
                ' is later than the lower bound.
                QueryString = Replace(QueryString, "<<SETTINGDATEVALUE2>>", _
                        "N'" & _
                        Year(Me.pickToDate1.Value).ToString & "-" & _
                        Microsoft.VisualBasic.Right("00" & Month(Me.pickToDate1.Value).ToString, 2) & "-" & _
                        Microsoft.VisualBasic.Right("00" & DatePart(DateInterval.Day, _
                        Me.pickToDate1.Value).ToString, 2).ToString _
                        & "T" & _
                        Microsoft.VisualBasic.Right("00" & DatePart(DateInterval.Hour, Me.pickToDate1.Value), 2) & _
                        ":" & Microsoft.VisualBasic.Right("00" & DatePart(DateInterval.Minute, Me.pickToDate1.Value), 2) & _
                        ":00'")

                DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
                If Not DataReader.IsClosed Then DataReader.Close()


            End If

            ' A text or numeric search may also take a date filter. It is saved with the same
            ' AddSearchDateRange query type, so it becomes a second criterion alongside the first.
            ' A date search skips this because its range was already written above.
            If rdoSearchText.Checked Or rdoSearchNumbers.Checked Then

                If chkDateFilter.Checked Then
                    If (gstrRepositoryDatabaseName = "tempdb") Then
                        QueryString = Replace(My.Resources.ProjectConfigurationMaintTempdb, "<<QUERYTYPE>>", _
                            "N'AddSearchDateRange'")
                    Else
                        QueryString = Replace(My.Resources.ProjectConfigurationMaint, "<<QUERYTYPE>>", _
                            "N'AddSearchDateRange'")
                    End If
                    QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)

                    QueryString = Replace(QueryString, "<<SETTINGVALUE1>>", "NULL")
                    QueryString = Replace(QueryString, "<<SETTINGVALUE2>>", "NULL")
                    ' The filter uses the second pair of pickers, pickFromDate2 and pickToDate2,
                    ' with the same hand-built format and seconds fixed at 00.
                    QueryString = Replace(QueryString, "<<SETTINGDATEVALUE1>>", _
                            "N'" & _
                            Year(Me.pickFromDate2.Value).ToString & "-" & _
                            Microsoft.VisualBasic.Right("00" & Month(Me.pickFromDate2.Value).ToString, 2) & "-" & _
                            Microsoft.VisualBasic.Right("00" & DatePart(DateInterval.Day, _
                            Me.pickFromDate2.Value).ToString, 2).ToString _
                            & "T" & _
                            Microsoft.VisualBasic.Right("00" & DatePart(DateInterval.Hour, Me.pickFromDate2.Value), 2) & _
                            ":" & Microsoft.VisualBasic.Right("00" & DatePart(DateInterval.Minute, Me.pickFromDate2.Value), 2) & _
                            ":00'")

                    QueryString = Replace(QueryString, "<<SETTINGDATEVALUE2>>", _
                            "N'" & _
                            Year(Me.pickToDate2.Value).ToString & "-" & _
                            Microsoft.VisualBasic.Right("00" & Month(Me.pickToDate2.Value).ToString, 2) & "-" & _
                            Microsoft.VisualBasic.Right("00" & DatePart(DateInterval.Day, _
                            Me.pickToDate2.Value).ToString, 2).ToString _
                            & "T" & _
                            Microsoft.VisualBasic.Right("00" & DatePart(DateInterval.Hour, Me.pickToDate2.Value), 2) & _
                            ":" & Microsoft.VisualBasic.Right("00" & DatePart(DateInterval.Minute, Me.pickToDate2.Value), 2) & _
                            ":00'")

                    DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
                    If Not DataReader.IsClosed Then DataReader.Close()


                End If

            End If

            ' In VB, And binds tighter than Or, so this reads (stored "1" and now unchecked) or
            ' (stored "0" and now checked). The flag is written only when it changed. If
            ' strCaseInsensitive holds any value other than "1" or "0", nothing is written.
            If strCaseInsensitive = "1" And chkCaseInsensitive.Checked = False Or strCaseInsensitive = "0" And chkCaseInsensitive.Checked = True Then
                ' The two branches differ only in the value they send, N'1' when checked and N'0'
                ' when not.
                If chkCaseInsensitive.Checked Then
                    If (gstrRepositoryDatabaseName = "tempdb") Then
                        QueryString = Replace(My.Resources.ProjectConfigurationMaintTempdb, "<<QUERYTYPE>>", _
                            "N'SetInsensitiveCaseSearch'")
                    Else
                        QueryString = Replace(My.Resources.ProjectConfigurationMaint, "<<QUERYTYPE>>", _
                            "N'SetInsensitiveCaseSearch'")
                    End If
                    QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)

                    QueryString = Replace(QueryString, "<<SETTINGVALUE1>>", "N'1'")
                    QueryString = Replace(QueryString, "<<SETTINGVALUE2>>", "NULL")
                    QueryString = Replace(QueryString, "<<SETTINGDATEVALUE1>>", "NULL")
                    QueryString = Replace(QueryString, "<<SETTINGDATEVALUE2>>", "NULL")
                Else
                    If (gstrRepositoryDatabaseName = "tempdb") Then
                        QueryString = Replace(My.Resources.ProjectConfigurationMaintTempdb, "<<QUERYTYPE>>", _
                            "N'SetInsensitiveCaseSearch'")
                    Else
                        QueryString = Replace(My.Resources.ProjectConfigurationMaint, "<<QUERYTYPE>>", _
                            "N'SetInsensitiveCaseSearch'")
                    End If
                    QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)

                    QueryString = Replace(QueryString, "<<SETTINGVALUE1>>", "N'0'")
                    QueryString = Replace(QueryString, "<<SETTINGVALUE2>>", "NULL")
                    QueryString = Replace(QueryString, "<<SETTINGDATEVALUE1>>", "NULL")
                    QueryString = Replace(QueryString, "<<SETTINGDATEVALUE2>>", "NULL")
                End If
                ' One execute serves both branches, since either one leaves a complete QueryString
                ' behind.
                DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
                If Not DataReader.IsClosed Then DataReader.Close()
            End If


            'If All Tables has been checked, delete all tables from the current search

            If boolAllTables = False And radioAllTables.Checked = True Then
                ' This runs only when switching to all tables from a state that was not all
                ' tables. With no databases listed, the specified-table rows are not deleted, even
                ' though the all-tables option is chosen.
                If lstDatabases.Items.Count >= 1 Then
                    ' The grid is cleared before the repository delete. If the delete then fails,
                    ' the grid stays empty because ReloadFormData is skipped.
                    grdTables.Rows.Clear()
                    If (gstrRepositoryDatabaseName = "tempdb") Then
                        ' This template takes only the query type and project ID, so no setting
                        ' placeholders are filled.
                        QueryString = Replace(My.Resources.ProjectDatabaseSpecifiedTableMaintTempdb, "<<QUERYTYPE>>", "N'DeleteByProjectID'")
                    Else
                        QueryString = Replace(My.Resources.ProjectDatabaseSpecifiedTableMaint, "<<QUERYTYPE>>", "N'DeleteByProjectID'")
                    End If
                    QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)

                    DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
                    If Not DataReader.IsClosed Then DataReader.Close()

                End If
            End If

            ' The flag is written only when the checkbox differs from the stored Boolean, and the
            ' value sent is N'1' or N'0'.
            If boolSearchThroughTables <> chkIncludeTables.Checked Then
                If chkIncludeTables.Checked Then
                    If (gstrRepositoryDatabaseName = "tempdb") Then
                        QueryString = Replace(My.Resources.ProjectConfigurationMaintTempdb, "<<QUERYTYPE>>", _
                            "N'SetSearchThroughTables'")
                    Else
                        QueryString = Replace(My.Resources.ProjectConfigurationMaint, "<<QUERYTYPE>>", _
                            "N'SetSearchThroughTables'")
                    End If
                    QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)

                    QueryString = Replace(QueryString, "<<SETTINGVALUE1>>", "N'1'")
                    QueryString = Replace(QueryString, "<<SETTINGVALUE2>>", "NULL")
                    QueryString = Replace(QueryString, "<<SETTINGDATEVALUE1>>", "NULL")
                    QueryString = Replace(QueryString, "<<SETTINGDATEVALUE2>>", "NULL")
                Else
                    If (gstrRepositoryDatabaseName = "tempdb") Then
                        QueryString = Replace(My.Resources.ProjectConfigurationMaintTempdb, "<<QUERYTYPE>>", _
                            "N'SetSearchThroughTables'")
                    Else
                        QueryString = Replace(My.Resources.ProjectConfigurationMaint, "<<QUERYTYPE>>", _
                            "N'SetSearchThroughTables'")
                    End If
                    QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)

                    QueryString = Replace(QueryString, "<<SETTINGVALUE1>>", "N'0'")
                    QueryString = Replace(QueryString, "<<SETTINGVALUE2>>", "NULL")
                    QueryString = Replace(QueryString, "<<SETTINGDATEVALUE1>>", "NULL")
                    QueryString = Replace(QueryString, "<<SETTINGDATEVALUE2>>", "NULL")
                End If
                ' The execute is shared by both branches of the tables flag.
                DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
                If Not DataReader.IsClosed Then DataReader.Close()
            End If

            ' The views flag follows the same change-only rule and 1/0 values as the tables flag.
            If boolSearchThroughViews <> chkIncludeViews.Checked Then
                If chkIncludeViews.Checked Then
                    If (gstrRepositoryDatabaseName = "tempdb") Then
                        QueryString = Replace(My.Resources.ProjectConfigurationMaintTempdb, "<<QUERYTYPE>>", _
                            "N'SetSearchThroughViews'")
                    Else
                        QueryString = Replace(My.Resources.ProjectConfigurationMaint, "<<QUERYTYPE>>", _
                            "N'SetSearchThroughViews'")
                    End If
                    QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)

                    QueryString = Replace(QueryString, "<<SETTINGVALUE1>>", "N'1'")
                    QueryString = Replace(QueryString, "<<SETTINGVALUE2>>", "NULL")
                    QueryString = Replace(QueryString, "<<SETTINGDATEVALUE1>>", "NULL")
                    QueryString = Replace(QueryString, "<<SETTINGDATEVALUE2>>", "NULL")
                Else
                    If (gstrRepositoryDatabaseName = "tempdb") Then
                        QueryString = Replace(My.Resources.ProjectConfigurationMaintTempdb, "<<QUERYTYPE>>", _
                            "N'SetSearchThroughViews'")
                    Else
                        QueryString = Replace(My.Resources.ProjectConfigurationMaint, "<<QUERYTYPE>>", _
                            "N'SetSearchThroughViews'")
                    End If
                    QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)

                    QueryString = Replace(QueryString, "<<SETTINGVALUE1>>", "N'0'")
                    QueryString = Replace(QueryString, "<<SETTINGVALUE2>>", "NULL")
                    QueryString = Replace(QueryString, "<<SETTINGDATEVALUE1>>", "NULL")
                    QueryString = Replace(QueryString, "<<SETTINGDATEVALUE2>>", "NULL")
                End If
                ' The execute is shared by both branches of the views flag.
                DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
                If Not DataReader.IsClosed Then DataReader.Close()
            End If

            ' The rename runs only when the text box differs from the name held in strSearchName.
            ' The ProjectSetup template also takes a name and a sharing list.
            If Not strSearchName = txtSearchName.Text Then
                If (gstrRepositoryDatabaseName = "tempdb") Then
                    QueryString = Replace(My.Resources.ProjectSetupTempdb, "<<QUERYTYPE>>", _
                        "N'Rename'")
                Else
                    QueryString = Replace(My.Resources.ProjectSetup, "<<QUERYTYPE>>", _
                        "N'Rename'")
                End If
                QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)
                ' The new name gets the same quote doubling as the search text, so a name such as
                ' Bob's becomes N'Bob''s'.
                QueryString = Replace(QueryString, "<<PROJECTNAME>>", _
                        "N'" & Replace(txtSearchName.Text.ToString, "'", "''") & "'")
                ' The sharing list is passed as NULL because a rename supplies only the new name.
                QueryString = Replace(QueryString, "<<PROJECTSHARINGLIST>>", "NULL")
                DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
                If Not DataReader.IsClosed Then DataReader.Close()
            End If

            ' SetProjectDesc runs on every save, whatever changed. Name and sharing list are NULL,
            ' so the project ID is the only input this form gives it.
            If (gstrRepositoryDatabaseName = "tempdb") Then
                QueryString = Replace(My.Resources.ProjectSetupTempdb, "<<QUERYTYPE>>", _
                    "N'SetProjectDesc'")
            Else
                QueryString = Replace(My.Resources.ProjectSetup, "<<QUERYTYPE>>", _
                    "N'SetProjectDesc'")
            End If
            QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)
            QueryString = Replace(QueryString, "<<PROJECTNAME>>", "NULL")
            QueryString = Replace(QueryString, "<<PROJECTSHARINGLIST>>", "NULL")
            DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
            If Not DataReader.IsClosed Then DataReader.Close()

            ' This is reached only after every statement above completed without an exception.
            ReloadFormData()

        Catch ex As Exception

            ' Inside the Catch, Err.Description holds the message of the caught exception. The
            ' save stops here, with no retry.
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            ' The log records the form name and the last QueryString built. If the failure came
            ' before a new query was built, that is the text of the previous statement.
            Call gLogError(Me.Name, QueryString)

        Finally

            ' The Finally block restores the default cursor on both the success path and the error
            ' path.
            Me.Cursor = Cursors.Default

        End Try

    End Sub

End Class
