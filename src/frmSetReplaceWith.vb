' Lets the user choose the replacement value for the current search definition, as text, a number
' or a date depending on which search-type radio button is checked on FrmSearchDefinition. The
' stored value is loaded from the repository when the form opens and saved back on OK, after which
' frmScripted is opened to produce the update script. Every repository call fills a resource query
' template by string substitution, using the tempdb variant when the repository database name is
' "tempdb". While text is typed, matching suggestions are queried into a drop-down list that a
' timer hides once focus leaves both the text box and the list. The shared flag
' boolAllowtxtTextEvent must be cleared around programmatic text changes so they don't start
' suggestion lookups.
Imports System.Data.SqlClient
Public Class frmSetReplaceWith
    ''' <summary>
    ''' Shared by every query method; each one reopens it and closes it after reading.
    ''' </summary>
    Dim DataReader As SqlDataReader
    ''' <summary>
    ''' Holds the most recently built query; the catch blocks pass it to gLogError so the log
    ''' records the statement being run.
    ''' </summary>
    Dim QueryString As String

    ''' <summary>
    ''' When False, txtText_TextChanged does nothing; cleared while code sets txtReplaceText so
    ''' filling the box or picking a suggestion doesn't refresh the suggestion list or the
    ''' spell-check button.
    ''' </summary>
    Dim boolAllowtxtTextEvent As Boolean

    ''' <summary>
    ''' Substituted verbatim for &lt;&lt;TOP&gt;&gt; in the suggestion query; filled by
    ''' LoadMaxQuerySuggestionsToDisplay, which Load runs only outside archive mode.
    ''' </summary>
    Dim strMaxQuerySuggestionsToDisplay As String

    ''' <summary>
    ''' Set by SaveReplaceWith; OK_Button_Click checks it right after saving and leaves the form
    ''' open when it is True.
    ''' </summary>
    Dim boolSaveFailed As Boolean

    ''' <summary>
    ''' Order matters: the value is checked and saved first, and only a successful save leads to
    ''' frmScripted being shown; this form closes after that dialog returns.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            'check for SQL injection
            If FrmSearchDefinition.rdoSearchText.Checked Then
                ' Only free text is checked; numbers and dates come from typed controls.
                If gCheckForSQLInjection(txtReplaceText.Text.ToString) Then
                    Exit Sub
                End If
            End If
            'save the value the user entered for this value
            SaveReplaceWith()
            If boolSaveFailed Then Exit Sub
            'datagridview and Scripted form
            frmScripted.Dispose()
            gstrScriptForm = "UPDATE"
            If FrmSearchDefinition.rdoSearchText.Checked Then
                ' Tag carries the button caption plus the chosen value in parentheses; with
                ' replacement text abc it ends in " (abc)".
                frmScripted.Tag = frmShowMatchingRecords.btnScriptUpdates.Text & " (" & txtReplaceText.Text & ")"
            ElseIf FrmSearchDefinition.rdoSearchNumbers.Checked Then
                frmScripted.Tag = (frmShowMatchingRecords.btnScriptUpdates.Text & " (" & NumReplaceNumber.Value.ToString & ")")
            ElseIf FrmSearchDefinition.rdoSearchDates.Checked Then
                frmScripted.Tag = (frmShowMatchingRecords.btnScriptUpdates.Text & " (" & pickReplaceDate.Value.ToString & ")")
            End If
            frmScripted.ShowDialog()
            Me.Close()
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
            Exit Sub
        End Try
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Close the form
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmReplace_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Me.Text & " (" & FrmSearchDefinition.strShortenedSearchDefinition & ") "

        Me.boolAllowtxtTextEvent = True
        ' The stored value is loaded and the matching editor shown before archive mode disables
        ' the controls.
        LoadReplaceWith()

        ' Archive mode is read-only: every editor and helper is disabled and OK only retrieves the
        ' archived script.
        If gboolInArchiveMode Then
            btnSpecialText.Enabled = False
            btnSpellCheck.Enabled = False
            OK_Button.Text = "Get Archived Update Script"
            txtReplaceText.Enabled = False
            NumReplaceNumber.Enabled = False
            pickReplaceDate.Enabled = False
            lstSuggestions.Enabled = False
        Else
            If FrmSearchDefinition.rdoSearchText.Checked Then
                btnSpellCheck.Enabled = True 'numbers and dates cannot be spell and grammar checked and cannot have synonyms
            ElseIf FrmSearchDefinition.rdoSearchNumbers.Checked Then 'searching for numbers
                btnSpellCheck.Enabled = False
            ElseIf FrmSearchDefinition.rdoSearchDates.Checked Then 'searching for dates
                btnSpellCheck.Enabled = False
            End If

            ' Only needed when typing, and therefore suggestions, are possible.
            LoadMaxQuerySuggestionsToDisplay()
        End If
    End Sub

    ''' <summary>
    ''' If several rows come back, the first column of the last row wins; with no rows the field
    ''' keeps its earlier value.
    ''' </summary>
    Sub LoadMaxQuerySuggestionsToDisplay()
        'set the default maximum number of suggestions between 1 and 25 
        If gstrRepositoryDatabaseName = "tempdb" Then
            QueryString = Replace(My.Resources.RepositorySettingSetupTempdb, "<<QUERYTYPE>>", "N'GetMaxQuerySuggestionsToDisplay'")
        Else
            QueryString = Replace(My.Resources.RepositorySettingSetup, "<<QUERYTYPE>>", "N'GetMaxQuerySuggestionsToDisplay'")
        End If
        ' NULL because this call reads the setting rather than writing it.
        QueryString = Replace(QueryString, "<<SETTINGVALUE>>", "NULL")
        DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)

        If DataReader.HasRows Then
            ' read the records
            Do While DataReader.Read
                strMaxQuerySuggestionsToDisplay = DataReader(0).ToString
            Loop
        End If
        If DataReader.IsClosed = False Then DataReader.Close()

    End Sub
    ''' <summary>
    ''' Builds a SetReplaceWith statement for the current project; SETTINGVALUE2 carries the type
    ''' tag TXT, NUM or D8T that LoadReplaceWith later matches, text and numbers go in SETTINGVALUE1
    ''' and dates in SETTINGDATEVALUE1.
    ''' </summary>
    Sub SaveReplaceWith()
        Try
            Me.Cursor = Cursors.WaitCursor
            If FrmSearchDefinition.rdoSearchText.Checked Then
                If gstrRepositoryDatabaseName = "tempdb" Then
                    QueryString = Replace(My.Resources.ProjectConfigurationMaintTempdb, "<<QUERYTYPE>>", "N'SetReplaceWith'")
                Else
                    QueryString = Replace(My.Resources.ProjectConfigurationMaint, "<<QUERYTYPE>>", "N'SetReplaceWith'")
                End If
                QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)
                ' Single quotes are doubled so the value stays inside one N'...' literal; O'Neil
                ' becomes N'O''Neil'.
                QueryString = Replace(QueryString, "<<SETTINGVALUE1>>", "N'" & Replace(Me.txtReplaceText.Text, "'", "''") & "'")
                QueryString = Replace(QueryString, "<<SETTINGVALUE2>>", "N'TXT'")
                QueryString = Replace(QueryString, "<<SETTINGDATEVALUE1>>", "NULL")
                QueryString = Replace(QueryString, "<<SETTINGDATEVALUE2>>", "NULL")

            ElseIf FrmSearchDefinition.rdoSearchNumbers.Checked Then
                If gstrRepositoryDatabaseName = "tempdb" Then
                    QueryString = Replace(My.Resources.ProjectConfigurationMaintTempdb, "<<QUERYTYPE>>", "N'SetReplaceWith'")
                Else
                    QueryString = Replace(My.Resources.ProjectConfigurationMaint, "<<QUERYTYPE>>", "N'SetReplaceWith'")
                End If
                QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)
                QueryString = Replace(QueryString, "<<SETTINGVALUE1>>", "N'" & Replace(CStr(Me.NumReplaceNumber.Value), "'", "''") & "'")
                QueryString = Replace(QueryString, "<<SETTINGVALUE2>>", "N'NUM'")
                QueryString = Replace(QueryString, "<<SETTINGDATEVALUE1>>", "NULL")
                QueryString = Replace(QueryString, "<<SETTINGDATEVALUE2>>", "NULL")
            ElseIf FrmSearchDefinition.rdoSearchDates.Checked Then
                If gstrRepositoryDatabaseName = "tempdb" Then
                    QueryString = Replace(My.Resources.ProjectConfigurationMaintTempdb, "<<QUERYTYPE>>", "N'SetReplaceWith'")
                Else
                    QueryString = Replace(My.Resources.ProjectConfigurationMaint, "<<QUERYTYPE>>", "N'SetReplaceWith'")
                End If
                QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)
                QueryString = Replace(QueryString, "<<SETTINGVALUE1>>", "NULL")
                QueryString = Replace(QueryString, "<<SETTINGVALUE2>>", "N'D8T'")
                ' Builds yyyy-MM-ddTHH:mm:00 by hand: each part is prefixed with "00" and its last
                ' two characters kept, so month 3 gives "03" and hour 9 gives "09"; seconds are
                ' always written as 00, so the picker's seconds are dropped.
                QueryString = Replace(QueryString, "<<SETTINGDATEVALUE1>>", "N'" & Year(Me.pickReplaceDate.Value).ToString & "-" & Microsoft.VisualBasic.Right("00" & Month(Me.pickReplaceDate.Value).ToString, 2) & "-" & Microsoft.VisualBasic.Right("00" & DatePart(DateInterval.Day, Me.pickReplaceDate.Value).ToString, 2).ToString & "T" & CStr(Microsoft.VisualBasic.Right("00" & DatePart(DateInterval.Hour, Me.pickReplaceDate.Value), 2)) & ":" & CStr(Microsoft.VisualBasic.Right("00" & DatePart(DateInterval.Minute, Me.pickReplaceDate.Value), 2)) & ":00" & "'")
                QueryString = Replace(QueryString, "<<SETTINGDATEVALUE2>>", "NULL")

            End If
            ' The return value is used as the failure flag; True keeps the dialog open in
            ' OK_Button_Click.
            boolSaveFailed = gExecuteQueryAndReturnNothing(0, QueryString, 60)
        Catch ex As Exception
            ' An exception also counts as a failed save, so OK stops before scripting.
            boolSaveFailed = True
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
            Exit Sub
        Finally
            ' Runs on every path, including the early Exit Sub, so the wait cursor never sticks.
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Reads the stored replacement and shows only the editor matching the checked search type,
    ''' placed 2 pixels right of lblReplaceWith. All editors start hidden and reset, so when the
    ''' query returns no rows none of them is shown.
    ''' </summary>
    Sub LoadReplaceWith()
        Try
            Me.Cursor = Cursors.WaitCursor

            ' Keeps the text assignments below from triggering suggestion lookups.
            Me.boolAllowtxtTextEvent = False
            Me.txtReplaceText.Visible = False
            Me.NumReplaceNumber.Visible = False
            Me.pickReplaceDate.Visible = False
            Me.btnSpecialText.Visible = False
            Me.txtReplaceText.Text = ""
            Me.NumReplaceNumber.Value = 0
            Me.pickReplaceDate.Value = Now

            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.ProjectConfigurationMaintTempdb, "<<QUERYTYPE>>", "N'GetReplaceWith'")
            Else
                QueryString = Replace(My.Resources.ProjectConfigurationMaint, "<<QUERYTYPE>>", "N'GetReplaceWith'")
            End If
            QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)
            QueryString = Replace(QueryString, "<<SETTINGVALUE1>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGVALUE2>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGDATEVALUE1>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGDATEVALUE2>>", "NULL")

            DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)

            If DataReader.HasRows Then
                Do While DataReader.Read
                    If FrmSearchDefinition.rdoSearchText.Checked Then
                        ' Column 1 holds the type tag; a value saved under another type is ignored
                        ' and the editor starts blank.
                        If DataReader(1).ToString = "TXT" Then
                            txtReplaceText.Text = DataReader(0).ToString
                            ' Collapses doubled quotes back to single ones, so '' becomes '.
                            txtReplaceText.Text = Replace(txtReplaceText.Text, "''", "'")
                        Else
                            txtReplaceText.Text = ""
                        End If
                        txtReplaceText.Top = lblReplaceWith.Top
                        txtReplaceText.Left = lblReplaceWith.Left + lblReplaceWith.Width + 2
                        txtReplaceText.Visible = True
                        btnSpecialText.Visible = True

                    ElseIf FrmSearchDefinition.rdoSearchNumbers.Checked Then
                        If DataReader(1).ToString = "NUM" Then
                            ' Non-numeric stored values fall back to 0 instead of making CDec
                            ' throw.
                            If IsNumeric(DataReader(0)) Then
                                NumReplaceNumber.Value = CDec(DataReader(0))
                            Else
                                NumReplaceNumber.Value = 0
                            End If
                        Else
                            NumReplaceNumber.Value = 0
                        End If
                        NumReplaceNumber.Top = lblReplaceWith.Top
                        NumReplaceNumber.Left = lblReplaceWith.Left + lblReplaceWith.Width + 2
                        NumReplaceNumber.Visible = True
                        btnSpecialText.Visible = False
                    ElseIf FrmSearchDefinition.rdoSearchDates.Checked Then
                        If DataReader(1).ToString = "D8T" Then
                            ' Dates are read from the third column, not the first.
                            pickReplaceDate.Value = CDate(DataReader(2))
                        Else
                            pickReplaceDate.Value = Now
                        End If
                        pickReplaceDate.Top = lblReplaceWith.Top
                        pickReplaceDate.Left = lblReplaceWith.Left + lblReplaceWith.Width + 2
                        pickReplaceDate.Visible = True
                        btnSpecialText.Visible = False
                    End If
                Loop
            End If
            ' Re-enabled only after every control has been filled.
            Me.boolAllowtxtTextEvent = True
            If DataReader.IsClosed = False Then DataReader.Close()
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
            Exit Sub
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Does nothing for empty text; when gGetSpellingSynonymsAntonym returns False, the shared
    ''' suggestion arrays are checked before the dialog opens.
    ''' </summary>
    Private Sub btnSpellCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpellCheck.Click
        'get synonyms for this word
        Try
            If Me.txtReplaceText.Text <> "" Then
                Me.Cursor = Cursors.WaitCursor
                If gGetSpellingSynonymsAntonym(Me.txtReplaceText.Text) = False Then
                    ' UBound of an empty array is -1, so >= 0 means that array has at least one
                    ' element.
                    If UBound(gstrSpellingSuggestions) >= 0 Or UBound(gstrSynonymSuggestions) >= 0 Then
                        ' The dialog opens only when the first spelling or synonym entry is
                        ' non-empty; Tag is set to "ReplaceWith" before showing.
                        If gstrSpellingSuggestions(0) <> "" Or gstrSynonymSuggestions(0) <> "" Then
                            Me.Cursor = Cursors.Default
                            frmSpellCheckAndSynonyms.Dispose()
                            frmSpellCheckAndSynonyms.Tag = "ReplaceWith"
                            frmSpellCheckAndSynonyms.ShowDialog()
                        End If
                    Else
                        ' Reached only when both arrays are empty.
                        MsgBox("Could not find synonyms or other spellings for " & txtReplaceText.Text, MsgBoxStyle.Information, "Alternates not found")
                    End If
                End If
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
            Exit Sub
        End Try
    End Sub
    Private Sub btnSpecialText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpecialText.Click
        frmAddSpecialText.ShowDialog()
        frmAddSpecialText.Dispose()
        ' Whatever gstrSpecialText holds after the dialog closes is added to the end of the text,
        ' not at the caret.
        Me.txtReplaceText.Text = Me.txtReplaceText.Text & gstrSpecialText
    End Sub

    Private Sub lstSuggestions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSuggestions.Click
        ' The text was already copied by SelectedIndexChanged, so the click only hides the list.
        Me.lstSuggestions.Visible = False
    End Sub
    Private Sub lstSuggestions_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSuggestions.LostFocus
        Me.lstSuggestions.Visible = False
    End Sub
    Private Sub lstSuggestions_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSuggestions.SelectedIndexChanged
        ' SelectedIndex is -1 when the selection is cleared, for example by Items.Clear in
        ' LoadQuerySuggestions.
        If Me.lstSuggestions.SelectedIndex <> -1 Then
            ' Stops the copied suggestion from reloading the list while the user is choosing from
            ' it.
            Me.boolAllowtxtTextEvent = False
            Me.txtReplaceText.Text = Me.lstSuggestions.SelectedItem.ToString
            Me.boolAllowtxtTextEvent = True
        End If
    End Sub
    Private Sub txtText_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtReplaceText.KeyDown
        If e.KeyCode = Keys.Down Then
            ' A Tab keystroke moves focus to the next control in tab order, so the Down arrow
            ' leaves the text box.
            SendKeys.Send(vbTab)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the spell-check button in step with a non-empty, enabled text box and runs lookups
    ''' only for lengths 3 to 20 inclusive: "ab" hides the list, "abc" queries, and 21 characters
    ''' hide it again.
    ''' </summary>
    Private Sub txtText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtReplaceText.TextChanged
        Try
            If Me.boolAllowtxtTextEvent = True Then
                If Me.txtReplaceText.Text.Length > 0 And Me.txtReplaceText.Enabled = True Then
                    btnSpellCheck.Enabled = True
                Else
                    btnSpellCheck.Enabled = False
                End If

                If Me.txtReplaceText.Text.Length >= 3 And Me.txtReplaceText.Text.Length <= 20 Then
                    LoadQuerySuggestions()
                    If Me.lstSuggestions.Items.Count > 0 Then
                        ' The timer starts polling focus so the list disappears once the user
                        ' leaves both controls.
                        Me.Timer1.Enabled = True
                        Me.lstSuggestions.Visible = True
                        ' The list sits directly under the text box, at the same width.
                        Me.lstSuggestions.Top = Me.txtReplaceText.Top + Me.txtReplaceText.Height
                        Me.lstSuggestions.Left = Me.txtReplaceText.Left
                        Me.lstSuggestions.Width = Me.txtReplaceText.Width
                    Else
                        Me.lstSuggestions.Visible = False
                    End If
                Else
                    Me.lstSuggestions.Visible = False
                End If
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' The list is cleared first, so a failed query leaves it empty and TextChanged then hides it;
    ''' the input text is quoted the same way as when saving.
    ''' </summary>
    Sub LoadQuerySuggestions()
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.lstSuggestions.Items.Clear()
            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.SuggestionSelectTempdb, "<<INPUTTEXT>>", "N'" & Replace(txtReplaceText.Text, "'", "''") & "'")
            Else
                QueryString = Replace(My.Resources.SuggestionSelect, "<<INPUTTEXT>>", "N'" & Replace(txtReplaceText.Text, "'", "''") & "'")
            End If
            QueryString = Replace(QueryString, "<<TOP>>", strMaxQuerySuggestionsToDisplay)
            DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)

            If DataReader.HasRows Then
                ' read the records
                Do While DataReader.Read
                    Me.lstSuggestions.Items.Add(DataReader(0).ToString)
                Loop
            End If
            If DataReader.IsClosed = False Then DataReader.Close()
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
            Exit Sub
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Enabled each time suggestions appear and switched off once the list is hidden, so it only
    ''' polls while the list can be showing.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        'check to see if neither textbox and listbox have focus.
        If Me.lstSuggestions.Focused = False And Me.txtReplaceText.Focused = False Then
            'if they don't have focus, hide the listbox.
            Me.lstSuggestions.Visible = False
            'disable the timer.
            Me.Timer1.Enabled = False
        End If
    End Sub

    Private Sub NumReplaceNumber_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumReplaceNumber.ValueChanged
        'determine the number of decimal points of the current value.  MS SQL can only handle a maximum of 5
        If InStr(CStr(NumReplaceNumber.Value), ".") > 0 Then
            ' InStr is 1-based, so length minus the separator position counts the digits after it:
            ' 12.345 has length 6 and "." at 3, giving 3 decimal places.
            NumReplaceNumber.DecimalPlaces = Len(NumReplaceNumber.Value.ToString) - InStr(NumReplaceNumber.Value.ToString, ".")
        ElseIf InStr(CStr(NumReplaceNumber.Value), ",") > 0 Then
            NumReplaceNumber.DecimalPlaces = Len(NumReplaceNumber.Value.ToString) - InStr(NumReplaceNumber.Value.ToString, ",")
        Else
            NumReplaceNumber.DecimalPlaces = 0
        End If

        If NumReplaceNumber.DecimalPlaces > 5 Then NumReplaceNumber.DecimalPlaces = 5
        ' The count is of characters in the string form, so the separator and any minus sign count
        ' toward the 27.
        If Len(NumReplaceNumber.Value.ToString) > 27 Then
            MsgBox("The maximum number of digits for a numeric search is 27.  Please correct the numeric value.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Invalid Number")
            ' Setting Value raises this handler again with 0, which resets DecimalPlaces to 0.
            NumReplaceNumber.Value = 0
        End If
    End Sub
End Class
