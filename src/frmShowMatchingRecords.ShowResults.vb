' Polls two asynchronous SQL readers, and turns each finished result into its own read-only grid
' with a bold caption, stacked down Panel1 below the grid placed before it. Each reader returns a
' value column and a matching flag column for every grid column. Flags of "1" highlight a cell and
' count toward per-row and per-column hit totals. After a result is drawn, the slot's wait handle
' and flags are reset so that slot can take the next query, and the vertical layout continues from
' intTableCountQueryJustCompleted. PopulateUniqueIndexes runs a project-specific script once at
' least one grid exists and records that it has run.
Imports System.Data.SqlClient
Imports System.Threading

Partial Public Class frmShowMatchingRecords
    Inherits System.Windows.Forms.Form

    'DataGridView(0) is the Primary Key of everything
    'DataGridView(1) is the rows that matched the Unique Index attributes from the previous database scan (the Primary Key DataGridView subsequently removed those rows that didn't match all keys of a compound Primary key scenario).
    'DataGridView(2+) are the various tables containing data to be reported on (as derived from the frmSelectTablesForData, whose order is honoured)


    Private Sub CheckForResults()
        ' Stays 0 until a case is entered, so an exception raised before either case starts resets
        ' slot 0 in the error handler.
        Dim SQLQueryThread As Integer
        Dim intRowPosition As Integer
        Dim reader0 As SqlDataReader = Nothing
        Dim reader1 As SqlDataReader = Nothing
        Try
            Dim ThreadHandleAvailable As Integer

            ' Waits at most 50 ms and returns the index of a signalled handle, or
            ' WaitHandle.WaitTimeout (258) when neither query has finished, so each call returns
            ' quickly whether or not there is work.
            ThreadHandleAvailable = WaitHandle.WaitAny(waitHandles, 50, False)
            Select Case ThreadHandleAvailable

                ' Slot 0 has finished: its reader is drained into a new grid. The slot is then
                ' freed for reuse.
                Case 0 'First SQL Query

                    SQLQueryThread = 0
                    ' Collects the reader that BeginExecuteReader started on cmdAsync0; any SQL
                    ' error raised by the query surfaces here and goes to the Catch block.
                    reader0 = cmdAsync0.EndExecuteReader(AsyncResult0)
                    If reader0.HasRows Then
                        intDataReaderColumnsCount = reader0.FieldCount
                        If intDataReaderColumnsCount > 0 Then

                            ' The result carries one value column and one flag column for each
                            ' grid column, so the grid gets half the fields. For example, 10
                            ' fields give 5 grid columns: fields 0-4 hold values and fields 5-9
                            ' hold flags. Division with "/" yields a Double that is rounded when
                            ' it is stored in the Integer.
                            intDataGridColumnsCount = intDataReaderColumnsCount / 2
                            intDataGridViewsHighestIndex = intDataGridViewsHighestIndex + 1

                            ' Grid and label are built hidden and only made visible once all rows
                            ' and captions are filled in.
                            DataGridView(intDataGridViewsHighestIndex) = New DataGridView
                            DataGridView(intDataGridViewsHighestIndex).Visible = False
                            DataGridView(intDataGridViewsHighestIndex).Tag = strObjectIDThread0

                            Labels(intDataGridViewsHighestIndex) = New Label
                            Labels(intDataGridViewsHighestIndex).Visible = False

                            Panel1.Controls.Add(DataGridView(intDataGridViewsHighestIndex))
                            Panel1.Controls.Add(Labels(intDataGridViewsHighestIndex))

                            With DataGridView(intDataGridViewsHighestIndex)
                                ' The first grid goes at y=35. Each later grid sits 30 px below
                                ' the bottom of the last grid drawn, for example Top 35 + Height
                                ' 200 + 30 = 265.
                                If intTableCountQueryJustCompleted = -1 Then
                                    .Location = New System.Drawing.Point(1, 35)
                                Else
                                    .Location = New System.Drawing.Point(1, (DataGridView(intTableCountQueryJustCompleted).Top + DataGridView(intTableCountQueryJustCompleted).Height) + 30)
                                End If

                                .Size = New System.Drawing.Size(Me.Panel1.Width - 30, intGridHeight)
                                .MultiSelect = False
                                .SelectionMode = DataGridViewSelectionMode.CellSelect
                                .RowHeadersVisible = False
                                .AllowUserToAddRows = False
                                .AllowUserToDeleteRows = False
                                .ReadOnly = True

                                ' Column 0 and the two starting rows are hidden placeholders. Row
                                ' 0 later receives the per-column hit totals, and column 0 holds
                                ' each row's "n Found" count. The two placeholder rows are also
                                ' why row counts below subtract 2.
                                .ColumnCount = 1
                                .RowCount = 2
                                .Columns(0).DefaultCellStyle.BackColor = Color.Chartreuse
                                .Columns(0).Visible = False

                                .Rows(0).DefaultCellStyle.BackColor = Color.Chartreuse
                                .Rows(0).Visible = False

                                .Rows(1).DefaultCellStyle.BackColor = Color.Chartreuse
                                .Rows(1).Visible = False
                            End With

                            ' Both branches end with intDataGridColumnsCount columns. Column 0
                            ' keeps its hidden placeholder, and columns 1 onward take the reader's
                            ' field names at the same index.
                            If intDataGridColumnsCount > 0 And intDataGridColumnsCount <= 100 Then 'Set a boundary for repeated columns - just a precaution - there wouldn't be that many columns in the group by clause, but you never know and I don't want a barfing app in a space vacuum
                                With DataGridView(intDataGridViewsHighestIndex)
                                    .AutoGenerateColumns = True
                                    .ColumnCount = intDataGridColumnsCount
                                End With
                                For intColumnCounter = 1 To intDataGridColumnsCount - 1
                                    DataGridView(intDataGridViewsHighestIndex).Columns(intColumnCounter).Name = reader0.GetName(intColumnCounter).ToString
                                Next
                            Else
                                ' Column sizing is frozen while the columns are added one at a
                                ' time, then re-enabled afterwards.
                                With DataGridView(intDataGridViewsHighestIndex)
                                    .ColumnCount = 1
                                    .Columns(0).FillWeight = 1
                                    .AutoGenerateColumns = False
                                    .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                                    .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
                                End With
                                For intColumnCounter = 1 To intDataGridColumnsCount - 1
                                    With DataGridView(intDataGridViewsHighestIndex)
                                        .Columns.Add("", reader0.GetName(intColumnCounter).ToString)
                                        .Columns(intColumnCounter).FillWeight = 1
                                    End With
                                Next
                                With DataGridView(intDataGridViewsHighestIndex)
                                    .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing
                                    .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
                                End With

                            End If

                            ' The bold font is built once, from the first grid's font, and is then
                            ' reused for highlighted cells in every later grid.
                            If intDataGridViewsHighestIndex = 0 Then
                                DataGridBoldFont = New Font(DataGridView(0).Font, FontStyle.Bold)
                            End If

                            With Labels(intDataGridViewsHighestIndex)
                                ' The caption sits 17 px above its grid (20 px for the first
                                ' grid). With the earlier example it lands at 265 - 17 = 248.
                                If intTableCountQueryJustCompleted = -1 Then
                                    .Location = New System.Drawing.Point(1, 20)
                                Else
                                    .Location = New System.Drawing.Point(1, (DataGridView(intTableCountQueryJustCompleted).Top + DataGridView(intTableCountQueryJustCompleted).Height) + 30 - CInt(17))
                                End If


                                .Font = New Font(Labels(intDataGridViewsHighestIndex).Font, FontStyle.Bold)
                                .Width = Me.Panel1.Width - 30
                                .ForeColor = Color.Black
                                ' The caption is database.owner.table for the object this query
                                ' was run against, indexed by intDBObjectCountAsync0.
                                .Text = strDatabaseName(intDBObjectCountAsync0) & "." & strOwnerName(intDBObjectCountAsync0) & "." & strTableName(intDBObjectCountAsync0)

                            End With

                        End If

                        ' Both arrays are sized from the grid column count and are reused across
                        ' rows. intRowHits keeps running totals for the whole result, not per row.
                        Dim strReaderValue(intDataGridColumnsCount - 1) As String
                        Dim intRowHits(intDataGridColumnsCount - 1) As Integer
                        While reader0.Read
                            For intColumnCounter = 0 To intDataGridColumnsCount - 1
                                Dim strColumnType As String
                                strColumnType = reader0.GetFieldType(intColumnCounter).FullName.ToString
                                ' Booleans are shown as 1/0 and binary data as a fixed
                                ' placeholder. Every other value is cut to its first 6500
                                ' characters by Mid.
                                If strColumnType = "System.Boolean" Then
                                    If reader0.Item(intColumnCounter).ToString = "True" Or reader0.Item(intColumnCounter).ToString = "true" Then
                                        strReaderValue(intColumnCounter) = "1"
                                    Else
                                        strReaderValue(intColumnCounter) = "0"
                                    End If
                                ElseIf strColumnType = "System.Byte[]" Then
                                    strReaderValue(intColumnCounter) = "Undisplayed Binary"
                                Else
                                    strReaderValue(intColumnCounter) = Mid(reader0.Item(intColumnCounter).ToString, 1, 6500)
                                End If
                            Next


                            ' The value array fills the row's cells from column 0 onward. Rows.Add
                            ' returns the new row's index, which is used below to style cells.
                            intRowPosition = DataGridView(intDataGridViewsHighestIndex).Rows.Add(strReaderValue)

                            Dim intDataGridCellsFoundCount As Integer = 0
                            ' Walks flag fields n+1 through 2n-1, which map back to grid columns 1
                            ' through n-1. With n=5, fields 6-9 map to columns 1-4. The flag for
                            ' hidden column 0 is never read.
                            For intcolumnCount = intDataGridColumnsCount + 1 To intDataGridColumnsCount * 2 - 1
                                If reader0.Item(intcolumnCount).ToString = "1" Then
                                    Dim intTruecolumnCount As Integer = intcolumnCount - intDataGridColumnsCount
                                    ' For an Integer, Nothing compares equal to 0, so either
                                    ' branch simply adds one hit to this column's total.
                                    If intRowHits(intTruecolumnCount) = Nothing Then
                                        intRowHits(intTruecolumnCount) = 1
                                    Else
                                        intRowHits(intTruecolumnCount) = intRowHits(intTruecolumnCount) + 1
                                    End If


                                    ' A matched cell is shown bold on yellow. The row's match
                                    ' count is written into hidden column 0.
                                    DataGridView(intDataGridViewsHighestIndex).Rows(intRowPosition).Cells(intTruecolumnCount).Style.Font = DataGridBoldFont
                                    DataGridView(intDataGridViewsHighestIndex).Rows(intRowPosition).Cells(intTruecolumnCount).Style.BackColor = Color.Yellow
                                    intDataGridCellsFoundCount = intDataGridCellsFoundCount + 1
                                End If
                            Next
                            DataGridView(intDataGridViewsHighestIndex).Rows(intRowPosition).Cells(0).Value = intDataGridCellsFoundCount.ToString & " Found"

                        End While
                        ' Writes each column's hit total into placeholder row 0. A column with no
                        ' hits shows "0 Found".
                        For intcolumnCount2 = intDataGridColumnsCount + 1 To intDataGridColumnsCount * 2 - 1
                            Dim intTruecolumnCount As Integer = intcolumnCount2 - intDataGridColumnsCount
                            DataGridView(intDataGridViewsHighestIndex).Rows(0).Cells(intTruecolumnCount).Value = intRowHits(intTruecolumnCount) & " Found"
                        Next

                        ' Cell 6 of this object's row in grdFoundSelected may carry a row count.
                        ' When it is empty, the count is instead taken from the grid.
                        If CStr(frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCountAsync0).Cells(6).Value) <> "" Then
                            If IsNumeric(frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCountAsync0).Cells(6).Value) Then 'If row count isn't numeric, then assume it was just information returned from the query, not necessarily an error of some sort
                                If IsNumeric(CStr(frmSelectTablesForData.numTOP.Value)) Then
                                    ' If TOP exceeds the reported count, everything is shown. For
                                    ' example, with TOP 100 and a count of 250, the caption reads
                                    ' "250 rows found but only 100 are shown".
                                    If CInt(CStr(frmSelectTablesForData.numTOP.Value)) > frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCountAsync0).Cells(6).Value Then
                                        Labels(intDataGridViewsHighestIndex).Text = Labels(intDataGridViewsHighestIndex).Text & "  (" & CStr(frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCountAsync0).Cells(6).Value) & " rows found)"
                                    Else
                                        Labels(intDataGridViewsHighestIndex).Text = Labels(intDataGridViewsHighestIndex).Text & "  (" & CStr(frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCountAsync0).Cells(6).Value) & " rows found but only " & frmSelectTablesForData.numTOP.Value & " are shown)"

                                    End If
                                End If
                            End If
                        Else
                            ' Without a reported count, the grid's data rows (Rows.Count minus the
                            ' two placeholders) are compared with TOP.
                            If IsNumeric(CStr(frmSelectTablesForData.numTOP.Value)) Then
                                If CLng(CStr(frmSelectTablesForData.numTOP.Value)) > DataGridView(intDataGridViewsHighestIndex).Rows.Count - 2 Then
                                    Labels(intDataGridViewsHighestIndex).Text = Labels(intDataGridViewsHighestIndex).Text & "  (" & DataGridView(intDataGridViewsHighestIndex).Rows.Count - 2 & " rows found)"
                                Else
                                    ' Reached when the data row count is at least TOP, so the
                                    ' result may have been capped. For example, TOP 100 with 100
                                    ' rows gives "At least 100 rows found".
                                    Labels(intDataGridViewsHighestIndex).Text = Labels(intDataGridViewsHighestIndex).Text & "  (At least " & DataGridView(intDataGridViewsHighestIndex).Rows.Count - 2 & " rows found)"
                                End If
                            End If
                        End If

                        With DataGridView(intDataGridViewsHighestIndex)
                            .Visible = True
                        End With
                        With Labels(intDataGridViewsHighestIndex)
                            .Visible = True
                        End With
                    End If 'End of 'If reader.HasRows Then'

                    'Next table/dataview
                    If Not reader0.IsClosed Then reader0.Close()

                    ' The next grid is placed below this one. If the reader had no rows, the index
                    ' is unchanged and the layout continues from the previous grid.
                    intTableCountQueryJustCompleted = intDataGridViewsHighestIndex

                    boolCheckForAsyncResults0 = False
                    ' The finished async handle stays signalled. Swapping in an unsignalled event
                    ' stops WaitAny from returning 0 again for the same completed query.
                    waitHandles(0) = New ManualResetEvent(False)
                    ' Sets the flag that marks slot 0 as ready to run a query, and clears the
                    ' status text shown for it.
                    boolReadyToRunAsyncQuery0 = True
                    lblStatus.Text = ""


                ' Mirrors case 0 for cmdAsync1, AsyncResult1, strObjectIDThread1 and
                ' intDBObjectCountAsync1. The differences are that the caption sits 15 px above
                ' its grid and binary types are checked before booleans.
                Case 1 'Second SQL Query

                    SQLQueryThread = 1
                    reader1 = cmdAsync1.EndExecuteReader(AsyncResult1)
                    If reader1.HasRows Then
                        intDataReaderColumnsCount = reader1.FieldCount
                        If intDataReaderColumnsCount > 0 Then

                            intDataGridColumnsCount = intDataReaderColumnsCount / 2
                            intDataGridViewsHighestIndex = intDataGridViewsHighestIndex + 1

                            DataGridView(intDataGridViewsHighestIndex) = New DataGridView
                            DataGridView(intDataGridViewsHighestIndex).Visible = False
                            DataGridView(intDataGridViewsHighestIndex).Tag = strObjectIDThread1

                            Labels(intDataGridViewsHighestIndex) = New Label
                            Labels(intDataGridViewsHighestIndex).Visible = False

                            Panel1.Controls.Add(DataGridView(intDataGridViewsHighestIndex))
                            Panel1.Controls.Add(Labels(intDataGridViewsHighestIndex))

                            With DataGridView(intDataGridViewsHighestIndex)
                                If intTableCountQueryJustCompleted = -1 Then
                                    .Location = New System.Drawing.Point(1, 35)
                                Else
                                    .Location = New System.Drawing.Point(1, (DataGridView(intTableCountQueryJustCompleted).Top + DataGridView(intTableCountQueryJustCompleted).Height) + 30)
                                End If

                                .Size = New System.Drawing.Size(Me.Panel1.Width - 30, intGridHeight)
                                .MultiSelect = False
                                .SelectionMode = DataGridViewSelectionMode.CellSelect
                                .RowHeadersVisible = False
                                .AllowUserToAddRows = False
                                .AllowUserToDeleteRows = False
                                .ReadOnly = True

                                .ColumnCount = 1
                                .RowCount = 2
                                .Columns(0).DefaultCellStyle.BackColor = Color.Chartreuse
                                .Columns(0).Visible = False

                                .Rows(0).DefaultCellStyle.BackColor = Color.Chartreuse
                                .Rows(0).Visible = False

                                .Rows(1).DefaultCellStyle.BackColor = Color.Chartreuse
                                .Rows(1).Visible = False

                            End With

                            If intDataGridColumnsCount > 0 And intDataGridColumnsCount <= 100 Then 'Set a boundary for repeated columns - just a precaution - there wouldn't be that many columns in the group by clause, but you never know and I don't want a barfing app in a space vacuum
                                With DataGridView(intDataGridViewsHighestIndex)
                                    .AutoGenerateColumns = True
                                    .ColumnCount = intDataGridColumnsCount
                                End With
                                For intColumnCounter = 1 To intDataGridColumnsCount - 1
                                    DataGridView(intDataGridViewsHighestIndex).Columns(intColumnCounter).Name = reader1.GetName(intColumnCounter).ToString
                                Next
                            Else
                                With DataGridView(intDataGridViewsHighestIndex)
                                    .ColumnCount = 1
                                    .Columns(0).FillWeight = 1
                                    .AutoGenerateColumns = False
                                    .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                                    .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
                                End With
                                For intColumnCounter = 1 To intDataGridColumnsCount - 1
                                    With DataGridView(intDataGridViewsHighestIndex)
                                        .Columns.Add("", reader1.GetName(intColumnCounter).ToString)
                                        .Columns(intColumnCounter).FillWeight = 1
                                    End With
                                Next
                                With DataGridView(intDataGridViewsHighestIndex)
                                    .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing
                                    .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
                                End With

                            End If
                            If intDataGridViewsHighestIndex = 0 Then
                                DataGridBoldFont = New Font(DataGridView(0).Font, FontStyle.Bold)
                            End If

                            With Labels(intDataGridViewsHighestIndex)
                                If intTableCountQueryJustCompleted = -1 Then
                                    .Location = New System.Drawing.Point(1, 20)
                                Else
                                    ' The caption is placed 15 px above the grid here, against 17
                                    ' px in case 0. Using the earlier example, it lands at 265 -
                                    ' 15 = 250.
                                    .Location = New System.Drawing.Point(1, (DataGridView(intTableCountQueryJustCompleted).Top + DataGridView(intTableCountQueryJustCompleted).Height) + 30 - CInt(15))
                                End If


                                .Font = New Font(Labels(intDataGridViewsHighestIndex).Font, FontStyle.Bold)
                                .Width = Me.Panel1.Width - 30
                                .ForeColor = Color.Black
                                .Text = strDatabaseName(intDBObjectCountAsync1) & "." & strOwnerName(intDBObjectCountAsync1) & "." & strTableName(intDBObjectCountAsync1)

                            End With
                        End If

                        Dim strReaderValue(intDataGridColumnsCount - 1) As String
                        Dim intRowHits(intDataGridColumnsCount - 1) As Integer
                        While reader1.Read
                            For intColumnCounter = 0 To intDataGridColumnsCount - 1
                                Dim strColumnType As String
                                strColumnType = reader1.GetFieldType(intColumnCounter).FullName.ToString
                                ' Tests the same two types as case 0 but in the opposite order,
                                ' which gives the same result since a field has only one type.
                                If strColumnType = "System.Byte[]" Then
                                    strReaderValue(intColumnCounter) = "Undisplayed Binary"
                                Else
                                    If strColumnType = "System.Boolean" Then
                                        If reader1.Item(intColumnCounter).ToString = "True" Or reader1.Item(intColumnCounter).ToString = "true" Then
                                            strReaderValue(intColumnCounter) = "1"
                                        Else
                                            strReaderValue(intColumnCounter) = "0"
                                        End If
                                    Else
                                        strReaderValue(intColumnCounter) = Mid(reader1.Item(intColumnCounter).ToString, 1, 6500)
                                    End If
                                End If
                            Next
                            intRowPosition = DataGridView(intDataGridViewsHighestIndex).Rows.Add(strReaderValue)

                            Dim intDataGridCellsFoundCount As Integer = 0
                            ' The flag fields are mapped onto grid columns exactly as in case 0.
                            ' With n=5, fields 6-9 map to columns 1-4.
                            For intcolumnCount = intDataGridColumnsCount + 1 To intDataGridColumnsCount * 2 - 1
                                If reader1.Item(intcolumnCount).ToString = "1" Then
                                    Dim intTruecolumnCount As Integer = intcolumnCount - intDataGridColumnsCount
                                    If intRowHits(intTruecolumnCount) = Nothing Then
                                        intRowHits(intTruecolumnCount) = 1
                                    Else
                                        intRowHits(intTruecolumnCount) = intRowHits(intTruecolumnCount) + 1
                                    End If
                                    DataGridView(intDataGridViewsHighestIndex).Rows(intRowPosition).Cells(intTruecolumnCount).Style.Font = DataGridBoldFont
                                    DataGridView(intDataGridViewsHighestIndex).Rows(intRowPosition).Cells(intTruecolumnCount).Style.BackColor = Color.Yellow
                                    intDataGridCellsFoundCount = intDataGridCellsFoundCount + 1
                                End If
                            Next
                            DataGridView(intDataGridViewsHighestIndex).Rows(intRowPosition).Cells(0).Value = intDataGridCellsFoundCount.ToString & " Found"
                        End While

                        For intcolumnCount2 = intDataGridColumnsCount + 1 To intDataGridColumnsCount * 2 - 1
                            Dim intTruecolumnCount As Integer = intcolumnCount2 - intDataGridColumnsCount
                            DataGridView(intDataGridViewsHighestIndex).Rows(0).Cells(intTruecolumnCount).Value = intRowHits(intTruecolumnCount) & " Found"
                        Next

                        ' Label suffixing follows case 0 but reads the count row at
                        ' intDBObjectCountAsync1.
                        If CStr(frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCountAsync1).Cells(6).Value) <> "" Then
                            If IsNumeric(frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCountAsync1).Cells(6).Value) Then 'If row count isn't numeric, then assume it was just information returned from the query, not necessarily an error of some sort
                                If IsNumeric(CStr(frmSelectTablesForData.numTOP.Value)) Then
                                    If CInt(CStr(frmSelectTablesForData.numTOP.Value)) > frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCountAsync1).Cells(6).Value Then
                                        Labels(intDataGridViewsHighestIndex).Text = Labels(intDataGridViewsHighestIndex).Text & "  (" & CStr(frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCountAsync1).Cells(6).Value) & " rows found)"
                                    Else
                                        Labels(intDataGridViewsHighestIndex).Text = Labels(intDataGridViewsHighestIndex).Text & "  (" & CStr(frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCountAsync1).Cells(6).Value) & " rows found but only " & frmSelectTablesForData.numTOP.Value & " are shown)"

                                    End If
                                End If
                            End If
                        Else
                            If IsNumeric(CStr(frmSelectTablesForData.numTOP.Value)) Then
                                If CLng(CStr(frmSelectTablesForData.numTOP.Value)) > DataGridView(intDataGridViewsHighestIndex).Rows.Count - 2 Then
                                    Labels(intDataGridViewsHighestIndex).Text = Labels(intDataGridViewsHighestIndex).Text & "  (" & DataGridView(intDataGridViewsHighestIndex).Rows.Count - 2 & " rows found)"
                                Else
                                    Labels(intDataGridViewsHighestIndex).Text = Labels(intDataGridViewsHighestIndex).Text & "  (At least " & DataGridView(intDataGridViewsHighestIndex).Rows.Count - 2 & " rows found)"
                                End If
                            End If
                        End If
                        With DataGridView(intDataGridViewsHighestIndex)
                            .Visible = True
                        End With
                        With Labels(intDataGridViewsHighestIndex)
                            .Visible = True
                        End With
                    End If 'End of 'If reader.HasRows Then'

                    'Next table/dataview
                    If Not reader1.IsClosed Then reader1.Close()

                    ' Shares the layout anchor with case 0, so grids from both slots stack in the
                    ' order their queries finish.
                    intTableCountQueryJustCompleted = intDataGridViewsHighestIndex

                    boolCheckForAsyncResults1 = False
                    ' Replaces the signalled handle so WaitAny does not report slot 1 again for
                    ' the same completed query.
                    waitHandles(1) = New ManualResetEvent(False)
                    boolReadyToRunAsyncQuery1 = True
                    lblStatus2.Text = ""

                ' A timeout means neither query has finished yet, so nothing is done on this call.
                Case 258 'WaitHandle.WaitTimeout
            End Select
        Catch ex As Exception
            ' Either reader may still be open when the error strikes, so both are checked and
            ' closed.
            If reader0 IsNot Nothing AndAlso Not reader0.IsClosed Then reader0.Close()
            If reader1 IsNot Nothing AndAlso Not reader1.IsClosed Then reader1.Close()
            ' Timer3 stays off while the message box is open. It is turned back on only when the
            ' user chooses to continue.
            Timer3.Enabled = False
            If MsgBox("Unexpected Error - " & Err.Description & vbCrLf & vbCrLf & vbCrLf & "Continue Searching?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' Only the slot recorded in SQLQueryThread has its flags reset so it can take
                ' another query. Its wait handle is not replaced here.
                If SQLQueryThread = 1 Then
                    boolCheckForAsyncResults1 = False
                    boolReadyToRunAsyncQuery1 = True
                ElseIf SQLQueryThread = 0 Then
                    boolCheckForAsyncResults0 = False
                    boolReadyToRunAsyncQuery0 = True
                End If

                Timer3.Enabled = True
            Else
                ' Answering No hands off to CancelAsync instead of resuming.
                Call CancelAsync()

            End If
            ' The error is logged together with the last QueryString after either choice.
            Call gLogError(Me.Name, QueryString)
        End Try
    End Sub 'End of 'CheckForResults():'

    ''' <summary>
    ''' Runs a script from the project's resources, with &lt;&lt;PROJECTID&gt;&gt; replaced by
    ''' gstrProjectID. The tempdb variant is used when the repository database is tempdb.
    ''' </summary>
    Private Sub PopulateUniqueIndexes()
        Try
            Me.Cursor = Cursors.WaitCursor
            ' The script runs only if at least one result grid has been created, that is, when the
            ' highest grid index is 0 or more.
            If intDataGridViewsHighestIndex >= 0 Then
                If gstrRepositoryDatabaseName = "tempdb" Then
                    QueryString = Replace(My.Resources.PopulateUniqueIndexesTempdb, "<<PROJECTID>>", gstrProjectID)
                Else
                    QueryString = Replace(My.Resources.PopulateUniqueIndexes, "<<PROJECTID>>", gstrProjectID)
                End If
                Dim boolSuccess As Boolean = gExecuteQueryAndReturnNothing(0, QueryString, 60)
            End If
            ' Set even when no grid exists and the script was skipped. It is not set if an
            ' exception is thrown.
            boolDonePopulatingUniqueIndex = True
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            Call gLogError(Me.Name, QueryString)
        Finally
            ' The wait cursor is restored on every path, including after an error.
            Me.Cursor = Cursors.Default
        End Try
    End Sub 'End of 'PopulateUniqueIndexes():'

End Class
