' Lets the user choose, validate and connect a repository database: the current one, another
' existing database, tempdb, or a newly created one. LoadFormData reads permission and database
' information from the module-level gstr_DB_* arrays, queries each usable database for its
' repository version or emptiness, then enables only the options that apply and checks the first
' in a fixed order. OK_Button_Click validates the checked option and hands off to CreateNewDb,
' ChangedDb or SameDb; each returns True on failure, which sets boolDonotClose. FormClosing then
' re-tests the connection and updates the main form's menus and status strip.
Imports System.Data.SqlClient
Imports System.Deployment.Application
''' <summary>
''' Dialog for picking the repository database. OK closes it once its step has succeeded; a
''' failed step leaves it open with boolDonotClose set, which FormClosing reads.
''' </summary>
Public Class frmSetupRepositoryDb
    ''' <summary>
    ''' Set when validation or creation fails, cleared at each OK click. OK_Button has no
    ''' DialogResult (under Mono setting one raises FormClosing before the click handler runs), so
    ''' a set flag only cancels the next Cancel or close once.
    ''' </summary>
    Private boolDonotClose As Boolean
    ''' <summary>
    ''' Holds the last SQL text built by any method, so every Catch block can pass it to gLogError
    ''' and the log shows the query that was running.
    ''' </summary>
    Private QueryString As String
    ''' <summary>
    ''' Shared by LoadFormData's queries, which run one after another; each reader is closed before
    ''' the next query reuses this field.
    ''' </summary>
    Private DataReader As SqlDataReader
    ''' <summary>
    ''' Set in LoadFormData when any qualifying database is marked as a repository; it decides
    ''' whether the unmark button is enabled.
    ''' </summary>
    Private boolRepositoryDatabaseExists As Boolean

    ''' <summary>
    ''' Sets up tooltips, then fills the form through RefreshForm, the same path the Refresh and
    ''' unmark buttons use.
    ''' </summary>
    Private Sub frmSetupRepositoryDb_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            ToolTip1.IsBalloon = False
            ToolTip1.UseFading = True

            ToolTip1.SetToolTip(cmbChooseDb, "Select a database for use as a search repository.")
            ToolTip1.SetToolTip(optChangeDB, "Select a database for use as a search repository.")
            ToolTip1.SetToolTip(optTempdb, "Use tempdb as a search repository.  Search results, sharing, and search suggestions are lost when application exits.")
            ToolTip1.SetToolTip(optNewDB, "Your database administrator can either create a repository database or grant you access to create one")
            ToolTip1.SetToolTip(txtNewDBDataFile, "The directory should have write permission. The filename is provided automatically so please do not include the filename here.")
            ToolTip1.SetToolTip(txtNewDbLogFile, "The directory should have write permission.  The filename is provided automatically so please do not include the filename here.")
            ToolTip1.SetToolTip(txtNewDBName, "The database name should not begin with a number")
            ToolTip1.SetToolTip(numNewDbDataSize, "Check for available disk space")
            ToolTip1.SetToolTip(numNewDbLogSize, "Check for available disk space")
            ToolTip1.SetToolTip(btnUnmarkRepositories, "Unmarking a repository database removes repository structures from the database.")


            ' Every load and refresh goes through this one call, so the form's state is rebuilt
            ' from the database each time.
            RefreshForm()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the whole form from the server. It first disables every option, then re-enables
    ''' each one only when a check below finds it usable. It classifies each qualifying database in
    ''' gstr_DB_DatabaseType and fills the combo box. It then picks a default option, proposes a
    ''' free name for a new database and lists free disk space. Any exception shows a connection
    ''' message and leaves the form as far as it was filled.
    ''' </summary>
    Private Sub LoadFormData()
        Dim i As Integer
        Dim intRow, intColumn, intRowCount As Integer
        Dim boolYesNo As Boolean
        Dim strNewDatabaseName As String
        Dim strRepositoryVersion As String

        intRow = 0
        intColumn = 0
        intRowCount = 0
        strNewDatabaseName = ""
        strRepositoryVersion = ""
        Try
            Me.Cursor = Cursors.WaitCursor

            ' Clears any failure left from an earlier OK click, so a refresh does not make the
            ' next close get cancelled.
            boolDonotClose = False
            boolRepositoryDatabaseExists = False
            OK_Button.Enabled = True

            ' Starting from all-disabled means an option stays off unless a test below proves it
            ' usable.
            optChangeDB.Enabled = False
            optSameDb.Enabled = False
            optNewDB.Enabled = False
            optTempdb.Enabled = False

            grpNewDb.Visible = True
            grpNewDb.Enabled = False

            txtSameDbName.Text = ""

            cmbChooseDb.Items.Clear()
            cmbChooseDb.Enabled = False
            cmbChooseDb.SelectedIndex = -1

            'Check server permissions
            boolYesNo = gGetCreateDatabaseOK()
            boolYesNo = gGetDatabasePermissions()
            ' The new-database option is offered only when the server reports create-database
            ' permission as "1".
            If gstrCreateDatabaseOK = "1" Then
                Me.optNewDB.Enabled = True
            Else
                Me.optNewDB.Enabled = False
            End If

            'Set the radiobutton default.
            If Trim(gstrRepositoryDatabaseName) = "tempdb" Then
                txtSameDbName.Text = gstrRepositoryDatabaseName
                If optSameDb.Enabled = False Then optSameDb.Enabled = True
            Else
                If optTempdb.Enabled = False Then optTempdb.Enabled = True
            End If


            'Check available databases
            For i = 0 To UBound(gstr_DB_DatabaseID)
                ' Reset for each database, so the version found for an earlier database cannot
                ' make a later one count as current at the check further down.
                strRepositoryVersion = ""
                ' The gstr_DB_* arrays are parallel and indexed by i. A database qualifies only if
                ' every flag matches: online, multi-user, writable, not a system database, and
                ' with select, insert, update, delete, create-table and alter-schema rights. VB
                ' And evaluates all of these terms.
                If gstr_DB_AlterAnySchemas(i) = "1" And _
                gstr_DB_StateDesc(i) = "ONLINE" And _
                gstr_DB_UserAccessDesc(i) = "MULTI_USER" And _
                gstr_DB_IsReadOnly(i) = "False" And _
                gstr_DB_SystemDatabaseInd(i) = "0" And _
                gstr_DB_CanDelete(i) = "1" And _
                gstr_DB_CanInsert(i) = "1" And _
                gstr_DB_CanSelect(i) = "1" And _
                gstr_DB_CanUpdate(i) = "1" And _
                gstr_DB_CreateTables(i) = "1" And _
                gstr_DB_HasAccess(i) = "1" Then

                    ' Repositories are checked for version; other databases are checked for
                    ' emptiness. Both use the same query template with a different <<QUERYTYPE>>.
                    If gstr_DB_Repository(i) = "1" Then
                        boolRepositoryDatabaseExists = True
                        If gstrRepositoryDatabaseName = "tempdb" Then
                            ' The template variant follows the current repository. The name is
                            ' doubled-quoted into an N'' literal, so O'Brien becomes N'O''Brien'.
                            QueryString = Replace(My.Resources.ValidateRepositoryTempdb, "<<DATABASENAME>>", "N'" & Replace(gstr_DB_DatabaseName(i), "'", "''") & "'")
                        Else
                            QueryString = Replace(My.Resources.ValidateRepository, "<<DATABASENAME>>", "N'" & Replace(gstr_DB_DatabaseName(i), "'", "''") & "'")
                        End If
                        QueryString = Replace(QueryString, "<<QUERYTYPE>>", "N'REPOSITORY_VERSION'")

                        DataReader = gExecuteQueryAndReturnDataReader(1, _
                                   QueryString, gconnMaster, False, 60)

                        ' A repository joins the combo only if its version equals
                        ' gstrBackendVersion and it is not the current repository. If the query
                        ' returns no rows, gstr_DB_DatabaseType(i) keeps whatever value it had.
                        If DataReader.HasRows Then
                            Do While DataReader.Read()
                                strRepositoryVersion = DataReader(0).ToString
                                If gstrBackendVersion = strRepositoryVersion Then
                                    'Is it the current repository database?
                                    If Trim(gstrRepositoryDatabaseName) = Trim(gstr_DB_DatabaseName(i)) Then
                                        'This is a repository and its the current repository.  Don't put the database name in the combo box.
                                    Else
                                        cmbChooseDb.Items.Add(gstr_DB_DatabaseName(i))
                                    End If
                                    gstr_DB_DatabaseType(i) = "GOOD_REPOSITORY"
                                Else
                                    gstr_DB_DatabaseType(i) = "OLD_REPOSITORY"
                                End If
                            Loop
                        End If
                        If DataReader.IsClosed = False Then DataReader.Close()
                    Else
                        ' Non-repositories are always listed and default to NOT_EMPTY.
                        ' OK_Button_Click uses that value to ask for confirmation before using
                        ' such a database.
                        cmbChooseDb.Items.Add(gstr_DB_DatabaseName(i))
                        gstr_DB_DatabaseType(i) = "NOT_EMPTY"
                        If gstrRepositoryDatabaseName = "tempdb" Then
                            QueryString = Replace(My.Resources.ValidateRepositoryTempdb, "<<DATABASENAME>>", "N'" & Replace(gstr_DB_DatabaseName(i), "'", "''") & "'")
                        Else
                            QueryString = Replace(My.Resources.ValidateRepository, "<<DATABASENAME>>", "N'" & Replace(gstr_DB_DatabaseName(i), "'", "''") & "'")
                        End If
                        QueryString = Replace(QueryString, "<<QUERYTYPE>>", "N'DB_IS_EMPTY'")
                        DataReader = gExecuteQueryAndReturnDataReader(1, _
                                   QueryString, gconnMaster, False, 60)

                        If DataReader.HasRows Then
                            Do While DataReader.Read()
                                ' A first column of "1" marks the database IS_EMPTY, so
                                ' OK_Button_Click skips the non-empty warning for it.
                                If DataReader(0).ToString = "1" Then
                                    gstr_DB_DatabaseType(i) = "IS_EMPTY"
                                End If
                            Loop
                        End If
                        If DataReader.IsClosed = False Then DataReader.Close()
                    End If

                    'What is the current database?
                    If Trim(gstrRepositoryDatabaseName) = Trim(gstr_DB_DatabaseName(i)) Then
                        If strRepositoryVersion = gstrBackendVersion Then
                            txtSameDbName.Text = gstr_DB_DatabaseName(i)
                            If optSameDb.Enabled = False Then optSameDb.Enabled = True
                        End If
                    End If
                End If
            Next i

            'Select the first enabled option
            If cmbChooseDb.Items.Count > 0 Then
                ' Choosing another database is possible only if at least one entry reached the
                ' combo box.
                If optChangeDB.Enabled = False Then optChangeDB.Enabled = True
            End If

            ' All options are cleared first, then the first enabled one is checked in the order
            ' same, change, tempdb, new. If none is enabled, OK is disabled and the repository
            ' name is cleared.
            optSameDb.Checked = False
            optChangeDB.Checked = False
            optNewDB.Checked = False
            optTempdb.Checked = False
            If optSameDb.Enabled = True Then
                optSameDb.Checked = True
            ElseIf optChangeDB.Enabled = True Then
                optChangeDB.Checked = True
            ElseIf optTempdb.Enabled = True Then
                optTempdb.Checked = True
            ElseIf optNewDB.Enabled = True Then
                optNewDB.Checked = True
            Else
                OK_Button.Enabled = False
                gstrRepositoryDatabaseName = ""
            End If


            'Get a database name
            If optNewDB.Enabled = True Then
                ' Finds the lowest free numbered name. intColumn acts as a found flag. For
                ' example, if SQLLocatorRepository0 and SQLLocatorRepository1 exist, intRow rises
                ' to 2 and SQLLocatorRepository2 is proposed.
                Do 'Find a database name not already used
                    strNewDatabaseName = "SQLLocatorRepository" & intRow
                    For i = 0 To UBound(gstr_DB_DatabaseID)
                        If gstr_DB_DatabaseName(i) = strNewDatabaseName Then
                            intColumn = 1
                        End If
                    Next i
                    If intColumn = 1 Then
                        intRow = intRow + 1
                        intColumn = 0
                    Else
                        Exit Do
                    End If
                Loop

                txtNewDBName.Text = strNewDatabaseName

                'Database default file paths
                QueryString = Replace(My.Resources.ServerProperties, "<<QUERYTYPE>>", "N'DatabaseFileLocation'")
                DataReader = gExecuteQueryAndReturnDataReader(1, _
                                   QueryString, gconnMaster, False, 60)

                If DataReader.HasRows Then
                    Do While DataReader.Read()
                        txtNewDBDataFile.Text = DataReader(0).ToString
                        txtNewDbLogFile.Text = DataReader(1).ToString
                    Loop
                End If
                If DataReader.IsClosed = False Then DataReader.Close()

                'set data file and log file sizes
                numNewDbDataSize.Text = 200
                numNewDbLogSize.Text = 100
            End If

            'Database default free disk space
            lstFreeDiskSpace.Items.Clear()
            ' Each row gives a drive and its free space. The list and its label are hidden when
            ' the query returns nothing.
            QueryString = Replace(My.Resources.ServerProperties, "<<QUERYTYPE>>", "N'FreeDriveSpace'")
            DataReader = gExecuteQueryAndReturnDataReader(1, _
                               QueryString, gconnMaster, False, 60)

            If DataReader.HasRows Then
                Do While DataReader.Read()
                    lstFreeDiskSpace.Items.Add("Drive " & _
                                               DataReader(0).ToString & _
                                               " on SQL Server has " & _
                                               DataReader(1).ToString & " GB free.")
                Loop
                lstFreeDiskSpace.Visible = True
                lblFreeDiskSpace.Visible = True
            Else
                lstFreeDiskSpace.Visible = False
                lblFreeDiskSpace.Visible = False
            End If
            If DataReader.IsClosed = False Then DataReader.Close()

            btnUnmarkRepositories.Enabled = boolRepositoryDatabaseExists

        Catch ex As Exception
            ' The server name in the message comes from the connection builder, so it is right
            ' even when the failure happened partway through filling the form.
            MsgBox("Unable to connect to SQL Server " & gconnBuilder("Server") & " " & Err.Description, MsgBoxStyle.Information)
            gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Returns True on failure and False on success, the convention OK_Button_Click relies on.
    ''' Placeholders in the CreateDatabase template are replaced with quoted, apostrophe-doubled
    ''' values. The steps then run in order, each only if the one before returned False: create,
    ''' save the connection, build and fill the repository tables.
    ''' </summary>
    Private Function CreateNewDb() As Boolean

        CreateNewDb = False
        Try
            'Creating a new repository database may take some time to complete...
            If (numNewDbDataSize.Value + numNewDbLogSize.Value) > 300 Then
                MsgBox("Depending on the specified size, creating a new repository database may take some time.", MsgBoxStyle.Information, "Creating Repository Database")
            End If

            QueryString = Replace(My.Resources.CreateDatabase, "<<DATABASENAME>>", "N'" & Replace(txtNewDBName.Text, "'", "''") & "'")
            QueryString = Replace(QueryString, "<<DATAFILEPATH>>", "N'" & Replace(txtNewDBDataFile.Text, "'", "''") & "'")
            ' Sizes are quoted as plain string literals, while names and paths use N'' literals.
            QueryString = Replace(QueryString, "<<DATAFILESIZE>>", "'" & Replace(numNewDbDataSize.Text, "'", "''") & "'")
            QueryString = Replace(QueryString, "<<LOGFILEPATH>>", "N'" & Replace(txtNewDbLogFile.Text, "'", "''") & "'")
            QueryString = Replace(QueryString, "<<LOGFILESIZE>>", "'" & Replace(numNewDbLogSize.Text, "'", "''") & "'")

            CreateNewDb = gExecuteQueryAndReturnNothing(1, _
                                               QueryString, 60)

            ' Reaching this message means the CREATE step returned False; the later steps can
            ' still fail.
            If CreateNewDb = False Then
                MsgBox("The repository database """ & txtNewDBName.Text & """ has been created.", MsgBoxStyle.Information, "Repository Created")
            End If
            If CreateNewDb = False Then
                Dim strRepositoryName As String = txtNewDBName.Text
                CreateNewDb = gSaveRepositoryDBConnection(strRepositoryName)
            End If
            ' Each assignment replaces the one before, so the value returned is that of
            ' gTestRepositoryDatabaseConnection(True).
            If CreateNewDb = False Then
                'connect to new database.
                CreateNewDb = gCreateRepositoryTables()
                CreateNewDb = gPrepopulateRepositoryTables()
                CreateNewDb = gTestRepositoryDatabaseConnection(True)
            End If

        Catch ex As Exception
            MsgBox(Err.Description & "  Please correct the error and try again, or contact your database administrator for assistance", MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
            ' Any exception counts as failure, so the caller keeps the dialog open.
            CreateNewDb = True
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Handles only the option that is checked. Each failed check sets boolDonotClose and leaves
    ''' through Exit Sub, which still runs the Finally that restores the cursor. The form closes
    ''' only when every checked step succeeds.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            Dim strChoosenDatabase As String
            Dim i As Integer
            Dim result As Integer
            boolDonotClose = False
            Me.Cursor = Cursors.WaitCursor

            'I want to create a new repository database
            If optNewDB.Checked = True Then
                'Make sure all text fields have data
                If txtNewDBName.Text = "" Then
                    txtNewDBName.Focus()
                    boolDonotClose = True
                    MsgBox("Please correct the database name and try again, or contact your database administrator for assistance", MsgBoxStyle.Information, "Invalid Entry")
                    Exit Sub
                Else
                    If Len(txtNewDBName.Text) > 0 Then
                        ' ASCII codes 48 to 57 are the digits 0 to 9. For example, "1Repo" gives
                        ' Asc 49 and is rejected, while "Repo1" passes.
                        Select Case Asc(Mid(txtNewDBName.Text, 1, 1))
                            Case 48 To 57
                                MsgBox("The database name cannot begin with number.", MsgBoxStyle.Information, "Invalid database name")
                                boolDonotClose = True
                                Exit Sub
                            Case Else
                        End Select
                    End If
                End If
                If txtNewDBDataFile.Text = "" Then
                    txtNewDBDataFile.Focus()
                    boolDonotClose = True
                    MsgBox("Please correct the database file directory and try again, or contact your database administrator for assistance", MsgBoxStyle.Information, "Invalid Entry")
                    Exit Sub
                End If
                If txtNewDbLogFile.Text = "" Then
                    txtNewDbLogFile.Focus()
                    boolDonotClose = True
                    MsgBox("Please correct the database log directory and try again, or contact your database administrator for assistance", MsgBoxStyle.Information, "Invalid Entry")
                    Exit Sub
                End If

                ' A True result from CreateNewDb means failure; focus returns to the name field so
                ' the user can correct it.
                If CreateNewDb() = True Then
                    txtNewDBName.Focus()
                    boolDonotClose = True
                    Exit Sub
                End If
            End If

            'Choose an existing database
            If optChangeDB.Checked = True Then
                If cmbChooseDb.SelectedIndex = -1 Then
                    MsgBox("Please select a repository database", MsgBoxStyle.Information, "Invalid Repository Selection")
                    boolDonotClose = True
                    Exit Sub
                Else
                    strChoosenDatabase = cmbChooseDb.SelectedItem.ToString
                    If gstr_DB_DatabaseID(0) <> "" Then
                        ' The choice is matched by name against the parallel arrays. Only
                        ' databases classified NOT_EMPTY in LoadFormData trigger the confirmation.
                        For i = 0 To UBound(gstr_DB_DatabaseID)
                            If strChoosenDatabase = gstr_DB_DatabaseName(i) And _
                                gstr_DB_DatabaseType(i) = "NOT_EMPTY" Then
                                ' DefaultButton2 makes No the default, so pressing Enter declines
                                ' the non-empty database and keeps the dialog open.
                                If MsgBox("'" & strChoosenDatabase & "' is not an empty database. We recommend using standalone databases for a repository." & vbNewLine & _
                                          vbNewLine & _
                                          "However, you can still use this database and then later unmark (remove) its use as a search repository." & vbNewLine & _
                                          vbNewLine & _
                                          "Do you want to use '" & strChoosenDatabase & "' as a " & _
                                                                                        "search repository?", _
                                          MsgBoxStyle.Question + _
                                          MsgBoxStyle.YesNo + _
                                          MsgBoxStyle.DefaultButton2, _
                                          "Use non-empty database as a repository") = MsgBoxResult.No Then
                                    boolDonotClose = True
                                    cmbChooseDb.Focus()
                                    Exit Sub
                                End If
                            End If
                        Next i
                    End If
                    ' ChangedDb reads cmbChooseDb.SelectedItem itself; the check above ensures an
                    ' item is selected.
                    If ChangedDb() = True Then
                        boolDonotClose = True
                        Exit Sub
                    End If
                End If
            End If

            If optTempdb.Checked = True Then
                strChoosenDatabase = "tempdb"
                If ChangedDb() = True Then
                    boolDonotClose = True
                    Exit Sub
                End If
            End If

            If optSameDb.Checked = True Then
                If SameDb() = True Then
                    boolDonotClose = True
                    MsgBox("Unable to connect to the repository database. Please try again, or contact your database administrator for assistance", MsgBoxStyle.Information, "Repository Connection")
                    Exit Sub
                End If
            End If

            ' Permission values are refreshed after the switch, so the globals describe the newly
            ' connected repository.
            result = gGetCreateDatabaseOK
            result = gGetDatabasePermissions
            ' boolDonotClose is False here, so FormClosing goes on to its connection test and menu
            ' updates.
            Me.Close()

        Catch ex As Exception
            ' The flag was cleared at the start and Me.Close was not reached, so the dialog stays
            ' open without blocking a later close.
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Sets the main form's search menus and links from gboolConnectedToRepositoryDatabase. It also
    ''' clears the repository name when there is no connection, so later code sees no repository.
    ''' </summary>
    Private Sub EnableMenuItemsBasedOnRepository()
        Try
            If gboolConnectedToRepositoryDatabase = False Then gstrRepositoryDatabaseName = ""
            frmMain.mnuNewSearch.Enabled = gboolConnectedToRepositoryDatabase
            frmMain.mnuSavedSearches.Enabled = gboolConnectedToRepositoryDatabase
            frmMain.mnuOptions.Enabled = gboolConnectedToRepositoryDatabase
            frmMain.mnuSearchSuggestions.Enabled = gboolConnectedToRepositoryDatabase
            frmMain.lnkNewSearch.Enabled = gboolConnectedToRepositoryDatabase
            frmMain.lblNewSearch.Enabled = gboolConnectedToRepositoryDatabase
            ' These links copy the saved-searches menu state set just above. SavedSearchesExists
            ' may change that menu again after this runs.
            frmMain.lnkSaved.Enabled = frmMain.mnuSavedSearches.Enabled
            frmMain.lblSaved.Enabled = frmMain.mnuSavedSearches.Enabled
            frmMain.lnkSuggestions.Enabled = gboolConnectedToRepositoryDatabase
            frmMain.lblSuggestions.Enabled = gboolConnectedToRepositoryDatabase
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Reconnects to the database shown in txtSameDbName and returns True on failure. If the save
    ''' and test still leave no connection, it builds and fills the repository tables and tests
    ''' again. In that case the last test's result is returned.
    ''' </summary>
    Private Function SameDb() As Boolean
        SameDb = False

        Try
            Dim strRepositoryName As String = txtSameDbName.Text
            SameDb = gSaveRepositoryDBConnection(strRepositoryName)
            If SameDb = False Then SameDb = gTestRepositoryDatabaseConnection(True)
            If gboolConnectedToRepositoryDatabase = False Then
                SameDb = gCreateRepositoryTables()
                SameDb = gPrepopulateRepositoryTables()
                SameDb = gTestRepositoryDatabaseConnection(True)
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
            SameDb = True
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Same sequence as SameDb, but the target is tempdb or the combo selection. It returns True on
    ''' failure, and any exception also gives True.
    ''' </summary>
    Private Function ChangedDb() As Boolean
        Dim i As Integer = 0
        Dim strRepositoryName As String
        ChangedDb = False

        Try
            If optTempdb.Checked = True Then
                strRepositoryName = "tempdb"
            Else
                ' Reached only for the change-database path, where OK_Button_Click has already
                ' rejected an empty selection.
                strRepositoryName = cmbChooseDb.SelectedItem.ToString
            End If
            ChangedDb = gSaveRepositoryDBConnection(strRepositoryName)
            If ChangedDb = False Then ChangedDb = gTestRepositoryDatabaseConnection(True)
            If gboolConnectedToRepositoryDatabase = False Then
                ChangedDb = gCreateRepositoryTables()
                ChangedDb = gPrepopulateRepositoryTables()
                ChangedDb = gTestRepositoryDatabaseConnection(True)
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
            ChangedDb = True
        Finally
        End Try
    End Function

    ''' <summary>
    ''' If boolDonotClose was left set by a failed step, FormClosing cancels this close once and
    ''' clears the flag.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Every close goes through here. A pending failure cancels it once; otherwise the connection
    ''' state is re-tested before the main form's menus and status strip are updated. Saved searches
    ''' are queried only when a repository connection exists, because that query runs on
    ''' gconnRepository.
    ''' </summary>
    Private Sub frmSetupRepositoryDb_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If boolDonotClose = True Then
            boolDonotClose = False
            e.Cancel = True
            Exit Sub
        End If

        ' Re-tested here so the menu and status updates below reflect the real connection, even
        ' after Cancel or a failed step.
        gTestRepositoryDatabaseConnection(False)
        Call EnableMenuItemsBasedOnRepository()
        Call gRefreshStatusStrip()

        If gboolConnectedToRepositoryDatabase = True Then
            ' Runs after EnableMenuItemsBasedOnRepository, so its result on the saved-searches
            ' menu is the one that remains.
            Call SavedSearchesExists()
        End If

    End Sub

    ''' <summary>
    ''' The group is always visible; only whether it can be edited follows the option.
    ''' </summary>
    Private Sub optNewDB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optNewDB.CheckedChanged
        If optNewDB.Checked = True Then
            grpNewDb.Visible = True
            grpNewDb.Enabled = True
        Else
            grpNewDb.Visible = True
            grpNewDb.Enabled = False
        End If
    End Sub

    Private Sub optChangeDB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optChangeDB.CheckedChanged
        If optChangeDB.Checked = True Then
            cmbChooseDb.Enabled = True
        Else
            cmbChooseDb.Enabled = False
            ' Clearing the selection means an earlier pick cannot be used once another option is
            ' chosen.
            cmbChooseDb.SelectedIndex = -1
        End If
    End Sub

    Private Sub optSameDb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSameDb.CheckedChanged
        If optSameDb.Checked = True Then
            txtSameDbName.Enabled = True
        Else
            txtSameDbName.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Single entry point for reloading, shared by Load, Refresh and the unmark dialog.
    ''' </summary>
    Private Sub RefreshForm()
        Call LoadFormData()
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Dim result As Integer

        Try
            Me.Cursor = Cursors.WaitCursor
            ' Permission values are refreshed before the reload; LoadFormData refreshes them again
            ' itself.
            result = gGetCreateDatabaseOK
            result = gGetDatabasePermissions
            Call RefreshForm()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        MsgBox("A repository database is used to manage searches. " & vbCr & vbCr & _
"Although existing databases can be shared and used as a search repository, it is recommended that standalone databases be used. Tempdb may be used as a repository, however, upon exiting the application, search history, results, and other saved settings will be lost." & vbCr & vbCr & _
"Your database administrator can help you create a repository database, and then grant you ""database owner"" access." & vbCr & vbCr & _
"If ""database owner"" access is not acceptable, at least have the following repository permissions:  create table, alter schema, select, update, delete, insert" & vbCr & vbCr & _
"Repository database backups are needed only if you want to retain search definitions and search results." & vbNewLine & vbNewLine & _
"You can unmark repository databases, effectively cleaning out the repository structures." & vbNewLine & vbNewLine & _
"A repository database should allow multiple users, allow writes, and be online.", MsgBoxStyle.OkOnly, "Help")
    End Sub

    ''' <summary>
    ''' Enables the main saved-searches menu only if the repository's project list query returns
    ''' rows. The tempdb template variant is used when tempdb is the repository, and the ID, name
    ''' and sharing-list placeholders are filled with NULL.
    ''' </summary>
    Private Sub SavedSearchesExists()
        ' This local reader hides the DataReader field, so this query does not touch the reader
        ' LoadFormData uses.
        Dim DataReader As SqlDataReader
        Try
            Me.Cursor = Cursors.WaitCursor

            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.ProjectSetupTempdb, "<<QUERYTYPE>>", "N'List'")
            Else
                QueryString = Replace(My.Resources.ProjectSetup, "<<QUERYTYPE>>", "N'List'")
            End If
            QueryString = Replace(QueryString, "<<PROJECTID>>", "NULL")
            QueryString = Replace(QueryString, "<<PROJECTNAME>>", "NULL")
            QueryString = Replace(QueryString, "<<PROJECTSHARINGLIST>>", "NULL")

            DataReader = gExecuteQueryAndReturnDataReader(0, _
                               QueryString, gconnRepository, False, 60)

            If DataReader.HasRows Then
                frmMain.mnuSavedSearches.Enabled = True
            Else
                frmMain.mnuSavedSearches.Enabled = False
            End If

            If DataReader.IsClosed = False Then DataReader.Close()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Disposing the default instance first makes VB's default-instance property create a fresh
    ''' dialog for ShowDialog. The form is then reloaded, because repositories may have been
    ''' unmarked.
    ''' </summary>
    Private Sub btnRemoveRepository_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnmarkRepositories.Click
        frmSelectRepositoryToCleanout.Dispose()
        frmSelectRepositoryToCleanout.ShowDialog()
        Call RefreshForm()
    End Sub
End Class
