' Event handlers and loaders that fill and validate the search-definition form's database, table,
' view and text-input controls from a repository database. Each loader picks a SQL template from
' the resources, using the tempdb variant when the repository is tempdb, fills in its placeholders
' and reads rows through the shared QueryString and DataReader fields. The loaders then set
' checkboxes, list boxes and the tables grid from those rows. The text box, suggestion list and
' Timer1 share the boolPressedKeyDownInTextBox and boolAllowtxtTextEvent flags so that the
' drop-down suggestion list appears, takes focus and hides in step with the user. The numeric
' range boxes adjust their own decimal places as values change.
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class FrmSearchDefinition
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Gathers spelling, synonym and antonym suggestions for the search text and opens the
    ''' suggestion dialog only when at least one list came back with a non-empty first entry.
    ''' </summary>
    Private Sub btnSpellCheck_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSpellCheck.Click

        If txtText.Text <> "" Then
            ' Grab information from MS Word to fill the listboxes
            Me.Cursor = Cursors.WaitCursor
            ' The suggestion arrays are only examined when this call returns False; on True the
            ' handler just restores the cursor.
            If gGetSpellingSynonymsAntonym(txtText.Text) = False Then
                If gstrSpellingSuggestions(0) <> "" Or gstrSynonymSuggestions(0) <> "" Or gstrAntonymSuggestions(0) <> "" Then
                    Me.Cursor = Cursors.Default
                    ' Disposing the default form instance first makes the next reference create a
                    ' fresh one, so the dialog opens without state from an earlier use.
                    frmSpellCheckAndSynonyms.Dispose()
                    ' The Tag tells the dialog which form opened it.
                    frmSpellCheckAndSynonyms.Tag = "SearchDefinition"
                    frmSpellCheckAndSynonyms.ShowDialog()
                Else
                    MsgBox("Could not find alternate spellings, synonyms or antonyms for " & txtText.Text, MsgBoxStyle.Information, "Suggestions not found")
                End If
            End If

            Me.Cursor = Cursors.Default

        End If


    End Sub

    ''' <summary>
    ''' Reads two project settings from the repository and sets the Include Tables and Include Views
    ''' checkboxes from them. The shared boolSearchThroughTables and boolSearchThroughViews fields
    ''' keep the same values.
    ''' </summary>
    Private Sub LoadIncludeTableView()

        Try

            ' A repository database named tempdb uses its own template variant; every loader in
            ' this class makes the same choice.
            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.ProjectConfigurationMaintTempdb, "<<QUERYTYPE>>", "N'GetSearchThroughTables'")
            Else
                QueryString = Replace(My.Resources.ProjectConfigurationMaint, "<<QUERYTYPE>>", "N'GetSearchThroughTables'")
            End If
            QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)
            ' The settings query is only read here, so all four value placeholders are filled with
            ' SQL NULL.
            QueryString = Replace(QueryString, "<<SETTINGVALUE1>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGVALUE2>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGDATEVALUE1>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGDATEVALUE2>>", "NULL")
            DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
            If DataReader.HasRows() Then
                Do While DataReader.Read
                    ' Only the text "1" counts as enabled, and any other value clears the flag.
                    ' With several rows, the last row read decides the checkbox.
                    If DataReader(0) = "1" Then
                        boolSearchThroughTables = True
                    Else
                        boolSearchThroughTables = False
                    End If
                    chkIncludeTables.Checked = boolSearchThroughTables
                Loop
            End If
            ' The reader is closed before the shared DataReader field is reused for the views
            ' query.
            If Not DataReader.IsClosed Then
                DataReader.Close()
            End If

            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.ProjectConfigurationMaintTempdb, "<<QUERYTYPE>>", "N'GetSearchThroughViews'")
            Else
                QueryString = Replace(My.Resources.ProjectConfigurationMaint, "<<QUERYTYPE>>", "N'GetSearchThroughViews'")
            End If
            QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)
            QueryString = Replace(QueryString, "<<SETTINGVALUE1>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGVALUE2>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGDATEVALUE1>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGDATEVALUE2>>", "NULL")
            DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
            If DataReader.HasRows() Then
                Do While DataReader.Read
                    If DataReader(0) = "1" Then
                        boolSearchThroughViews = True
                    Else
                        boolSearchThroughViews = False
                    End If
                    chkIncludeViews.Checked = boolSearchThroughViews
                Loop
            End If
            If Not DataReader.IsClosed Then
                DataReader.Close()
            End If

            ' Returning inside Try still runs the Finally block, so the cursor is reset on every
            ' path.
            Return

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub chkIncludeViews_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIncludeViews.CheckedChanged
        chkIncludeViewsEvent()
    End Sub

    Private Sub chkIncludeTables_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIncludeTables.CheckedChanged
        chkIncludeTablesEvent()
    End Sub
    ''' <summary>
    ''' Shared by the Include Tables checkbox handler and LoadTableList. Any error from
    ''' HandleTablesRadio is shown and logged here instead of being passed up.
    ''' </summary>
    Private Sub chkIncludeTablesEvent()

        Try

            HandleTablesRadio()


        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try


    End Sub
    ''' <summary>
    ''' Runs when Include Views changes. The first time views are switched on, it shows the tips
    ''' box, then passes on to the same table/radio handling as the tables checkbox.
    ''' </summary>
    Private Sub chkIncludeViewsEvent()

        Try

            If chkIncludeViews.Checked = True And gboolSuppressViewTip = False Then
                MsgBox("Some tips to consider when searching through views." & vbNewLine & vbNewLine & _
                        "1. Views may take longer to search through, depending on how they were defined." & vbNewLine & vbNewLine & _
                        "2. Searching through poorly constructed views may result in some errors.  The search engine will attempt to recover from such errors." & vbNewLine & vbNewLine & _
                        "3. Views that reference tables outside of their own database may not be searchable unless your Database Administrator has granted your account READ access to the external tables.", MsgBoxStyle.Information, "Tips for searching through views")
                ' Setting the shared flag stops the tips box from appearing on later checks while
                ' the flag stays True.
                gboolSuppressViewTip = True
            End If

            HandleTablesRadio()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when a problem was found and False when every listed database passes or the
    ''' list is empty. A listed database passes only if some entry in the gstr_DB_ arrays has the
    ''' same name, HasAccess "1" and CanSelect "1" or "2". For example, "Sales" with HasAccess "1"
    ''' and CanSelect "0" fails.
    ''' </summary>
    Private Function ValidateSearchableDatabases() As Boolean
        Dim boolFound As Boolean
        Dim boolError As Boolean = False

        Try

            Me.Cursor = Cursors.WaitCursor

            If lstDatabases.Items.Count > 0 Then
                'Ensure that the selected Databases can be searched
                If gstr_DB_DatabaseID(0) = "" Then
                    MsgBox("Either your account does not allow you to search these databases or you may need to restart the application to refresh recent permission changes.", MsgBoxStyle.Information, "Invalid database selection")
                    boolError = True
                Else
                    ' Stops at the first database that fails, so the user sees one message per
                    ' check.
                    For i = 0 To lstDatabases.Items.Count - 1
                        boolFound = False
                        For j = 0 To UBound(gstr_DB_DatabaseID)
                            If gstr_DB_HasAccess(j) = "1" And (gstr_DB_CanSelect(j) = "1" Or gstr_DB_CanSelect(j) = "2") Then
                                If gstr_DB_DatabaseName(j) = lstDatabases.Items.Item(i).ToString Then
                                    boolFound = True
                                    Exit For
                                End If
                            End If
                        Next
                        If boolFound = False Then
                            MsgBox("Either your account does not allow you to search the " & lstDatabases.Items.Item(i).ToString & " database or you may need to restart the application to refresh recent permission changes.", MsgBoxStyle.Information, "Invalid database selection")
                            boolError = True
                            Exit For
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            ' After an exception the function still returns whatever boolError held when the error
            ' was raised.
            gLogError(Me.Name, "")
        Finally
            Me.Cursor = Cursors.Default
        End Try

        Return boolError

    End Function

    ''' <summary>
    ''' Fills the read-only database list with the project's selected databases. The tables group
    ''' box is enabled only when that list has at least one entry.
    ''' </summary>
    Public Sub LoadDatabaseList()

        Try

            Me.Cursor = Cursors.WaitCursor

            lstDatabases.Items.Clear()

            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.ProjectDatabaseMaintTempdb, "<<QUERYTYPE>>", "N'SelectedDatabaseList'")
            Else
                QueryString = Replace(My.Resources.ProjectDatabaseMaint, "<<QUERYTYPE>>", "N'SelectedDatabaseList'")
            End If
            QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)
            ' The selected-database query takes no single database name, so that placeholder gets
            ' SQL NULL.
            QueryString = Replace(QueryString, "<<DATABASENAME>>", "NULL")
            DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
            If DataReader.HasRows() Then
                Do While DataReader.Read
                    lstDatabases.Items.Add(DataReader(0))
                Loop
            End If
            If Not DataReader.IsClosed Then
                DataReader.Close()
            End If

            ' With SelectionMode None the list only displays the project's databases; users cannot
            ' select items in it.
            lstDatabases.SelectionMode = SelectionMode.None
            If lstDatabases.Items.Count = 0 Then
                lstDatabases.Enabled = False
                lstDatabases.Sorted = False
            Else
                lstDatabases.Enabled = True
                lstDatabases.Sorted = True
            End If
            If lstDatabases.Items.Count >= 1 Then
                If grpTables.Enabled = False Then
                    grpTables.Enabled = True
                End If
            Else
                If grpTables.Enabled = True Then
                    grpTables.Enabled = False
                End If
            End If

            Return

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the tables grid from the project's chosen tables. It starts from the All Tables
    ''' state and switches to Some Tables only when at least one chosen table row comes back. When
    ''' no databases are listed, the grid is left untouched and only the All Tables state is set.
    ''' </summary>
    Public Sub LoadTableList()

        Try
            Me.Cursor = Cursors.WaitCursor
            If radioAllTables.Checked = False Then
                radioAllTables.Checked = True
            End If
            boolAllTables = True

            If lstDatabases.Items.Count >= 1 Then

                If grpTables.Enabled = False Then
                    grpTables.Enabled = True
                End If

                grdTables.Rows.Clear()

                If gstrRepositoryDatabaseName = "tempdb" Then
                    QueryString = Replace(My.Resources.ProjectDatabaseSpecifiedTableMaintTempdb, "<<QUERYTYPE>>", "N'SelectedTableList'")
                Else
                    QueryString = Replace(My.Resources.ProjectDatabaseSpecifiedTableMaint, "<<QUERYTYPE>>", "N'SelectedTableList'")
                End If
                QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)
                DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
                If DataReader.HasRows() Then
                    Do While DataReader.Read
                        ' Reader column 1 goes into the first grid column ahead of column 0, so
                        ' the grid's column order differs from the query's.
                        grdTables.Rows.Add(DataReader(1).ToString, DataReader(0).ToString, DataReader(2).ToString, DataReader(3).ToString, DataReader(4).ToString)
                    Loop
                End If
                If Not DataReader.IsClosed Then
                    DataReader.Close()
                End If

                If grdTables.Rows.Count > 0 Then
                    If radioSomeTables.Checked = False Then
                        radioSomeTables.Checked = True
                    End If
                    boolAllTables = False
                    grdTables.Visible = True
                    grdTables.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
                    ' Runs the same table/radio handling as a manual checkbox change, so dependent
                    ' controls follow the Some Tables state just set.
                    chkIncludeTablesEvent()
                Else
                    grdTables.Visible = False
                End If
            End If

            Return

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' The schedule date and time pickers are editable only while scheduling is checked.
    ''' </summary>
    Private Sub chkSchedule_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSchedule.CheckedChanged
        If chkSchedule.Checked = True Then
            pickerScheduleDate.Enabled = True
            pickerScheduleTime.Enabled = True
        Else
            pickerScheduleDate.Enabled = False
            pickerScheduleTime.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The maximum-search quantity and unit are editable only while the limit is checked.
    ''' </summary>
    Private Sub chkMaxSearch_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMaxSearch.CheckedChanged
        If chkMaxSearch.Checked = True Then
            numMaxSearchQuantity.Enabled = True
            cmbMaxSearchUnit.Enabled = True
        Else
            numMaxSearchQuantity.Enabled = False
            cmbMaxSearchUnit.Enabled = False
        End If
    End Sub

    Private Sub btnSuggestions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuggestions.Click

        ' Disposing first means ShowDialog opens a new default instance each time.
        frmSearchSuggestions.Dispose()
        frmSearchSuggestions.ShowDialog()

    End Sub

    ''' <summary>
    ''' Picking or leaving the suggestion list hides it and clears the arrow-key flag, so Timer1 no
    ''' longer has to keep it open.
    ''' </summary>
    Private Sub lstSuggestions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSuggestions.Click

        boolPressedKeyDownInTextBox = False
        lstSuggestions.Visible = False

    End Sub

    Private Sub lstSuggestions_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSuggestions.LostFocus
        boolPressedKeyDownInTextBox = False
        lstSuggestions.Visible = False
    End Sub

    Private Sub lstSuggestions_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSuggestions.SelectedIndexChanged

        boolPressedKeyDownInTextBox = False
        If lstSuggestions.SelectedIndex <> -1 Then
            ' Turning off the text-change handler while copying the chosen suggestion keeps it
            ' from re-querying and clearing the list the user is picking from.
            boolAllowtxtTextEvent = False
            txtText.Text = lstSuggestions.SelectedItem.ToString
            boolAllowtxtTextEvent = True
        End If

    End Sub
    ''' <summary>
    ''' Pressing Down sends Tab to move focus to the next control in tab order. The flag keeps
    ''' Timer1 from hiding the suggestions during that focus change.
    ''' </summary>
    Private Sub txtText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtText.KeyDown
        If e.KeyCode = Keys.Down Then
            boolPressedKeyDownInTextBox = True
            SendKeys.Send(vbTab)
        End If
    End Sub

    ''' <summary>
    ''' Enables spell check for any non-empty text in an enabled box. For text of 3 to 20 characters
    ''' it loads suggestions and shows them in a drop-down placed directly under the text box, at
    ''' the same width. Timer1 then takes care of hiding it.
    ''' </summary>
    Private Sub txtText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtText.TextChanged

        Try
            ' Skipped while a suggestion is being copied into the box.
            If boolAllowtxtTextEvent = False Then
                Return
            End If

            If txtText.Text.Length > 0 And txtText.Enabled Then
                btnSpellCheck.Enabled = True
            Else
                btnSpellCheck.Enabled = False
            End If

            If txtText.Text.Length >= 3 And txtText.Text.Length <= 20 Then
                LoadQuerySuggestions()
                If lstSuggestions.Items.Count > 0 Then
                    Timer1.Enabled = True
                    lstSuggestions.Visible = True

                    lstSuggestions.Top = txtText.Top + txtText.Height
                    lstSuggestions.Left = txtText.Left
                    lstSuggestions.Width = txtText.Width
                Else
                    lstSuggestions.Visible = False
                End If
            Else
                lstSuggestions.Visible = False
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub
    ''' <summary>
    ''' Queries up to strMaxQuerySuggestionsToDisplay stored suggestions that match the current text
    ''' and puts them in the suggestion list.
    ''' </summary>
    Public Sub LoadQuerySuggestions()

        Try

            Me.Cursor = Cursors.WaitCursor

            lstSuggestions.Items.Clear()
            If gstrRepositoryDatabaseName = "tempdb" Then
                ' Doubling each apostrophe keeps text such as O'Brien inside the N'...' literal:
                ' it becomes N'O''Brien'.
                QueryString = Replace(My.Resources.SuggestionSelectTempdb, "<<INPUTTEXT>>", "N'" & Replace(txtText.Text, "'", "''") & "'")
            Else
                QueryString = Replace(My.Resources.SuggestionSelect, "<<INPUTTEXT>>", "N'" & Replace(txtText.Text, "'", "''") & "'")
            End If
            QueryString = Replace(QueryString, "<<TOP>>", strMaxQuerySuggestionsToDisplay)
            DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
            If DataReader.HasRows() Then
                Do While DataReader.Read
                    lstSuggestions.Items.Add(DataReader(0).ToString)
                Loop
            End If
            If Not DataReader.IsClosed Then
                DataReader.Close()
            End If

            Return

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Hides the suggestion list once neither it nor the text box has focus and no Down-arrow move
    ''' is in progress. It then stops itself until the next text change starts it again.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        If lstSuggestions.Focused = False And txtText.Focused = False And boolPressedKeyDownInTextBox = False Then
            lstSuggestions.Visible = False
            Timer1.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Sets the display precision from the value's own digits after the separator. For 12.345 the
    ''' text has length 6 and "." is at position 3, giving 6 - 3 = 3 places, capped at 5.
    ''' </summary>
    Private Sub NumFromNumber_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumFromNumber.ValueChanged
        If InStr(NumFromNumber.Value, ".") > 0 Then
            NumFromNumber.DecimalPlaces = Len(NumFromNumber.Value.ToString) - InStr(NumFromNumber.Value.ToString, ".")
        ElseIf InStr(NumFromNumber.Value, ",") > 0 Then
            NumFromNumber.DecimalPlaces = Len(NumFromNumber.Value.ToString) - InStr(NumFromNumber.Value.ToString, ",")
        Else
            NumFromNumber.DecimalPlaces = 0
        End If
        If NumFromNumber.DecimalPlaces > 5 Then
            NumFromNumber.DecimalPlaces = 5
        End If
        ' The length counts every character of the value's text, separator and sign included, so
        ' "-1.5" counts as 4. Resetting to 0 raises this handler again, which sets the places back
        ' to 0.
        If Len(NumFromNumber.Value.ToString) > 27 Then
            MsgBox("The maximum number of digits for a numeric search is 27.  Please correct the numeric value.", MsgBoxStyle.Information, "Invalid Number")
            NumFromNumber.Value = 0
        End If
    End Sub

    ''' <summary>
    ''' Same precision and length handling as the From box, applied to the upper bound.
    ''' </summary>
    Private Sub NumToNumber_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumToNumber.ValueChanged
        If InStr(NumToNumber.Value, ".") > 0 Then
            NumToNumber.DecimalPlaces = Len(NumToNumber.Value.ToString) - InStr(NumToNumber.Value.ToString, ".")
        ElseIf InStr(NumToNumber.Value, ",") > 0 Then
            NumToNumber.DecimalPlaces = Len(NumToNumber.Value.ToString) - InStr(NumToNumber.Value.ToString, ",")
        Else
            NumToNumber.DecimalPlaces = 0
        End If
        If NumToNumber.DecimalPlaces > 5 Then
            NumToNumber.DecimalPlaces = 5
        End If
        If Len(NumToNumber.Value.ToString) > 27 Then
            MsgBox("The maximum number of digits for a numeric search is 27.  Please correct the numeric value.", MsgBoxStyle.Information, "Invalid Number")
            NumToNumber.Value = 0
        End If
    End Sub
    ''' <summary>
    ''' For a search still marked new, runs the project Delete query and then the project schema
    ''' script for the same project ID. Both readers are closed without reading rows. For an
    ''' existing search it only re-enables the main form's Saved Searches menu.
    ''' </summary>
    Private Sub DeleteNewSearch()

        ' Delete project and associated tables
        If boolNewSearch = True Then
            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.ProjectSetupTempdb, "<<QUERYTYPE>>", "N'Delete'")
            Else
                QueryString = Replace(My.Resources.ProjectSetup, "<<QUERYTYPE>>", "N'Delete'")
            End If
            QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)
            ' Delete needs only the project ID, so the name and sharing-list placeholders get SQL
            ' NULL.
            QueryString = Replace(QueryString, "<<PROJECTNAME>>", "NULL")
            QueryString = Replace(QueryString, "<<PROJECTSHARINGLIST>>", "NULL")
            DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
            If Not DataReader.IsClosed Then
                DataReader.Close()
            End If

            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.ProjectSchemaTempdb, "<<PROJECTID>>", gstrProjectID)
            Else
                QueryString = Replace(My.Resources.ProjectSchema, "<<PROJECTID>>", gstrProjectID)
            End If
            DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
            If Not DataReader.IsClosed Then
                DataReader.Close()
            End If
        Else
            frmMain.mnuSavedSearches.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Shows fixed help text about search names, text-search aids and case sensitivity.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click

        MsgBox("Providing the search a name helps you identify one search from another." & vbNewLine & vbNewLine & _
               "Special text, search suggestions, synonym, and spell check applies to textual searches." & vbNewLine & vbNewLine & _
               "Enabling case insensitive will search for both lower and upper case, if the database is case sensitive (collation).  If the database is not specifically case sensitive, then enabling case sensitivity has no benefit.", MsgBoxStyle.Information, "Help")

    End Sub

End Class
