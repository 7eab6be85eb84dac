' Drives a form where the user defines a database search: whether to search text, a numeric range
' or a date range, an optional second date range that filters text and number searches, which
' databases and tables or views to search, and optional name, schedule and time limit. On load it
' sets tooltips, shapes the tables grid and refills the controls through ReloadFormData. In
' archive mode it locks everything except the database list and the grid. The radio and checkbox
' handlers show only the inputs that belong to the chosen kind of search. btnSearch_Click builds a
' short summary string, runs its checks in a fixed order, saves changes, clears archive state and
' opens the summary dialog, and DecideToCloseForm then decides whether this form stays open. State
' is shared with other forms through flags and strings, such as gboolInArchiveMode and
' gstrSpecialText, that this class reads and sets but does not declare.
Imports System.Data.OleDb
Imports System.Object
Imports microsoft.office.interop
Partial Public Class FrmSearchDefinition
    Inherits System.Windows.Forms.Form


#Region "Form Level Variables"
    Private Sub FrmSearchDefinition_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.ToolTip1.IsBalloon = False
            Me.ToolTip1.UseFading = True
            Me.ToolTip1.SetToolTip(Me.txtSearchName, "If you want to refer to this search later on, provide a name for it")
            Me.ToolTip1.SetToolTip(Me.cboWordSearch, "Choose an option from this dropdown to select a way to search")
            Me.ToolTip1.SetToolTip(Me.txtText, "Enter a word or phrase to search for")
            Me.ToolTip1.SetToolTip(Me.chkDateFilter, "Select rows that match the criteria above within this date range.")
            Me.ToolTip1.SetToolTip(Me.btnSuggestions, "Items can be added to provide a list of search suggestions (optional)")
            Me.ToolTip1.SetToolTip(Me.btnSpecialText, "Add international and/or special characters")
            Me.ToolTip1.SetToolTip(Me.chkIncludeViews, "Views are virtual table whose contents are defined by a query. Views may take longer to search, may result in errors if poorly constructed, and may require intervention from your DBA if the tables are outside of the selected database.")
            Me.ToolTip1.SetToolTip(Me.pickFromDate1, "Edit parts of the date or click on the date dropdown for a selectable calendar")
            Me.ToolTip1.SetToolTip(Me.pickToDate1, "Edit parts of the date or click on the date dropdown for a selectable calendar")
            Me.ToolTip1.SetToolTip(Me.pickFromDate2, "Edit parts of the date or click on the date dropdown for a selectable calendar")
            Me.ToolTip1.SetToolTip(Me.pickToDate2, "Edit parts of the date or click on the date dropdown for a selectable calendar")
            Me.ToolTip1.SetToolTip(Me.chkCaseInsensitive, "If the database search default is case sensitive, this option will override and make the search case insensitive")
            Me.ToolTip1.SetToolTip(Me.chkMaxSearch, "Specify a maximum run time for the search. When time runs out, the search will terminate at that point.")
            Me.ToolTip1.SetToolTip(Me.numMaxSearchQuantity, "Specify a maximum run time for the search. When time runs out, the search will terminate at that point.")
            Me.ToolTip1.SetToolTip(Me.cmbMaxSearchUnit, "Specify a maximum run time for the search. When time runs out, the search will terminate at that point.")
            Me.ToolTip1.SetToolTip(Me.pickerScheduleDate, "The application must be running at the scheduled time to perform the search")
            Me.ToolTip1.SetToolTip(Me.pickerScheduleTime, "The application must be running at the scheduled time to perform the search")
            Me.ToolTip1.SetToolTip(Me.chkSchedule, "The application must be running at the scheduled time to perform the search")
            Me.ToolTip1.SetToolTip(Me.radioSomeTables, "Select tables and views to include in the search")
            Me.ToolTip1.SetToolTip(Me.btnEditTables, "Select tables and views to include in the search")
            Me.ToolTip1.SetToolTip(Me.btnSpellCheck, "This feature is only active when a text search option is selected and text entered to search for.")

            Me.lblTablesCount.Text = ""

            ' The grid gets five columns. Column 0 holds the hidden ObjectID, and the sort on the
            ' Database column is set before any rows exist. The grid is read-only and has no add
            ' or delete rows, so its rows can only change through the code that loads it.
            With grdTables
                .ColumnCount = 5
                .Columns(0).Name = "ObjectID"
                .Columns(1).Name = "Database"
                .Sort(.Columns(1), ComponentModel.ListSortDirection.Ascending)
                .Columns(2).Name = "Type"
                .Columns(3).Name = "Schema (Owner)"
                .Columns(4).Name = "Table Name"
                .Columns(0).Width = 5
                .Columns(0).Visible = False
                .Columns(2).Visible = True
                .AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
                .ReadOnly = True
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .RowHeadersVisible = False
            End With

            ' Saves the caller's gboolSuppressViewTip, forces it to True for the whole reload,
            ' then puts the old value back. Any code that reads the flag while the controls are
            ' being filled therefore sees True. ReloadFormData catches its own errors, so the
            ' restore line always runs.
            Dim blnOldSetting As Boolean
            blnOldSetting = gboolSuppressViewTip
            gboolSuppressViewTip = True
            Call ReloadFormData()
            gboolSuppressViewTip = blnOldSetting


            ' Set only after ReloadFormData has filled the controls.
            boolAllowtxtTextEvent = True

            ' One captured instant seeds both schedule pickers, so the date and time start out
            ' consistent with each other.
            dateNow = Now
            pickerScheduleDate.Value = dateNow
            pickerScheduleTime.Value = dateNow

            ' The time limit is seeded from global defaults. An index outside the unit list's
            ' range (other than -1) makes SelectedIndex throw, and the Catch below reports it.
            Me.numMaxSearchQuantity.Value = gintMaximumSearchTimeQuantity
            Me.cmbMaxSearchUnit.SelectedIndex = gintMaximumSearchTimeUnitListIndex

            ' Archive mode turns the button into "Get Archived Results..." and disables the search
            ' criteria, the database and table editing, the name, the time limit, the schedule,
            ' spell check and suggestions. Only the database list, the grid (when it has rows),
            ' the layout panel and Close stay usable.
            If gboolInArchiveMode Then
                Me.btnSearch.Text = "Get Archived Results..."
                Me.grpSearchFor.Enabled = False
                Me.grpDatabase.Enabled = True
                Me.lstDatabases.Enabled = True
                Me.btnEditDatabases.Enabled = False
                Me.radioAllTables.Enabled = False
                Me.radioSomeTables.Enabled = False
                Me.btnEditTables.Enabled = False
                Me.lblTablesCount.Enabled = False
                If Me.grdTables.Rows.Count > 0 Then
                    Me.grdTables.Enabled = True
                Else
                    Me.grdTables.Enabled = False
                End If

                Me.TableLayoutPanel1.Enabled = True

                Me.btnSpellCheck.Enabled = False

                Me.btnClose.Enabled = True

                Me.lblSearchName.Enabled = False
                Me.txtSearchName.Enabled = False
                Me.chkMaxSearch.Enabled = False
                Me.numMaxSearchQuantity.Enabled = False
                Me.cmbMaxSearchUnit.Enabled = False
                Me.chkSchedule.Enabled = False
                Me.pickerScheduleDate.Enabled = False
                Me.pickerScheduleTime.Enabled = False
                Me.btnSuggestions.Enabled = False

            End If

        Catch ex As Exception

            ' Err.Description carries the message of the exception caught here. The error is shown
            ' and then logged under the form name.
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            Call gLogError(Me.Name, "")

        End Try

    End Sub
    ''' <summary>
    ''' Both change flags are cleared first, so the state right after loading counts as unchanged.
    ''' The loaders then run in a fixed order: search name, search criteria, databases, tables, and
    ''' the table/view include options.
    ''' </summary>
    Private Sub ReloadFormData()
        Try

            gboolSomethingOnFormChanged = False
            lboolSomethingOnFormChanged = False

            Call LoadSearchName()
            Call LoadSearchFor()

            Call LoadDatabaseList()

            Call LoadTableList()
            Call LoadIncludeTableView()

        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            ' QueryString is a value held outside this method and is passed to the log as context.
            Call gLogError(Me.Name, QueryString)

        End Try
    End Sub
    ''' <summary>
    ''' Disposing the default form instance before ShowDialog makes Visual Basic create a fresh
    ''' instance, so the dialog opens without leftover state. After the modal dialog closes, both
    ''' the database list and the table list are reloaded.
    ''' </summary>
    Private Sub btnEditDatabases_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditDatabases.Click
        Try
            frmSelectDatabases.Dispose()
            frmSelectDatabases.ShowDialog()

            Call LoadDatabaseList()
            Call LoadTableList()
        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            Call gLogError(Me.Name, QueryString)

        End Try
    End Sub
    ''' <summary>
    ''' Table selection needs at least one of Tables or Views checked, which produces a message. It
    ''' also needs at least one listed database; with none, the click does nothing.
    ''' </summary>
    Private Sub btnEditTables_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditTables.Click
        Try
            If Me.chkIncludeTables.Checked = False And Me.chkIncludeViews.Checked = False Then
                MsgBox("Please choose whether to search through Views and/or Tables.", MsgBoxStyle.Information, "Invalid Selection")
                Exit Sub
            End If

            If Me.lstDatabases.Items.Count >= 1 Then

                frmSelectTables.Dispose()
                frmSelectTables.ShowDialog()

                Call LoadTableList()
            End If
        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            Call gLogError(Me.Name, QueryString)

        End Try
    End Sub
    ''' <summary>
    ''' Both radio handlers go to one method. When the choice switches, CheckedChanged fires on both
    ''' buttons, so HandleTablesRadio runs twice.
    ''' </summary>
    Private Sub radioAllTables_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radioAllTables.CheckedChanged
        Call HandleTablesRadio()
    End Sub
    Private Sub radioSomeTables_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radioSomeTables.CheckedChanged
        Call HandleTablesRadio()
    End Sub
    ''' <summary>
    ''' "Some tables" enables Edit, shows the grid and puts the grid's row count in parentheses to
    ''' the right of radioSomeTables; for example, 3 rows gives "(3)". "All tables" disables Edit,
    ''' hides the grid and blanks the label.
    ''' </summary>
    Private Sub HandleTablesRadio()
        Try
            If Me.radioSomeTables.Checked Then
                Me.radioAllTables.Checked = False
                Me.btnEditTables.Enabled = True
                Me.grdTables.Visible = True
                Me.lblTablesCount.Text = "(" & Me.grdTables.Rows.Count & ")"
                Me.lblTablesCount.Top = Me.radioSomeTables.Top
                Me.lblTablesCount.Left = Me.radioSomeTables.Left + Me.radioSomeTables.Width
            End If


            If Me.radioAllTables.Checked Then
                Me.radioSomeTables.Checked = False
                Me.btnEditTables.Enabled = False
                Me.grdTables.Visible = False
                Me.lblTablesCount.Text = ""
                Me.lblTablesCount.Top = Me.radioSomeTables.Top
                Me.lblTablesCount.Left = Me.radioSomeTables.Left + Me.radioSomeTables.Width
            End If

            If Me.radioSomeTables.Checked = True Then
                Me.radioAllTables.Checked = False
                Me.btnEditTables.Enabled = True
                Me.grdTables.Visible = True
            End If

            If Me.radioAllTables.Checked = True Then
                Me.radioSomeTables.Checked = False
                Me.btnEditTables.Enabled = False
                Me.grdTables.Visible = False
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            Call gLogError(Me.Name, "")
        End Try

    End Sub
    ''' <summary>
    ''' Shows the special-text dialog modally, disposes it so the next click gets a new instance,
    ''' then appends whatever gstrSpecialText holds to the end of txtText, not at the cursor. If
    ''' that value is empty, the text is unchanged.
    ''' </summary>
    Private Sub btnSpecialText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpecialText.Click
        Try


            frmAddSpecialText.ShowDialog()
            frmAddSpecialText.Dispose()
            Me.txtText.Text = Me.txtText.Text & gstrSpecialText
        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            Call gLogError(Me.Name, "")

        End Try
    End Sub
    ''' <summary>
    ''' Hides every criteria input first and then reveals only the set for the checked radio. Dates
    ''' get the first date range, and case-insensitive is turned off and unchecked. Numbers get the
    ''' numeric range, with case-insensitive also off. Text gets the text box, the special-text
    ''' button, the word-search combo and case-insensitive. Spell check stays disabled on every path
    ''' here.
    ''' </summary>
    Private Sub HandleSearchForRadioButtons()
        Try
            Me.btnSpellCheck.Enabled = False
            Me.txtText.Visible = False
            Me.btnSpecialText.Visible = False
            Me.cboWordSearch.Enabled = False
            Me.NumFromNumber.Visible = False
            Me.NumToNumber.Visible = False
            Me.lblNumberAnd.Visible = False
            Me.pickFromDate1.Visible = False
            Me.pickToDate1.Visible = False
            Me.lblDate1And.Visible = False
            Me.chkDateFilter.Visible = False
            Me.pickFromDate2.Visible = False
            Me.pickToDate2.Visible = False
            Me.lblDate2And.Visible = False

            If Me.rdoSearchDates.Checked Then
                Me.pickFromDate1.Visible = True
                Me.pickToDate1.Visible = True
                Me.lblDate1And.Visible = True
                Me.chkCaseInsensitive.Enabled = False
                Me.chkCaseInsensitive.Checked = False
            ElseIf Me.rdoSearchNumbers.Checked Then
                Me.NumFromNumber.Visible = True

                Me.NumToNumber.Visible = True
                Me.lblNumberAnd.Visible = True
                Me.btnSpellCheck.Enabled = False
                Me.chkCaseInsensitive.Enabled = False
                Me.chkCaseInsensitive.Checked = False
            ElseIf Me.rdoSearchText.Checked Then
                Me.txtText.Visible = True

                Me.btnSpecialText.Enabled = True
                Me.btnSpecialText.Visible = True
                Me.cboWordSearch.Enabled = True
                Me.chkCaseInsensitive.Enabled = True

                ' When the word-search combo shows no text and has items, it defaults to
                ' SelectedIndex 1, the second item.
                If Me.cboWordSearch.Text Is Nothing Then
                    If Me.cboWordSearch.Items.Count > 0 Then
                        Me.cboWordSearch.SelectedIndex = 1
                    End If
                End If

                If Me.cboWordSearch.Text.ToString = "" Then
                    If Me.cboWordSearch.Items.Count > 0 Then
                        Me.cboWordSearch.SelectedIndex = 1
                    End If
                End If

            End If

            ' Suggestions appear only for a text search, and only when boolShowSuggestionsButton
            ' is True.
            If Me.rdoSearchText.Checked = True And boolShowSuggestionsButton = True Then
                Me.btnSuggestions.Enabled = True
                Me.btnSuggestions.Visible = True
            Else
                Me.btnSuggestions.Enabled = False
                Me.btnSuggestions.Visible = False
            End If


            ' The date filter checkbox is shown only for number and text searches. For a date
            ' search, the second range stays hidden from the reset above even if chkDateFilter is
            ' still checked.
            If Me.rdoSearchNumbers.Checked Or Me.rdoSearchText.Checked Then
                Me.chkDateFilter.Visible = True

                RefreshDate2Filter()
            End If
        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            Call gLogError(Me.Name, "")

        End Try
    End Sub

    Private Sub rdoSearchDates_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoSearchDates.CheckedChanged
        Call HandleSearchForRadioButtons()
    End Sub

    Private Sub rdoSearchNumbers_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoSearchNumbers.CheckedChanged
        Call HandleSearchForRadioButtons()
    End Sub

    Private Sub rdoSearchText_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoSearchText.CheckedChanged
        Call HandleSearchForRadioButtons()
    End Sub
    Private Sub chkDateFilter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDateFilter.CheckedChanged
        Call RefreshDate2Filter()
    End Sub
    ''' <summary>
    ''' The second date range and its "and" label are visible exactly when chkDateFilter is checked.
    ''' This runs from the checkbox and from HandleSearchForRadioButtons.
    ''' </summary>
    Private Sub RefreshDate2Filter()
        Try

            If Me.chkDateFilter.Checked = False Then
                Me.pickFromDate2.Visible = False
                Me.pickToDate2.Visible = False
                Me.lblDate2And.Visible = False
            Else
                Me.pickFromDate2.Visible = True
                Me.pickToDate2.Visible = True
                Me.lblDate2And.Visible = True
            End If

        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            Call gLogError(Me.Name, "")

        End Try

    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Returns True when the search must not go ahead, and False to proceed. Blocking problems are
    ''' empty text, more than 3990 characters, or gCheckForSQLInjection returning True. These do not
    ''' exit early, so the later warnings can still be shown. Warnings about noise words, word
    ''' endings and leading or trailing spaces are collected into one prompt. Answering Yes ("go
    ''' back and edit") also returns True.
    ''' </summary>
    Private Function ValidateSearchString() As Boolean

        Dim intFound As Integer
        intFound = 0

        Dim strSearchStringParts(1) As String
        Dim strNoiseWords As String = ""
        Dim strEndings As String = ""
        Dim strErrorNotes As String = ""
        strErrorNotes = ""

        ' Defaults to False, meaning proceed, unless a check below sets it.
        ValidateSearchString = False

        Try
            If txtText.Text = "" Then
                MsgBox("Please enter text to search on", MsgBoxStyle.Information, "Invalid Search Text")
                ValidateSearchString = True
            End If

            If Len(txtText.Text.ToString) > 3990 Then
                MsgBox("The maximum length is 3990.  Please enter text to search on", MsgBoxStyle.Information, "Invalid Search Text")
                ValidateSearchString = True
            End If
            If gCheckForSQLInjection(txtText.Text.ToString) Then
                ValidateSearchString = True
            End If

            ' Noise-word and ending checks run only when the text contains neither "|{" nor "}|".
            ' The words come from WordParser, splitting on spaces, and replace the two-element
            ' array declared above.
            If InStr(txtText.Text, "|{", CompareMethod.Text) = 0 And InStr(txtText.Text, "}|", CompareMethod.Text) = 0 Then
                strSearchStringParts = WordParser(txtText.Text, " ")
                ' Each check runs only when its setting string equals "1". A list that is Nothing
                ' skips the comparison.
                If gstrValidateNoiseWords = "1" Then
                    If gstrNoiseWords Is Nothing Then
                    Else
                        If UBound(strSearchStringParts) >= 0 Then
                            For intCount = 0 To UBound(strSearchStringParts)
                                For intCount2 = 0 To UBound(gstrNoiseWords)
                                    ' A noise word is added once per matching word in the search,
                                    ' so duplicates repeat. For example, "the cat the" with noise
                                    ' word "the" produces "'the,the'".
                                    If gstrNoiseWords(intCount2) = strSearchStringParts(intCount) Then
                                        strNoiseWords = strNoiseWords & gstrNoiseWords(intCount2) & ","
                                    End If
                                Next
                            Next
                        End If
                    End If
                    If strNoiseWords <> "" Then
                        ' Drops the final comma and wraps the list in single quotes for the
                        ' message.
                        strNoiseWords = Mid(strNoiseWords, 1, Len(strNoiseWords) - 1)
                        strNoiseWords = "'" & strNoiseWords & "'"
                        strErrorNotes = strErrorNotes & "'Noise/Stop Words' may slow down searches and produce unexpected results.  Consider removing these noise/stop words: " & strNoiseWords & vbNewLine & vbNewLine
                    End If


                End If


                If gstrValidateWordEndings = "1" Then
                    If gstrWordEndings Is Nothing Then
                    Else
                        If UBound(strSearchStringParts) >= 0 Then
                            For intCount = 0 To UBound(strSearchStringParts)
                                For intCount2 = 0 To UBound(gstrWordEndings)
                                    ' Right takes as many trailing characters as the ending is
                                    ' long. For example, word "running" and ending "ing" gives
                                    ' Right("running", 3) = "ing", which matches. A word shorter
                                    ' than the ending comes back whole and matches only if it
                                    ' equals the ending.
                                    If gstrWordEndings(intCount2) = Microsoft.VisualBasic.Right(strSearchStringParts(intCount), Len(gstrWordEndings(intCount2))) Then
                                        strEndings = strEndings & gstrWordEndings(intCount2) & ","
                                    End If
                                Next
                            Next
                        End If
                    End If


                    If strEndings <> "" Then
                        strEndings = Mid(strEndings, 1, Len(strEndings) - 1)
                        strEndings = "'" & strEndings & "'"
                        strErrorNotes = strErrorNotes & "Some 'Word Endings' may produce unexpected results.  Consider removing these word endings: " & strEndings & vbNewLine & vbNewLine
                    End If
                End If

            End If
            ' Left and Right of an empty string return "", so empty text triggers neither space
            ' warning.
            If Microsoft.VisualBasic.Right(txtText.Text, 1) = " " Then
                strErrorNotes = strErrorNotes & "Trailing spaces may produce unexpected results.  Consider removing trailing spaces before running your search." & vbNewLine & vbNewLine
            End If
            If Microsoft.VisualBasic.Left(txtText.Text, 1) = " " Then
                strErrorNotes = strErrorNotes & "Leading spaces may produce unexpected results.  Consider removing leading spaces before running your search." & vbNewLine & vbNewLine
            End If

            If strErrorNotes <> "" Then
                strErrorNotes = strErrorNotes & "  Would you like to go back and edit your search criteria?"

                ' Yes sends the user back (True). No leaves the result as the blocking checks set
                ' it.
                If MsgBox(strErrorNotes, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Search Criteria Warning") = MsgBoxResult.Yes Then
                    ValidateSearchString = True
                End If
            End If

        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            Call gLogError(Me.Name, "")

        End Try
    End Function
    ''' <summary>
    ''' The summary string is built first, so it exists in both branches. Archive mode skips all
    ''' validation and opens the summary right away. Otherwise the checks run in order: at least one
    ''' database, the search text, a non-empty table subset, the numeric range, both date ranges,
    ''' the schedule, the time limit, the tables/views choice, and ValidateSearchableDatabases. The
    ''' first failure shows a message and exits before anything is saved.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Try

            Call BuildShortenedSearchDefinition()

            If gboolInArchiveMode Then
                frmSearchSummary.Dispose()
                frmSearchSummary.ShowDialog()
                Call DecideToCloseForm()
                Exit Sub
            Else

                If Me.lstDatabases.Items.Count = 0 Then

                    MsgBox("Please select at least one database to search through.", MsgBoxStyle.Information, "Invalid Database Selection")
                    Exit Sub

                Else

                    If Me.rdoSearchText.Checked Then
                        If ValidateSearchString() Then
                            Exit Sub
                        End If

                    End If
                    If Me.radioSomeTables.Checked Then
                        If Me.grdTables.Rows.Count = 0 Then
                            MsgBox("Please choose a subset of tables or all tables.", MsgBoxStyle.Information, "Invalid Table Selection")
                            Exit Sub
                        End If
                    End If


                    If rdoSearchNumbers.Checked Then
                        ' Equal ends pass. For example, 5 to 5 is accepted and 6 to 5 is rejected.
                        If Me.NumFromNumber.Value > Me.NumToNumber.Value Then
                            MsgBox("Please provide a valid numeric range.", MsgBoxStyle.Information, "Invalid numeric range")
                            Exit Sub
                        End If
                    End If

                    If rdoSearchDates.Checked Then
                        ' A range stops the search if either end fails IsDate or From is later
                        ' than To. Equal ends pass.
                        If IsDate(pickFromDate1.Value) And IsDate(pickToDate1.Value) Then
                            If pickFromDate1.Value > pickToDate1.Value Then
                                MsgBox("Please provide a valid date range.", MsgBoxStyle.Information, "Invalid Date Range")
                                Exit Sub
                            End If
                        ElseIf Not IsDate(pickFromDate1.Value) Or Not IsDate(pickToDate1.Value) Then
                            MsgBox("Please provide a valid date range.", MsgBoxStyle.Information, "Invalid Date Range")
                            Exit Sub
                        End If
                    End If

                    If Me.chkDateFilter.Checked Then

                        If IsDate(pickFromDate2.Value) And IsDate(pickToDate2.Value) Then
                            If pickFromDate2.Value > pickToDate2.Value Then
                                MsgBox("Please provide a valid date range.", MsgBoxStyle.Information, "Invalid Date Range")
                                Exit Sub
                            End If
                        ElseIf Not IsDate(pickFromDate2.Value) Or Not IsDate(pickToDate2.Value) Then
                            MsgBox("Please provide a valid date range.", MsgBoxStyle.Information, "Invalid Date Range")
                            Exit Sub
                        End If

                    End If

                    If Me.chkSchedule.Checked Then
                        If IsDate(pickerScheduleDate.Value) = False Then
                            MsgBox("Please enter a valid date", MsgBoxStyle.Information, "Invalid date time")
                            pickerScheduleDate.Focus()
                            Exit Sub
                        ElseIf IsDate(pickerScheduleDate.Text & " " & pickerScheduleTime.Text) = False Then
                            MsgBox("Please enter a valid date", MsgBoxStyle.Information, "Invalid date time")
                            pickerScheduleTime.Focus()
                            Exit Sub
                        End If
                    End If
                    If Me.chkMaxSearch.Checked Then
                        ' Or evaluates all three parts. The quantity must be numeric text that is
                        ' not empty and has a value greater than zero.
                        If Not IsNumeric(numMaxSearchQuantity.Text) Or numMaxSearchQuantity.Value <= 0 Or numMaxSearchQuantity.Text = "" Then
                            MsgBox("Please enter a quantity", MsgBoxStyle.Information, "Invalid quantity")
                            numMaxSearchQuantity.Focus()
                            Exit Sub
                        End If
                        If cmbMaxSearchUnit.SelectedIndex = -1 Then
                            MsgBox("Please choose a unit.", MsgBoxStyle.Information, "Invalid unit")
                            cmbMaxSearchUnit.Focus()
                            Exit Sub
                        End If
                    End If
                End If

                If Me.chkIncludeTables.Checked = False And Me.chkIncludeViews.Checked = False Then
                    MsgBox("Please identify whether to search through tables and/or views.", MsgBoxStyle.Information, "Invalid Selection")
                    Me.chkIncludeTables.Focus()
                    Exit Sub
                End If

                ' A True result from ValidateSearchableDatabases stops the search and focuses the
                ' database list.
                If ValidateSearchableDatabases() Then

                    Me.lstDatabases.Focus()
                    Exit Sub

                End If

                ' The change flag read next decides whether SaveAllFormChanges runs before the
                ' search starts.
                Call CheckForFormChanges()

                If gboolSomethingOnFormChanged Then
                    Call SaveAllFormChanges()
                End If

                ' Archive mode and the archived-result strings are cleared before the summary
                ' opens, so that dialog sees a non-archive state.
                gboolInArchiveMode = False
                gstrShowArchivedExistence = ""
                gstrShowArchivedGetData = ""
                gstrShowArchivedRowCounts = ""

                If boolNewSearch Then
                    boolNewSearch = False
                End If

                ' As with the other dialogs, Dispose followed by ShowDialog opens a fresh default
                ' instance. DecideToCloseForm runs after it closes.
                frmSearchSummary.Dispose()
                frmSearchSummary.ShowDialog()
                Call DecideToCloseForm()

            End If
        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            Call gLogError(Me.Name, QueryString)

        End Try
    End Sub
    ''' <summary>
    ''' The form closes only when both gboolStartAtSavedSearch and gboolCloseSearchForms are True.
    ''' Otherwise the close request is reset to False, so it cannot carry over to a later call.
    ''' </summary>
    Public Sub DecideToCloseForm()
        If gboolStartAtSavedSearch = True And gboolCloseSearchForms = True Then
            Me.Close()
        Else
            gboolCloseSearchForms = False
        End If
    End Sub
#End Region
#Region "Search Summary Contents"
    ''' <summary>
    ''' Writes a one-line summary into strShortenedSearchDefinition. Text becomes the quoted search
    ''' text; numbers become "From - To", for example 10 and 20 give "10 - 20"; dates become "From -
    ''' To" using the current culture's date-to-string format. For text and numbers, a checked date
    ''' filter appends " , " and the second range. If no radio is checked, the previous value stays.
    ''' </summary>
    Public Sub BuildShortenedSearchDefinition()

        Try

            If Me.rdoSearchText.Checked Then
                strShortenedSearchDefinition = ControlChars.Quote & Me.txtText.Text.ToString & ControlChars.Quote
                If Me.chkDateFilter.Checked Then
                    strShortenedSearchDefinition = strShortenedSearchDefinition & " , " & pickFromDate2.Value & " - " & pickToDate2.Value
                End If
            ElseIf rdoSearchNumbers.Checked Then
                strShortenedSearchDefinition = Me.NumFromNumber.Value.ToString & " - " & Me.NumToNumber.Value.ToString
                If Me.chkDateFilter.Checked Then
                    strShortenedSearchDefinition = strShortenedSearchDefinition & " , " & pickFromDate2.Value & " - " & pickToDate2.Value
                End If
            ElseIf rdoSearchDates.Checked Then
                strShortenedSearchDefinition = pickFromDate1.Value & " - " & pickToDate1.Value
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            Call gLogError(Me.Name, "")
        End Try
    End Sub
#End Region

End Class
