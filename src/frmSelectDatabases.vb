' Lets the user pick which databases belong to the current project by moving names between an
' Available list and a Selected list. On load it reads the project's stored selection from the
' repository and sorts the candidate databases from the shared gstr_DB_* arrays into the two
' lists. System databases are offered only when the stored selection already holds one or the
' checkbox is ticked. The move buttons, double-clicks and checkbox edit only the list boxes and
' set a change flag. Nothing is written until OK, which deletes the project's database rows and
' inserts one row per selected name, while ResizeControls redoes the layout and counts after each
' list change and resize.
Imports System.Data.SqlClient

Public Class frmSelectDatabases

    ''' <summary>
    ''' Holds the last SQL text built, so the error handlers can pass the failing query to
    ''' gLogError.
    ''' </summary>
    Dim QueryString As String
    Dim DataReader As SqlDataReader
    Dim gboolError As Integer
    ''' <summary>
    ''' Names of the system databases found in the stored selection during LoadFormData. It grows by
    ''' one slot per match, so its last slot is always a blank that is not yet filled.
    ''' </summary>
    Dim strSelectedSystemDatabaseName(0) As String
    ''' <summary>
    ''' Set by any move between lists or any checkbox change, and reset by LoadFormData. OK touches
    ''' the repository only while this is True.
    ''' </summary>
    Dim lboolSomethingOnFormChanged As Boolean
    ''' <summary>
    ''' Raised while LoadFormData sets the checkbox in code, so the CheckedChanged handler does not
    ''' add or remove system databases a second time.
    ''' </summary>
    Dim boolSuppressCheckBoxEvent As Boolean
    ''' <summary>
    ''' True when the stored selection holds at least one system database. It drives the second pass
    ''' in LoadFormData and the checkbox's starting state.
    ''' </summary>
    Dim boolSelectedSystemDatabases As Boolean

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try

            ' An unchanged form skips all database work but still closes with DialogResult.OK
            ' below.
            If lboolSomethingOnFormChanged = True Then

                gboolSomethingOnFormChanged = True
                Me.Cursor = Cursors.WaitCursor

                'Clear the project databases
                If gstrRepositoryDatabaseName = "tempdb" Then
                    ' A repository kept in tempdb uses its own script resource. Both scripts take
                    ' the same three placeholders.
                    QueryString = Replace(My.Resources.ProjectDatabaseMaintTempdb, "<<QUERYTYPE>>", "N'DeleteByProjectID'")
                Else
                    QueryString = Replace(My.Resources.ProjectDatabaseMaint, "<<QUERYTYPE>>", "N'DeleteByProjectID'")
                End If
                QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)
                ' For the delete, the database name placeholder becomes a bare SQL NULL rather
                ' than a quoted name.
                QueryString = Replace(QueryString, "<<DATABASENAME>>", "NULL")

                DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
                ' The reader is closed before the next query because the next call reuses
                ' gconnRepository. Without MARS, an open SqlDataReader blocks further commands on
                ' the same connection.
                If DataReader.IsClosed = False Then DataReader.Close()

                ' The delete has already run, so an empty Selected list leaves the project with no
                ' rows. Otherwise each listed name gets its own SetProjectDatabase call, in list
                ' order.
                If lstSelected.Items.Count > 0 Then
                    Dim i As Integer
                    For i = 0 To lstSelected.Items.Count - 1
                        If gstrRepositoryDatabaseName = "tempdb" Then
                            QueryString = Replace(My.Resources.ProjectDatabaseMaintTempdb, "<<QUERYTYPE>>", "N'SetProjectDatabase'")
                        Else
                            QueryString = Replace(My.Resources.ProjectDatabaseMaint, "<<QUERYTYPE>>", "N'SetProjectDatabase'")
                        End If
                        QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)
                        ' Embedded single quotes are doubled and the name is wrapped as a Unicode
                        ' literal, so O'Brien becomes N'O''Brien'.
                        QueryString = Replace(QueryString, "<<DATABASENAME>>", "N'" & Replace(lstSelected.Items(i).ToString, "'", "''") & "'")
                        DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
                        If DataReader.IsClosed = False Then DataReader.Close()
                    Next
                End If
            End If

        Catch ex As Exception
            ' After the error is reported and logged with the last query, control continues past
            ' the Try, so the dialog still closes with OK.
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            Call gLogError(Name, QueryString)
        Finally
            'Restore mousepointer to normal
            Me.Cursor = Cursors.Default
        End Try

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    ''' <summary>
    ''' Saves the maximized state, or the normal size, in globals for the next load. A minimized
    ''' window records nothing.
    ''' </summary>
    Private Sub frmSelectDatabases_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.WindowState = FormWindowState.Maximized Then
            gboolPreviousWindowMaximized = True
        ElseIf Me.WindowState = FormWindowState.Normal Then
            gboolPreviousWindowMaximized = False
            glngPreviousWindowHeight = Me.Height
            glngPreviousWindowWidth = Me.Width
        End If
    End Sub

    Private Sub frmSelectDatabases_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            'Set Cursor
            Me.Cursor = Cursors.WaitCursor

            'Set the window restore state.
            If gboolPreviousWindowMaximized = True Then
                ' The saved size is applied before RefreshForm, so the first layout pass works
                ' from the restored dimensions.
                Me.WindowState = FormWindowState.Maximized
            Else
                ' Zero means no size has been saved yet, so the designer size stays.
                If glngPreviousWindowWidth > 0 Then Me.Width = glngPreviousWindowWidth
                If glngPreviousWindowHeight > 0 Then Me.Height = glngPreviousWindowHeight
            End If

            Call RefreshForm()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            Call gLogError(Name, QueryString)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds both lists from scratch. It reads the stored selection, then passes once over the
    ''' gstr_DB arrays for eligible databases (HasAccess "1" and CanSelect "1" or "2"), then
    ''' optionally makes a second pass for system databases. Any unsaved moves are discarded.
    ''' </summary>
    Private Sub LoadFormData()

        Dim i As Integer
        Dim j As Integer
        Dim booFound As Boolean
        Dim boolError As Boolean = False
        Dim intRowCounter As Integer
        ' Starts as one empty element. An empty first element later means the project has no
        ' stored selection.
        Dim strSelectedDatabaseName(0) As String

        lboolSomethingOnFormChanged = False

        lstSelected.Items.Clear()
        lstAvailable.Items.Clear()
        boolSelectedSystemDatabases = False
        chkIncludeSystemDatabases.Checked = False
        strSelectedDatabaseName(0) = ""
        ' The system-name array is shrunk back to one blank slot so names from an earlier refresh
        ' do not linger.
        ReDim strSelectedSystemDatabaseName(0)
        strSelectedSystemDatabaseName(0) = ""

        'Select all of the databases from projectDatabase, including the system database indicator.
        If gstrRepositoryDatabaseName = "tempdb" Then
            QueryString = Replace(My.Resources.ProjectDatabaseMaintTempdb, "<<QUERYTYPE>>", "N'SelectedDatabaseList'")
        Else
            QueryString = Replace(My.Resources.ProjectDatabaseMaint, "<<QUERYTYPE>>", "N'SelectedDatabaseList'")
        End If
        QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)
        QueryString = Replace(QueryString, "<<DATABASENAME>>", "NULL")

        DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)

        ' Column 0 of each row is taken as the database name. The reader stays open until the
        ' whole result is read.
        If DataReader.HasRows = True Then
            intRowCounter = 0
            Do While DataReader.Read()
                ' The array grows one row at a time, so after three rows it holds indices 0 to 2.
                ReDim Preserve strSelectedDatabaseName(intRowCounter)
                strSelectedDatabaseName(intRowCounter) = DataReader.Item(0).ToString
                intRowCounter = intRowCounter + 1
            Loop
        End If

        If DataReader.IsClosed = False Then DataReader.Close()

        'Loop thru and load databases
        For i = 0 To UBound(gstr_DB_DatabaseID)
            booFound = False
            If gstr_DB_HasAccess(i) = "1" And (gstr_DB_CanSelect(i) = "1" Or gstr_DB_CanSelect(i) = "2") Then
                ' With no stored selection nothing can be found, so only the non-system test below
                ' applies.
                If (strSelectedDatabaseName(0) = "") Then
                Else

                    'Loop thru the selected databases list, if it's already in there, put it in selected list.
                    For j = 0 To UBound(strSelectedDatabaseName)
                        ' An exact, case-sensitive string compare. The first match ends the inner
                        ' loop.
                        If strSelectedDatabaseName(j) = gstr_DB_DatabaseName(i) Then
                            'Remember that we had selected system databases
                            If gstr_DB_SystemDatabaseInd(i) = "1" Then
                                boolSelectedSystemDatabases = True
                                ' Fills the current last slot, then ReDim Preserve adds a new
                                ' blank one. After two matches the array has three elements, the
                                ' last one blank.
                                strSelectedSystemDatabaseName(UBound(strSelectedSystemDatabaseName)) = strSelectedDatabaseName(j)
                                ReDim Preserve strSelectedSystemDatabaseName(UBound(strSelectedSystemDatabaseName) + 1)
                            End If
                            booFound = True
                            lstSelected.Items.Add(strSelectedDatabaseName(j))
                            Exit For
                        End If
                    Next

                End If
                'It's not a selected database, put it in available list.
                'If not a system database, put it in available list
                If booFound = False And gstr_DB_SystemDatabaseInd(i) = "0" Then
                    lstAvailable.Items.Add(gstr_DB_DatabaseName(i))
                End If

            End If
        Next

        'If there were selected system databases, now run thru eh databases looking for them in the available list
        If boolSelectedSystemDatabases Then

            ' This pass also requires Repository "0", so the repository database itself is never
            ' offered. It runs only when some system database was already selected.
            For i = 0 To UBound(gstr_DB_DatabaseID)
                If gstr_DB_HasAccess(i) = "1" And gstr_DB_Repository(i) = "0" And (gstr_DB_CanSelect(i) = "1" Or gstr_DB_CanSelect(i) = "2") And gstr_DB_SystemDatabaseInd(i) = "1" Then
                    booFound = False
                    ' Scans the whole array with no early exit, including the trailing blank slot.
                    For j = 0 To UBound(strSelectedSystemDatabaseName)
                        If strSelectedSystemDatabaseName(j) = gstr_DB_DatabaseName(i) Then
                            booFound = True
                        End If
                    Next
                    If booFound = False Then
                        lstAvailable.Items.Add(gstr_DB_DatabaseName(i))
                    End If
                End If
            Next
        End If

        ' Setting Checked while suppressed keeps the handler from adding the system databases to
        ' Available again, since the second pass has already placed them.
        boolSuppressCheckBoxEvent = True
        chkIncludeSystemDatabases.Checked = boolSelectedSystemDatabases
        boolSuppressCheckBoxEvent = False

        'Set Counts
        lblAvailableCount.Text = lstAvailable.Items.Count
        ' The count labels are filled here, and ResizeControls then fills them again as part of
        ' the layout.
        lblSelectedCount.Text = lstSelected.Items.Count
        Call ResizeControls()
    End Sub

    ''' <summary>
    ''' Copies each highlighted Available item into Selected, then removes the copies from
    ''' Available.
    ''' </summary>
    Private Sub btnAddSingle_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddSingle.Click
        If lstAvailable.SelectedItems.Count > 0 Then
            Dim i As Integer
            For i = 0 To lstAvailable.SelectedItems.Count - 1
                lstSelected.Items.Add(lstAvailable.SelectedItems(i).ToString)
                lboolSomethingOnFormChanged = True
            Next

            'Delete the items from the available selected list
            Do While lstAvailable.SelectedItems.Count > 0
                lstAvailable.Items.Remove(lstAvailable.SelectedItems(0).ToString)
            Loop
            lblAvailableCount.Text = lstAvailable.Items.Count
            lblSelectedCount.Text = lstSelected.Items.Count
            Call ResizeControls()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors btnAddSingle in the other direction. The count labels are refreshed through
    ''' ResizeControls.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click
        If lstSelected.SelectedItems.Count > 0 Then
            Dim i As Integer
            For i = 0 To lstSelected.SelectedItems.Count - 1
                lstAvailable.Items.Add(lstSelected.SelectedItems(i).ToString)
                lboolSomethingOnFormChanged = True
            Next
            Do While lstSelected.SelectedItems.Count > 0
                lstSelected.Items.Remove(lstSelected.SelectedItems(0).ToString)
            Loop

            Call ResizeControls()
        End If

    End Sub

    ''' <summary>
    ''' The change flag is set inside the loop, so an empty Available list moves nothing and leaves
    ''' the flag untouched.
    ''' </summary>
    Private Sub btnAddAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddAll.Click
        Dim i As Integer
        For i = 0 To lstAvailable.Items.Count - 1
            lstSelected.Items.Add(lstAvailable.Items(i).ToString)
            lboolSomethingOnFormChanged = True
        Next

        'Delete the items from the available list box.
        Do While lstAvailable.Items.Count > 0
            lstAvailable.Items.Remove(lstAvailable.Items(0).ToString)
        Loop
        Call ResizeControls()
    End Sub

    ''' <summary>
    ''' Moves every Selected item back to Available. As with Add All, the flag is set only if at
    ''' least one item moved.
    ''' </summary>
    Private Sub btnRemoveAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemoveAll.Click
        Dim i As Integer
        For i = 0 To lstSelected.Items.Count - 1
            lstAvailable.Items.Add(lstSelected.Items(i).ToString)
            lboolSomethingOnFormChanged = True
        Next

        'Delete the items from the selected list box.
        Do While lstSelected.Items.Count > 0
            lstSelected.Items.Remove(lstSelected.Items(0).ToString)
        Loop
        Call ResizeControls()
    End Sub

    Private Sub lstAvailable_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstAvailable.DoubleClick
        ' Double-click reuses the button handler, so a double-clicked item moves exactly as a
        ' button click would move it.
        btnAddSingle.PerformClick()
    End Sub

    Private Sub lstSelected_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstSelected.DoubleClick
        btnRemove.PerformClick()
    End Sub

    Private Sub btnViewSizeOfDatabases_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnViewSizeOfDatabases.Click
        ' Opens the default instance of frmDatabaseProperties modally. This list's contents are
        ' unchanged by it.
        frmDatabaseProperties.ShowDialog()
    End Sub

    ''' <summary>
    ''' Unticking strips every system database from both lists. Ticking offers the eligible ones in
    ''' Available, and the user still has to move them to Selected.
    ''' </summary>
    Private Sub chkIncludeSystemDatabases_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIncludeSystemDatabases.CheckedChanged
        Dim i As Integer
        Dim j As Integer
        Try
            ' Skips the handler while LoadFormData sets the box in code.
            If boolSuppressCheckBoxEvent Then Exit Sub

            'Selected system databases.
            'If we are not selecting system databases, remove that from our selected database list.
            If Not chkIncludeSystemDatabases.Checked Then
                ' Matches on SystemDatabaseInd "1" alone, so system databases drop out of the
                ' lists whatever their access flags, and out of the project on OK.
                For i = 0 To UBound(gstr_DB_DatabaseID)
                    If gstr_DB_SystemDatabaseInd(i) = "1" Then
                        If lstSelected.Items.Count > 0 Then
                            For j = 0 To lstSelected.Items.Count - 1
                                ' A For loop fixes its upper bound at the start, so this guard
                                ' stops the loop once removals shorten the list. After a removal,
                                ' j steps back to recheck the item that shifted into slot j. For a
                                ' list A, S, B, removing S at j=1 sets j back to 0, and the next
                                ' pass checks B at 1.
                                If j > lstSelected.Items.Count - 1 Then Exit For
                                If lstSelected.Items.Item(j).ToString = gstr_DB_DatabaseName(i) Then
                                    lstSelected.Items.Remove(lstSelected.Items(j))
                                    j = j - 1
                                    lboolSomethingOnFormChanged = True
                                End If
                            Next
                        End If
                        If lstAvailable.Items.Count > 0 Then
                            For j = 0 To lstAvailable.Items.Count - 1
                                If j > lstAvailable.Items.Count - 1 Then Exit For
                                If lstAvailable.Items.Item(j).ToString = gstr_DB_DatabaseName(i) Then
                                    lstAvailable.Items.Remove(lstAvailable.Items(j))
                                    j = j - 1
                                    lboolSomethingOnFormChanged = True
                                End If
                            Next
                        End If
                    End If
                Next
            End If

            'If we are selecting system databases, put the values in the available database list
            If chkIncludeSystemDatabases.Checked Then
                For i = 0 To UBound(gstr_DB_DatabaseID)
                    ' Uses the same eligibility test as the second pass in LoadFormData, including
                    ' the exclusion of the repository database.
                    If gstr_DB_HasAccess(i) = "1" And gstr_DB_Repository(i) = "0" And (gstr_DB_CanSelect(i) = "1" Or gstr_DB_CanSelect(i) = "2") And gstr_DB_SystemDatabaseInd(i) = "1" Then
                        'Put it in the available list
                        lstAvailable.Items.Add(gstr_DB_DatabaseName(i).ToString)
                        lboolSomethingOnFormChanged = True
                    End If
                Next
            End If
            Exit Sub

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            Call gLogError(Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the counts and lays out two equal list columns with the button stack between them.
    ''' Width and height are each adjusted only when the form exceeds 130 pixels in that direction.
    ''' </summary>
    Private Sub ResizeControls()
        'Set Counts
        'We want 10 spaces between the various fields.
        lblAvailableCount.Text = lstAvailable.Items.Count
        lblSelectedCount.Text = lstSelected.Items.Count

        If Me.Width - 30 > 100 Then
            ' -120: 20 pixels (left and right margin) and 100 pixel free space between the 2 columns
            ' -60 : 30 pixels (left and right margin) and 30 pixels free space between the buttons and the 2 columns
            'which are determined in the next 4 lines
            lstAvailable.Width = (Me.Width - 120 - 60) / 2
            lstSelected.Width = (Me.Width - 120 - 60) / 2
            ' The four move buttons share one left edge, 10 pixels right of Available, and stack
            ' down from its top with 10-pixel gaps.
            btnAddSingle.Left = lstAvailable.Left + lstAvailable.Width + 10
            btnAddAll.Left = btnAddSingle.Left
            btnRemove.Left = btnAddSingle.Left
            btnRemoveAll.Left = btnAddSingle.Left

            btnAddSingle.Top = lstAvailable.Top
            btnAddAll.Top = btnAddSingle.Top + btnAddSingle.Height + 10
            btnRemove.Top = btnAddAll.Top + btnAddAll.Height + 10
            btnRemoveAll.Top = btnRemove.Top + btnRemove.Height + 10

            ' The View Sizes button sits 30 pixels below the stack.
            btnViewSizeOfDatabases.Top = btnRemoveAll.Top + btnRemoveAll.Height + 30
            btnViewSizeOfDatabases.Left = btnAddSingle.Left

            'Selected ListBox
            lstSelected.Left = btnViewSizeOfDatabases.Left + btnViewSizeOfDatabases.Width + 10

            ' AutoSize makes the count label's width follow its digits, so the caption can start
            ' right after the number.
            lblAvailableCount.AutoSize = True
            lblAvailableCount.Text = lstAvailable.Items.Count
            lblAvailableCount.Left = lstAvailable.Left
            lblAvailable.Left = lblAvailableCount.Left + lblAvailableCount.Width
            lblSelectedCount.AutoSize = True
            lblSelectedCount.Text = lstSelected.Items.Count
            lblSelectedCount.Left = lstSelected.Left
            lblSelected.Left = lblSelectedCount.Left + lblSelectedCount.Width
        End If

        If Me.Height - 30 > 100 Then
            ' For a form 600 high with a 17-pixel checkbox, both lists become 433 pixels high, and
            ' the checkbox sits 10 pixels below them.
            lstAvailable.Height = Me.Height - chkIncludeSystemDatabases.Height - 150
            lstSelected.Height = lstAvailable.Height

            chkIncludeSystemDatabases.Top = lstAvailable.Top + lstAvailable.Height + 10
        End If

    End Sub

    Private Sub frmSelectDatabases_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' This runs on every resize, including the size restore in Load, so the layout tracks the
        ' window.
        Call ResizeControls()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.Close()
    End Sub

    Private Sub RefreshForm()

        ' Load and Refresh both rebuild the lists through this single path.
        Call LoadFormData()

    End Sub

    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ' Being a local variable, this is 0 on every click, so permissions are reloaded each time.
        Dim boolFormLoaded As Integer

        Try
            'Set Cursor
            Me.Cursor = Cursors.WaitCursor
            If boolFormLoaded = 0 Then
                ' Permissions are refreshed before the lists, so the gstr_DB_* arrays that
                ' LoadFormData reads reflect current access. Unsaved moves are lost.
                boolFormLoaded = gGetDatabasePermissions()
            End If

            RefreshForm()
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            Call gLogError(Name, "")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
End Class
