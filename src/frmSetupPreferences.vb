''' <summary>
''' Lets the user view and change the default search preferences and maintain the noise word and
''' word ending lists, all stored in a repository database reached through global helper routines.
''' Every read or write builds its SQL from a resource template. The tempdb variant is chosen when
''' gstrRepositoryDatabaseName is "tempdb", and the template's placeholders are replaced with an
''' action name and with either NULL or a quoted Unicode literal. LoadRepositorySetting fills the
''' preference controls on load and whenever the first tab is entered; the save button writes them
''' back and then calls it again. The two grids are rebuilt from global arrays after every add or
''' delete, and the validate checkboxes write through at once only when they differ from their
''' global flag. Window size and maximized state are written to globals on closing and read back on
''' load, and ResizeControls lays out the controls from the current form size.
''' </summary>
Public Class frmSetupPreferences

    ''' <summary>
    ''' Reused for each Get query in LoadRepositorySetting; each reader is closed before the field
    ''' is reassigned by the next query.
    ''' </summary>
    Private DataReader As System.Data.SqlClient.SqlDataReader
    ''' <summary>
    ''' Form-level so every Catch block can pass the last query built to gLogError, which shows in
    ''' the log which statement was being run.
    ''' </summary>
    Private QueryString As String
    Private strTOP As String
    ''' <summary>
    ''' These flags and the suggestion string are form-level, so when a Get query returns no rows,
    ''' or a value other than "1" or "0", the value read on an earlier call is kept and shown again.
    ''' </summary>
    Private boolIncludeViews As Boolean
    Private boolIncludeTables As Boolean
    Private boolCaseInsensitive As Boolean
    Private strMaxQuerySuggestionsToDisplay As String

    Private Sub frmSetupPreferences_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'This sub handles the form closing
        Try

            Me.Cursor = Cursors.Default

            ' Only the Normal state records the size; a minimized form leaves the stored flag and
            ' size as they were, so the next load does not use minimized dimensions.
            If Me.WindowState = FormWindowState.Maximized Then
                ' The size is not recorded while maximized, leaving the last normal width and
                ' height in the globals.
                gboolPreviousWindowMaximized = True
            ElseIf Me.WindowState = FormWindowState.Normal Then
                gboolPreviousWindowMaximized = False
                glngPreviousWindowHeight = Me.Height
                glngPreviousWindowWidth = Me.Width
            End If

        Catch ex As Exception

            ' Err.Description reports the exception just caught, because Visual Basic fills the
            ' Err object when a Catch block handles an exception.
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name)

        End Try
    End Sub

    Private Sub frmSetupPreferences_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'This procedure will load the form
        Try

            ' Appends the server name to the designer caption, e.g. a caption of "Preferences"
            ' with server "SQL01" becomes "Preferences SQL01".
            Me.Text = Me.Text & " " & gstrSQLServerName

            ToolTip1.IsBalloon = False
            ToolTip1.UseFading = True

            ' Each SetToolTip call binds a hint to one control; the noise word explanation is
            ' attached to the add button, not to the grid.
            ToolTip1.SetToolTip(Me.chkIncludeViews, "Views are virtual table whose contents are defined by a query.")
            ToolTip1.SetToolTip(Me.chkIncludeTables, "Tables are the objects that store the data in a database.")

            ToolTip1.SetToolTip(Me.chkInsensitive, "If the database default is case sensitive searches, this option will override and make the search case insensitive")
            ToolTip1.SetToolTip(Me.btnAddNoiseWord, "Noise words are common words (like 'the') that will cause your searches to find unrelated information.")
            ToolTip1.SetToolTip(Me.numMaxQuerySuggestionsToDisplay, "This controls the maximum number of search suggestions presented as a list.  They provide search ideas.")

            ' Restores the geometry recorded by FormClosing; a stored width or height of zero or
            ' less is ignored, leaving the designer size for that dimension.
            If gboolPreviousWindowMaximized = True Then
                Me.WindowState = FormWindowState.Maximized
            Else
                If glngPreviousWindowWidth > 0 Then Me.Width = glngPreviousWindowWidth
                If glngPreviousWindowHeight > 0 Then Me.Height = glngPreviousWindowHeight
            End If

            Me.tabSearchPreferences.Show()

            ' LoadRepositorySetting returns True on failure, not on success, so this message
            ' appears only after its Catch has already shown and logged the error.
            If LoadRepositorySetting() = True Then

                MsgBox("Unable to correctly load repository settings", MsgBoxStyle.Critical, "Loading error")

            End If

            ' Lays out the controls for the size set above; the size assignments themselves also
            ' raise SizeChanged, which calls the same routine.
            ResizeControls()

        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name)

        End Try
    End Sub

    ''' <summary>
    ''' Re-reads every preference from the repository each time the tab gains focus, so unsaved
    ''' changes to its controls are replaced by the stored values.
    ''' </summary>
    Private Sub tabSearchPreferences_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabSearchPreferences.Enter
        'This procedure handles the entering of the search definition tab
        Try

            If LoadRepositorySetting() = True Then

                MsgBox("Unable to correctly load repository settings", MsgBoxStyle.Critical, "Loading error")

            End If

        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name)

        End Try
    End Sub

    ''' <summary>
    ''' Reads four stored preferences into the controls of the preferences tab and sets the thread
    ''' option from its global. Each setting has its own Get query, in which
    ''' &lt;&lt;SETTINGVALUE&gt;&gt; becomes the bare keyword NULL because a read carries no value.
    ''' Returns False when every step finishes and True when any step throws; the remaining settings
    ''' are then not read, and the error has already been shown and logged.
    ''' </summary>
    Private Function LoadRepositorySetting() As Boolean

        LoadRepositorySetting = False

        Try

            Me.Cursor = Cursors.WaitCursor

            ' The thread option comes from a global, not the repository; the save handler stores
            ' it through gWriteSettingsToRegistry.
            chkUseMultipleThread.Checked = gboolUseMultipleThreads

            ' A repository named "tempdb" uses its own template resource; both templates take the
            ' same two placeholders.
            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.RepositorySettingSetupTempdb, "<<QUERYTYPE>>", "N'GetMaxQuerySuggestionsToDisplay'")
            Else
                QueryString = Replace(My.Resources.RepositorySettingSetup, "<<QUERYTYPE>>", "N'GetMaxQuerySuggestionsToDisplay'")
            End If
            ' NULL is inserted without quotes, so the query receives a null value rather than the
            ' text NULL.
            QueryString = Replace(QueryString, "<<SETTINGVALUE>>", "NULL")
            DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository)

            ' If several rows come back, each one overwrites the string, so the first column of
            ' the last row wins.
            If DataReader.HasRows = True Then
                While DataReader.Read
                    strMaxQuerySuggestionsToDisplay = DataReader.Item(0).ToString()
                End While
            End If

            ' Closed here because the same field is reassigned by the next query; IsClosed keeps a
            ' second Close from being attempted.
            If DataReader.IsClosed = False Then DataReader.Close()
            ' CDec converts the stored text, e.g. "10" becomes 10D. A value outside the control's
            ' Minimum and Maximum makes NumericUpDown throw, which the Catch turns into a True
            ' result.
            numMaxQuerySuggestionsToDisplay.Value = CDec(strMaxQuerySuggestionsToDisplay)

            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.RepositorySettingSetupTempdb, "<<QUERYTYPE>>", "N'GetIncludeViews'")
            Else
                QueryString = Replace(My.Resources.RepositorySettingSetup, "<<QUERYTYPE>>", "N'GetIncludeViews'")
            End If
            QueryString = Replace(QueryString, "<<SETTINGVALUE>>", "NULL")
            DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository)

            If DataReader.HasRows = True Then
                While DataReader.Read
                    ' Only the exact texts "1" and "0" change the flag; any other value, including
                    ' DBNull whose ToString is an empty string, leaves the previous flag in place.
                    If DataReader.Item(0).ToString() = "1" Then
                        boolIncludeViews = True
                    ElseIf DataReader.Item(0).ToString() = "0" Then
                        boolIncludeViews = False
                    End If
                End While
            End If

            If DataReader.IsClosed = False Then DataReader.Close()
            chkIncludeViews.Checked = boolIncludeViews

            ' Same read pattern as the views setting, for the include tables flag.
            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.RepositorySettingSetupTempdb, "<<QUERYTYPE>>", "N'GetIncludeTables'")
            Else
                QueryString = Replace(My.Resources.RepositorySettingSetup, "<<QUERYTYPE>>", "N'GetIncludeTables'")
            End If
            QueryString = Replace(QueryString, "<<SETTINGVALUE>>", "NULL")
            DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository)

            If DataReader.HasRows = True Then
                While DataReader.Read
                    If DataReader.Item(0).ToString() = "1" Then
                        boolIncludeTables = True
                    ElseIf DataReader.Item(0).ToString() = "0" Then
                        boolIncludeTables = False
                    End If
                End While
            End If

            If DataReader.IsClosed = False Then DataReader.Close()
            chkIncludeTables.Checked = boolIncludeTables

            ' Same read pattern again, for the case insensitive search flag.
            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.RepositorySettingSetupTempdb, "<<QUERYTYPE>>", "N'GetInsensitiveCaseSearch'")
            Else
                QueryString = Replace(My.Resources.RepositorySettingSetup, "<<QUERYTYPE>>", "N'GetInsensitiveCaseSearch'")
            End If
            QueryString = Replace(QueryString, "<<SETTINGVALUE>>", "NULL")
            DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository)

            If DataReader.HasRows = True Then
                While DataReader.Read
                    If DataReader.Item(0).ToString() = "1" Then
                        boolCaseInsensitive = True
                    ElseIf DataReader.Item(0).ToString() = "0" Then
                        boolCaseInsensitive = False
                    End If
                End While
            End If

            If DataReader.IsClosed = False Then DataReader.Close()
            chkInsensitive.Checked = boolCaseInsensitive

        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            ' QueryString here is the last template filled, so the log shows which of the four
            ' reads failed.
            gLogError(Me.Name, QueryString)
            ' True tells the caller that loading failed.
            LoadRepositorySetting = True

        Finally

            ' The Finally block restores the cursor whether the reads succeed or throw.
            Me.Cursor = Cursors.Default

        End Try
    End Function

    ''' <summary>
    ''' Rebuilds both grids from the repository each time this tab gains focus, then recomputes the
    ''' layout for the current form size.
    ''' </summary>
    Private Sub tabNoiseWordsAndEndings_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabNoiseWordsAndEndings.Enter
        'This procedure handles the loading of the noise words and endings tab
        RefreshNoiseWordsGrid()
        RefreshWordEndings()
        ResizeControls()

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch: clears all rows, redefines a single column, then loads one
    ''' row per element of gstrNoiseWords after gGetNoiseWords refreshes it.
    ''' </summary>
    Public Sub RefreshNoiseWordsGrid()
        'This procedure will refresh the noise words grid
        Try

            grdNoiseWords.Rows.Clear()

            Me.Cursor = Cursors.WaitCursor

            With grdNoiseWords
                ' Setting ColumnCount to 1 on every refresh keeps the same single column however
                ' often the grid is rebuilt.
                .ColumnCount = 1
                .Columns(0).Name = "Noise (Stop) Word"
                .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
                ' One pixel narrower than the grid, e.g. a 350-pixel grid gets a 349-pixel column.
                .Columns(0).Width = grdNoiseWords.Width - 1
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                ' Full-row multi-selection lets the delete handler walk SelectedRows, one stored
                ' word per row.
                .MultiSelect = True
            End With


            ' gGetNoiseWords refreshes the global array that the loop below reads by index.
            gGetNoiseWords()

            Dim intCounter As Integer

            ' Adds every element from index 0 through the upper bound, one grid row each.
            For intCounter = 0 To UBound(gstrNoiseWords)

                grdNoiseWords.Rows.Add(gstrNoiseWords(intCounter))

            Next

            ' Only "1" checks the box. Setting Checked raises CheckedChanged, but the box then
            ' matches gstrValidateNoiseWords, so that handler writes nothing back.
            If gstrValidateNoiseWords = "1" Then
                chkValidateNoiseWords.Checked = True
            Else
                chkValidateNoiseWords.Checked = False
            End If

        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name)

        Finally

            Me.Cursor = Cursors.Default

        End Try
    End Sub

    ''' <summary>
    ''' Works like RefreshNoiseWordsGrid, for the word ending grid and the gstrWordEndings array
    ''' filled by gGetWordEndings.
    ''' </summary>
    Public Sub RefreshWordEndings()
        'This procedure will refresh the word endings grid
        Try

            grdWordEnding.Rows.Clear()

            Me.Cursor = Cursors.WaitCursor

            With grdWordEnding
                .ColumnCount = 1
                .Columns(0).Name = "Word Ending"
                .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
                .Columns(0).Width = .Width - 1
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .MultiSelect = True
            End With


            gGetWordEndings()

            Dim intCounter As Integer

            For intCounter = 0 To UBound(gstrWordEndings)

                grdWordEnding.Rows.Add(gstrWordEndings(intCounter))

            Next

            ' Only "1" checks the box; the CheckedChanged guard then sees it matching the global
            ' and does not save.
            If gstrValidateWordEndings = "1" Then
                chkValidateWordEndings.Checked = True
            Else
                chkValidateWordEndings.Checked = False
            End If

        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name)

        Finally

            Me.Cursor = Cursors.Default

        End Try
    End Sub

    ''' <summary>
    ''' Writes the validate noise words checkbox to the repository as "1" or "0" through a
    ''' SetValidateNoiseWords query. Returns False on success and True when an exception is caught.
    ''' </summary>
    Private Function SaveValidateNoiseWords() As Boolean
        'This function will save the validation for noise words
        SaveValidateNoiseWords = False

        Try

            Me.Cursor = Cursors.WaitCursor

            Dim intRecordsAffected As Integer
            Dim strValue As String

            ' The global is set before the query runs, so it holds the new value even if the write
            ' then throws; the CheckedChanged guard compares against it.
            If chkValidateNoiseWords.Checked = True Then
                strValue = "1"
                gstrValidateNoiseWords = "1"
            Else
                strValue = "0"
                gstrValidateNoiseWords = "0"
            End If

            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.RepositorySettingSetupTempdb, "<<QUERYTYPE>>", "N'SetValidateNoiseWords'")
            Else
                QueryString = Replace(My.Resources.RepositorySettingSetup, "<<QUERYTYPE>>", "N'SetValidateNoiseWords'")
            End If
            ' The value becomes a Unicode literal with any apostrophes doubled, e.g. "1" becomes
            ' N'1'.
            QueryString = Replace(QueryString, "<<SETTINGVALUE>>", "N'" & Replace(strValue, "'", "''") & "'")
            intRecordsAffected = gExecuteQueryAndReturnNothing(0, QueryString)

        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
            SaveValidateNoiseWords = True

        Finally

            Me.Cursor = Cursors.Default

        End Try
    End Function
    ''' <summary>
    ''' Same write as SaveValidateNoiseWords, for the word endings checkbox and
    ''' gstrValidateWordEndings through a SetValidateWordEndings query.
    ''' </summary>
    Private Function SaveValidateWordEndings() As Boolean
        'This function will save the validation for word endings
        SaveValidateWordEndings = False

        Try

            Me.Cursor = Cursors.WaitCursor

            Dim intRecordsAffected As Integer
            Dim strValue As String

            If chkValidateWordEndings.Checked = True Then
                strValue = "1"
                gstrValidateWordEndings = "1"
            Else
                strValue = "0"
                gstrValidateWordEndings = "0"
            End If

            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.RepositorySettingSetupTempdb, "<<QUERYTYPE>>", "N'SetValidateWordEndings'")
            Else
                QueryString = Replace(My.Resources.RepositorySettingSetup, "<<QUERYTYPE>>", "N'SetValidateWordEndings'")
            End If
            QueryString = Replace(QueryString, "<<SETTINGVALUE>>", "N'" & Replace(strValue, "'", "''") & "'")
            intRecordsAffected = gExecuteQueryAndReturnNothing(0, QueryString)

        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
            SaveValidateWordEndings = True

        Finally

            Me.Cursor = Cursors.Default

        End Try
    End Function

    ''' <summary>
    ''' Writes the four repository preferences in a fixed order: max suggestions, include views,
    ''' include tables, case insensitive search. If any write throws, the later ones are skipped and
    ''' QueryString names the failing one in the log.
    ''' </summary>
    Private Sub btnSaveSearchPreferences_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveSearchPreferences.Click
        'This procedure will save the search preferences
        Try

            Me.Cursor = Cursors.WaitCursor

            Dim intRecordsAffected As Integer
            Dim strValue As String

            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.RepositorySettingSetupTempdb, "<<QUERYTYPE>>", "N'SetMaxQuerySuggestionsToDisplay'")
            Else
                QueryString = Replace(My.Resources.RepositorySettingSetup, "<<QUERYTYPE>>", "N'SetMaxQuerySuggestionsToDisplay'")
            End If
            ' NumericUpDown.Value is a Decimal, e.g. 10 gives the text "10" and the literal N'10'.
            QueryString = Replace(QueryString, "<<SETTINGVALUE>>", "N'" & Replace(numMaxQuerySuggestionsToDisplay.Value.ToString(), "'", "''") & "'")
            intRecordsAffected = gExecuteQueryAndReturnNothing(0, QueryString)


            ' Checkboxes are stored as the texts "1" and "0", the same two texts
            ' LoadRepositorySetting recognizes.
            If chkIncludeViews.Checked = True Then
                strValue = "1"
            Else
                strValue = "0"
            End If

            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.RepositorySettingSetupTempdb, "<<QUERYTYPE>>", "N'SetIncludeViews'")
            Else
                QueryString = Replace(My.Resources.RepositorySettingSetup, "<<QUERYTYPE>>", "N'SetIncludeViews'")
            End If
            QueryString = Replace(QueryString, "<<SETTINGVALUE>>", "N'" & Replace(strValue, "'", "''") & "'")
            intRecordsAffected = gExecuteQueryAndReturnNothing(0, QueryString)

            If chkIncludeTables.Checked = True Then
                strValue = "1"
            Else
                strValue = "0"
            End If

            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.RepositorySettingSetupTempdb, "<<QUERYTYPE>>", "N'SetIncludeTables'")
            Else
                QueryString = Replace(My.Resources.RepositorySettingSetup, "<<QUERYTYPE>>", "N'SetIncludeTables'")
            End If
            QueryString = Replace(QueryString, "<<SETTINGVALUE>>", "N'" & Replace(strValue, "'", "''") & "'")
            intRecordsAffected = gExecuteQueryAndReturnNothing(0, QueryString)


            If chkInsensitive.Checked = True Then
                strValue = "1"
            Else
                strValue = "0"
            End If

            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.RepositorySettingSetupTempdb, "<<QUERYTYPE>>", "N'SetInsensitiveCaseSearch'")
            Else
                QueryString = Replace(My.Resources.RepositorySettingSetup, "<<QUERYTYPE>>", "N'SetInsensitiveCaseSearch'")
            End If
            QueryString = Replace(QueryString, "<<SETTINGVALUE>>", "N'" & Replace(strValue, "'", "''") & "'")
            intRecordsAffected = gExecuteQueryAndReturnNothing(0, QueryString)


            ' The thread option goes to a global and the registry, not to the repository, and the
            ' reload that follows puts it back on the checkbox.
            gboolUseMultipleThreads = chkUseMultipleThread.Checked
            gWriteSettingsToRegistry()

            'Reload the repository settings
            LoadRepositorySetting()

            MsgBox("Your settings have been Saved.", MsgBoxStyle.Information, "Setting saved")

        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)

        Finally

            Me.Cursor = Cursors.Default

        End Try
    End Sub

    ''' <summary>
    ''' Saves only when the checkbox and gstrValidateNoiseWords disagree: checked with "0", or
    ''' unchecked with "1". This skips the write when RefreshNoiseWordsGrid sets the box from the
    ''' global.
    ''' </summary>
    Private Sub chkValidateNoiseWords_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkValidateNoiseWords.CheckedChanged
        'This procedure will handle the change in the validate noise words check option
        Try
            If ((chkValidateNoiseWords.Checked = True And gstrValidateNoiseWords = "0") Or _
            (chkValidateNoiseWords.Checked = False And gstrValidateNoiseWords = "1")) Then

                Dim intRecordsAffected As Integer = SaveValidateNoiseWords()

            End If

        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name)

        End Try
    End Sub

    ''' <summary>
    ''' Same guard as the noise words handler, comparing against gstrValidateWordEndings.
    ''' </summary>
    Private Sub chkValidateWordEndings_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkValidateWordEndings.CheckedChanged
        'This procedure will handle the change in the validate word endings check option
        Try
            If ((chkValidateWordEndings.Checked = True And gstrValidateWordEndings = "0") Or _
            (chkValidateWordEndings.Checked = False And gstrValidateWordEndings = "1")) Then

                Dim intRecordsAffected As Integer = SaveValidateWordEndings()

            End If

        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name)

        End Try
    End Sub

    ''' <summary>
    ''' Prompts for one noise word, adds it through the AddNoiseWord query, then rebuilds the grid
    ''' from the repository so the new word appears.
    ''' </summary>
    Private Sub btnAddNoiseWord_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddNoiseWord.Click
        'This procedure handles the addition of a noise word to the repository
        Dim strNoiseWord As String = ""
        Dim intRecordsAffected As Integer = -1

        Try

            strNoiseWord = InputBox("Please enter the noise (stop) word you would like to add?", "Add Noise (Stop) Word")

            ' InputBox returns an empty string on Cancel, so cancelling or entering nothing does
            ' nothing. Entries of 100 characters or more are dropped without a message: 99
            ' characters pass, 100 do not.
            If strNoiseWord <> "" And Len(strNoiseWord) < 100 Then

                ' If gCheckForSQLInjection returns True, the handler exits before any query is
                ' built and shows no message.
                If gCheckForSQLInjection(strNoiseWord) = True Then Exit Sub

                If gstrRepositoryDatabaseName = "tempdb" Then
                    QueryString = Replace(My.Resources.NoiseWordSetupTempdb, "<<QUERYTYPE>>", "N'AddNoiseWord'")
                Else
                    QueryString = Replace(My.Resources.NoiseWordSetup, "<<QUERYTYPE>>", "N'AddNoiseWord'")
                End If
                ' Embedded apostrophes are doubled inside the Unicode literal, e.g. don't becomes
                ' N'don''t'.
                QueryString = Replace(QueryString, "<<NOISEWORD>>", "N'" & Replace(strNoiseWord, "'", "''") & "'")
                intRecordsAffected = gExecuteQueryAndReturnNothing(0, QueryString)

                RefreshNoiseWordsGrid()

            End If

        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)

        End Try
    End Sub

    ''' <summary>
    ''' Same flow as adding a noise word, using the word ending template and its
    ''' &lt;&lt;ENDING&gt;&gt; placeholder.
    ''' </summary>
    Private Sub btnAddWordEnding_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddWordEnding.Click
        'This procedure handles the addition of a word ending to the repository
        Dim strWordEnding As String = ""
        Dim intRecordsAffected As Integer = -1

        Try

            strWordEnding = InputBox("Please enter the word ending you would like to add?", "Add Word Ending")

            ' Same rule as for noise words: non-empty and under 100 characters, otherwise nothing
            ' happens.
            If strWordEnding <> "" And Len(strWordEnding) < 100 Then

                If gCheckForSQLInjection(strWordEnding) = True Then Exit Sub

                If gstrRepositoryDatabaseName = "tempdb" Then
                    QueryString = Replace(My.Resources.WordEndingSetupTempdb, "<<QUERYTYPE>>", "N'AddWordEnding'")
                Else
                    QueryString = Replace(My.Resources.WordEndingSetup, "<<QUERYTYPE>>", "N'AddWordEnding'")
                End If
                QueryString = Replace(QueryString, "<<ENDING>>", "N'" & Replace(strWordEnding, "'", "''") & "'")
                intRecordsAffected = gExecuteQueryAndReturnNothing(0, QueryString)

                RefreshWordEndings()

            End If

        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)

        End Try
    End Sub

    ''' <summary>
    ''' Confirms, then deletes every selected noise word with one DeleteNoiseWord query per row.
    ''' </summary>
    Private Sub btnDeleteNoiseWord_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDeleteNoiseWord.Click
        'This procedure will handle the deletion of a noise word
        Dim intRecordsAffected As Integer = -1
        Dim intCounter As Integer = 0
        Dim strNoiseWord As String = ""
        Dim intMessageReturn As Integer = 0

        Try

            intCounter = 0
            ' The first pass checks each selected value and builds the confirmation text; one
            ' failing value ends the handler before the prompt, so nothing is deleted.
            For intCounter = 0 To Me.grdNoiseWords.SelectedRows.Count - 1

                If gCheckForSQLInjection(Me.grdNoiseWords.SelectedRows(intCounter).Cells(0).Value) = True Then Exit Sub

                ' Each value is followed by a space, e.g. selecting "the" and "a" builds "the a ",
                ' which is then bracketed as "[the a ]".
                strNoiseWord = strNoiseWord & Me.grdNoiseWords.SelectedRows(intCounter).Cells(0).Value & " "

            Next

            ' With no selection the text stays empty and the prompt lists nothing; answering Yes
            ' then runs no query and only refreshes the grid.
            If strNoiseWord <> "" Then strNoiseWord = "[" & strNoiseWord & "]"

            intMessageReturn = MsgBox("Delete these noise (stop) words: " & strNoiseWord & " ?", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Delete Noise (Stop) Words")

            ' MsgBoxResult.Yes and DialogResult.Yes share the value 6, so this comparison matches
            ' a Yes answer.
            If intMessageReturn = DialogResult.Yes Then

                intCounter = 0
                ' Rows are read from SelectedRows while the grid is unchanged; the grid is rebuilt
                ' only after the loop, so the indexes stay valid throughout.
                For intCounter = 0 To Me.grdNoiseWords.SelectedRows.Count - 1

                    If gstrRepositoryDatabaseName = "tempdb" Then
                        QueryString = Replace(My.Resources.NoiseWordSetupTempdb, "<<QUERYTYPE>>", "N'DeleteNoiseWord'")
                    Else
                        QueryString = Replace(My.Resources.NoiseWordSetup, "<<QUERYTYPE>>", "N'DeleteNoiseWord'")
                    End If
                    ' Each cell value has its apostrophes doubled and is wrapped as a Unicode
                    ' literal before substitution.
                    QueryString = Replace(QueryString, "<<NOISEWORD>>", "N'" & Replace(Me.grdNoiseWords.SelectedRows(intCounter).Cells(0).Value, "'", "''") & "'")
                    intRecordsAffected = gExecuteQueryAndReturnNothing(0, QueryString)

                Next

                RefreshNoiseWordsGrid()

            End If

        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)

        End Try
    End Sub

    ''' <summary>
    ''' Same two-pass check, confirm and delete flow as the noise word handler, for the word ending
    ''' grid and the &lt;&lt;ENDING&gt;&gt; placeholder.
    ''' </summary>
    Private Sub btnDeleteWordEnding_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDeleteWordEnding.Click
        'This procedure will handle the deletion of a word ending
        Dim intRecordsAffected As Integer = -1
        Dim intCounter As Integer = 0
        Dim strWordEnding As String = ""
        Dim intMessageReturn As Integer = 0

        Try

            intCounter = 0
            For intCounter = 0 To Me.grdWordEnding.SelectedRows.Count - 1

                If gCheckForSQLInjection(Me.grdWordEnding.SelectedRows(intCounter).Cells(0).Value) = True Then Exit Sub

                strWordEnding = strWordEnding & Me.grdWordEnding.SelectedRows(intCounter).Cells(0).Value & " "

            Next

            If strWordEnding <> "" Then strWordEnding = "[" & strWordEnding & "]"

            intMessageReturn = MsgBox("Delete these word endings: " & strWordEnding & " ?", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Delete Word Endings")

            If intMessageReturn = DialogResult.Yes Then

                intCounter = 0
                For intCounter = 0 To Me.grdWordEnding.SelectedRows.Count - 1

                    If gstrRepositoryDatabaseName = "tempdb" Then
                        QueryString = Replace(My.Resources.WordEndingSetupTempdb, "<<QUERYTYPE>>", "N'DeleteWordEnding'")
                    Else
                        QueryString = Replace(My.Resources.WordEndingSetup, "<<QUERYTYPE>>", "N'DeleteWordEnding'")
                    End If
                    QueryString = Replace(QueryString, "<<ENDING>>", "N'" & Replace(Me.grdWordEnding.SelectedRows(intCounter).Cells(0).Value, "'", "''") & "'")
                    intRecordsAffected = gExecuteQueryAndReturnNothing(0, QueryString)

                Next

                RefreshWordEndings()

            End If

        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)

        End Try
    End Sub

    ''' <summary>
    ''' Lays out the controls from the form size. The width block runs only when the form is wider
    ''' than 130 pixels and the height block only when it is taller than 130, so smaller sizes keep
    ''' the last layout.
    ''' </summary>
    Private Sub ResizeControls()
        'This procedure handles the resizing of controls
        Try

            If Me.Width - 30 > 100 Then
                ' Example: an 830-pixel form gives an 800-pixel tab control and two grids of (800
                ' - 100) / 2 = 350 pixels. An odd difference such as 701 gives 350.5, which the
                ' Integer assignment rounds to even, 350.
                Me.TabControl1.Width = Me.Width - 30
                Me.grdNoiseWords.Width = (Me.TabControl1.Width - 100) / 2
                Me.grdWordEnding.Width = (Me.TabControl1.Width - 100) / 2
                Me.grdWordEnding.Left = Me.grdNoiseWords.Left + Me.grdNoiseWords.Width + 50
                Me.btnAddNoiseWord.Left = Me.grdNoiseWords.Left
                ' Each delete button sits 10 pixels right of its add button, below the matching
                ' grid.
                Me.btnDeleteNoiseWord.Left = Me.btnAddNoiseWord.Left + Me.btnAddNoiseWord.Width + 10
                Me.btnAddWordEnding.Left = Me.grdWordEnding.Left
                Me.btnDeleteWordEnding.Left = Me.btnAddWordEnding.Left + Me.btnAddWordEnding.Width + 10
                Me.chkValidateWordEndings.Left = Me.grdWordEnding.Left
                Me.btnSaveSearchPreferences.Left = Me.TabControl1.Width - Me.btnSaveSearchPreferences.Width - 40
                ' Close is placed 50 pixels in from the form's right edge, and Help 20 pixels to
                ' its left.
                btnClose.Left = Me.Width - btnClose.Width - 50
                btnHelp.Left = btnClose.Left - 20 - btnHelp.Width
            End If

            ' The tab control is 100 pixels shorter than the form. The grids get what remains
            ' after one button, one checkbox and another 100 pixels, e.g. a 600-pixel form with
            ' 23-pixel buttons and 17-pixel checkboxes gives 500 - 23 - 17 - 100 = 360.
            If Me.Height - 30 > 100 Then
                Me.TabControl1.Height = Me.Height - 100
                Me.grdNoiseWords.Height = Me.TabControl1.Height - Me.btnAddNoiseWord.Height - Me.chkValidateNoiseWords.Height - 100
                Me.grdWordEnding.Height = Me.grdNoiseWords.Height
                ' Buttons go 10 pixels below the grids and the validate checkboxes 10 pixels below
                ' the buttons, with each row shared by both sides.
                Me.btnAddNoiseWord.Top = Me.grdNoiseWords.Top + Me.grdNoiseWords.Height + 10
                Me.btnDeleteNoiseWord.Top = Me.btnAddNoiseWord.Top
                Me.btnAddWordEnding.Top = Me.btnAddNoiseWord.Top
                Me.btnDeleteWordEnding.Top = Me.btnDeleteNoiseWord.Top
                Me.chkValidateNoiseWords.Top = Me.btnAddNoiseWord.Top + Me.btnAddNoiseWord.Height + 10
                Me.chkValidateWordEndings.Top = Me.chkValidateNoiseWords.Top
                ' The save button is kept 40 pixels above the bottom of the tab control, and Close
                ' 50 pixels above the form's bottom edge.
                Me.btnSaveSearchPreferences.Top = Me.TabControl1.Height - Me.btnSaveSearchPreferences.Height - 40
                btnClose.Top = Me.Height - btnClose.Height - 50
                btnHelp.Top = btnClose.Top
            End If

        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name)

        End Try
    End Sub

    ''' <summary>
    ''' Runs on every size change, including the changes Load makes from the stored geometry.
    ''' </summary>
    Private Sub frmSetupPreferences_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ResizeControls()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        'This procedure handles the closing of the form
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clicking the tab also recomputes the layout.
    ''' </summary>
    Private Sub tabNoiseWordsAndEndings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabNoiseWordsAndEndings.Click
        'This procedure will handle a click event on the tab
        ResizeControls()
    End Sub

    Private Sub btnHelpSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'This procedure will present the user with search examples
        MsgBox("")
    End Sub

    ''' <summary>
    ''' One message box describes the options on both tabs.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        'This procedure handles the pressing of the help button
        MsgBox("Default Search Options:" & vbCrLf & _
               "- Search suggestions provide ideas on what to search for.  These are displayed in the Search Definition and the Replace forms.  Search suggestions range from three to twenty characters." & vbCrLf & vbCrLf & _
               "- Searches are carried out against tables and views.  You can exclude or include tables and views." & vbCrLf & vbCrLf & _
               "- Though most databases are not case sensitive, some are.  This setting lets you search and not distinguish between lower and upper case text.  However, this setting requires special logic and would likely slow down searches." & vbCrLf & vbCrLf & _
               "- Searches can be sped up by running multiple queries at the same time.  You can slow the search down to run only one query at a time by disabling this setting." & vbCrLf & vbCrLf & _
               "Manage Noise Words and Word Endings:" & vbCrLf & vbCrLf & _
               "- The master list of noise words and word endings can be managed here.  These noise words and word endings are checked before a search is run, and if found, a warning is raised.  You can disable these warnings by unchecking the validate checkboxes.", MsgBoxStyle.Information, "Help")
    End Sub
End Class
