' Drives a timer-based polling loop that feeds the tables selected on another form, one at a time,
' into two asynchronous query slots (0 and 1) and reports progress on labels and a progress bar.
' On each tick, any slot flagged ready takes the next table index from the shared counter
' intDBObjectCount. While either slot is waiting for results, the tick calls CheckForResults. When
' all four ready/check flags are false, the tick closes both connections, stops Timer3 and enables
' controls depending on whether any result grids exist. An elapsed max-search limit or any
' exception cancels the asynchronous work.
Imports System.Data.SqlClient

Partial Public Class frmShowMatchingRecords
    Inherits System.Windows.Forms.Form

    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        Try
            ' Elapsed time is shown as gCurrentTimerSeconds(lngStartTime) minus lngStartTime and
            ' is refreshed on every tick.
            lblQueryTime.Text = "Timer: " & gCurrentTimerSeconds(lngStartTime) - lngStartTime & " seconds. "
            ' The estimate is shown only while its end time is still ahead; for example, an end of
            ' 120 with a current value of 90 shows "30 seconds", and once the current value
            ' reaches 120 the label is hidden.
            If lngEstimateEndTime > gCurrentTimerSeconds(lngStartTime) Then
                lblEstimate.Text = "Estimated Time Left: " & lngEstimateEndTime - gCurrentTimerSeconds(lngStartTime) & " seconds"
                lblEstimate.Visible = True
            Else
                lblEstimate.Text = ""
                lblEstimate.Visible = False
            End If
            Dim strrowcount As String
            ' Both slots advance the same counter, so when both are ready in one tick, slot 0
            ' takes index n and slot 1 takes index n+1.
            If boolReadyToRunAsyncQuery0 Then
                intDBObjectCount = intDBObjectCount + 1
                ' An index past the last row (intTablesCount - 1) means no tables remain, so
                ' nothing is started and the slot simply goes idle below.
                If intDBObjectCount <= intTablesCount - 1 Then
                    ' Column 5 holds the row count; a non-numeric value is shown as "?", and a
                    ' numeric one is formatted with no decimals.
                    If IsNumeric(frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(5).Value) Then
                        strrowcount = FormatNumber(frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(5).Value, 0)
                    Else
                        strrowcount = "?"
                    End If
                    ' The status text is cut to its first 80 characters so long database, owner
                    ' and table names stay bounded.
                    lblStatus.Text = Strings.Left("Scanning " & strrowcount & " rows in " & strDatabaseName(intDBObjectCount) + "." & strOwnerName(intDBObjectCount) + "." + strTableName(intDBObjectCount), 80)
                    lblStatus.Visible = True
                    ' The progress bar follows the index of the table most recently handed to a
                    ' slot.
                    ProgressBar1.Value = intDBObjectCount
                    ' The object id from column 0 is stored for slot 0 before LoadAsyncQueries(0)
                    ' is called.
                    strObjectIDThread0 = frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(0).Value
                    LoadAsyncQueries(0)
                End If
                ' The ready flag is cleared whether or not a query was started, so this slot is
                ' dispatched only once until something sets the flag again.
                boolReadyToRunAsyncQuery0 = False
                btnStop.Enabled = True
            End If
            ' Slot 1 mirrors slot 0 but reports on lblStatus2 and stores its id in
            ' strObjectIDThread1.
            If boolReadyToRunAsyncQuery1 Then
                intDBObjectCount = intDBObjectCount + 1
                If intDBObjectCount <= intTablesCount - 1 Then
                    If IsNumeric(frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(5).Value) Then
                        strrowcount = FormatNumber(frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(5).Value, 0)
                    Else
                        strrowcount = "?"
                    End If
                    lblStatus2.Text = Strings.Left("Scanning " & strrowcount & " rows in " & strDatabaseName(intDBObjectCount) + "." & strOwnerName(intDBObjectCount) + "." + strTableName(intDBObjectCount), 80)
                    lblStatus2.Visible = True
                    ProgressBar1.Value = intDBObjectCount
                    strObjectIDThread1 = frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(0).Value
                    LoadAsyncQueries(1)
                End If

                boolReadyToRunAsyncQuery1 = False
                btnStop.Enabled = True
            End If
            ' Results are polled only while at least one slot still has an outstanding query.
            If boolCheckForAsyncResults0 Or boolCheckForAsyncResults1 Then
                CheckForResults()
            End If
            ' With all four flags false, neither slot is running or waiting, so the search is
            ' finished.
            If boolCheckForAsyncResults0 = False And boolReadyToRunAsyncQuery0 = False And boolCheckForAsyncResults1 = False And boolReadyToRunAsyncQuery1 = False Then
                ' final stages
                If connAsync0.State = ConnectionState.Open Then
                    connAsync0.Close()
                End If
                If connAsync1.State = ConnectionState.Open Then
                    connAsync1.Close()
                End If
                btnStop.Enabled = False
                ' Disabling Timer3 ends this polling loop.
                Timer3.Enabled = False
                ProgressBar1.Visible = False
                lblQueryTime.Text = "Timer: " & gCurrentTimerSeconds(lngStartTime) - lngStartTime & " seconds. "
                lblEstimate.Text = ""
                lblEstimate.Visible = False
                lblXofY.Text = ""
                lblXofY.Visible = False
                ' An index of -1 means no result grid was ever created.
                If intDataGridViewsHighestIndex = -1 Then
                    'there are no results
                    btnSaveToFile.Enabled = False
                    chkFoundInColumn.Enabled = False
                    chkFoundInRow.Enabled = False
                    chkShowColumnSchema.Enabled = False
                    btnZoomIn.Enabled = False
                    btnZoomOut.Enabled = False
                    btnScriptDeletes.Enabled = False
                    btnScriptUpdates.Enabled = False
                    btnScriptSelect.Enabled = False
                    btnSaveToFile.Enabled = False
                    lblStatus.Text = "Status: Done."
                    lblStatus.Visible = True
                    lblStatus2.Text = ""
                    lblStatus2.Visible = False
                Else
                    ResizeControls()
                    ' After results exist, waitHandles is reset to a single element and slot 0 is
                    ' marked ready again.
                    ReDim waitHandles(0)
                    boolReadyToRunAsyncQuery0 = True
                    boolCheckForAsyncResults0 = False
                    lblStatus2.Text = ""
                    lblStatus2.Visible = False
                    ' Outside archive mode, TimerTrackData is switched on; in archive mode the end
                    ' labels are written instead.
                    If gboolInArchiveMode = False Then
                        lblQueryTime.Text = "Timer: " & gCurrentTimerSeconds(lngStartTime) - lngStartTime & " seconds. "
                        TimerTrackData.Enabled = True
                    Else
                        ' end labels
                        ProgressBar1.Visible = False
                        lblQueryTime.Text = "Timer: " & gCurrentTimerSeconds(lngStartTime) - lngStartTime & " seconds. "
                        lblStatus.Text = "Status: Done."
                        lblStatus.Visible = True
                    End If
                    If gboolInArchiveMode Then
                        ShowArchiveButtons()
                    Else
                        btnScriptDeletes.Enabled = True
                        btnScriptUpdates.Enabled = True
                        btnScriptSelect.Enabled = True
                        btnSaveToFile.Enabled = True
                    End If
                    chkFoundInRow.Enabled = True
                    chkFoundInColumn.Enabled = True
                    chkShowColumnSchema.Enabled = True
                    btnZoomIn.Enabled = True
                    btnZoomOut.Enabled = True
                    ' Columns are auto-sized only when there are at most 21 grids (indices 0 to
                    ' 20), and only for grids holding between 1 and 20 rows, so large results keep
                    ' their current widths.
                    If intDataGridViewsHighestIndex <= 20 Then
                        'resize the columns so I can see all the data
                        Dim idx As Integer
                        For idx = 0 To intDataGridViewsHighestIndex
                            If DataGridView(idx).Rows.Count <> 0 Then
                                If DataGridView(idx).Rows.Count <= 20 Then
                                    DataGridView(idx).AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
                                End If
                            End If
                        Next
                    End If
                End If
            End If
            ' This check runs on every tick, even after completion, but it cancels only while a
            ' slot is still waiting for results or a connection is still open.
            If frmSearchDefinition.chkMaxSearch.Checked = True Then 'cancel the search if max search was enabled and the timer has expired
                If Now > dateMaxSearchTime Then
                    If boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open Or boolCheckForAsyncResults1 = True Or connAsync1.State = ConnectionState.Open Then
                        CancelAsync()
                        lblStatus.Text = "Status: Search was stopped because it ran longer than the predefined time limit."
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure in the tick cancels the asynchronous work, shows the error and logs the
            ' form name with QueryString.
            CancelAsync()
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub
End Class
