' Loads a saved search's name and settings from the repository database into the form's controls,
' and works out whether the user has since changed any of them. Each loader fills a resource SQL
' template, using the Tempdb variant when the repository database name is "tempdb", and runs it
' through gExecuteQueryAndReturnDataReader on gconnRepository. It then copies the rows into
' form-level fields such as strSearchName, strTypeOfSearch, strSearchText, the date and number
' ranges, boolFilteredOnDate and strCaseInsensitive. CheckForFormChanges compares the controls
' against those fields, so its result only means something after the loaders have run. DataReader
' and QueryString are shared fields that every query reuses, and QueryString is what gets logged
' on failure.
Imports Microsoft.Office.Interop.Word
Imports System.Math
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop

Partial Public Class FrmSearchDefinition
    Inherits System.Windows.Forms.Form

    'Declare Variables

    Public Sub LoadSearchName()
        ' Reads the project name for gstrProjectID into the text box and into strSearchName. If
        ' several rows come back, the last one read wins. If none come back, the text box stays
        ' empty.
        Try

            Me.Cursor = Cursors.WaitCursor

            ''Clear out the Display
            txtSearchName.Text = ""

            'Get the Search Name
            If gstrRepositoryDatabaseName = "tempdb" Then
                ' The query type is passed as an N-prefixed Unicode SQL literal. The same template
                ' is filled the same way for either database choice.
                QueryString = Replace(My.Resources.ProjectSetupTempdb, "<<QUERYTYPE>>", "N'GetProjectName'")
            Else
                QueryString = Replace(My.Resources.ProjectSetup, "<<QUERYTYPE>>", "N'GetProjectName'")
            End If

            ' Only the project id is real input. The name and sharing-list placeholders are
            ' replaced with the SQL literal NULL, so the template sees them as not supplied.
            QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)
            QueryString = Replace(QueryString, "<<PROJECTNAME>>", "NULL")
            QueryString = Replace(QueryString, "<<PROJECTSHARINGLIST>>", "NULL")

            DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)

            If DataReader.HasRows Then
                Do While DataReader.Read
                    'Display the Name
                    txtSearchName.Text = DataReader.Item(0).ToString
                    ' This is the baseline copy of the name, which CheckForFormChanges compares
                    ' against txtSearchName.Text.
                    strSearchName = DataReader.Item(0).ToString
                Loop
            Else
            End If
            ' Closed here because DataReader is a shared field that later queries reassign, and
            ' this method's Finally block does not close it.
            If DataReader.IsClosed = False Then
                DataReader.Close()
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            ' QueryString still holds the last SQL text built, so the log shows which query was
            ' running when the error occurred. The Finally block still runs after Exit Sub.
            gLogError(Me.Name, QueryString)
            Exit Sub
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Resets the baseline fields, then runs five queries in a fixed order: text/number settings,
    ''' date settings, case sensitivity, whether suggestions exist, and the suggestion limit. The
    ''' type of search has to be known before the date rows are applied, because a stored date range
    ''' is either the main search or an optional filter depending on that type.
    ''' </summary>
    Public Sub LoadSearchFor()

        Try
            Me.Cursor = Cursors.WaitCursor

            'Set Values to original
            strTypeOfTextSearch = ""
            strSearchText = ""
            strTypeOfSearch = ""
            strSearchNumbersFrom = ""
            strSearchNumbersTo = ""
            ' Setting a Date to Nothing gives Date.MinValue, which the later "= Nothing" tests
            ' treat as no date stored.
            dateSearchDatesFrom = Nothing
            dateSearchDatesTo = Nothing
            boolFilteredOnDate = False
            dateFilteredOnDateFrom = Nothing
            dateFilteredOnDateTo = Nothing


            'Setup the cboWordSearch
            cboWordSearch.Items.Clear()
            ' These three strings must match exactly the strTypeOfTextSearch values assigned
            ' below, because cboWordSearch.Text is set from those values and compared with them.
            cboWordSearch.Items.Add("Search for this exact wording or phrase:")
            cboWordSearch.Items.Add("Search for all of these words:")
            cboWordSearch.Items.Add("Search for one or more of these words:")
            cboWordSearch.SelectedIndex = 0

            'Default the SearchFor - Text Info
            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.ProjectConfigurationMaintTempdb, "<<QUERYTYPE>>", "N'GetSearchForInfo'")
            Else
                QueryString = Replace(My.Resources.ProjectConfigurationMaint, "<<QUERYTYPE>>", "N'GetSearchForInfo'")
            End If

            QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)
            QueryString = Replace(QueryString, "<<SETTINGVALUE1>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGVALUE2>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGDATEVALUE1>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGDATEVALUE2>>", "NULL")

            DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)


            If DataReader.HasRows Then
                Do While DataReader.Read

                    ' Each row is a setting name with its values in columns 1 and 2. Rows are
                    ' checked in order, and a later match overwrites an earlier one. For example,
                    ' a SearchForAllTheseWords row followed by a SearchNumericRange row ends as
                    ' "Numbers", with strSearchText still holding the words.
                    If DataReader.Item(0).ToString = "SearchForExactPhrase" Then
                        strTypeOfSearch = "Text"
                        strTypeOfTextSearch = "Search for this exact wording or phrase:"
                        strSearchText = DataReader.Item(1).ToString
                    End If

                    If DataReader.Item(0).ToString = "SearchForAllTheseWords" Then
                        strTypeOfSearch = "Text"
                        strTypeOfTextSearch = "Search for all of these words:"
                        strSearchText = DataReader.Item(1).ToString
                    End If

                    If DataReader.Item(0).ToString = "SearchForOneOrMoreOfTheseWords" Then
                        strTypeOfSearch = "Text"
                        strTypeOfTextSearch = "Search for one or more of these words:"
                        strSearchText = DataReader.Item(1).ToString
                    End If

                    If DataReader.Item(0).ToString = "SearchNumericRange" Then
                        strTypeOfSearch = "Numbers"
                        strSearchNumbersFrom = DataReader.Item(1).ToString
                        strSearchNumbersTo = DataReader.Item(2).ToString
                    End If

                Loop
            Else

            End If
            If DataReader.IsClosed = False Then
                DataReader.Close()
            End If

            ' All four pickers start at the current time, so any picker not set below shows today
            ' rather than an earlier project's dates.
            pickFromDate1.Value = Now()
            pickToDate1.Value = Now()
            pickFromDate2.Value = Now()
            pickToDate2.Value = Now()


            'Default the SearchFor - Date Info
            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.ProjectConfigurationMaintTempdb, "<<QUERYTYPE>>", "N'GetSearchForDateInfo'")
            Else
                QueryString = Replace(My.Resources.ProjectConfigurationMaint, "<<QUERYTYPE>>", "N'GetSearchForDateInfo'")
            End If

            QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)
            QueryString = Replace(QueryString, "<<SETTINGVALUE1>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGVALUE2>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGDATEVALUE1>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGDATEVALUE2>>", "NULL")

            DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)

            If DataReader.HasRows Then
                Do While DataReader.Read
                    If DataReader.Item(0).ToString = "SearchDateRange" Then
                        dateSearchDatesFrom = DataReader.Item(1)
                        dateSearchDatesTo = DataReader.Item(2)
                    End If
                Loop
            Else

            End If
            If DataReader.IsClosed = False Then
                DataReader.Close()
            End If


            ' Text and Numbers are chosen only when a matching row was found. Otherwise the search
            ' falls back to Dates, so a project with no stored settings opens as a date search
            ' covering today.
            If strTypeOfSearch = "Text" Then
                ' In Visual Basic, comparing a String with Nothing is also true for an empty
                ' string.
                If strTypeOfTextSearch = Nothing Then
                    strTypeOfTextSearch = "Search for this exact wording or phrase:"
                End If

                cboWordSearch.Text = strTypeOfTextSearch
                rdoSearchText.Checked = True


                'Because this changes the Number On Changed Event - ShouldReset IsAnyControllerOnFormChanged

                boolAllowtxtTextEvent = False
                ' With the flag off, the txtText change handler skips its work, so filling the box
                ' from storage is not counted as a user edit.
                txtText.Text = strSearchText
                boolAllowtxtTextEvent = True

            ElseIf strTypeOfSearch = "Numbers" Then
                rdoSearchNumbers.Checked = True
                If IsNumeric(strSearchNumbersFrom) Then
                    ' NumFromNumber.Value is a Decimal, and the string is converted implicitly.
                    ' The IsNumeric guard skips empty or non-numeric values, which would otherwise
                    ' fail to convert. A value outside the control's Minimum or Maximum still
                    ' raises an exception, which the Catch block handles.
                    NumFromNumber.Value = strSearchNumbersFrom
                End If
                If IsNumeric(strSearchNumbersTo) Then
                    NumToNumber.Value = strSearchNumbersTo
                End If
            Else
                ' The fallback also sets strTypeOfSearch, so CheckForFormChanges takes its Dates
                ' branch for this search.
                strTypeOfSearch = "Dates"
                rdoSearchDates.Checked = True
                'Default the search dates to now
                dateNow = Now
                If dateSearchDatesFrom = Nothing Then dateSearchDatesFrom = dateNow
                If dateSearchDatesTo = Nothing Then dateSearchDatesTo = dateNow
                pickFromDate1.Value = dateSearchDatesFrom
                pickToDate1.Value = dateSearchDatesTo
            End If

            ' For text and number searches, a stored date range becomes the optional date filter
            ' in the second pair of pickers, and only when both ends are present. For example,
            ' Numbers with a range of 1 to 31 January checks chkDateFilter and fills pickFromDate2
            ' and pickToDate2. It also copies the range into the dateFilteredOnDate fields as the
            ' filter baseline.
            If strTypeOfSearch = "Numbers" Or strTypeOfSearch = "Text" Then
                If dateSearchDatesFrom = Nothing Or dateSearchDatesTo = Nothing Then
                    boolFilteredOnDate = False
                    chkDateFilter.Checked = False
                Else
                    boolFilteredOnDate = True
                    chkDateFilter.Checked = True

                    dateNow = Now
                    If dateSearchDatesFrom = Nothing Then dateSearchDatesFrom = dateNow
                    If dateSearchDatesTo = Nothing Then dateSearchDatesTo = dateNow

                    pickFromDate2.Value = dateSearchDatesFrom
                    pickToDate2.Value = dateSearchDatesTo
                    dateFilteredOnDateFrom = dateSearchDatesFrom
                    dateFilteredOnDateTo = dateSearchDatesTo
                End If
            End If

            'Make sure the radio buttons and enabled/disabled status correct
            HandleSearchForRadioButtons()

            'Refresh Date2Filter
            RefreshDate2Filter()

            'Default the ComboBox for Case Sensitivity
            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.ProjectConfigurationMaintTempdb, "<<QUERYTYPE>>", "N'GetInsensitiveCaseSearch'")
            Else
                QueryString = Replace(My.Resources.ProjectConfigurationMaint, "<<QUERYTYPE>>", "N'GetInsensitiveCaseSearch'")
            End If

            QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)
            QueryString = Replace(QueryString, "<<SETTINGVALUE1>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGVALUE2>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGDATEVALUE1>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGDATEVALUE2>>", "NULL")

            DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)


            If DataReader.HasRows Then
                ' The last row's column 1 is kept as text. The string "1" checks the box, and any
                ' other value leaves it unchecked.
                Do While DataReader.Read
                    'This is used in Future Search Settings Window
                    strCaseInsensitive = DataReader.Item(1).ToString
                Loop
            Else

            End If
            If DataReader.IsClosed = False Then
                DataReader.Close()
            End If

            ' Case sensitivity only applies to text searches, so for the other types the box is
            ' cleared and disabled.
            If strTypeOfSearch = "Text" Then
                If strCaseInsensitive = "1" Then
                    chkCaseInsensitive.Checked = True
                Else
                    chkCaseInsensitive.Checked = False
                End If
                chkCaseInsensitive.Enabled = True
            Else
                chkCaseInsensitive.Checked = False
                chkCaseInsensitive.Enabled = False
            End If

            ' See if Suggestions exists for any database
            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.SuggestionMaintTempdb, "<<QUERYTYPE>>", "N'SuggestionsExistsCheck'")
            Else
                QueryString = Replace(My.Resources.SuggestionMaint, "<<QUERYTYPE>>", "N'SuggestionsExistsCheck'")
            End If

            ' This check does not depend on the project, so the database name and input text
            ' placeholders are both passed as NULL.
            QueryString = Replace(QueryString, "<<DATABASENAME>>", "NULL")
            QueryString = Replace(QueryString, "<<INPUTTEXT>>", "NULL")

            DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)

            If DataReader.HasRows Then
                Do While DataReader.Read
                    ' A first column of "0" turns the flag on, and any other value turns it off.
                    ' If several rows come back, the last row decides.
                    If DataReader.Item(0).ToString = "0" Then
                        boolShowSuggestionsButton = True
                    Else
                        boolShowSuggestionsButton = False
                    End If

                Loop
            Else

            End If
            If DataReader.IsClosed = False Then
                DataReader.Close()
            End If

            ' The Suggestions button is shown only for a text search, using the radio button set
            ' earlier in this method.
            If rdoSearchText.Checked = True And boolShowSuggestionsButton = True Then
                btnSuggestions.Enabled = True
                btnSuggestions.Visible = True
            Else
                btnSuggestions.Enabled = False
                btnSuggestions.Visible = False
            End If

            'Get the Data into strMaxQuerySuggestionsToDisplay
            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.RepositorySettingSetupTempdb, "<<QUERYTYPE>>", "N'GetMaxQuerySuggestionsToDisplay'")
            Else
                QueryString = Replace(My.Resources.RepositorySettingSetup, "<<QUERYTYPE>>", "N'GetMaxQuerySuggestionsToDisplay'")
            End If

            QueryString = Replace(QueryString, "<<SETTINGVALUE>>", "NULL")

            DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)

            If DataReader.HasRows Then
                Do While DataReader.Read
                    ' The limit is kept as text from the first column of the last row, and this
                    ' method does not read it again.
                    strMaxQuerySuggestionsToDisplay = DataReader.Item(0).ToString
                Loop
            Else

            End If
            If DataReader.IsClosed = False Then
                DataReader.Close()
            End If

            ' Spell check is only switched on here, and only when a text search already has text.
            ' This method never disables it.
            If rdoSearchText.Checked = True And txtText.Text.Length > 0 Then
                btnSpellCheck.Enabled = True
            End If


        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
            Exit Sub
        Finally
            ' This covers an exception that left a reader open partway through. The Nothing test
            ' covers a failure before any reader was assigned.
            If DataReader IsNot Nothing AndAlso DataReader.IsClosed = False Then
                DataReader.Close()
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Compares each control with the baseline fields set by the loaders. Each difference sets
    ''' lboolSomethingOnFormChanged to True, and nothing here sets it back to False, so one detected
    ''' change stays recorded until other code resets it.
    ''' </summary>
    Private Sub CheckForFormChanges()

        Try

            'Search For
            If strTypeOfSearch = "Text" Then


                'Checking Radio Button
                If rdoSearchText.Checked = False Then
                    lboolSomethingOnFormChanged = True
                End If

                'Main Combo Box and Text Box Information
                If cboWordSearch.Text.ToString <> strTypeOfTextSearch Or txtText.Text <> strSearchText Then
                    lboolSomethingOnFormChanged = True
                End If

            ElseIf strTypeOfSearch = "Numbers" Then

                'Checking Radio Button
                If rdoSearchNumbers.Checked = False Then
                    lboolSomethingOnFormChanged = True
                End If

                'Main Combo Box and Text Box Information
                If IsNumeric(strSearchNumbersFrom) And IsNumeric(strSearchNumbersTo) Then
                    ' The Decimal control values are compared with the baseline strings through
                    ' implicit conversion, so a baseline of "10" and a control value of 10 count
                    ' as equal.
                    If NumFromNumber.Value <> strSearchNumbersFrom Or NumToNumber.Value <> strSearchNumbersTo Then
                        lboolSomethingOnFormChanged = True
                    End If
                Else
                    ' When either stored bound is not numeric, a Numbers search is always reported
                    ' as changed.
                    lboolSomethingOnFormChanged = True
                End If

            ElseIf strTypeOfSearch = "Dates" Then


                'Checking Radio Button
                If rdoSearchDates.Checked = False Then
                    lboolSomethingOnFormChanged = True
                End If

                'Main Combo Box and Text Box Information
                If IsDate(pickFromDate1.Value) And IsDate(pickToDate1.Value) Then
                    ' Dates are compared only when both baseline ends are set. In Dates mode the
                    ' loader fills any missing end with the load time.
                    If dateSearchDatesFrom <> Nothing And dateSearchDatesTo <> Nothing Then
                        If pickFromDate1.Value <> dateSearchDatesFrom Or pickToDate1.Value <> dateSearchDatesTo Then
                            lboolSomethingOnFormChanged = True
                        End If
                    End If
                End If
            End If

            'Search Name
            If strSearchName <> txtSearchName.Text Then
                lboolSomethingOnFormChanged = True
            End If

            'Check if chkDateFilter changed
            If chkDateFilter.Checked <> boolFilteredOnDate Then
                lboolSomethingOnFormChanged = True
            End If

            ' The filter dates are only compared while the filter is ticked. Ticking or unticking
            ' it is caught by the check just above.
            If chkDateFilter.Checked = True Then
                If IsDate(pickFromDate2.Value) And IsDate(pickToDate2.Value) Then
                    If dateFilteredOnDateFrom <> Nothing And dateFilteredOnDateTo <> Nothing Then
                        If pickFromDate2.Value <> dateFilteredOnDateFrom Or pickToDate2.Value <> dateFilteredOnDateTo Then
                            lboolSomethingOnFormChanged = True
                        End If
                    End If
                End If
            End If

            'Check if radioAllTables Changed
            If boolAllTables <> radioAllTables.Checked Then
                lboolSomethingOnFormChanged = True
            End If

            'Check if Case was changed
            If (strCaseInsensitive = 1 And chkCaseInsensitive.Checked = False) Or (strCaseInsensitive = 0 And chkCaseInsensitive.Checked = True) Then
                lboolSomethingOnFormChanged = True
            End If

            'Check if Within chkIncludeTables Changed
            If boolSearchThroughTables <> chkIncludeTables.Checked Then
                lboolSomethingOnFormChanged = True
            End If

            'Check if Within chkIncludeViews Changed
            If boolSearchThroughViews <> chkIncludeViews.Checked Then
                lboolSomethingOnFormChanged = True
            End If

            ' The global flag is only raised here, never lowered, so other code decides when it is
            ' cleared.
            If lboolSomethingOnFormChanged = True Then
                'Set the variable to determine whether to ask the user is they want ot save change
                'for the selected entity
                gboolSomethingOnFormChanged = True
            End If


        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            ' Nothing is logged as query text because this method runs no query.
            gLogError(Me.Name, "")
            Exit Sub
        End Try

    End Sub

End Class
