Partial Public Class frmShowMatchingRecords
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    'Definitely needed
#End Region

#Region "Cancel Async Operation"

    Private Sub CancelAsync()
        'This sub stops any asynchronous work currently running (data queries).

        Try
            'TurnOff All Timers

            TurnOffAllTimers()

            'Disable reporting capabilities that cannot be run while asynchronous work is in progress

            btnStop.Enabled = False

            'Disable status bar search
            ProgressBar1.Visible = False
            ' DateAndTime.Timer is seconds since midnight and CLng rounds, so a start of 36000 and
            ' a stop at 36042.6 shows 43 seconds.
            lblQueryTime.Text = "Timer: " & (gCurrentTimerSeconds(lngStartTime) - lngStartTime) & " seconds. "
            lblStatus.Text = "Status: Search Cancelled."
            lblStatus.Visible = True
            lblStatus2.Text = ""
            lblStatus2.Visible = False
            lblXofY.Text = ""
            lblXofY.Visible = False
            lblEstimate.Text = ""
            lblEstimate.Visible = False

            ' Either slot is torn down if its result flag is set or its connection is in any state
            ' other than Closed.
            If boolCheckForAsyncResults0 = True Or connAsync0.State <> ConnectionState.Closed Then
                'Data query complete.

                'Dispose of the command object naturally handles closing and disposing of the 
                'asynchronous DataReader.
                cmdAsync0.Cancel()
                cmdAsync0.Dispose()

                'Don't try to fill any more grids even if they are still being filled 
                'in the background.
                boolCheckForAsyncResults0 = False

                If connAsync0.State <> ConnectionState.Closed Then 'Ensure that the connection is really closed.
                    connAsync0.Close()
                End If
            End If

            If boolCheckForAsyncResults1 = True Or connAsync1.State <> ConnectionState.Closed Then
                'Data query complete.

                'Canceling the command object naturally handles closing and disposing of the 
                'asynchronous DataReader.
                cmdAsync1.Cancel()

                'Don't try to fill any more grids even if they are still being filled 
                'in the background.
                boolCheckForAsyncResults1 = False

                If connAsync1.State <> ConnectionState.Closed Then 'Ensure that the connection is really closed.
                    connAsync1.Close()
                End If
            End If
        Catch ex As Exception
            ' Err.Description holds the message of the caught exception; the error is logged under
            ' this form's name.
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try


    End Sub
    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        'This event handler ask the user for confirmation then calls CancelAsync 
        'to stop the asynchronous (background) tasks.
        Try
            ' Same test as in FormClosing: a pending result flag or an Open connection on either
            ' query slot triggers the prompt.
            If boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open Or _
                (boolCheckForAsyncResults1 = True Or connAsync1.State = ConnectionState.Open) Then
                If MsgBox("A query is still running in the background.  Stopping it is harmless.  Would you like to stop the query?", _
                        MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                        "Cancel Search") = MsgBoxResult.Yes Then
                    CancelAsync()

                End If
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

#End Region

#Region "Buttons - Window"

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        'Indicate that data might be present and close.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        ' DialogResult is set before Close so a caller of ShowDialog receives Cancel.
        Me.Close()
    End Sub
    Private Sub frmShowMatchingRecords_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try


            ' Or evaluates every operand, so connAsync0 and connAsync1 must both exist even when
            ' their flags are False. Only the Open state prompts here; CancelAsync also closes
            ' connections in any other non-closed state.
            If boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open Or _
                    (boolCheckForAsyncResults1 = True Or connAsync1.State = ConnectionState.Open) Then
                If MsgBox("A query is still running in the background.  Stopping it is harmless.  Would you like to stop the query?", _
                        MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                        "Cancel Search") = MsgBoxResult.Yes Then
                    CancelAsync()
                Else
                    'If the user does not want to stop searching, cancel the close stmt.
                    e.Cancel = True
                    ' Exiting here skips the timer shutdown and the size save, because the window
                    ' stays open and its queries keep running.
                    Exit Sub
                End If
            End If

            'Turn off all timers, otherwise they will call code in a closed window and cause strange results.
            TurnOffAllTimers()

            ' Only a normal-state close overwrites the saved size, so closing while maximized
            ' keeps the last normal height and width for the next open.
            If Me.WindowState = FormWindowState.Maximized Then
                gboolPreviousWindowMaximized = True
            ElseIf Me.WindowState = FormWindowState.Normal Then
                gboolPreviousWindowMaximized = False
                glngPreviousWindowHeight = Me.Height
                glngPreviousWindowWidth = Me.Width
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

#End Region

