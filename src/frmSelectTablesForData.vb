' Lets the user split a list of found tables and views between two grids, an available grid and a
' selected grid, and then opens frmShowMatchingRecords for the selected set. On load it restores
' the saved window size, gives both grids the same 13-column layout, and copies every row from
' frmSearchSummary.grdFound into the selected grid. Rows move between the grids cell by cell, and
' each move ends with ResizeControls, which lays out the controls and refreshes the count labels.
' A TOP row limit is read from the repository by LoadTop. It is written back by SaveTop only when
' numTOP loses focus holding a value different from the last one loaded. Window size and the
' close-all request are shared with other forms through global variables.
Option Explicit On
Imports System.Data.SqlClient

Public Class frmSelectTablesForData
    ''' <summary>
    ''' Text of the TOP value last read by LoadTop. numTOP_LostFocus compares the control against it
    ''' to decide whether a save is needed, and it is a String despite its prefix.
    ''' </summary>
    Dim lngTop As String
    ''' <summary>
    ''' Shared by SaveTop and LoadTop and passed to gLogError on failure. Because SaveTop ends by
    ''' calling LoadTop, after a save it holds the GetTOP query, not the SetTOP one.
    ''' </summary>
    Dim QueryString As String
    ''' <summary>
    ''' Used only inside LoadTop, which closes it before returning on the normal path.
    ''' </summary>
    Dim DataReader As SqlDataReader
    Dim intResponse As Integer
    Dim intValidTopValue As Integer

    ''' <summary>
    ''' Opens the matching-records dialog only when the selected grid has at least one row.
    ''' Disposing the default instance first means the next reference to frmShowMatchingRecords
    ''' builds a new form. After the modal dialog returns, this form also closes if something set
    ''' gboolCloseSearchForms during the dialog.
    ''' </summary>
    Private Sub ShowData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowData.Click
        Try
            If grdFoundSelected.Rows.Count > 0 Then
                ' Close previous form
                frmShowMatchingRecords.Dispose()

                ' Show the show matching record form
                frmShowMatchingRecords.ShowDialog()

                ' Close this form
                If gboolCloseSearchForms = True Then Me.Close()
            Else
                MsgBox("Please select one or more tables/views.", MsgBoxStyle.Information, "Invalid selection")
            End If
        Catch ex As Exception
            ' Every handler in this form reports through Err.Description and logs with the form
            ' name. Only the query methods pass their query text to gLogError.
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Set the form DialogResult value.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        ' Close the form.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Moves the highlighted rows from the available grid to the selected grid. Copying by cell
    ''' index 0 to 12 works only because Load gives both grids the same 13 columns in the same
    ''' order.
    ''' </summary>
    Private Sub btnAddSingle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddSingle.Click
        Dim lngIndex As Integer
        Dim theRow As DataGridViewRow

        Try
            If grdFoundAvailable.SelectedRows.Count > 0 Then
                ' All selected rows are copied before any is removed, so the copy loop indexes a
                ' selection that has not yet changed.
                For lngIndex = 0 To grdFoundAvailable.SelectedRows.Count - 1
                    grdFoundSelected.Rows.Add(New Object() {grdFoundAvailable.SelectedRows(lngIndex).Cells(0).Value, _
                                                         grdFoundAvailable.SelectedRows(lngIndex).Cells(1).Value, _
                                                         grdFoundAvailable.SelectedRows(lngIndex).Cells(2).Value, _
                                                         grdFoundAvailable.SelectedRows(lngIndex).Cells(3).Value, _
                                                         grdFoundAvailable.SelectedRows(lngIndex).Cells(4).Value, _
                                                         grdFoundAvailable.SelectedRows(lngIndex).Cells(5).Value, _
                                                         grdFoundAvailable.SelectedRows(lngIndex).Cells(6).Value, _
                                                         grdFoundAvailable.SelectedRows(lngIndex).Cells(7).Value, _
                                                         grdFoundAvailable.SelectedRows(lngIndex).Cells(8).Value, _
                                                         grdFoundAvailable.SelectedRows(lngIndex).Cells(9).Value, _
                                                         grdFoundAvailable.SelectedRows(lngIndex).Cells(10).Value, _
                                                         grdFoundAvailable.SelectedRows(lngIndex).Cells(11).Value, _
                                                         grdFoundAvailable.SelectedRows(lngIndex).Cells(12).Value})
                Next lngIndex
                ' Removal runs as a second pass, after every copy has been made from the available
                ' grid.
                For Each theRow In grdFoundAvailable.SelectedRows
                    grdFoundAvailable.Rows.Remove(theRow)
                Next theRow
            End If

            ' Resize and position controls
            ResizeControls()
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Moves every available row to the selected grid. The loop bound is fixed when the loop
    ''' starts, and nothing is removed until the loop ends, so each index stays valid.
    ''' </summary>
    Private Sub btnAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAll.Click
        Dim lngIndex As Integer

        Try
            For lngIndex = 0 To grdFoundAvailable.Rows.Count - 1
                grdFoundSelected.Rows.Add(New Object() {grdFoundAvailable.Rows(lngIndex).Cells(0).Value, _
                                                     grdFoundAvailable.Rows(lngIndex).Cells(1).Value, _
                                                     grdFoundAvailable.Rows(lngIndex).Cells(2).Value, _
                                                     grdFoundAvailable.Rows(lngIndex).Cells(3).Value, _
                                                     grdFoundAvailable.Rows(lngIndex).Cells(4).Value, _
                                                     grdFoundAvailable.Rows(lngIndex).Cells(5).Value, _
                                                     grdFoundAvailable.Rows(lngIndex).Cells(6).Value, _
                                                     grdFoundAvailable.Rows(lngIndex).Cells(7).Value, _
                                                     grdFoundAvailable.Rows(lngIndex).Cells(8).Value, _
                                                     grdFoundAvailable.Rows(lngIndex).Cells(9).Value, _
                                                     grdFoundAvailable.Rows(lngIndex).Cells(10).Value, _
                                                     grdFoundAvailable.Rows(lngIndex).Cells(11).Value, _
                                                     grdFoundAvailable.Rows(lngIndex).Cells(12).Value})
            Next lngIndex
            ' Clearing happens only after all rows are copied. An error part-way leaves the copied
            ' rows in both grids, because the Catch does not roll back.
            grdFoundAvailable.Rows.Clear()

            ' Resize and position controls
            ResizeControls()
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' Mirror of btnAddSingle_Click in the other direction: the highlighted selected rows are
    ''' copied to the available grid first, then removed from the selected grid.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim lngIndex As Integer
        Dim theRow As DataGridViewRow

        Try
            If grdFoundSelected.SelectedRows.Count > 0 Then
                For lngIndex = 0 To grdFoundSelected.SelectedRows.Count - 1
                    grdFoundAvailable.Rows.Add(New Object() {grdFoundSelected.SelectedRows(lngIndex).Cells(0).Value, _
                                                          grdFoundSelected.SelectedRows(lngIndex).Cells(1).Value, _
                                                          grdFoundSelected.SelectedRows(lngIndex).Cells(2).Value, _
                                                          grdFoundSelected.SelectedRows(lngIndex).Cells(3).Value, _
                                                          grdFoundSelected.SelectedRows(lngIndex).Cells(4).Value, _
                                                          grdFoundSelected.SelectedRows(lngIndex).Cells(5).Value, _
                                                          grdFoundSelected.SelectedRows(lngIndex).Cells(6).Value, _
                                                          grdFoundSelected.SelectedRows(lngIndex).Cells(7).Value, _
                                                          grdFoundSelected.SelectedRows(lngIndex).Cells(8).Value, _
                                                          grdFoundSelected.SelectedRows(lngIndex).Cells(9).Value, _
                                                          grdFoundSelected.SelectedRows(lngIndex).Cells(10).Value, _
                                                          grdFoundSelected.SelectedRows(lngIndex).Cells(11).Value, _
                                                          grdFoundSelected.SelectedRows(lngIndex).Cells(12).Value})
                Next lngIndex
                ' The second pass removes the moved rows from the selected grid only after all of
                ' them are copied.
                For Each theRow In grdFoundSelected.SelectedRows
                    grdFoundSelected.Rows.Remove(theRow)
                Next theRow
            End If

            ' Resize and position controls
            ResizeControls()
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' Mirror of btnAddAll_Click: every selected row is copied to the available grid, then the
    ''' selected grid is cleared.
    ''' </summary>
    Private Sub btnRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click
        Dim lngIndex As Integer

        Try
            For lngIndex = 0 To grdFoundSelected.Rows.Count - 1
                grdFoundAvailable.Rows.Add(New Object() {grdFoundSelected.Rows(lngIndex).Cells(0).Value, _
                                                     grdFoundSelected.Rows(lngIndex).Cells(1).Value, _
                                                     grdFoundSelected.Rows(lngIndex).Cells(2).Value, _
                                                     grdFoundSelected.Rows(lngIndex).Cells(3).Value, _
                                                     grdFoundSelected.Rows(lngIndex).Cells(4).Value, _
                                                     grdFoundSelected.Rows(lngIndex).Cells(5).Value, _
                                                     grdFoundSelected.Rows(lngIndex).Cells(6).Value, _
                                                     grdFoundSelected.Rows(lngIndex).Cells(7).Value, _
                                                     grdFoundSelected.Rows(lngIndex).Cells(8).Value, _
                                                     grdFoundSelected.Rows(lngIndex).Cells(9).Value, _
                                                     grdFoundSelected.Rows(lngIndex).Cells(10).Value, _
                                                     grdFoundSelected.Rows(lngIndex).Cells(11).Value, _
                                                     grdFoundSelected.Rows(lngIndex).Cells(12).Value})
            Next lngIndex
            grdFoundSelected.Rows.Clear()

            ' Resize and position controls
            ResizeControls()
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Saves the window state for the next opening, which Load reads back. A minimized window
    ''' changes nothing, so the last normal size or maximized flag is kept.
    ''' </summary>
    Private Sub frmSelectTablesForData_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' If the form is maximized
        If Me.WindowState = FormWindowState.Maximized Then
            ' Only the flag is recorded when maximized. The stored width and height stay at their
            ' last normal values, so a later un-maximized opening still has a sensible size.
            gboolPreviousWindowMaximized = True
        ElseIf Me.WindowState = FormWindowState.Normal Then
            ' Save the form's dimensions for restore when the form is reopened
            gboolPreviousWindowMaximized = False
            glngPreviousWindowHeight = Me.Height
            glngPreviousWindowWidth = Me.Width
        End If

    End Sub

    ''' <summary>
    ''' Order matters here. The grids must get their 13 columns before rows are added, both are
    ''' cleared so a reopened form starts empty, and LoadTop fills numTOP before ResizeControls and
    ''' ShowArchive adjust the layout and enabled state.
    ''' </summary>
    Private Sub frmSelectMatchingTables_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lngIndex As Integer

        Try
            ' Maximize the form or restore its previous size
            If gboolPreviousWindowMaximized Then
                ' Outside the maximized case, width and height are applied only when greater than
                ' zero. A zero value means no size was saved, so the designer size is kept.
                Me.WindowState = FormWindowState.Maximized
            Else
                ' Set the width and height of the form
                If glngPreviousWindowWidth > 0 Then Me.Width = glngPreviousWindowWidth
                ' Setting Width or Height here raises SizeChanged, which runs ResizeControls
                ' before the grids have columns. It is run again near the end of Load.
                If glngPreviousWindowHeight > 0 Then Me.Height = glngPreviousWindowHeight
            End If

            ' Initialize the Selected data grid
            With grdFoundSelected
                ' Initialize the data grid
                .ColumnCount = 13

                ' Set column names
                .Columns(0).Name = "ObjectID"
                ' Column order is a contract. The copy loops use indexes 0 to 12, the sort uses
                ' index 5, and frmSearchSummary.grdFound must supply values in the same order.
                .Columns(1).Name = "Type"
                .Columns(2).Name = "Database"
                .Columns(3).Name = "Schema (Owner)"
                .Columns(4).Name = "Table/View"
                .Columns(5).Name = "Total Rows In Table"
                .Columns(6).Name = "Rows Found"
                .Columns(7).Name = "SearchTextInd"
                .Columns(8).Name = "SearchNumericRangeInd"
                .Columns(9).Name = "SearchDateRangeInd"
                .Columns(10).Name = "CheckExistDuration"
                .Columns(11).Name = "GetRowCountsDuration"
                .Columns(12).Name = "GetDataDuration"
                ' Only Database, Schema, Table/View, Total Rows and Rows Found are shown. The
                ' hidden columns still travel with each row as it moves between grids.
                .Columns(0).Visible = False
                .Columns(1).Visible = False
                .Columns(7).Visible = False
                .Columns(8).Visible = False
                .Columns(9).Visible = False
                .Columns(10).Visible = False
                .Columns(11).Visible = False
                .Columns(12).Visible = False

                ' Set column widths
                .Columns(0).Width = 5
                ' Hidden columns get a tiny width. Column 1 is widened later if the search summary
                ' shows its Type column.
                .Columns(1).Width = 5
                .Columns(7).Width = 5
                .Columns(8).Width = 5
                .Columns(9).Width = 5
                .Columns(10).Width = 5
                .Columns(11).Width = 5
                .Columns(12).Width = 5

                ' Set column selection type
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect

                ' Set row type
                .MultiSelect = True
            End With

            ' Initialize the Available data grid
            With grdFoundAvailable
                ' Initialize the data grid
                .ColumnCount = 13

                ' Set column names
                .Columns(0).Name = "ObjectID"
                ' The available grid gets an identical layout so rows can be copied cell by cell
                ' in either direction.
                .Columns(1).Name = "Type"
                .Columns(2).Name = "Database"
                .Columns(3).Name = "Schema (Owner)"
                .Columns(4).Name = "Table/View"
                .Columns(5).Name = "Total Rows In Table"
                .Columns(6).Name = "Rows Found"
                .Columns(7).Name = "SearchTextInd"
                .Columns(8).Name = "SearchNumericRangeInd"
                .Columns(9).Name = "SearchDateRangeInd"
                .Columns(10).Name = "CheckExistDuration"
                .Columns(11).Name = "GetRowCountsDuration"
                .Columns(12).Name = "GetDataDuration"
                ' Visibility matches the selected grid, except that column 1 is not later synced
                ' with the search summary here.
                .Columns(0).Visible = False
                .Columns(1).Visible = False
                .Columns(7).Visible = False
                .Columns(8).Visible = False
                .Columns(9).Visible = False
                .Columns(10).Visible = False
                .Columns(11).Visible = False
                .Columns(12).Visible = False

                ' Set column widths
                .Columns(0).Width = 5
                .Columns(1).Width = 5
                .Columns(7).Width = 5
                .Columns(8).Width = 5
                .Columns(9).Width = 5
                .Columns(10).Width = 5
                .Columns(11).Width = 5
                .Columns(12).Width = 5

                ' Set column selection type
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect

                ' Set row type
                .MultiSelect = True
            End With
            ' Both grids are cleared because the form may be a reused default instance. The
            ' available grid starts empty and only fills when the user removes rows.
            grdFoundSelected.Rows.Clear()
            grdFoundAvailable.Rows.Clear()

            ' Get the value for the "top" operator(optimizer hint)
            LoadTop()

            ' Add all rows from the search summary form to the selected grid
            For lngIndex = 0 To frmSearchSummary.grdFound.Rows.Count - 1
                ' Every row found by the search summary starts out selected. That grid must have
                ' at least 13 columns or this throws and the Catch reports it.
                grdFoundSelected.Rows.Add(New Object() {frmSearchSummary.grdFound.Rows(lngIndex).Cells(0).Value, _
                                                        frmSearchSummary.grdFound.Rows(lngIndex).Cells(1).Value, _
                                                        frmSearchSummary.grdFound.Rows(lngIndex).Cells(2).Value, _
                                                        frmSearchSummary.grdFound.Rows(lngIndex).Cells(3).Value, _
                                                        frmSearchSummary.grdFound.Rows(lngIndex).Cells(4).Value, _
                                                        frmSearchSummary.grdFound.Rows(lngIndex).Cells(5).Value, _
                                                        frmSearchSummary.grdFound.Rows(lngIndex).Cells(6).Value, _
                                                        frmSearchSummary.grdFound.Rows(lngIndex).Cells(7).Value, _
                                                        frmSearchSummary.grdFound.Rows(lngIndex).Cells(8).Value, _
                                                        frmSearchSummary.grdFound.Rows(lngIndex).Cells(9).Value, _
                                                        frmSearchSummary.grdFound.Rows(lngIndex).Cells(10).Value, _
                                                        frmSearchSummary.grdFound.Rows(lngIndex).Cells(11).Value, _
                                                        frmSearchSummary.grdFound.Rows(lngIndex).Cells(12).Value})
            Next lngIndex

            ' Set the type colun visibility
            grdFoundSelected.Columns(1).Visible = frmSearchSummary.grdFound.Columns(1).Visible

            ' Set the type column width
            grdFoundSelected.Columns(1).Width = 0.15 * grdFoundSelected.Width - 1

            ' Sort the data
            grdFoundSelected.Sort(grdFoundSelected.Columns(5), System.ComponentModel.ListSortDirection.Ascending)
            ' Both grids are sorted ascending by column 5, Total Rows In Table. At load the
            ' available grid is still empty, so only the selected grid's order changes visibly.
            grdFoundAvailable.Sort(grdFoundAvailable.Columns(5), System.ComponentModel.ListSortDirection.Ascending)

            ' Resize and position controls
            ResizeControls()

            ' Enable/disable controls based on archive database mode
            ShowArchive()
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Persists numTOP as the project's TOP setting by filling a SQL template resource with SetTOP,
    ''' the project id and the value, then executing it. It then reloads the value so lngTop and
    ''' numTOP match what was stored. For example, numTOP = 500 puts N'500' into the first setting
    ''' placeholder and NULL into the other three.
    ''' </summary>
    Private Sub SaveTop()
        Dim strTop As String

        Try
            ' Show the hourglass cursor
            Me.Cursor = Cursors.WaitCursor

            ' Set the TOP value
            strTop = CStr(numTOP.Value)

            ' Set the query string to save the "top" number of rows
            If gstrRepositoryDatabaseName = "tempdb" Then
                ' The tempdb repository uses a different template resource. Both templates take
                ' the same placeholders, so the remaining replacements are shared.
                QueryString = Replace(My.Resources.ProjectConfigurationMaintTempdb, "<<QUERYTYPE>>", "N'SetTOP'")
            Else
                QueryString = Replace(My.Resources.ProjectConfigurationMaint, "<<QUERYTYPE>>", "N'SetTOP'")
            End If
            QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)
            ' Single quotes are doubled inside the N'...' literal. A numeric value has none, but
            ' the value still stays a valid string literal.
            QueryString = Replace(QueryString, "<<SETTINGVALUE1>>", "N'" & Replace(strTop, "'", "''") & "'")
            QueryString = Replace(QueryString, "<<SETTINGVALUE2>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGDATEVALUE1>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGDATEVALUE2>>", "NULL")

            ' Save the TOP
            gboolError = gExecuteQueryAndReturnNothing(SQLQueryType.Action, _
                                                      QueryString, _
                                                      60)

            ' Reload the TOP
            LoadTop()
        Catch ex As Exception
            ' On failure the Finally block still restores the cursor, and the reload is skipped,
            ' so lngTop keeps its old value.
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        Finally
            ' Show the default cursor
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Reads the TOP setting with the same template as SaveTop, with GetTOP and every setting value
    ''' NULL. The first column of the result goes into lngTop and then into numTOP. Setting
    ''' numTOP.Value from code does not fire LostFocus, so loading does not trigger a save.
    ''' </summary>
    Private Sub LoadTop()
        Try
            ' Show the hourglass cursor
            Me.Cursor = Cursors.WaitCursor
            ' The template choice mirrors SaveTop, so the setting is read from the same place it
            ' is written.
            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.ProjectConfigurationMaintTempdb, _
                                   "<<QUERYTYPE>>", _
                                   "N'GetTOP'")
            Else
                QueryString = Replace(My.Resources.ProjectConfigurationMaint, _
                                      "<<QUERYTYPE>>", _
                                      "N'GetTOP'")
            End If
            QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)
            QueryString = Replace(QueryString, "<<SETTINGVALUE1>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGVALUE2>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGDATEVALUE1>>", "NULL")
            QueryString = Replace(QueryString, "<<SETTINGDATEVALUE2>>", "NULL")
            ' Passing the open repository connection and a 60 timeout, like the save, lets this
            ' share the repository session.
            DataReader = gExecuteQueryAndReturnDataReader(SQLQueryType.Action, _
                                                        QueryString, _
                                                        gconnRepository, _
                                                        False, _
                                                        60)
            ' When several rows come back, each one overwrites lngTop, so the last row wins. With
            ' no rows lngTop keeps its previous value.
            If DataReader.HasRows Then
                Do While DataReader.Read()

                    ' Get the TOP values
                    lngTop = DataReader(0).ToString

                Loop
            End If
            ' Close the data reader object
            If Not DataReader.IsClosed Then DataReader.Close()

            ' Populate the top numeric control
            numTOP.Value = CDec(lngTop)
        Catch ex As Exception
            ' A value outside numTOP's Minimum to Maximum range makes the Value assignment throw.
            ' It ends up here with the query text logged.
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        Finally
            ' Show the default cursor
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Double-click reuses the Add button's handler, so the selection rules and error handling are
    ''' the same.
    ''' </summary>
    Private Sub grdFoundAvailable_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdFoundAvailable.DoubleClick
        btnAddSingle.PerformClick()
    End Sub

    ''' <summary>
    ''' Double-click reuses the Remove button's handler in the same way.
    ''' </summary>
    Private Sub grdFoundSelected_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdFoundSelected.DoubleClick
        btnRemove.PerformClick()
    End Sub

    ''' <summary>
    ''' Applies archive-mode rules. The TOP controls are disabled, and Show Data is enabled only
    ''' when gstrShowArchivedGetData is "1". Outside archive mode nothing is changed, and the
    ''' controls keep their designer state.
    ''' </summary>
    Private Sub ShowArchive()

        If gboolInArchiveMode Then
            ' Disable top controls
            lblTop1.Enabled = False
            lblTop2.Enabled = False
            numTOP.Enabled = False

            ' Enable/disable the get data button
            If gstrShowArchivedGetData = "1" Then
                btnShowData.Enabled = True
            Else
                btnShowData.Enabled = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Whole-number the entry, then save only on a real change. For example, with lngTop "100",
    ''' typing 250.4 gives Convert.ToInt64 = 250, which differs from 100, so SaveTop runs.
    ''' Convert.ToInt64 on a Decimal rounds halves to even, so 2.5 becomes 2.
    ''' </summary>
    Private Sub numTOP_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles numTOP.LostFocus
        Try
            If IsNumeric(numTOP.Value) Then
                ' Convert the value to an integer so it does not display decimals
                numTOP.Value = Convert.ToInt64(numTOP.Value)

                ' If the old value is not equal to the new value
                If CDbl(lngTop) <> Convert.ToDouble(numTOP.Value) Then
                    ' SaveTop reloads lngTop, so leaving the control again without edits compares
                    ' equal and does not save twice.
                    SaveTop()
                End If
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Lays out the form from its current size and refreshes the row-count labels. Horizontal
    ''' layout runs only when Width is above 130 and vertical layout only when Height is above 130,
    ''' which avoids negative sizes in a tiny window.
    ''' </summary>
    Private Sub ResizeControls()
        Try
            ' Each grid gets half of the width left after a 185-pixel allowance. For Width 1000
            ' that is (1000 - 185) / 2 = 407.5, and assigning to the integer Width rounds it to
            ' 408.
            If Me.Width - 30 > 100 Then
                ' Set the width of the datagrids
                grdFoundAvailable.Width = (Me.Width - 125 - 60) / 2
                grdFoundSelected.Width = (Me.Width - 125 - 60) / 2

                ' Position the add and remove buttons
                btnAddSingle.Left = grdFoundAvailable.Left + grdFoundAvailable.Width + 20
                ' All four move buttons share one left edge, 20 pixels right of the available
                ' grid, and stack downward from its top with 10-pixel gaps.
                btnAddAll.Left = btnAddSingle.Left
                btnRemove.Left = btnAddSingle.Left
                btnRemoveAll.Left = btnAddSingle.Left

                ' Position the add and remove buttons
                btnAddSingle.Top = grdFoundAvailable.Top
                ' Each button's Top depends on the one above, so this order of assignments must be
                ' kept.
                btnAddAll.Top = btnAddSingle.Top + btnAddSingle.Height + 10
                btnRemove.Top = btnAddAll.Top + btnAddAll.Height + 10
                btnRemoveAll.Top = btnRemove.Top + btnRemove.Height + 10

                ' Set the position of the top value(this data control is below the left grid)
                numTOP.Left = lblTop1.Left + lblTop1.Width + 10

                ' Position the selected data grid
                grdFoundSelected.Left = btnAddSingle.Left + btnAddSingle.Width + 20

                ' Set the grid count labels and their positions
                lblAvailableCount.AutoSize = True
                ' AutoSize is set before the text changes, so the label's Width already fits the
                ' new count when the "found" label is placed right after it.
                lblAvailableCount.Text = grdFoundAvailable.Rows.Count
                lblAvailableCount.Left = grdFoundAvailable.Left
                lblAvailableFound.Left = lblAvailableCount.Left + lblAvailableCount.Width
                lblSelectedCount.AutoSize = True
                lblSelectedCount.Text = grdFoundSelected.Rows.Count
                lblSelectedCount.Left = grdFoundSelected.Left
                lblSelectedFound.Left = lblSelectedCount.Left + lblSelectedCount.Width

                ' Set the height and width of the grid columns
                grdFoundAvailable.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
                ' Columns are fitted to all cell contents, so this cost grows with the number of
                ' rows on every move and resize.
                grdFoundSelected.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
            End If

            ' Grids fill the height minus 150. For Height 600 they become 450 tall, and the TOP
            ' label sits 20 pixels below them with its second label 10 pixels further down.
            If Me.Height - 30 > 100 Then
                ' Resize the grid height
                grdFoundAvailable.Height = Me.Height - 150
                grdFoundSelected.Height = grdFoundAvailable.Height

                ' Position the top value(this data control is below the left grid)
                lblTop1.Top = grdFoundAvailable.Top + grdFoundAvailable.Height + 10 + 10
                numTOP.Top = lblTop1.Top
                lblTop2.Top = lblTop1.Top + lblTop1.Height + 10
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the layout in step with every size change, including ones made by Load when it
    ''' restores the saved size.
    ''' </summary>
    Private Sub frmSelectTablesForData_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ResizeControls()
    End Sub

    ''' <summary>
    ''' Sets the shared flag that search forms check after a dialog returns; ShowData_Click in this
    ''' form is one such check. Then this form closes without setting a DialogResult.
    ''' </summary>
    Private Sub btnCloseAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCloseAll.Click
        ' Tell search pages to close
        gboolCloseSearchForms = True

        ' Close this form
        Me.Close()
    End Sub
End Class
