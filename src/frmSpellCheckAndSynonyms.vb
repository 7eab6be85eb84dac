''' <summary>
''' Shows three read-only grids filled from global parallel arrays of spelling, synonym and antonym
''' suggestions, each row pairing a word with one suggestion for it. The user picks a row and uses
''' its button or a double-click to append the suggestion to txtSelected. OK appends that text to a
''' text box on another form chosen by this form's Tag, then closes. Window size and maximized state
''' are kept in globals: saved on closing and restored on load before LoadGrids runs, while
''' SizeChanged lays the controls out again.
''' </summary>
Public Class frmSpellCheckAndSynonyms

    ''' <summary>
    ''' Records how the window looked so the next opening can match it; a minimized window changes
    ''' none of the globals, so the last normal size and maximized flag are kept.
    ''' </summary>
    Private Sub frmSpellCheckAndSynonyms_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try

            If Me.WindowState = FormWindowState.Maximized Then
                gboolPreviousWindowMaximized = True
            ElseIf Me.WindowState = FormWindowState.Normal Then
                gboolPreviousWindowMaximized = False
                glngPreviousWindowHeight = Me.Height
                glngPreviousWindowWidth = Me.Width
            End If

        Catch ex As Exception
            ' Every handler here reports through Err.Description and logs under the form name, so
            ' an error is shown and logged rather than thrown out of the event.
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    Private Sub frmSpellCheck_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            With Me.ToolTip1
                .IsBalloon = False
                .UseFading = True
                .SetToolTip(Me.btnSpelling, "Append a spelling suggestion to your search term.")
                .SetToolTip(Me.btnSynonym, "Append a synonym suggestion to your search term.  Synonyms are words that have similar meanings.")
                .SetToolTip(Me.btnAntonym, "Append an antonym suggestion to your search term.  Antonyms are words that have opposite meanings.")
            End With

            ' A stored width or height of zero or less means no usable size was saved, so the
            ' designer size stays; each assignment raises SizeChanged and runs ResizeControls.
            If gboolPreviousWindowMaximized = True Then
                Me.WindowState = FormWindowState.Maximized
            Else
                If glngPreviousWindowWidth > 0 Then
                    Me.Width = glngPreviousWindowWidth
                End If

                If glngPreviousWindowHeight > 0 Then
                    Me.Height = glngPreviousWindowHeight
                End If
            End If

            ' Runs after the size is restored because LoadGrids sizes columns from the grid widths
            ' that ResizeControls has just set.
            LoadGrids()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    Private Sub LoadGrids()
        Try

            With grdSpellings
                .ColumnCount = 2
                .Columns(0).Name = "For Word"
                .Columns(1).Name = "Spelling Suggestion"
                .Sort(.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
                ' Splits the grid width 40/60, minus 10 pixels per column; a 300-pixel grid gives
                ' columns of 110 and 170, leaving 20 pixels spare.
                .Columns(0).Width = 0.4 * .Width - 10
                .Columns(1).Width = 0.6 * .Width - 10

                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .MultiSelect = False
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .ReadOnly = True
            End With

            With grdSynonyms
                .ColumnCount = 2
                .Columns(0).Name = "For Word"
                .Columns(1).Name = "Synonym Suggestion"
                .Sort(.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
                .Columns(0).Width = 0.4 * .Width - 10
                .Columns(1).Width = 0.6 * .Width - 10

                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .MultiSelect = False
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .ReadOnly = True
            End With

            With grdAntonyms
                .ColumnCount = 2
                .Columns(0).Name = "For Word"
                .Columns(1).Name = "Antonym Suggestion"
                .Sort(.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
                .Columns(0).Width = 0.4 * .Width - 10
                .Columns(1).Width = 0.6 * .Width - 10

                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .MultiSelect = False
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .ReadOnly = True
            End With

            ' Clearing first keeps a repeated load from duplicating rows.
            grdSpellings.Rows.Clear()
            grdSynonyms.Rows.Clear()
            grdAntonyms.Rows.Clear()

            Dim intCounter As Integer
            ' UBound is -1 for an array with no elements, so the loop is skipped; the For arrays
            ' are read at the same index as the suggestions, and blank suggestions add no row. An
            ' array that is Nothing makes UBound throw, which the Catch below reports.
            If UBound(gstrSpellingSuggestions) >= 0 Then
                For intCounter = 0 To UBound(gstrSpellingSuggestions)
                    If gstrSpellingSuggestions(intCounter) <> "" Then
                        grdSpellings.Rows.Add(New Object() {gstrForSpelling(intCounter), gstrSpellingSuggestions(intCounter)})
                    End If
                Next
            End If

            If UBound(gstrSynonymSuggestions) >= 0 Then
                For intCounter = 0 To UBound(gstrSynonymSuggestions) - 1
                    If gstrSynonymSuggestions(intCounter) <> "" Then
                        grdSynonyms.Rows.Add(New Object() {gstrForSynonym(intCounter), gstrSynonymSuggestions(intCounter)})
                    End If
                Next
            End If

            If UBound(gstrAntonymSuggestions) >= 0 Then
                For intCounter = 0 To UBound(gstrAntonymSuggestions) - 1
                    If gstrAntonymSuggestions(intCounter) <> "" Then
                        grdAntonyms.Rows.Add(New Object() {gstrForAntonym(intCounter), gstrAntonymSuggestions(intCounter)})
                    End If
                Next
            End If

            ' A button is enabled only when its grid has at least one row, so an empty category
            ' cannot be appended from.
            If grdAntonyms.Rows.Count > 0 Then
                Me.btnAntonym.Enabled = True
            Else
                Me.btnAntonym.Enabled = False
            End If

            If grdSynonyms.Rows.Count > 0 Then
                Me.btnSynonym.Enabled = True
            Else
                Me.btnSynonym.Enabled = False
            End If

            If grdSpellings.Rows.Count > 0 Then
                Me.btnSpelling.Enabled = True
            Else
                Me.btnSpelling.Enabled = False
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        Finally
            ' The cursor returns to the default whether the load succeeded or failed.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Double-clicking a grid reuses its button's click logic rather than duplicating it.
    ''' </summary>
    Private Sub grdSpellings_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdSpellings.DoubleClick
        Me.btnSpelling.PerformClick()
    End Sub

    Private Sub grdSynonyms_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdSynonyms.DoubleClick
        Me.btnSynonym.PerformClick()
    End Sub

    Private Sub grdAntonyms_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdAntonyms.DoubleClick
        Me.btnAntonym.PerformClick()
    End Sub

    Private Sub btnSpelling_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpelling.Click
        Try

            ' With full-row, single selection, any selected cell means exactly one selected row,
            ' whose column 1 holds the suggestion. The separator is always prefixed, so starting
            ' from an empty box and picking "quick" gives gstrWordSeparator followed by "quick".
            If grdSpellings.SelectedCells.Count > 0 Then
                Me.txtSelected.Text &= gstrWordSeparator & grdSpellings.SelectedRows(0).Cells(1).Value.ToString
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    Private Sub btnSynonym_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSynonym.Click
        Try

            If grdSynonyms.SelectedCells.Count > 0 Then
                Me.txtSelected.Text &= gstrWordSeparator & grdSynonyms.SelectedRows(0).Cells(1).Value.ToString
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    Private Sub btnAntonym_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAntonym.Click
        Try

            If grdAntonyms.SelectedCells.Count > 0 Then
                Me.txtSelected.Text &= gstrWordSeparator & grdAntonyms.SelectedRows(0).Cells(1).Value.ToString
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try

            ' Empty text appends nothing; a Tag other than the two values also appends nothing,
            ' but the form still closes either way. The target boxes are reached through the
            ' forms' default instances.
            If Me.txtSelected.Text <> "" Then
                If Me.Tag = "ReplaceWith" Then
                    frmSetReplaceWith.txtReplaceText.Text &= Me.txtSelected.Text
                ElseIf Me.Tag = "SearchDefinition" Then
                    FrmSearchDefinition.txtText.Text &= Me.txtSelected.Text
                End If
            End If
            Me.Close()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub ResizeControls()
        Try
            ' Horizontal layout runs only when the form is wider than 130 pixels. The three grids
            ' share (Width - 120) / 3, e.g. 200 each for a 720-pixel form, and each label, grid
            ' and button column starts 20 pixels right of the previous grid.
            If Me.Width - 30 > 100 Then
                grdSpellings.Width = CInt((Me.Width - 120) / 3)
                Me.grdAntonyms.Width = Me.grdSpellings.Width
                Me.grdSynonyms.Width = Me.grdSpellings.Width

                btnSpelling.Left = grdSpellings.Left
                lblSynonymSuggestions.Left = grdSpellings.Left + grdSpellings.Width + 20
                grdSynonyms.Left = lblSynonymSuggestions.Left
                btnSynonym.Left = lblSynonymSuggestions.Left
                lblAntonymSuggestions.Left = grdSynonyms.Left + grdSynonyms.Width + 20
                grdAntonyms.Left = lblAntonymSuggestions.Left
                btnAntonym.Left = lblAntonymSuggestions.Left

                lblSelectedSuggestions.Left = grdSpellings.Left
                ' The selection box sits 10 pixels right of its label, on the same row.
                txtSelected.Left = lblSelectedSuggestions.Left + lblSelectedSuggestions.Width + 10

                ' Places OK at the far right with Cancel 10 pixels to its left, so OK's right edge
                ' lands at Width - 40; for a 720-pixel form with two 75-pixel buttons Cancel
                ' starts at 530 and OK at 615.
                btnCancel.Left = Me.Width - 30 - btnCancel.Width - 10 - btnOK.Width
                btnOK.Left = btnCancel.Left + btnCancel.Width + 10
            End If

            ' Vertical layout runs only above 130 pixels of height: grids fill Height - 200, the
            ' buttons sit 10 pixels below them, the selection row 20 pixels below the buttons, and
            ' OK/Cancel 75 pixels above the form's bottom edge.
            If Me.Height - 30 > 100 Then
                grdSpellings.Height = Me.Height - 200
                grdSynonyms.Height = grdSpellings.Height
                Me.grdAntonyms.Height = Me.grdSpellings.Height

                btnSpelling.Top = grdSpellings.Top + grdSpellings.Height + 10
                btnSynonym.Top = btnSpelling.Top
                btnAntonym.Top = btnSpelling.Top

                lblSelectedSuggestions.Top = btnSpelling.Top + btnSpelling.Height + 20
                txtSelected.Top = lblSelectedSuggestions.Top

                btnCancel.Top = Me.Height - btnCancel.Height - 75
                btnOK.Top = btnCancel.Top
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Fires on every user resize and also when Load restores the saved size, keeping the layout in
    ''' step with the window.
    ''' </summary>
    Private Sub frmSpellCheckAndSynonyms_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        ResizeControls()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

End Class
