' A two-grid picker that lets the user move database tables and views between an available list
' and a selected list. On load it asks each database listed on FrmSearchDefinition for its
' selectable objects, merges in row counts and last-updated times from a second per-database
' query, then reads the project's saved selection from the repository and routes each object into
' one of the two grids. The add and remove buttons, and double-clicks on either grid, copy rows
' across and set lboolSomethingOnFormChanged, and ResizeControls redoes the layout and count
' labels after every move and on every resize. Window size and maximized state are kept in shared
' globals, written in FormClosing and read back in Load.
Partial Public Class frmSelectTables
    Inherits System.Windows.Forms.Form

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Setting DialogResult before Close lets the caller that showed this dialog see that it
        ' was cancelled.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' The size is saved only in the Normal state, so closing while minimized leaves the stored
    ''' values alone, and closing while maximized keeps the last normal size for the next load.
    ''' </summary>
    Private Sub frmSelectTables_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.WindowState = Windows.Forms.FormWindowState.Maximized Then
            gboolPreviousWindowMaximized = True
        ElseIf Me.WindowState = Windows.Forms.FormWindowState.Normal Then
            gboolPreviousWindowMaximized = False
            glngPreviousWindowHeight = Me.Height
            glngPreviousWindowWidth = Me.Width
        End If
    End Sub

    Private Sub frmSelectTables_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lngCounter As Integer
        Dim lngTotalCounter As Integer
        Dim lngCounter2 As Integer
        Dim lstrDatabaseName As String
        ' The larrDB* arrays and larrProjectDatabases run in parallel, so index i describes one
        ' object across all databases. The larrProjectTable* count and date arrays use that same
        ' index. The larrProjectTableObjID* arrays are a separate parallel set for the saved
        ' selection.
        Dim larrProjectDatabases(0) As String
        Dim larrDBTableObjectID(0) As String
        Dim larrDBTableSchema(0) As String
        Dim larrDBTableName(0) As String
        Dim larrDBTableType(0) As String
        Dim larrDBTableTotalRows(0) As String
        Dim larrProjectTableTotalRowsText(0) As String
        Dim larrProjectTableTotalRows() As Long
        Dim larrProjectTableLastTimeUpdated(0) As Object
        Dim larrProjectTableObjIDDatabases(0) As String
        Dim larrProjectTableObjIDSchema(0) As String
        Dim larrProjectTableObjIDName(0) As String
        Dim larrProjectTableObjIDType(0) As String
        Dim larrProjectTableObjIDID(0) As String

        ' Seeding slot 0 with an empty string is what later marks "no rows read", and both the
        ' properties-query check and the saved-selection check rely on it.
        larrProjectDatabases(0) = ""
        larrDBTableObjectID(0) = ""
        larrDBTableSchema(0) = ""
        larrDBTableName(0) = ""
        larrDBTableType(0) = ""
        larrDBTableTotalRows(0) = ""
        larrProjectTableTotalRowsText(0) = ""
        ' This array is declared without bounds, so it must be ReDim'd before slot 0 can be
        ' written.
        ReDim larrProjectTableTotalRows(0)
        larrProjectTableTotalRows(0) = 0
        larrProjectTableLastTimeUpdated(0) = ""

        larrProjectTableObjIDDatabases(0) = ""
        larrProjectTableObjIDSchema(0) = ""
        larrProjectTableObjIDName(0) = ""
        larrProjectTableObjIDType(0) = ""
        larrProjectTableObjIDID(0) = ""

        Try

            '   remember the position of the window
            If gboolPreviousWindowMaximized Then
                Me.WindowState = Windows.Forms.FormWindowState.Maximized
            Else
                ' A stored value of zero means no size was ever saved, so the designer size is
                ' kept.
                If glngPreviousWindowWidth > 0 Then
                    Me.Width = glngPreviousWindowWidth
                End If
                If glngPreviousWindowHeight > 0 Then
                    Me.Height = glngPreviousWindowHeight
                End If
            End If

            With Me.grdSelected
                .ColumnCount = 7
                .Columns(0).Name = "ObjectID"
                .Columns(1).Name = "Database"
                .Sort(.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
                .Columns(2).Name = "Type"
                .Columns(3).Name = "Schema (Owner)"
                .Columns(4).Name = "Table Name"
                .Columns(5).Name = "Total Rows"
                .Columns(6).Name = "Table Updated"
                .Columns(0).Width = 5
                ' ObjectID stays in cell 0 although hidden, so rows moved between grids keep their
                ' identifier.
                .Columns(0).Visible = False
                .SelectionMode = Windows.Forms.DataGridViewSelectionMode.FullRowSelect
                .MultiSelect = True
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .ReadOnly = True
                ' Both grids stay hidden while they are filled and are shown only after routing
                ' finishes.
                .Visible = False


            End With
            With Me.grdAvailable
                .ColumnCount = 7
                .Columns(0).Name = "ObjectID"
                .Columns(1).Name = "Database"
                .Sort(.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
                .Columns(2).Name = "Type"
                .Columns(3).Name = "Schema (Owner)"
                .Columns(4).Name = "Table Name"
                .Columns(5).Name = "Total Rows"
                .Columns(6).Name = "Table Updated"
                .Columns(0).Width = 5
                .Columns(0).Visible = False
                .SelectionMode = Windows.Forms.DataGridViewSelectionMode.FullRowSelect
                .MultiSelect = True
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .ReadOnly = True
                .Visible = False


            End With

            Dim lintIncludeTables As Integer
            Dim lintIncludeViews As Integer

            If FrmSearchDefinition.chkIncludeTables.Checked Then
                lintIncludeTables = 1
            Else
                lintIncludeTables = 0
            End If


            If FrmSearchDefinition.chkIncludeViews.Checked Then
                lintIncludeViews = 1
            Else
                lintIncludeViews = 0
            End If

            grdSelected.Rows.Clear()
            grdAvailable.Rows.Clear()


            'first lets create the list of tables available to work with
            Me.Cursor = Cursors.WaitCursor

            ' Rows loaded here are added directly rather than through the button handlers, so the
            ' load itself does not count as a user change.
            lboolSomethingOnFormChanged = False
            ' lngTotalCounter is not reset per database, so the arrays gather objects from every
            ' database in one sequence.
            lngTotalCounter = 0

            '   first get list of tables for the available tables

            For lngCounter = 0 To FrmSearchDefinition.lstDatabases.Items.Count - 1
                lstrDatabaseName = FrmSearchDefinition.lstDatabases.Items(lngCounter).ToString()
                ' The query is built by token replacement in a resource template. The database
                ' name has its single quotes doubled and is wrapped as a Unicode literal, so
                ' O'Brien becomes N'O''Brien'.
                QueryString = Replace(My.Resources.PermissionMaint, "<<QUERYTYPE>>", "N'GetSelectableTables'")
                QueryString = Replace(QueryString, "<<DATABASENAME>>", "N'" & Replace(lstrDatabaseName, "'", "''") & "'")
                QueryString = Replace(QueryString, "<<OBJECTID>>", "NULL")
                DataReader = gExecuteQueryAndReturnDataReader(1, QueryString, gconnMaster, False, 60)

                ' Rows are read only when gboolError is 0, so a database whose query fails adds
                ' nothing and the loop moves on to the next one.
                If gboolError = 0 Then
                    If DataReader.HasRows = True Then
                        Do While DataReader.Read = True
                            ' Each row grows every array by one. Reader ordinals are 0 object id,
                            ' 1 schema, 2 type, 3 name and 4 row count.
                            ReDim Preserve larrDBTableObjectID(lngTotalCounter)
                            ReDim Preserve larrDBTableName(lngTotalCounter)
                            ReDim Preserve larrProjectDatabases(lngTotalCounter)


                            ReDim Preserve larrDBTableSchema(lngTotalCounter)
                            ReDim Preserve larrDBTableType(lngTotalCounter)
                            ReDim Preserve larrDBTableTotalRows(lngTotalCounter)

                            larrProjectDatabases(lngTotalCounter) = lstrDatabaseName
                            larrDBTableObjectID(lngTotalCounter) = DataReader(0).ToString()
                            larrDBTableSchema(lngTotalCounter) = DataReader(1).ToString()

                            larrDBTableType(lngTotalCounter) = DataReader(2).ToString()
                            larrDBTableName(lngTotalCounter) = DataReader(3).ToString()
                            larrDBTableTotalRows(lngTotalCounter) = DataReader(4).ToString()
                            lngTotalCounter = lngTotalCounter + 1
                        Loop
                    End If
                End If

                If DataReader.IsClosed = False Then DataReader.Close()
                ' These three arrays are grown to lngTotalCounter, one past the last filled object
                ' index, so they are never shorter than the larrDB arrays that the merge and
                ' routing loops index with the same counter.
                ReDim Preserve larrProjectTableTotalRowsText(lngTotalCounter)
                ReDim Preserve larrProjectTableTotalRows(lngTotalCounter)
                ReDim Preserve larrProjectTableLastTimeUpdated(lngTotalCounter)

                ' The properties query is skipped only while no database so far has returned a
                ' row. Once any has, it runs for every later database, even one that returned
                ' nothing.
                If larrDBTableObjectID(0) = "" Then
                    ' skip nothing to do
                Else

                    QueryString = Replace(My.Resources.TableProperties, "<<QUERYTYPE>>", "N'TableProperties'")
                    QueryString = Replace(QueryString, "<<DATABASENAME>>", "N'" & Replace(lstrDatabaseName, "'", "''") & "'")
                    DataReader = gExecuteQueryAndReturnDataReader(1, QueryString, gconnMaster, False, 60)
                    If DataReader.HasRows = True Then

                        Do While DataReader.Read = True
                            ' Each property row is compared against every object gathered so far,
                            ' matched on database name, schema (column 0) and table name (column
                            ' 2). Column 3 is the row count and column 4 the last-updated value.
                            For lngCounter2 = 0 To UBound(larrDBTableObjectID)
                                If (lstrDatabaseName = larrProjectDatabases(lngCounter2) And DataReader(0).ToString() = larrDBTableSchema(lngCounter2) And DataReader(2).ToString() = larrDBTableName(lngCounter2)) Then
                                    ' Only objects of type "Table" get a numeric count, so views
                                    ' keep 0 in this array while their text count is still stored
                                    ' on the next line.
                                    If larrDBTableType(lngCounter2) = "Table" Then larrProjectTableTotalRows(lngCounter2) = DataReader(3)
                                    larrProjectTableTotalRowsText(lngCounter2) = DataReader(3).ToString()
                                    ' The last-updated value is stored as Object and goes into the
                                    ' grid cell as returned by the reader.
                                    larrProjectTableLastTimeUpdated(lngCounter2) = DataReader(4)
                                End If
                            Next
                        Loop
                    End If '.HasRows = True
                    If DataReader.IsClosed = False Then DataReader.Close()
                End If
            Next

            ' now lets  get the project searchable tables currently selected or excluded
            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.ProjectDatabaseSpecifiedTableMaintTempdb, "<<QUERYTYPE>>", "N'SelectedTableList'")
            Else
                QueryString = Replace(My.Resources.ProjectDatabaseSpecifiedTableMaint, "<<QUERYTYPE>>", "N'SelectedTableList'")
            End If
            QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)
            DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
            lngCounter = 0
            If DataReader.HasRows = True Then

                ' Saved-selection columns by ordinal are 0 database, 1 object id, 2 type, 3 schema
                ' and 4 name.
                Do While DataReader.Read = True
                    ReDim Preserve larrProjectTableObjIDDatabases(lngCounter)
                    ReDim Preserve larrProjectTableObjIDName(lngCounter)

                    ReDim Preserve larrProjectTableObjIDSchema(lngCounter)
                    ReDim Preserve larrProjectTableObjIDType(lngCounter)
                    ReDim Preserve larrProjectTableObjIDID(lngCounter)

                    larrProjectTableObjIDDatabases(lngCounter) = DataReader(0).ToString()
                    larrProjectTableObjIDID(lngCounter) = DataReader(1).ToString()

                    larrProjectTableObjIDType(lngCounter) = DataReader(2).ToString()
                    larrProjectTableObjIDSchema(lngCounter) = DataReader(3).ToString()
                    larrProjectTableObjIDName(lngCounter) = DataReader(4).ToString()

                    lngCounter = lngCounter + 1
                Loop
            End If
            If DataReader.IsClosed = False Then DataReader.Close()

            Dim lboolSelected As Boolean
            ' Each discovered object goes to one grid at most. It counts as selected only when a
            ' saved row matches both its object ID and its database, because an ID alone can
            ' repeat across databases.
            For lngCounter = 0 To UBound(larrDBTableObjectID)
                lboolSelected = False

                ' If the saved selection returned no rows, slot 0 is still empty and every object
                ' falls through to the available grid.
                If larrProjectTableObjIDID(0) = "" Then
                    ' no records to update
                Else
                    For lngCounter2 = 0 To UBound(larrProjectTableObjIDID)
                        If (larrProjectTableObjIDID(lngCounter2) = larrDBTableObjectID(lngCounter) And larrProjectTableObjIDDatabases(lngCounter2) = larrProjectDatabases(lngCounter)) Then
                            'add this string to selected grid
                            lboolSelected = True
                            ' Identity columns in the selected grid come from the saved row, but
                            ' the count and update time come from the properties arrays at the
                            ' discovered object's index, lngCounter.
                            If larrProjectTableObjIDType(lngCounter2) = "View" And FrmSearchDefinition.chkIncludeViews.Checked = True Then grdSelected.Rows.Add(larrProjectTableObjIDID(lngCounter2), larrProjectTableObjIDDatabases(lngCounter2), larrProjectTableObjIDType(lngCounter2), larrProjectTableObjIDSchema(lngCounter2), larrProjectTableObjIDName(lngCounter2), larrProjectTableTotalRowsText(lngCounter), larrProjectTableLastTimeUpdated(lngCounter))
                            If larrProjectTableObjIDType(lngCounter2) = "Table" And FrmSearchDefinition.chkIncludeTables.Checked = True Then
                                ' With views shown, table rows use the text count so column 5
                                ' holds strings for both types. With tables only, it holds Long
                                ' values, which compare numerically when sorted (9 before 10),
                                ' whereas text puts "10" before "9".
                                If FrmSearchDefinition.chkIncludeViews.Checked = True Then
                                    grdSelected.Rows.Add(larrProjectTableObjIDID(lngCounter2), larrProjectTableObjIDDatabases(lngCounter2), larrProjectTableObjIDType(lngCounter2), larrProjectTableObjIDSchema(lngCounter2), larrProjectTableObjIDName(lngCounter2), larrProjectTableTotalRowsText(lngCounter), larrProjectTableLastTimeUpdated(lngCounter))
                                Else
                                    grdSelected.Rows.Add(larrProjectTableObjIDID(lngCounter2), larrProjectTableObjIDDatabases(lngCounter2), larrProjectTableObjIDType(lngCounter2), larrProjectTableObjIDSchema(lngCounter2), larrProjectTableObjIDName(lngCounter2), larrProjectTableTotalRows(lngCounter), larrProjectTableLastTimeUpdated(lngCounter))
                                End If
                            End If
                            ' Only the first matching saved row is used, so a duplicate saved
                            ' entry never adds a second grid row.
                            Exit For
                        End If
                    Next
                End If
                ' An object whose type checkbox is cleared is added to neither grid, whether or
                ' not it was saved as selected.
                If lboolSelected = False Then
                    'add string to available grid
                    If larrDBTableType(lngCounter) = "View" And FrmSearchDefinition.chkIncludeViews.Checked = True Then grdAvailable.Rows.Add(larrDBTableObjectID(lngCounter), larrProjectDatabases(lngCounter), larrDBTableType(lngCounter), larrDBTableSchema(lngCounter), larrDBTableName(lngCounter), larrProjectTableTotalRowsText(lngCounter), larrProjectTableLastTimeUpdated(lngCounter))
                    If larrDBTableType(lngCounter) = "Table" And FrmSearchDefinition.chkIncludeTables.Checked = True Then
                        If FrmSearchDefinition.chkIncludeViews.Checked = True Then
                            grdAvailable.Rows.Add(larrDBTableObjectID(lngCounter), larrProjectDatabases(lngCounter), larrDBTableType(lngCounter), larrDBTableSchema(lngCounter), larrDBTableName(lngCounter), larrProjectTableTotalRowsText(lngCounter), larrProjectTableLastTimeUpdated(lngCounter))
                        Else
                            grdAvailable.Rows.Add(larrDBTableObjectID(lngCounter), larrProjectDatabases(lngCounter), larrDBTableType(lngCounter), larrDBTableSchema(lngCounter), larrDBTableName(lngCounter), larrProjectTableTotalRows(lngCounter), larrProjectTableLastTimeUpdated(lngCounter))
                        End If
                    End If
                End If
            Next
            grdAvailable.Visible = True
            grdSelected.Visible = True

            ' Layout runs after the fill so the count labels show the loaded totals and the
            ' columns fit their contents.
            ResizeControls()
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            ' The last query text is logged along with the form name, which identifies the query
            ' that was running when the error occurred.
            gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = Cursors.Default
            ' The Finally block also closes a reader left open by an exception in the middle of a
            ' read loop.
            If DataReader IsNot Nothing AndAlso DataReader.IsClosed = False Then DataReader.Close()

        End Try
    End Sub

    Private Sub btnAddSingle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddSingle.Click
        Dim lintCounter As Integer
        Try

            If grdAvailable.SelectedRows.Count > 0 Then


                ' All selected rows are copied first and removed in a separate pass, so
                ' SelectedRows is not changed while it is being indexed.
                For lintCounter = 0 To grdAvailable.SelectedRows.Count - 1
                    ' All seven cells are copied in column order, including the hidden ObjectID.
                    grdSelected.Rows.Add(grdAvailable.SelectedRows(lintCounter).Cells(0).Value, grdAvailable.SelectedRows(lintCounter).Cells(1).Value, grdAvailable.SelectedRows(lintCounter).Cells(2).Value, grdAvailable.SelectedRows(lintCounter).Cells(3).Value, grdAvailable.SelectedRows(lintCounter).Cells(4).Value, grdAvailable.SelectedRows(lintCounter).Cells(5).Value, grdAvailable.SelectedRows(lintCounter).Cells(6).Value)
                    ' The change flag is set only when at least one row is moved, and nothing in
                    ' this file sets it back to False after load.
                    lboolSomethingOnFormChanged = True
                Next
                Dim row As DataGridViewRow


                For Each row In grdAvailable.SelectedRows
                    grdAvailable.Rows.Remove(row)
                Next
            End If
            ResizeControls()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim lintCounter As Integer
        Try


            If grdSelected.SelectedRows.Count > 0 Then
                ' This mirrors btnAddSingle_Click in the opposite direction: copy every selected
                ' row to the available grid, then remove them from the selected grid.
                For lintCounter = 0 To grdSelected.SelectedRows.Count - 1

                    grdAvailable.Rows.Add(grdSelected.SelectedRows(lintCounter).Cells(0).Value, grdSelected.SelectedRows(lintCounter).Cells(1).Value, grdSelected.SelectedRows(lintCounter).Cells(2).Value, grdSelected.SelectedRows(lintCounter).Cells(3).Value, grdSelected.SelectedRows(lintCounter).Cells(4).Value, grdSelected.SelectedRows(lintCounter).Cells(5).Value, grdSelected.SelectedRows(lintCounter).Cells(6).Value)
                    lboolSomethingOnFormChanged = True
                Next
                Dim lrow As DataGridViewRow
                For Each lrow In grdSelected.SelectedRows
                    grdSelected.Rows.Remove(lrow)
                Next
            End If

            ResizeControls()
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    Private Sub btnAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAll.Click
        Dim lngCounter As Integer
        Try

            ' Every row is copied by index and the source is then cleared in one call, so no
            ' per-row removal is needed.
            For lngCounter = 0 To grdAvailable.Rows.Count - 1

                grdSelected.Rows.Add(grdAvailable.Rows(lngCounter).Cells(0).Value, grdAvailable.Rows(lngCounter).Cells(1).Value, grdAvailable.Rows(lngCounter).Cells(2).Value, grdAvailable.Rows(lngCounter).Cells(3).Value, grdAvailable.Rows(lngCounter).Cells(4).Value, grdAvailable.Rows(lngCounter).Cells(5).Value, grdAvailable.Rows(lngCounter).Cells(6).Value)
                lboolSomethingOnFormChanged = True
            Next
            grdAvailable.Rows.Clear()
            ResizeControls()
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

    Private Sub btnRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click
        Dim lngCounter As Integer
        Try

            ' This mirrors btnAddAll_Click, moving every selected row back to the available grid.
            For lngCounter = 0 To grdSelected.Rows.Count - 1

                grdAvailable.Rows.Add(grdSelected.Rows(lngCounter).Cells(0).Value, grdSelected.Rows(lngCounter).Cells(1).Value, grdSelected.Rows(lngCounter).Cells(2).Value, grdSelected.Rows(lngCounter).Cells(3).Value, grdSelected.Rows(lngCounter).Cells(4).Value, grdSelected.Rows(lngCounter).Cells(5).Value, grdSelected.Rows(lngCounter).Cells(6).Value)
                lboolSomethingOnFormChanged = True
            Next
            grdSelected.Rows.Clear()
            ResizeControls()
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

    Private Sub grdSelected_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdSelected.DoubleClick
        ' A double-click reuses the button handler through PerformClick, so it moves the current
        ' selection with the same flag and layout handling.
        btnRemove.PerformClick()
    End Sub

    Private Sub grdAvailable_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdAvailable.DoubleClick
        btnAddSingle.PerformClick()
    End Sub

    Private Sub ResizeControls()

        Try

            ' Width is laid out only when the form is wider than 130 pixels. Height is handled
            ' separately below.
            If Me.Width - 30 > 100 Then
                ' Each grid gets half of the width left after reserving 185 pixels for the button
                ' column and margins. For a width of 1000 that is (1000 - 185) / 2 = 407.5, which
                ' the implicit conversion rounds to 408.
                Me.grdAvailable.Width = ((Me.Width - 125 - 60) / 2)
                Me.grdSelected.Width = ((Me.Width - 125 - 60) / 2)
                ' The buttons sit 20 pixels right of the available grid and stack down from its
                ' top with 10-pixel gaps.
                Me.btnAddSingle.Left = grdAvailable.Left + grdAvailable.Width + 20
                Me.btnAddAll.Left = btnAddSingle.Left
                Me.btnRemove.Left = btnAddSingle.Left
                Me.btnRemoveAll.Left = btnAddSingle.Left

                Me.btnAddSingle.Top = grdAvailable.Top
                Me.btnAddAll.Top = btnAddSingle.Top + btnAddSingle.Height + 10
                Me.btnRemove.Top = btnAddAll.Top + btnAddAll.Height + 10
                Me.btnRemoveAll.Top = btnRemove.Top + btnRemove.Height + 10

                ' The selected grid starts 20 pixels past the buttons, giving grid, gap, buttons,
                ' gap, grid across the form.
                Me.grdSelected.Left = btnAddSingle.Left + btnAddSingle.Width + 20

                Me.lblAvailableCount.AutoSize = True
                ' The count is converted to text implicitly. AutoSize then sets the label width so
                ' the caption label next to it starts right after the number.
                Me.lblAvailableCount.Text = Me.grdAvailable.Rows.Count
                Me.lblAvailableCount.Left = grdAvailable.Left

                Me.lblAvailable.Left = lblAvailableCount.Left + lblAvailableCount.Width

                Me.lblSelectedCount.AutoSize = True
                Me.lblSelectedCount.Text = Me.grdSelected.Rows.Count
                Me.lblSelectedCount.Left = grdSelected.Left

                Me.lblSelected.Left = lblSelectedCount.Left + lblSelectedCount.Width

                ' AllCells measures every cell in every row, so the cost of each call grows with
                ' the number of rows.
                Me.grdAvailable.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
                Me.grdSelected.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
            End If

            If Me.Height - 30 > 100 Then
                ' The grids are kept 150 pixels shorter than the form, so a height of 600 gives
                ' grids of 450.
                Me.grdAvailable.Height = Me.Height - 150
                Me.grdSelected.Height = Me.grdAvailable.Height
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

    Private Sub frmSelectTables_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' This also fires when Load sets the saved Width and Height, before the grids have columns
        ' or rows, so the layout there works on empty grids.
        ResizeControls()

    End Sub
End Class