#Region "Form Load"

    Private Sub frmShowMatchingRecords_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Text = Text & " (" & FrmSearchDefinition.strShortenedSearchDefinition & ")"


            If gboolPreviousWindowMaximized Then
                Me.WindowState = FormWindowState.Maximized
            Else
                ' Zero means no size has been saved yet, so the designer size is kept.
                If glngPreviousWindowWidth > 0 Then
                    Me.Width = glngPreviousWindowWidth
                End If
                If glngPreviousWindowHeight > 0 Then
                    Me.Height = glngPreviousWindowHeight
                End If
            End If
            ToolTip1.IsBalloon = False
            ToolTip1.UseFading = True
            ToolTip1.SetToolTip(Me.btnScriptUpdates, "If permissions allow and the tables selected contain primary keys, update scripts will be generated.")
            ToolTip1.SetToolTip(Me.btnScriptDeletes, "If permissions allow and the tables selected contain primary keys, delete scripts will be generated.")

            'Populate arrays with database names, owner names, and table names for the selected objects 
            'to use in the dynamically generated filters
            For I As Integer = 0 To (intTablesCount - 1) Step 1
                ' The grid must have at least intTablesCount rows and each array at least that
                ' many slots. Cells 0, 2, 3 and 4 hold the object ID, database, owner and table;
                ' cell 1 is not read.
                strDBObjectID(I) = frmSelectTablesForData.grdFoundSelected.Rows(I).Cells(0).Value
                strDatabaseName(I) = frmSelectTablesForData.grdFoundSelected.Rows(I).Cells(2).Value
                strOwnerName(I) = frmSelectTablesForData.grdFoundSelected.Rows(I).Cells(3).Value
                strTableName(I) = frmSelectTablesForData.grdFoundSelected.Rows(I).Cells(4).Value
            Next

            'Initialize checkbox to "no"
            'Don't make user turn these off and on to commit to setting them off or on.
            chkFoundInRow.Enabled = False
            chkFoundInColumn.Enabled = False
            chkShowColumnSchema.Enabled = False
            btnZoomIn.Enabled = False
            btnZoomOut.Enabled = False
            btnScriptDeletes.Enabled = False
            btnScriptUpdates.Enabled = False
            btnScriptSelect.Enabled = False
            btnSaveToFile.Enabled = False

            'Initialize counters for table, used only if the field search is msparam
            intDBObjectCountAsync0 = 0
            intDBObjectCountAsync1 = 0

            boolDonePopulatingUniqueIndex = False

            With Me.lblLimit
                .Location = New Point(1, 1)
                .Font = New Font(Me.lblLimit.Font, FontStyle.Bold)
                ' Leaves a 30 pixel margin, e.g. an 800 pixel panel gives a 770 pixel label.
                .Width = Me.Panel1.Width - 30
                .ForeColor = Color.Black

                .Text = "Each set of results was limited to " & frmSelectTablesForData.numTOP.Value & " rows.  This can be set in the previous window."

            End With

            lblStatus.Text = "Status: Calculating workflow..."
            lblStatus.Visible = True
            lblStatus2.Text = ""
            lblStatus2.Visible = False
            ProgressBar1.Minimum = 0
            ' 2 of 10 shows the bar at 20% while the workflow is calculated.
            ProgressBar1.Maximum = 10
            ProgressBar1.Value = 2
            ProgressBar1.Visible = True

            btnStop.Enabled = False
            lblEstimate.Text = ""
            lblEstimate.Visible = False
            lblXofY.Text = ""
            lblXofY.Visible = False

            ' -1 means no result grids exist yet; the first grid gets index 0.
            intDataGridViewsHighestIndex = -1

            ' A 1 ms interval makes each tick fire as soon as the message loop allows, not every
            ' millisecond.
            Timer1.Interval = 1
            Timer2.Interval = 1
            Timer3.Interval = 1
            Timer5.Interval = 1
            TimerExport.Interval = 1
            ResetSearchRunDuration()
            ' The checkboxes and zoom buttons share one row 10 pixels below Panel1, with the zoom
            ' buttons placed left to right 10 pixels apart.
            chkFoundInRow.Top = Panel1.Top + Panel1.Height + 10
            chkFoundInColumn.Top = chkFoundInRow.Top
            chkShowColumnSchema.Top = chkFoundInRow.Top
            btnZoomIn.Top = chkFoundInRow.Top
            btnZoomIn.Left = chkFoundInRow.Left + chkFoundInRow.Width + 10
            btnZoomOut.Top = chkFoundInRow.Top
            btnZoomOut.Left = btnZoomIn.Left + btnZoomIn.Width + 10

            If gboolInArchiveMode = True Then
                lngStartTime = CLng(DateAndTime.Timer)

                ' This runs after the buttons are disabled above, so the archive settings decide
                ' their final state.
                ShowArchiveButtons()

                SetupTimer3()

            Else
                'Create an array of 1 wait handle for synchronizing between threads.
                waitHandles = New System.Threading.WaitHandle(0) {}

                ' A query is marked ready and no results are pending before Timer1 is enabled.
                boolReadyToRunAsyncQuery0 = True
                boolCheckForAsyncResults0 = False
                ' The start time is taken right before Timer1 starts, so the elapsed time shown on
                ' cancel counts from the first query.
                lngStartTime = CLng(DateAndTime.Timer)
                Timer1.Enabled = True
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

    Private Sub ShowArchiveButtons()
        ' Outside archive mode this does nothing and leaves the buttons as they are.
        If gboolInArchiveMode = True Then
            'Allow scripting of updates, deletes, and selects
            btnSaveToFile.Enabled = True
            ' Only the exact string "1" enables a button; any other value, including an empty one,
            ' disables it.
            If gstrShowArchivedUpdateScript = "1" Then
                btnScriptUpdates.Enabled = True
            Else
                btnScriptUpdates.Enabled = False
            End If
            If gstrShowArchivedDeleteScript = "1" Then
                btnScriptDeletes.Enabled = True
            Else
                btnScriptDeletes.Enabled = False
            End If
            ' The select button is driven by the delete-script setting, not a separate one.
            If gstrShowArchivedDeleteScript = "1" Then
                btnScriptSelect.Enabled = True
            Else
                btnScriptSelect.Enabled = False
            End If
        End If

    End Sub

#End Region

End Class
