' Implements the saved-searches window: a grid lists every saved search from the repository
' database, and the buttons below it edit, review archived results, rename, delete or share the
' selected search. Each query comes from a resource template, picked by whether the repository
' database is named tempdb, with its placeholders filled by text replacement. After any change,
' RefreshGrid rebuilds the rows first and RefreshPendingCounts then fills the hidden archive
' columns of those rows. The Enable*Check routines then set each button from the current
' selection. Values pass to the other forms only through global variables such as gstrProjectID
' and gboolInArchiveMode.
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Public Class frmSavedSearches
    ''' <summary>
    ''' Holds the most recently built SQL text, so every error handler can pass the failing
    ''' statement to gLogError.
    ''' </summary>
    Private QueryString As String
    ''' <summary>
    ''' Text of the maximum-search setting as last read from the database, kept so
    ''' numMaxArchivedSearches_Leave can tell whether the user changed the number.
    ''' </summary>
    Private strMaxSearchesToDisplay As String
    Private boolDisplaySharedOutSearches As Integer
    ''' <summary>
    ''' Reader shared by RefreshGrid and btnDelete_Click; each closes it before the next query
    ''' reuses the field.
    ''' </summary>
    Private DataReader As SqlDataReader

#Region " Form Functions "

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Remembers the window size for the next opening of this form. A maximized window only sets
    ''' the flag, a normal one also stores its height and width, and a minimized one leaves all
    ''' three globals unchanged.
    ''' </summary>
    Private Sub frmSavedSearches_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If Me.WindowState = FormWindowState.Maximized Then
                gboolPreviousWindowMaximized = True
            ElseIf Me.WindowState = FormWindowState.Normal Then
                gboolPreviousWindowMaximized = False
                glngPreviousWindowHeight = Me.Height
                glngPreviousWindowWidth = Me.Width
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the grid's thirteen columns in code, restores the last window size, and then loads
    ''' the data. Without a server connection the form closes at once, before any column exists or
    ''' any query runs.
    ''' </summary>
    Private Sub frmSavedSearches_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim clnFirstName As New DataGridViewTextBoxColumn
        Dim clnLastName As New DataGridViewTextBoxColumn
        Dim clnSystem As New DataGridViewTextBoxColumn
        Dim clnOwner As New DataGridViewTextBoxColumn
        Dim clnProjectName As New DataGridViewTextBoxColumn
        Dim clnProjectDescription As New DataGridViewTextBoxColumn
        Dim clnChkBox As New DataGridViewCheckBoxColumn
        Dim clnSearchTargetTypeColumnName As New DataGridViewTextBoxColumn
        Dim clnSearchTargetTypeSourceColumnQuery As New DataGridViewTextBoxColumn
        Dim clnSearchTargetTypeDependent As New DataGridViewTextBoxColumn
        Dim clnSearchTargetTypeRequired As New DataGridViewTextBoxColumn
        Dim clnDisplayStatus As New DataGridViewTextBoxColumn
        Dim clnChkBoxStatus As New DataGridViewCheckBoxColumn
        Try
            'Setup Tooltip
            Me.ToolTip1.IsBalloon = False
            Me.ToolTip1.UseFading = True
            Me.ToolTip1.SetToolTip(btnShared, "Select users to share this search with. User must be set up as a user of the repository database.")
            Me.ToolTip1.SetToolTip(btnArchive, "Show the results of previously run searches")
            Me.ToolTip1.SetToolTip(btnEditDefinition, "Change parameters of the search")
            ' Every later step queries the repository, so the form refuses to open unless a
            ' connection is already marked as established.
            If Not gboolConnectedToServer Then
                MsgBox("Please establish a connection to the SQL server", MsgBoxStyle.Information, "Not connected")
                Me.Close()
                Exit Sub
            End If

            'Open in different size window
            If gboolPreviousWindowMaximized Then
                Me.WindowState = FormWindowState.Maximized
            Else
                ' Zero means no size was stored yet, so the designer size is kept.
                If glngPreviousWindowWidth > 0 Then
                    Me.Width = glngPreviousWindowWidth
                End If
                If glngPreviousWindowHeight > 0 Then
                    Me.Height = glngPreviousWindowHeight
                End If
            End If

            'Format grid columns
            With Me.grdSaveSearches
                'Insert columns
                .Columns.Insert(0, clnFirstName)
                .Columns.Insert(1, clnLastName)
                .Columns.Insert(2, clnSystem)
                .Columns.Insert(3, clnOwner)
                .Columns.Insert(4, clnProjectName)
                .Columns.Insert(5, clnProjectDescription)
                .Columns.Insert(6, clnChkBox)
                .Columns.Insert(7, clnSearchTargetTypeColumnName)
                .Columns.Insert(8, clnSearchTargetTypeSourceColumnQuery)
                .Columns.Insert(9, clnSearchTargetTypeDependent)
                .Columns.Insert(10, clnSearchTargetTypeRequired)
                .Columns.Insert(11, clnDisplayStatus)
                .Columns.Insert(12, clnChkBoxStatus)

                'Set column names
                .Columns(0).Name = "ProjectID"
                .Columns(1).Name = "System User Current"
                .Columns(2).Name = "Owner"
                .Columns(3).Name = "Search Name"
                .Columns(4).Name = "Search Description"
                .Columns(5).Name = "Last Ran"
                ' Sorts on column 5, "Last Ran", ascending.
                .Sort(.Columns(5), System.ComponentModel.ListSortDirection.Ascending)

                ' Columns 7 to 11 are hidden "0"/"1" text flags that btnArchive_Click hands to the
                ' search-definition form. Column 12 is the visible check box that decides whether
                ' the Archive button is enabled.
                .Columns(6).Name = "Shared"
                .Columns(7).Name = "Show Archived Existence"
                .Columns(8).Name = "Show Archived Row Counts"
                .Columns(9).Name = "Show Archived Data"
                .Columns(10).Name = "Show Archived Update Script"
                .Columns(11).Name = "Show Archived Delete Script"
                .Columns(12).Name = "Results Archived"

                'Set column width
                .Columns(0).Width = 5
                .Columns(1).Width = 5
                ' Visible widths are shares of the grid width, each less 8 pixels for borders. For
                ' a 1000-pixel grid, column 3 gets 0.25*1000-8 = 242 and column 4 gets 292.
                .Columns(2).Width = CInt((0.1 * Me.grdSaveSearches.Width) - 8)
                .Columns(3).Width = CInt((0.25 * Me.grdSaveSearches.Width) - 8)
                .Columns(4).Width = CInt((0.3 * Me.grdSaveSearches.Width) - 8)
                .Columns(5).Width = CInt((0.15 * Me.grdSaveSearches.Width) - 8)
                .Columns(6).Width = CInt((0.1 * Me.grdSaveSearches.Width) - 8)
                .Columns(7).Width = 5
                .Columns(8).Width = 5
                .Columns(9).Width = 5
                .Columns(10).Width = 5
                .Columns(11).Width = 5
                .Columns(12).Width = CInt((0.1 * Me.grdSaveSearches.Width) - 8)

                'Set fields that will be hidden.
                .Columns(0).Visible = False
                .Columns(1).Visible = False
                .Columns(7).Visible = False
                .Columns(8).Visible = False
                .Columns(9).Visible = False
                .Columns(10).Visible = False
                .Columns(11).Visible = False

                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .RowHeadersVisible = False
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .ReadOnly = True
                ' Several rows may be selected for deletion, but edit, archive, rename and share
                ' each require exactly one selected row.
                .MultiSelect = True
            End With
            ' Stays off until EnableArchiveButtonCheck finds an archived result on the single
            ' selected row.
            Me.btnArchive.Enabled = False
            ReloadFormData()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub

    ''' <summary>
    ''' Full reload in a fixed order: the counter setting, then the grid rows, then the archive
    ''' flags (these need the rows to exist), then the word lists the search forms use, then the
    ''' button states and the layout. It never assigns its result, so it always returns False.
    ''' </summary>
    Private Function ReloadFormData() As Boolean
        Try
            LoadSearchCounter()
            RefreshGrid()
            RefreshPendingCounts()
            ' Noise words and word endings are loaded once into globals; an unset first element is
            ' the sign that they haven't been read yet.
            If gstrNoiseWords(0) Is Nothing Then
                gGetNoiseWords()
            End If
            If gstrWordEndings(0) Is Nothing Then
                gGetWordEndings()
            End If
            EnableSharedButtonCheck()
            EnableDeleteAddRenameButtonCheck()
            EnableArchiveButtonCheck()
            EnableSharedButtonCheck()
            EnableEditButtonCheck()
            ResizeControl()
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Function

    ''' <summary>
    ''' Writes the counter control's value to the repository as the SetMaxSearchesToDisplay setting.
    ''' Returns True only when an exception occurred; on success the result is never assigned, so it
    ''' stays at the default False. The caller relies on that inverted sense.
    ''' </summary>
    Private Function SaveSearchCounter() As Boolean
        Try
            Dim intResult As Integer
            Me.Cursor = Cursors.WaitCursor
            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.RepositorySettingSetupTempdb, "<<QUERYTYPE>>", "N'SetMaxSearchesToDisplay'")
            Else
                QueryString = Replace(My.Resources.RepositorySettingSetup, "<<QUERYTYPE>>", "N'SetMaxSearchesToDisplay'")
            End If
            ' Doubling single quotes keeps the value valid inside a SQL string literal if the
            ' template quotes it.
            QueryString = Replace(QueryString, "<<SETTINGVALUE>>", Replace(Me.numMaxArchivedSearches.Value.ToString, "'", "''"))
            intResult = gExecuteQueryAndReturnNothing(0, QueryString, 60)
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            SaveSearchCounter = True
            gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Reads the GetMaxSearchesToDisplay setting into both strMaxSearchesToDisplay and the counter
    ''' control. Like SaveSearchCounter, it returns True only when an exception occurred.
    ''' </summary>
    Private Function LoadSearchCounter() As Boolean
        LoadSearchCounter = False
        Try
            Me.Cursor = Cursors.WaitCursor
            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.RepositorySettingSetupTempdb, "<<QUERYTYPE>>", "N'GetMaxSearchesToDisplay'")
            Else
                QueryString = Replace(My.Resources.RepositorySettingSetup, "<<QUERYTYPE>>", "N'GetMaxSearchesToDisplay'")
            End If
            ' A read sends NULL as the value, so one template serves both reading and writing the
            ' setting.
            QueryString = Replace(QueryString, "<<SETTINGVALUE>>", "NULL")
            Dim drSearchCounter As SqlDataReader
            drSearchCounter = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
            If drSearchCounter.HasRows Then
                ' If the query returns several rows, the last one wins. A value that CDec can't
                ' convert, or one outside the control's Minimum/Maximum range, throws, and the
                ' function then returns True.
                While drSearchCounter.Read
                    strMaxSearchesToDisplay = drSearchCounter.Item(0).ToString
                    numMaxArchivedSearches.Value = CDec(drSearchCounter.Item(0).ToString)
                End While
            End If
            If Not drSearchCounter.IsClosed Then drSearchCounter.Close()
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            LoadSearchCounter = True
            gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' For each grid row, asks the repository whether the search has archived results and fills
    ''' hidden columns 7 to 11 plus the visible column 12. Each row runs its own query, so the time
    ''' grows with the number of saved searches. Must run after RefreshGrid, because it reads the
    ''' project ID from column 0 of the existing rows.
    ''' </summary>
    Private Sub RefreshPendingCounts()
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim dr As SqlDataReader
            Dim intLoop As Integer
            If grdSaveSearches.Rows.Count > 0 Then
                With grdSaveSearches
                    For intLoop = 0 To .Rows.Count - 1
                        If gstrRepositoryDatabaseName = "tempdb" Then
                            QueryString = Replace(My.Resources.CheckArchivalTempdb, "<<PROJECTID>>", .Rows(intLoop).Cells(0).Value.ToString)
                        Else
                            QueryString = Replace(My.Resources.CheckArchival, "<<PROJECTID>>", .Rows(intLoop).Cells(0).Value.ToString)
                        End If
                        dr = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
                        ' When the query returns no rows, the flags are left as RefreshGrid left
                        ' them: empty, which EnableArchiveButtonCheck treats as not archived.
                        If dr.HasRows Then
                            ' Resets the flags before reading, so only records that pass the test
                            ' below can turn them on.
                            .Rows(intLoop).Cells(7).Value = "0" 'show_archived_existence
                            .Rows(intLoop).Cells(8).Value = "0" 'show_archived_data_count
                            .Rows(intLoop).Cells(9).Value = "0" 'show_archived_get_data_script
                            .Rows(intLoop).Cells(10).Value = "0" 'show_archived_update_script
                            .Rows(intLoop).Cells(11).Value = "0" 'show_archived_delete_script
                            .Rows(intLoop).Cells(12).Value = False 'Search archive with results
                            While dr.Read
                                'Check to see if search results are archived
                                If dr.Item(0).ToString > "0" And dr.Item(1).ToString = "0" Then
                                    .Rows(intLoop).Cells(12).Value = True ' Archived results exist
                                    .Rows(intLoop).Cells(7).Value = "1" 'show_archived_existence
                                    ' The sense differs between columns: a "0" in fields 2 and 3
                                    ' turns the row-count and get-data flags on, but a "0" in
                                    ' fields 4 and 5 turns the update and delete script flags off.
                                    If dr.Item(2).ToString = "0" Then
                                        .Rows(intLoop).Cells(8).Value = "1" 'show_archived_data_count
                                    Else
                                        .Rows(intLoop).Cells(8).Value = "0"
                                    End If
                                    If dr.Item(3).ToString = "0" Then
                                        .Rows(intLoop).Cells(9).Value = "1" 'show_archived_get_data_script
                                    Else
                                        .Rows(intLoop).Cells(9).Value = "0"
                                    End If
                                    If dr.Item(4).ToString = "0" Then
                                        .Rows(intLoop).Cells(10).Value = "0" 'show_archived_update_script
                                    Else
                                        .Rows(intLoop).Cells(10).Value = "1"
                                    End If
                                    If dr.Item(5).ToString = "0" Then
                                        .Rows(intLoop).Cells(11).Value = "0" 'show_archived_delete_script
                                    Else
                                        .Rows(intLoop).Cells(11).Value = "1"
                                    End If
                                End If
                            End While
                        End If
                        If Not dr.IsClosed Then dr.Close()
                    Next
                End With
                ' Runs only when there are rows; the archive flags of the selected row have just
                ' changed, so the button must be re-evaluated.
                EnableArchiveButtonCheck()
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Fill grdSaveSearches with the saved searches
    ''' </summary>
    Private Sub RefreshGrid()
        ' Value for the Shared check-box column. It is True only when the seventh field is exactly
        ' "1"; any other value, including NULL, gives False.
        Dim bool As Boolean

        Try
            Me.Cursor = Cursors.WaitCursor
            ' Rows are cleared first, so every refresh rebuilds the list and drops the hidden
            ' archive flags; RefreshPendingCounts must follow to restore them.
            grdSaveSearches.Rows.Clear()
            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.ProjectSetupTempdb, "<<QUERYTYPE>>", "N'List'")
            Else
                QueryString = Replace(My.Resources.ProjectSetup, "<<QUERYTYPE>>", "N'List'")
            End If

            ' For a List call, project ID, name and sharing list are all sent as NULL.
            QueryString = Replace(QueryString, "<<PROJECTID>>", "NULL")
            QueryString = Replace(QueryString, "<<PROJECTNAME>>", "NULL")
            QueryString = Replace(QueryString, "<<PROJECTSHARINGLIST>>", "NULL")
            DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
            ' Read the Results
            If DataReader.HasRows Then
                While DataReader.Read
                    If DataReader.Item(6).ToString = "1" Then
                        bool = True
                    ElseIf DataReader.Item(6).ToString = "0" Then
                        bool = False
                    Else
                        bool = False
                    End If

                    ' Fills columns 0 to 6 in order. The sixth field goes in unconverted, so the
                    ' "Last Ran" column keeps its original type. Columns 7 to 12 stay empty until
                    ' RefreshPendingCounts runs.
                    grdSaveSearches.Rows.Add(DataReader.Item(0).ToString, _
                                             DataReader.Item(1).ToString, _
                                             DataReader.Item(2).ToString, _
                                             DataReader.Item(3).ToString, _
                                             DataReader.Item(4).ToString, _
                                             DataReader.Item(5), _
                                             bool)
                End While
            End If
            If Not DataReader.IsClosed Then DataReader.Close()
            ' Enable/Disable mnuSavedSearches depending on whether or not there are Saved Searches
            If grdSaveSearches.Rows.Count > 0 Then
                ' The main form's menu entry for this window is available only while at least one
                ' saved search exists.
                frmMain.mnuSavedSearches.Enabled = True
            Else
                frmMain.mnuSavedSearches.Enabled = False
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

#Region " btnArchive_Click "

    ''' <summary>
    ''' Opens the search-definition form in archive mode for exactly one selected search, copying
    ''' its project ID and the five archive flags from hidden columns 7 to 11 into globals first.
    ''' That form reads these globals, so they must be set before it is shown.
    ''' </summary>
    Private Sub btnArchive_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnArchive.Click
        Try
            If grdSaveSearches.SelectedRows.Count = 0 Then
                MsgBox("Please choose an item for review.", MsgBoxStyle.Information, "Invalid selection")
                Exit Sub
            ElseIf grdSaveSearches.SelectedRows.Count > 1 Then
                MsgBox("Please choose only one item for review.", MsgBoxStyle.Information, "Invalid selection")
                Exit Sub
            Else
                With grdSaveSearches
                    gstrProjectID = .SelectedRows(0).Cells(0).Value
                    gboolInArchiveMode = True
                    gstrShowArchivedExistence = .SelectedRows(0).Cells(7).Value
                    gstrShowArchivedRowCounts = .SelectedRows(0).Cells(8).Value
                    gstrShowArchivedGetData = .SelectedRows(0).Cells(9).Value
                    gstrShowArchivedUpdateScript = .SelectedRows(0).Cells(10).Value
                    gstrShowArchivedDeleteScript = .SelectedRows(0).Cells(11).Value

                    ' Disposing the default form instance first means the next reference creates a
                    ' new one, so the dialog starts from the globals just set rather than from a
                    ' previous session.
                    FrmSearchDefinition.Dispose()
                    FrmSearchDefinition.ShowDialog()
                    ' After the dialog closes, clears gboolCloseSearchForms when
                    ' gboolStartAtSavedSearch is set. The grid is then rebuilt, since the dialog
                    ' may have changed the search.
                    If gboolStartAtSavedSearch Then
                        gboolCloseSearchForms = False
                    End If
                    RefreshGrid()
                    RefreshPendingCounts()
                End With
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub

#End Region

#Region " btnEditDefinition_Click "

    ''' <summary>
    ''' Same flow as btnArchive_Click, but with archive mode off so the definition form opens for
    ''' editing; it needs exactly one selected row.
    ''' </summary>
    Private Sub btnEditDefinition_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEditDefinition.Click
        Try
            If grdSaveSearches.SelectedRows.Count = 1 Then
                gstrProjectID = grdSaveSearches.SelectedRows(0).Cells(0).Value
                gboolInArchiveMode = False
                FrmSearchDefinition.Dispose()
                FrmSearchDefinition.ShowDialog()
                If gboolStartAtSavedSearch Then
                    gboolCloseSearchForms = False
                End If
                RefreshGrid()
                RefreshPendingCounts()
            Else
                MsgBox("Please select an item to edit", MsgBoxStyle.Information, "Invalid Selection")
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub

#End Region

#Region " btnDelete_Click "

    ''' <summary>
    ''' Deletes every selected search after one confirmation, running two statements per search: the
    ''' ProjectSetup Delete call, then the ProjectSchema template for the same project ID. Exit Sub
    ''' inside the Try still runs Finally, so the wait cursor is reset on the early exit too.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim intGridLoop As Integer
        Dim strProjectID As String = ""
        Dim strProjectName As String = ""
        Dim Response As Integer = 0
        Try
            Me.Cursor = Cursors.WaitCursor
            intGridLoop = 0
            If grdSaveSearches.SelectedRows.Count = 0 Then
                MsgBox("Please select an item to delete.", MsgBoxStyle.OkOnly)
                Exit Sub
            End If

            With grdSaveSearches
                intGridLoop = 0
                If .SelectedRows.Count > 1 Then
                    ' A multi-row selection gets a generic prompt; a single row is named by its
                    ' search name from column 3.
                    Response = MsgBox("Delete all selected searches?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Delete Selected Searches")
                Else
                    Response = MsgBox("Delete search """ & .SelectedRows(0).Cells(3).Value & """?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Delete Search")
                End If
                If Response = MsgBoxResult.Yes Then
                    ' Selected rows are only read inside this loop, while the grid is rebuilt only
                    ' after the loop, so the selection doesn't shift during deletion.
                    For intGridLoop = 0 To .SelectedRows.Count - 1
                        strProjectID = .SelectedRows(intGridLoop).Cells(0).Value
                        strProjectName = .SelectedRows(intGridLoop).Cells(3).Value

                        'Remove Project Status Table
                        If gstrRepositoryDatabaseName = "tempdb" Then
                            QueryString = Replace(My.Resources.ProjectSetupTempdb, "<<QUERYTYPE>>", "N'Delete'")
                        Else
                            QueryString = Replace(My.Resources.ProjectSetup, "<<QUERYTYPE>>", "N'Delete'")
                        End If
                        ' The project ID is placed into the SQL text without quotes, so it must be
                        ' a bare value as stored in column 0.
                        QueryString = Replace(QueryString, "<<PROJECTID>>", strProjectID)
                        QueryString = Replace(QueryString, "<<PROJECTNAME>>", "NULL")
                        QueryString = Replace(QueryString, "<<PROJECTSHARINGLIST>>", "NULL")
                        DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
                        ' The returned reader is closed without being read; only the statement's
                        ' effect matters.
                        If Not DataReader.IsClosed Then DataReader.Close()

                        'Remove project from the project schema table
                        If gstrRepositoryDatabaseName = "tempdb" Then
                            QueryString = Replace(My.Resources.ProjectSchemaTempdb, "<<PROJECTID>>", strProjectID)
                        Else
                            QueryString = Replace(My.Resources.ProjectSchema, "<<PROJECTID>>", strProjectID)
                        End If
                        DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
                        If Not DataReader.IsClosed Then DataReader.Close()
                    Next
                End If
            End With

            'Reload the form to reflect changes
            ReloadFormData()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

#Region " btnRename_Click "

    ''' <summary>
    ''' Renames the single selected search through the ProjectSetup Rename call. InputBox returns an
    ''' empty string on Cancel, and an empty or unchanged name skips the update.
    ''' </summary>
    Private Sub btnRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRename.Click
        Dim strNewProjectName As String
        Dim strProjectID As String = ""
        Dim strOldProjectName As String = ""
        strNewProjectName = ""
        Try

            If grdSaveSearches.SelectedRows.Count = 1 Then
                strProjectID = grdSaveSearches.SelectedRows(0).Cells(0).Value
                strOldProjectName = grdSaveSearches.SelectedRows(0).Cells(3).Value
                ' With no current name, the prompt leaves out the quoted old name.
                If strOldProjectName = "" Then
                    strNewProjectName = InputBox("You have chosen to change the name." & _
                        "  Please enter the new name.", "Renaming Search", strOldProjectName)
                Else
                    strNewProjectName = InputBox("You have chosen to change the name """ & _
                        strOldProjectName & """.  Please enter the new name.", "Renaming Search", _
                        strOldProjectName)
                End If

                'Check for potential SQL injections 
                If gCheckForSQLInjection(strNewProjectName) Then
                    'SQL injection found - get out of here
                    Exit Sub
                End If

                ' Truncates to 255 characters before comparing; a longer entry whose first 255
                ' characters equal the old name counts as unchanged.
                strNewProjectName = VB.Left(strNewProjectName, 255)
                If Not strNewProjectName = strOldProjectName And Not strNewProjectName = "" Then
                    ' Update Existing Project Record
                    Me.Cursor = Cursors.WaitCursor
                    If gstrRepositoryDatabaseName = "tempdb" Then
                        QueryString = Replace(My.Resources.ProjectSetupTempdb, "<<QUERYTYPE>>", "N'Rename'")
                    Else
                        QueryString = Replace(My.Resources.ProjectSetup, "<<QUERYTYPE>>", "N'Rename'")
                    End If
                    QueryString = Replace(QueryString, "<<PROJECTID>>", strProjectID)
                    ' The name becomes a Unicode SQL literal with its quotes doubled: O'Brien is
                    ' sent as N'O''Brien'.
                    QueryString = Replace(QueryString, "<<PROJECTNAME>>", "N'" & Replace(strNewProjectName, "'", "''") & "'")
                    QueryString = Replace(QueryString, "<<PROJECTSHARINGLIST>>", "NULL")
                    ' The return value is stored in the global gboolError and not checked here;
                    ' the grid is refreshed either way.
                    gboolError = gExecuteQueryAndReturnNothing(0, QueryString, 60)

                    RefreshGrid()
                    RefreshPendingCounts()
                End If
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

#Region " grdSaveSearches_RowEnter "

    ''' <summary>
    ''' If nothing is selected while rows exist, the first row is selected, then every button state
    ''' is recomputed for the current selection.
    ''' </summary>
    Private Sub grdSaveSearches_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdSaveSearches.RowEnter
        Try
            If grdSaveSearches.SelectedRows.Count = 0 Then
                If grdSaveSearches.Rows.Count > 0 Then
                    grdSaveSearches.Rows(0).Selected = True
                End If
            End If
            EnableDeleteAddRenameButtonCheck()
            EnableArchiveButtonCheck()
            EnableSharedButtonCheck()
            EnableEditButtonCheck()
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

#End Region

#Region " EnableEditButtonCheck "

    ''' <summary>
    ''' Enables Edit only for exactly one selected row whose column 1 text equals its column 2 text.
    ''' A Nothing or DBNull in either cell disables it before ToString is called.
    ''' </summary>
    Private Sub EnableEditButtonCheck()
        Try
            If grdSaveSearches.SelectedRows.Count = 1 Then
                If grdSaveSearches.SelectedRows(0).Cells(1).Value Is Nothing Then
                    btnEditDefinition.Enabled = False
                ElseIf grdSaveSearches.SelectedRows(0).Cells(2).Value Is Nothing Then
                    btnEditDefinition.Enabled = False
                ElseIf IsDBNull(grdSaveSearches.SelectedRows(0).Cells(1).Value) Then
                    btnEditDefinition.Enabled = False
                ElseIf IsDBNull(grdSaveSearches.SelectedRows(0).Cells(2).Value) Then
                    btnEditDefinition.Enabled = False
                Else
                    If grdSaveSearches.SelectedRows(0).Cells(1).Value.ToString = _
                        grdSaveSearches.SelectedRows(0).Cells(2).Value.ToString Then
                        btnEditDefinition.Enabled = True
                    Else
                        btnEditDefinition.Enabled = False
                    End If
                End If
            Else
                btnEditDefinition.Enabled = False
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

#End Region

#Region " EnableDeleteAddRenameButtonCheck "

    ''' <summary>
    ''' Rename needs exactly one selected row, and Delete needs one or more; for both, column 1 must
    ''' equal column 2 on every selected row. One mismatch among many selected rows disables Delete
    ''' for the whole selection. With nothing selected, both stay disabled.
    ''' </summary>
    Private Sub EnableDeleteAddRenameButtonCheck()
        Dim bool As Boolean
        Dim intGridLoop As Integer
        Dim strFirstUser, strSecondUser As String
        Try
            bool = True
            If grdSaveSearches.SelectedRows.Count >= 1 Then
                With grdSaveSearches
                    For intGridLoop = 0 To .SelectedRows.Count - 1
                        ' Cell values are assigned straight to String, so an empty cell becomes
                        ' Nothing. Two empty cells compare as equal.
                        strFirstUser = .SelectedRows(intGridLoop).Cells(1).Value
                        strSecondUser = .SelectedRows(intGridLoop).Cells(2).Value
                        If Not strFirstUser = strSecondUser Then
                            bool = False
                        End If
                    Next
                End With
            End If

            'Rename
            If grdSaveSearches.SelectedRows.Count = 1 And bool = True Then
                btnRename.Enabled = True
            Else
                btnRename.Enabled = False
            End If

            'Delete
            If grdSaveSearches.SelectedRows.Count >= 1 And bool = True Then
                btnDelete.Enabled = True
            Else
                btnDelete.Enabled = False
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

#End Region

#Region " EnableSharedButtonCheck "

    ''' <summary>
    ''' Same test as EnableEditButtonCheck, applied to the Share button: exactly one row, both cells
    ''' present and not DBNull, and column 1 text equal to column 2 text.
    ''' </summary>
    Private Sub EnableSharedButtonCheck()
        Try
            If grdSaveSearches.SelectedRows.Count = 1 Then
                If grdSaveSearches.SelectedRows(0).Cells(1).Value Is Nothing Then
                    btnShared.Enabled = False
                ElseIf grdSaveSearches.SelectedRows(0).Cells(2).Value Is Nothing Then
                    btnShared.Enabled = False
                ElseIf IsDBNull(grdSaveSearches.SelectedRows(0).Cells(1).Value) Then
                    btnShared.Enabled = False
                ElseIf IsDBNull(grdSaveSearches.SelectedRows(0).Cells(2).Value) Then
                    btnShared.Enabled = False
                Else
                    If grdSaveSearches.SelectedRows(0).Cells(1).Value.ToString = _
                        grdSaveSearches.SelectedRows(0).Cells(2).Value.ToString Then
                        btnShared.Enabled = True
                    Else
                        btnShared.Enabled = False
                    End If
                End If
            Else
                btnShared.Enabled = False
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

#End Region

#Region " EnableArchiveButtonCheck "

    ''' <summary>
    ''' Enables Archive only for a single selected row whose column 12 holds True.
    ''' RefreshPendingCounts stores Booleans there, and their text "True"/"False" converts back
    ''' through CBool. An empty cell, for a search with no archival rows, disables the button.
    ''' </summary>
    Private Sub EnableArchiveButtonCheck()
        Try
            If grdSaveSearches.SelectedRows.Count = 1 Then
                If grdSaveSearches.SelectedRows(0).Cells(12).Value Is Nothing Then
                    btnArchive.Enabled = False
                ElseIf IsDBNull(grdSaveSearches.SelectedRows(0).Cells(12).Value) Then
                    btnArchive.Enabled = False
                ElseIf CBool(grdSaveSearches.SelectedRows(0).Cells(12).Value.ToString) = True Then
                    btnArchive.Enabled = True
                Else
                    btnArchive.Enabled = False
                End If
            Else
                btnArchive.Enabled = False
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

#End Region

#Region " grdSaveSearches_CellDoubleClick "

    ''' <summary>
    ''' PerformClick does nothing while the Edit button is disabled, so double-clicking a row that
    ''' can't be edited has no effect.
    ''' </summary>
    Private Sub grdSaveSearches_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdSaveSearches.CellDoubleClick
        btnEditDefinition.PerformClick()
    End Sub

#End Region

#Region " Resize Control "

    Private Sub frmSavedSearches_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ResizeControl()
    End Sub

    ''' <summary>
    ''' Stacks the controls: the grid fills the form less fixed margins, the counter row sits 10
    ''' pixels below the grid, and the button panel sits 50 pixels below that, 40 pixels from the
    ''' right edge. With an 800x600 form, a 40-pixel panel and a 20-pixel label, the grid becomes
    ''' 750 wide and 600-70-40-30-20-10 = 430 high.
    ''' </summary>
    Private Sub ResizeControl()
        ' Skips layout when the form is 40 pixels wide or less, such as while it is being
        ' minimized.
        If Me.Width - 30 > 10 Then
            Me.grdSaveSearches.Width = Me.Width - 50
            Me.grdSaveSearches.Height = Me.Height - 70 - Me.TableLayoutPanel1.Height - 30 - Me.lblCount.Height - 10
            Me.lblCount.Top = Me.grdSaveSearches.Top + Me.grdSaveSearches.Height + 10
            Me.numMaxArchivedSearches.Top = Me.lblCount.Top
            Me.lblCount2.Top = Me.lblCount.Top
            Me.TableLayoutPanel1.Top = Me.lblCount.Top + 50
            Me.TableLayoutPanel1.Left = Me.Width - Me.TableLayoutPanel1.Width - 40
        End If
    End Sub

#End Region

#Region " btnShared_Click "

    ''' <summary>
    ''' Opens the user-selection form for the single selected search, after setting gstrProjectID,
    ''' which that form reads. It opens only when column 1 equals column 2; otherwise the message
    ''' shows the column 2 value as the owning user. The grid is refreshed afterwards in both cases.
    ''' </summary>
    Private Sub btnShared_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnShared.Click
        Dim strTempName As String = ""
        Try
            Me.Cursor = Cursors.WaitCursor
            If grdSaveSearches.SelectedRows.Count = 1 Then
                gstrProjectID = grdSaveSearches.SelectedRows(0).Cells(0).Value
                Dim ownerFirstName, ownerLastName As String
                ownerFirstName = grdSaveSearches.SelectedRows(0).Cells(1).Value
                ownerLastName = grdSaveSearches.SelectedRows(0).Cells(2).Value
                If ownerFirstName = ownerLastName Then
                    frmSelectUsersForSharing.Dispose()
                    frmSelectUsersForSharing.ShowDialog()
                Else
                    MsgBox("Unable to share because the selected search belongs to user " _
                           & ownerLastName, MsgBoxStyle.Information, "Unable to share")
                End If
                ' Reload the form to reflect changes
                RefreshGrid()
                RefreshPendingCounts()
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

#Region " numMaxArchivedSearches_Leave "

    ''' <summary>
    ''' Saves the counter when the control loses focus, but only if its value differs from the one
    ''' last loaded. Afterwards ReloadFormData reads the setting back, so strMaxSearchesToDisplay
    ''' matches the database again.
    ''' </summary>
    Private Sub numMaxArchivedSearches_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles numMaxArchivedSearches.Leave
        Try
            'Validate input
            If IsNumeric(numMaxArchivedSearches.Value) Then
                ' Drops any fraction before comparing and saving. Convert.ToInt64 rounds halves to
                ' even, so 7.5 becomes 8 and 8.5 also becomes 8.
                numMaxArchivedSearches.Value = Convert.ToInt64(numMaxArchivedSearches.Value)
                ' With 10 loaded and 12 entered, the values differ, so 12 is written and the form
                ' reloads; entering 10 again does nothing.
                If CDbl(strMaxSearchesToDisplay) <> Convert.ToDouble(numMaxArchivedSearches.Value) Then
                    If SaveSearchCounter() Then 'SaveSearchCounter will return false if successful
                        MsgBox("Unable to save counter", MsgBoxStyle.Exclamation, "Unable to Save")
                    End If
                    ReloadFormData()
                End If
            Else
                numMaxArchivedSearches.Focus()
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub

#End Region

#Region " Cancel_Button_Click "

    ''' <summary>
    ''' The handler actually wired to the Cancel button. Closing raises FormClosing, which stores
    ''' the window size.
    ''' </summary>
    Private Sub Cancel_Button_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.Close()
    End Sub

#End Region

End Class
