''' <summary>
''' Lets a project's owner choose which repository users the project is shared with, using an
''' Available grid and a Selected grid. On load it reads every repository user and the project's
''' current sharing list, and places each user in one grid or the other. The move buttons and
''' double-clicks then shift rows between the grids. On OK the hidden ID column of the Selected grid
''' is joined into a comma list and sent as a SetProjectSharing query, or as a DeleteProjectSharing
''' query when that grid is empty. Queries are built by filling placeholders in resource templates,
''' with a separate template used when the repository database is tempdb, and window size is kept in
''' globals between openings.
''' </summary>
Public Class frmSelectUsersForSharing
    ''' <summary>
    ''' Starts with one element so index 0 always exists; Load sets it to an empty string, and that
    ''' empty first element is how Load tells that the first query returned no users.
    ''' </summary>
    Private strAvailableRepositoryUserID(0) As String	'Used to store repository user id's from the database for available
    Private strAvailableSystemUser(0) As String			'Used to store system user list from the database for available
    ''' <summary>
    ''' Filled from the GetProjectSharing reader in Load and searched for each available ID to
    ''' decide which grid that user lands in.
    ''' </summary>
    Private strSelectedRepositoryUserID(0) As String	'Used to store selected repository user id's associated with the project from the database
    Private strSelectedSystemUser(0) As String			'Used to store selected system user list associated with the project from the database
    ''' <summary>
    ''' Held at class level so each Catch block can pass the last query built to gLogError.
    ''' </summary>
    Private QueryString As String

#Region "Form Buttons"

    '=== Purpose:	Share created project with the selected users.  Projects are shared by adding 
    '===				people to the ProjectSharing table in the repository database.  It also 
    '===				gets rid of _all_ people in the projectsharing table for the current project
    '===				if _no_ users have been selected on the last form as users to share the
    '===				project with.
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            Dim x As Integer, SystemList As String

            SystemList = ""
            ' An empty Selected grid sends DeleteProjectSharing instead of an empty
            ' SetProjectSharing list. Exit Try still runs the Finally block, so this path also
            ' closes the dialog the same way.
            If grdSelected.Rows.Count = 0 Then ' Remove project sharing for this project
                'All users have been removed from the sharing list, so remove all possible sharing entries
                If gstrRepositoryDatabaseName = "tempdb" Then
                    ' Both templates take the same placeholders and only the template differs for
                    ' tempdb; the project ID is the only placeholder given a real value here, with
                    ' name and list set to NULL.
                    QueryString = Replace$(My.Resources.Resources.ProjectSetupTempdb, "<<QUERYTYPE>>", "N'DeleteProjectSharing'")
                Else
                    QueryString = Replace$(My.Resources.Resources.ProjectSetup, "<<QUERYTYPE>>", "N'DeleteProjectSharing'")
                End If
                QueryString = Replace$(QueryString, "<<PROJECTID>>", gstrProjectID)
                QueryString = Replace$(QueryString, "<<PROJECTNAME>>", "NULL")
                QueryString = Replace$(QueryString, "<<PROJECTSHARINGLIST>>", "NULL")
                ' The result becomes gboolError, which the Finally block reads to choose between
                ' OK and Cancel.
                gboolError = gExecuteQueryAndReturnNothing(0, QueryString, 60)
                Exit Try
            End If

            ' Column 0 is hidden in the grid but still holds the repository user ID, so the list
            ' carries IDs rather than display names.
            For x = 0 To grdSelected.Rows.Count - 1
                SystemList = SystemList & "," & grdSelected.Rows(x).Cells(0).Value.ToString	'0 is always repository user id column index
            Next
            ' Example: rows with IDs 7 and 12 build ",7,12", which becomes "7,12".
            SystemList = Mid$(SystemList, 2, Len(SystemList))		'Strip off the leading ","
            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace$(My.Resources.Resources.ProjectSetupTempdb, "<<QUERYTYPE>>", "N'SetProjectSharing'")
            Else
                QueryString = Replace$(My.Resources.Resources.ProjectSetup, "<<QUERYTYPE>>", "N'SetProjectSharing'")
            End If
            QueryString = Replace$(QueryString, "<<PROJECTID>>", gstrProjectID)
            QueryString = Replace$(QueryString, "<<PROJECTNAME>>", "NULL")
            ' Single quotes inside the list are doubled before it is wrapped in N'...', so the
            ' whole list stays one Unicode string literal in the SQL text.
            QueryString = Replace$(QueryString, "<<PROJECTSHARINGLIST>>", "N'" & Replace$(SystemList, "'", "''") & "'")
            gboolError = gExecuteQueryAndReturnNothing(0, QueryString, 60)

        Catch ex As Exception
            ' Setting the flag here makes the Finally block return Cancel after any exception,
            ' even one thrown before a query ran.
            gboolError = True
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = Cursors.Default
            ' This runs on every path out of the Try, including after an exception, so the caller
            ' gets OK only when the sharing was saved.
            If gboolError Then
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Else
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
            Me.Close()
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Saves the window state into globals that Load reads at the next opening. Size is stored only
    ''' for a normal window, so closing while maximized keeps the last normal size for later, and
    ''' closing while minimized changes nothing.
    ''' </summary>
    Private Sub frmSelectUsersForSharing_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.WindowState = FormWindowState.Maximized Then
            gboolPreviousWindowMaximized = True
        ElseIf Me.WindowState = FormWindowState.Normal Then
            gboolPreviousWindowMaximized = False
            glngPreviousWindowHeight = Me.Height
            glngPreviousWindowWidth = Me.Width
        End If
    End Sub

    ''' <summary>
    ''' Sets up both grids, loads all repository users and the project's sharing list, then splits
    ''' the users between the grids. Errors are shown and logged with the last query built, and the
    ''' cursor is restored on every path.
    ''' </summary>
    Private Sub frmSelectUsersForSharing_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim x As Integer, boolFoundMatch As Boolean, rdr As SqlClient.SqlDataReader, y As Integer, z As Integer

            ' Marks the available list as empty so the check before the split can tell that no
            ' repository users came back.
            strAvailableRepositoryUserID(0) = ""
            strAvailableSystemUser(0) = ""
            ToolTip1.IsBalloon = False
            ToolTip1.UseFading = True
            ToolTip1.SetToolTip(grdAvailable, "Select users to share this search with. User must already be set up as a user of the repository database.")
            ToolTip1.SetToolTip(grdSelected, "Selected users will be able to see your search results. You can stop sharing at anytime.")
            ' Restores what FormClosing saved; a width or height of zero, as before any closing,
            ' leaves the designer size in place.
            If gboolPreviousWindowMaximized Then
                Me.WindowState = FormWindowState.Maximized
            Else
                If glngPreviousWindowWidth > 0 Then Me.Width = CInt(glngPreviousWindowWidth)
                If glngPreviousWindowHeight > 0 Then Me.Height = CInt(glngPreviousWindowHeight)
            End If

            With Me.grdSelected
                .ColumnCount = 2
                .Columns(0).Name = "RepositoryUserID"
                .Columns(1).Name = "User"
                .Sort(.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
                ' The ID column stays in the grid, only hidden, because OK and the move buttons
                ' read the ID from Cells(0).
                .Columns(0).Width = 5	'Hide the RepositoryUserID Column
                .Columns(0).Visible = False	'Hide the RepositoryUserID Column
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .MultiSelect = True
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .ReadOnly = True
            End With

            With Me.grdAvailable
                .ColumnCount = 2
                .Columns(0).Name = "RepositoryUserID"
                .Columns(1).Name = "User"
                .Sort(.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
                .Columns(0).Width = 5	'Hide the RepositoryUserID Column
                .Columns(0).Visible = False	'Hide the RepositoryUserID Column
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .MultiSelect = True
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .ReadOnly = True
            End With

            Me.grdSelected.Rows.Clear()
            Me.grdAvailable.Rows.Clear()

            Me.Cursor = Cursors.WaitCursor

            'Grab all the possible users from existing repository settings.
            x = 0
            ' GetRepositoryUsers is given NULL for the setting value; only the query type differs
            ' between the two templates.
            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace$(My.Resources.Resources.RepositorySettingSetupTempdb, "<<QUERYTYPE>>", "N'GetRepositoryUsers'")
            Else
                QueryString = Replace$(My.Resources.Resources.RepositorySettingSetup, "<<QUERYTYPE>>", "N'GetRepositoryUsers'")
            End If
            QueryString = Replace$(QueryString, "<<SETTINGVALUE>>", "NULL")
            ' The reader is read only when the call left gboolError False, and it is closed before
            ' the second query runs on the same gconnRepository connection.
            rdr = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
            If gboolError = False Then
                If rdr.HasRows Then
                    Do While rdr.Read
                        ' ReDim Preserve grows both arrays together by one element per row,
                        ' keeping each ID and its name at the same index. Example: three rows
                        ' leave indexes 0 to 2 filled.
                        ReDim Preserve strAvailableRepositoryUserID(x), strAvailableSystemUser(x)
                        strAvailableRepositoryUserID(x) = rdr(0).ToString
                        strAvailableSystemUser(x) = rdr(1).ToString
                        x += 1
                    Loop
                End If
            End If
            If Not rdr.IsClosed Then rdr.Close()

            'Grab all existing users that already have sharing for the current project.
            'This will be empty if it is a new project or hasn't been shared before.
            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace$(My.Resources.Resources.ProjectSetupTempdb, "<<QUERYTYPE>>", "N'GetProjectSharing'")
            Else
                QueryString = Replace$(My.Resources.Resources.ProjectSetup, "<<QUERYTYPE>>", "N'GetProjectSharing'")
            End If
            QueryString = Replace$(QueryString, "<<PROJECTID>>", gstrProjectID)
            QueryString = Replace$(QueryString, "<<PROJECTNAME>>", "NULL")
            QueryString = Replace$(QueryString, "<<PROJECTSHARINGLIST>>", "NULL")
            rdr = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
            If gboolError = False Then
                If rdr.HasRows Then
                    Do While rdr.Read
                        ' IDs and names are stored at matching indexes so a match on ID can add
                        ' the paired name to the grid.
                        ReDim Preserve strSelectedRepositoryUserID(x), strSelectedSystemUser(x)
                        strSelectedRepositoryUserID(x) = rdr(0).ToString
                        strSelectedSystemUser(x) = rdr(1).ToString
                        x += 1
                    Loop
                End If
            End If
            If Not rdr.IsClosed Then rdr.Close()
            '=== End Get Selected List ======

            '=== Get available List for this project.
            If strAvailableRepositoryUserID(0) <> "" Then	'Skip when no users exist
                ' Each available user goes to exactly one grid: Selected when its ID is found in
                ' the sharing arrays, otherwise Available. A user in the sharing list who is not
                ' among the repository users is not shown at all.
                For y = 0 To UBound(strAvailableRepositoryUserID)
                    boolFoundMatch = False
                    If strAvailableRepositoryUserID(0) <> "" Then
                        For z = 0 To UBound(strSelectedRepositoryUserID)
                            If strSelectedRepositoryUserID(z) = strAvailableRepositoryUserID(y) Then
                                boolFoundMatch = True
                                ' The first match adds the row and ends the search, so a repeated
                                ' ID in the sharing list still yields one row.
                                Me.grdSelected.Rows.Add(New Object() {strSelectedRepositoryUserID(z), strSelectedSystemUser(z)})
                                Exit For
                            End If
                        Next
                    End If
                    If Not boolFoundMatch Then
                        Me.grdAvailable.Rows.Add(New Object() {strAvailableRepositoryUserID(y), strAvailableSystemUser(y)})
                    End If
                Next
            End If

            ' Called after filling so the count labels show the loaded totals.
            ResizeControls()
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    '=== Purpose:	Move the selected items from Available to Selected
    Private Sub btnAddSingle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddSingle.Click
        Try
            Dim x As Integer
            ' Rows are all copied first and removed in a second pass, so the copy loop indexes
            ' SelectedRows before any removal changes it.
            If Me.grdAvailable.SelectedRows.Count > 0 Then
                For x = 0 To Me.grdAvailable.SelectedRows.Count - 1
                    Me.grdSelected.Rows.Add(New Object() {Me.grdAvailable.SelectedRows(x).Cells(0).Value, Me.grdAvailable.SelectedRows(x).Cells(1).Value})
                Next

                For Each row As DataGridViewRow In Me.grdAvailable.SelectedRows
                    Me.grdAvailable.Rows.Remove(row)
                Next

            End If
            ResizeControls()
        Catch ex As Exception
            '=== Handle Errors
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            ' An empty string is logged because no query is involved in moving rows.
            gLogError(Me.Name, "")
        End Try
    End Sub

    '=== Purpose:	Move the selected items from Selected to Available
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Try
            Dim x As Integer
            If Me.grdSelected.SelectedRows.Count > 0 Then
                For x = 0 To Me.grdSelected.SelectedRows.Count - 1
                    Me.grdAvailable.Rows.Add(New Object() {Me.grdSelected.SelectedRows(x).Cells(0).Value, Me.grdSelected.SelectedRows(x).Cells(1).Value})
                Next

                For Each row As DataGridViewRow In Me.grdSelected.SelectedRows
                    Me.grdSelected.Rows.Remove(row)
                Next

            End If
            ResizeControls()
        Catch ex As Exception
            '=== Handle Errors
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            gLogError(Me.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Moves every Available row to Selected by copying each row's ID and name, then clears the
    ''' source grid in one step.
    ''' </summary>
    Private Sub btnAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAll.Click
        Try
            Dim x As Integer
            For x = 0 To Me.grdAvailable.Rows.Count - 1
                Me.grdSelected.Rows.Add(New Object() {Me.grdAvailable.Rows(x).Cells(0).Value, Me.grdAvailable.Rows(x).Cells(1).Value})
            Next
            Me.grdAvailable.Rows.Clear()
            ResizeControls()
        Catch ex As Exception
            '=== Handle Errors
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            gLogError(Me.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Works like btnAddAll_Click in the other direction; leaving Selected empty makes OK delete
    ''' all sharing for the project.
    ''' </summary>
    Private Sub btnRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click
        Try
            Dim x As Integer
            For x = 0 To Me.grdSelected.Rows.Count - 1
                Me.grdAvailable.Rows.Add(New Object() {Me.grdSelected.Rows(x).Cells(0).Value, Me.grdSelected.Rows(x).Cells(1).Value})
            Next
            Me.grdSelected.Rows.Clear()
            ResizeControls()
        Catch ex As Exception
            '=== Handle Errors
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            gLogError(Me.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Double-click reuses the button handler, so the move follows the same path, including its
    ''' check for a selection.
    ''' </summary>
    Private Sub grdSelected_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdSelected.DoubleClick
        Me.btnRemove.PerformClick()
    End Sub

    Private Sub grdAvailable_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdAvailable.DoubleClick
        Me.btnAddSingle.PerformClick()
    End Sub

    ''' <summary>
    ''' Lays the form out in one row: Available grid, button column, then Selected grid, 20 pixels
    ''' apart, and refreshes the count labels. Width and height are handled separately, each only
    ''' when that dimension minus 30 exceeds MINSIZE.
    ''' </summary>
    Private Sub ResizeControls()
        Const TITLERIGHT As Integer = 125
        Const TITLEBOTTOM As Integer = 150
        Const MINSIZE As Integer = 100


        Try
            If Me.Width - 30 > MINSIZE Then
                ' Both grids get half the width left after the title and margin allowance.
                ' Example: a form width of 1005 gives (1005 - 125 - 60) / 2 = 410 for each grid.
                Me.grdAvailable.Width = (Me.Width - TITLERIGHT - 60) / 2
                Me.grdSelected.Width = (Me.Width - TITLERIGHT - 60) / 2

                ' Button positions depend on the grid width just set, and grdSelected's left edge
                ' depends on the buttons, so these steps must stay in this order.
                Me.btnAddSingle.Left = Me.grdAvailable.Left + Me.grdAvailable.Width + 20
                Me.btnAddAll.Left = Me.btnAddSingle.Left
                Me.btnRemove.Left = Me.btnAddSingle.Left
                Me.btnRemoveAll.Left = Me.btnAddSingle.Left

                Me.btnAddSingle.Top = Me.grdAvailable.Top
                Me.btnAddAll.Top = Me.btnAddSingle.Top + Me.btnAddSingle.Height + 10
                Me.btnRemove.Top = Me.btnAddAll.Top + Me.btnAddAll.Height + 10
                Me.btnRemoveAll.Top = Me.btnRemove.Top + Me.btnRemove.Height + 10

                Me.grdSelected.Left = Me.btnAddSingle.Left + Me.btnAddSingle.Width + 20

                'Labels
                Me.lblAvailableCount.AutoSize = True
                ' AutoSize was set before the text, so the label's Width, read next, fits the
                ' count and the caption label sits right after it.
                Me.lblAvailableCount.Text = CStr(Me.grdAvailable.Rows.Count)
                Me.lblAvailableCount.Left = Me.grdAvailable.Left
                Me.lblAvailable.Left = Me.lblAvailableCount.Left + Me.lblAvailableCount.Width

                Me.lblSelectedCount.AutoSize = True
                Me.lblSelectedCount.Text = CStr(Me.grdSelected.Rows.Count)
                Me.lblSelectedCount.Left = Me.grdSelected.Left
                Me.lblSelected.Left = Me.lblSelectedCount.Left + Me.lblSelectedCount.Width

                Me.grdAvailable.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
                Me.grdSelected.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
            End If

            If Me.Height - 30 > MINSIZE Then
                ' Example: a form height of 600 gives both grids a height of 450.
                Me.grdAvailable.Height = Me.Height - TITLEBOTTOM
                Me.grdSelected.Height = Me.grdAvailable.Height

            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            gLogError(Me.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the layout in step as the user resizes or maximizes the window, including the size
    ''' applied in Load.
    ''' </summary>
    Private Sub frmSelectUsersForSharing_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ResizeControls()
    End Sub

    ''' <summary>
    ''' Closes without sending any query, so the sharing list in the database is left unchanged.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.Close()
    End Sub

    Private Sub btnHelpSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelpSearch.Click
        ' The message names the current repository database taken from the global.
        MsgBox("Search results can be shared to other users by its owner." & vbNewLine & vbNewLine & _
               "A user is someone who has been granted full access to the " & gstrRepositoryDatabaseName & " repository database.", _
               MsgBoxStyle.Information + MsgBoxStyle.OkOnly, _
               "Help")
    End Sub
End Class
