''' <summary>
''' Runs a staged search over catalogued database tables and views. It shows in two grids which
''' objects contain matching data and which do not, can then count matching rows, and exports both
''' grids. Each stage is a WinForms timer ticking every 10 ms. Load starts Timer1 (Timer2 in archive
''' mode), Timer1 starts Timer2, Timer2 starts Timer3, Timer3 starts Timer4, and Timer4 ends by
''' starting TimerTrackExists; the row-count button drives Timer5, Timer6 and TimerTrackCounts the
''' same way, and the export button drives TimerExport. Per-object details live in parallel arrays
''' indexed by position, and intTableCount is the shared cursor that hands the next index to either
''' of two query slots, each owning a connection, a command, an IAsyncResult, a wait handle and a
''' pair of ready/check flags. CancelAsync, the Stop and Close buttons and an optional deadline end
''' a stage by switching the timers off and tearing down both slots.
''' </summary>
Public Class frmSearchSummary
    ''' <summary>
    ''' These parallel arrays describe one catalogued object per index: element i of each array
    ''' belongs to the same object, so any code that adds, removes or reorders entries must do it to
    ''' all of them together. Timer2 grows them one element per reader row. Element 0 starts as an
    ''' empty string, which is how Timer2 and Timer3 recognise that no object was loaded.
    ''' </summary>
    Private strDBObjectID(0) As String
    Private strObjectType(0) As String
    Private strDatabaseName(0) As String
    Private strOwnerName(0) As String
    Private strDBObjectType(0) As String
    Private strObjectName(0) As String
    Private strRowsCount(0) As String
    ''' <summary>
    ''' Numeric copy of the row count, assigned only when the object's type text is exactly "Table";
    ''' for views it keeps its default of 0. The grid-filling code in Timer4 places this Long in
    ''' column 5 on its table branches and the string form from strRowsCount on the others.
    ''' </summary>
    Private lngRowsCount(0) As Long
    ''' <summary>
    ''' Existence flag text per object, written by Timer4 at the index the finishing slot was
    ''' working on; "1" routes the object to grdFound and anything else, including an empty value,
    ''' routes it to grdNotFound. Timer2 sizes it once after its read loop to intCount, so it has
    ''' one element more than there are objects.
    ''' </summary>
    Private strFoundInd(0) As String
    ''' <summary>
    ''' Indicator text, normally "1" or "0", read from reader columns 6 to 8. The estimate code
    ''' compares them with the search mode chosen on FrmSearchDefinition to decide whether a stored
    ''' duration applies to the current search; they are also copied into hidden grid columns 7 to 9
    ''' for the row-count stage.
    ''' </summary>
    Private strSearchTextInd(0) As String
    Private strSearchNumericRangeInd(0) As String
    Private strSearchDateRangeInd(0) As String
    ''' <summary>
    ''' Stored durations as text from reader columns 9 to 11. strCheckExistDuration feeds the
    ''' estimate in Timer4LoadAsyncQueries, and the copy of strGetRowCountsDuration in grid column
    ''' 11 feeds the estimate in Timer6LoadAsyncQueries; an empty string means no estimate is shown.
    ''' </summary>
    Private strCheckExistDuration(0) As String
    Private strGetRowCountsDuration(0) As String
    Private strGetDataDuration(0) As String
    Private intReturnCode As Integer = -1
    ''' <summary>
    ''' Shared cursor over the object list (Timer4) or over grdFound rows (Timer6). Each stage sets
    ''' it to -1 so the first increment yields index 0, and both slots increment it, so indexes are
    ''' dealt out one at a time in the order slots become free.
    ''' </summary>
    Private intTableCount As Integer = 0
    ''' <summary>
    ''' Start of the current stage as DateAndTime.Timer, the seconds elapsed since midnight. Elapsed
    ''' time shown in lblQueryTime is gCurrentTimerSeconds(lngStartTime) - lngStartTime; it is reset
    ''' at Load, at a scheduled start, at the start of row counting and at the start of an export.
    ''' </summary>
    Private lngStartTime As Long
    ''' <summary>
    ''' Projected end of the current object's query on the same scale as gCurrentTimerSeconds; 0
    ''' means no estimate. The tick handlers show a countdown only while this value is greater than
    ''' the current reading.
    ''' </summary>
    Private lngEstimateEndTime As Long
    ''' <summary>
    ''' Set by Timer2 when any loaded row has type "View" or "Table"; boolIncludeViews decides which
    ''' column 5 value the grid rows receive.
    ''' </summary>
    Private boolIncludeViews As Boolean = False
    Private boolIncludeTables As Boolean = False
    ''' <summary>
    ''' Scheduled start built from the date and time pickers on FrmSearchDefinition; Timer1 waits
    ''' until Now reaches it, and boolScheduledRunStarted records that the wait is over so later
    ''' ticks skip the check.
    ''' </summary>
    Private dateSchedule As Date
    Private boolScheduledRunStarted As Boolean
    ''' <summary>
    ''' Deadline after which a running search is cancelled; set by ResetSearchRunDuration and
    ''' compared with Now on every tick of Timer1, Timer4 and Timer6 when the max-search option is
    ''' checked.
    ''' </summary>
    Private dateMaxSearchTime As Date
    ''' <summary>
    ''' Ready flag per slot: True means that on the next tick the slot may take the next index from
    ''' intTableCount and start a query. It is cleared as soon as the slot takes an index, even if
    ''' the index is past the end, which is how a slot goes idle.
    ''' </summary>
    Private boolReadyToRunAsyncQuery0, boolReadyToRunAsyncQuery1 As Boolean
    ''' <summary>
    ''' Check flag per slot: True from the moment a Begin call succeeds until its result has been
    ''' read with the matching End call, so the tick handlers know a wait handle must be polled.
    ''' </summary>
    Private boolCheckForAsyncResults0, boolCheckForAsyncResults1 As Boolean
    ''' <summary>
    ''' One element per active slot, index 0 for slot 0 and index 1 for slot 1, so the value WaitAny
    ''' returns identifies which slot finished. Stages size it with ReDim before arming the slots,
    ''' one element in single-slot mode and two otherwise.
    ''' </summary>
    Private waitHandles(0) As Threading.WaitHandle
    ''' <summary>
    ''' Kept so the matching EndExecuteNonQuery or EndExecuteReader can be called on the same
    ''' command once the wait handle signals.
    ''' </summary>
    Private AsyncResult0 As IAsyncResult
    Private AsyncResult1 As IAsyncResult
    ''' <summary>
    ''' Each slot has its own connection and command so two queries can be outstanding at the same
    ''' time; connections are opened on demand when found Closed and closed again when a stage
    ''' finishes or is cancelled.
    ''' </summary>
    Private connAsync0 As New SqlClient.SqlConnection
    Private connAsync1 As New SqlClient.SqlConnection
    Private cmdAsync0 As New SqlClient.SqlCommand
    Private cmdAsync1 As New SqlClient.SqlCommand
    ''' <summary>
    ''' Index the slot's running query belongs to. intTableCount moves on whenever the other slot
    ''' takes work, so results must be stored at these saved indexes rather than at the cursor.
    ''' </summary>
    Private intTableCountQuery0 As Integer
    Private intTableCountQuery1 As Integer
    ''' <summary>
    ''' Form-level query text used by Load and by the database-table export; their error handlers
    ''' pass it to gLogError so the failing script is logged.
    ''' </summary>
    Private QueryString As String

    ''' <summary>
    ''' Stops every stage at once: turns off the timers, hides progress UI, writes the cancelled
    ''' status and tears down both slots. It does not touch the ready flags; with the timers off
    ''' nothing reads them, and each stage sets them again before it starts.
    ''' </summary>
    Private Sub CancelAsync()
        Try
            TurnOffAllTimers()

            btnStop.Enabled = False
            ProgressBar1.Visible = False

            ' Elapsed time is written only when it is positive, so a cancel in the same second a
            ' stage started leaves the earlier label text in place.
            If gCurrentTimerSeconds(lngStartTime) - lngStartTime > 0 Then
                lblQueryTime.Text = "Timer: " & gCurrentTimerSeconds(lngStartTime) - lngStartTime & " seconds. "
            End If

            lblStatus.Text = "Status: " & "Search Cancelled."
            lblStatus2.Text = ""

            lblXofY.Text = ""
            lblXofY.Visible = False
            lblEstimate.Text = ""
            lblEstimate.Visible = False

            'WARNING Do not change this order as it might mean connAsync0.State = Closed after BeginExecuteNonQuery and other errors.

            If boolCheckForAsyncResults0 = True Or connAsync0.State <> ConnectionState.Closed Then
                ' This block runs when slot 0 still awaits a result or its connection is in any
                ' state other than Closed, including Executing or Fetching. The check flag is
                ' cleared before the connection is closed so no later tick will call EndExecute on
                ' this slot.
                cmdAsync0.Dispose() 'this doesn't seem to anything to cancel for a BeginExecuteNonQuery
                'this is about as good as it gets to inform the Async command to cancel.
                boolCheckForAsyncResults0 = False
                ' Closing only when not already Closed avoids touching a connection that was never
                ' opened in this stage.
                If connAsync0.State <> ConnectionState.Closed Then
                    connAsync0.Close()
                End If
            End If
            ' Repeated unconditionally so slot 0 ends up idle even when the block above was
            ' skipped because nothing was pending.
            cmdAsync0.Dispose() 'this doesn't seem to anything to cancel for a BeginExecuteNonQuery
            'this is about as good as it gets to inform the Async command to cancel.
            boolCheckForAsyncResults0 = False

            ' Slot 1 is torn down with SqlCommand.Cancel, which asks the server to stop the
            ' running command, instead of disposing the command; the flag reset and close follow
            ' the same pattern as slot 0.
            If boolCheckForAsyncResults1 = True Or connAsync1.State <> ConnectionState.Closed Then
                cmdAsync1.Cancel()
                boolCheckForAsyncResults1 = False
                If connAsync1.State <> ConnectionState.Closed Then
                    connAsync1.Close()
                End If
            End If
            ' Unconditional cleanup for slot 1, mirroring the one for slot 0.
            cmdAsync1.Cancel()
            boolCheckForAsyncResults1 = False

        Catch ex As Exception
            ' Every handler in this form reports unexpected errors the same way: a critical
            ' message box with the error text, then gLogError with the form name and, where one
            ' exists, the query text being run.
            MsgBox("Unexpected Error - " & Err.Description, vbCritical + vbOKOnly)
            gLogError(Me.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Prompts only when a slot is busy, meaning its check flag is set or its connection is Open;
    ''' unlike the export, row-count and Get Data checks, a running timer alone does not count as
    ''' busy here, and when nothing is busy the click does nothing.
    ''' </summary>
    Private Sub btnStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStop.Click

        Try

            If boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open _
                Or boolCheckForAsyncResults1 = True Or connAsync1.State = ConnectionState.Open Then

                If MsgBox("A query is still running in the background.  Stopping it is harmless.  Would you like to stop the query?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Stop Search") = MsgBoxResult.Yes Then
                    CancelAsync()
                End If
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, vbCritical + vbOKOnly)
            gLogError(Me.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Closing while a slot is busy, or while Timer4 or Timer6 is still running, asks first;
    ''' answering No sets e.Cancel so the form stays open and the search keeps running. When nothing
    ''' is busy any connection not already Closed is closed directly.
    ''' </summary>
    Private Sub frmSearchSummary_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try

            If boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open _
                  Or boolCheckForAsyncResults1 = True Or connAsync1.State = ConnectionState.Open _
                    Or Timer4.Enabled = True Or Timer6.Enabled = True Then
                If MsgBox("A query is still running in the background.  Stopping it is harmless.  Would you like to stop the query?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Stop Search") = MsgBoxResult.Yes Then
                    CancelAsync()
                Else
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                If connAsync0.State <> ConnectionState.Closed Then
                    connAsync0.Close()
                End If
                If connAsync1.State <> ConnectionState.Closed Then
                    connAsync1.Close()
                End If
            End If

            ' Timers are stopped on every path that lets the close go ahead, so no tick can fire
            ' against a form that is being torn down.
            TurnOffAllTimers()
            ' The window size is remembered globally so the next Load restores it; a minimised
            ' window leaves the saved values unchanged.
            If Me.WindowState = FormWindowState.Maximized Then
                gboolPreviousWindowMaximized = True
            ElseIf Me.WindowState = FormWindowState.Normal Then
                gboolPreviousWindowMaximized = False
                glngPreviousWindowHeight = Me.Height
                glngPreviousWindowWidth = Me.Width
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, vbCritical + vbOKOnly)
            gLogError(Me.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Prepares both grids and the buttons, runs the project's setup script synchronously, works
    ''' out the schedule and deadline, then hands control to Timer1 for a live search or Timer2 for
    ''' an archived one. Archive mode skips the catalogue population that Timer1 performs.
    ''' </summary>
    Private Sub frmSearchResultsSummary_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            Me.Text = Me.Text & " (" & FrmSearchDefinition.strShortenedSearchDefinition & ")"

            ' Every stage timer ticks every 10 ms; each tick does one small step and returns, so
            ' long searches run as a state machine on the UI thread without freezing the form.
            Timer1.Interval = 10
            Timer2.Interval = 10
            Timer3.Interval = 10
            Timer4.Interval = 10
            Timer5.Interval = 10
            Timer6.Interval = 10
            TimerExport.Interval = 10

            ' Restores the size saved by FormClosing; a stored width or height of 0 means none was
            ' saved and the designer size is kept.
            If gboolPreviousWindowMaximized = True Then
                Me.WindowState = FormWindowState.Maximized
            Else
                If glngPreviousWindowWidth > 0 Then
                    Me.Width = glngPreviousWindowWidth
                End If
                If glngPreviousWindowHeight > 0 Then
                    Me.Height = glngPreviousWindowHeight
                End If
            End If

            grdFound.Rows.Clear()
            grdNotFound.Rows.Clear()

            lblStatus.Text = "Status: " & "Cataloging..."
            lblStatus2.Text = ""
            lblEstimate.Text = ""
            lblXofY.Text = ""

            lblXofY.Visible = False
            lblEstimate.Visible = False

            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = 10
            ProgressBar1.Value = 1
            ProgressBar1.Visible = True

            ' Resetting element 0 matters: Timer2 and Timer3 treat strDBObjectID(0) = "" as an
            ' empty object list, so stale values from a previous run would start a search over
            ' objects that no longer exist.
            strDBObjectID(0) = ""
            strObjectType(0) = ""
            strDatabaseName(0) = ""
            strOwnerName(0) = ""
            strDBObjectType(0) = ""
            strObjectName(0) = ""
            strRowsCount(0) = ""
            lngRowsCount(0) = 0
            strFoundInd(0) = ""
            strSearchTextInd(0) = ""
            strSearchNumericRangeInd(0) = ""
            strSearchDateRangeInd(0) = ""
            strCheckExistDuration(0) = ""
            strGetRowCountsDuration(0) = ""
            strGetDataDuration(0) = ""

            ' Both grids have 13 columns whose positions must match the argument order of every
            ' Rows.Add call in Timer4. Only columns 1 to 4 start visible; column 5 is toggled by
            ' chkShowTotalRecords and column 6 is shown by Timer5 when row counting begins.
            With grdFound
                .ColumnCount = 13
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .ReadOnly = True
                .Columns(0).Name = "ObjectID"
                .Columns(1).Name = "Type"
                .Columns(2).Name = "Database"
                .Columns(3).Name = "Schema (Owner)"
                .Columns(4).Name = "Table/View"
                .Columns(5).Name = "Total Rows In Table"
                ' Requests an ascending sort on column 5, the total-rows column, while the grid is
                ' still empty.
                .Sort(.Columns(5), System.ComponentModel.ListSortDirection.Ascending)
                .Columns(6).Name = "Rows Found"
                .Columns(7).Name = "SearchTextInd"
                .Columns(8).Name = "SearchNumericRangeInd"
                .Columns(9).Name = "SearchDateRangeInd"
                .Columns(10).Name = "CheckExistDuration"
                .Columns(11).Name = "GetRowCountsDuration"
                .Columns(12).Name = "GetDataDuration"
                .Columns(0).Visible = False
                .Columns(1).Visible = True
                .Columns(5).Visible = False
                .Columns(6).Visible = False
                .Columns(7).Visible = False
                .Columns(8).Visible = False
                .Columns(9).Visible = False
                .Columns(10).Visible = False
                .Columns(11).Visible = False
                .Columns(12).Visible = False
                .Columns(0).Width = 5
                ' Column widths are fractions of the grid width minus 3; for a grid 800 pixels
                ' wide, column 1 gets 0.075 * 800 - 3 = 57 and column 4 gets 0.3 * 800 - 3 = 237.
                .Columns(1).Width = ((0.075 * .Width) - 3)
                .Columns(2).Width = ((0.175 * .Width) - 3)
                .Columns(3).Width = ((0.1 * .Width) - 3)
                .Columns(4).Width = ((0.3 * .Width) - 3)
                .Columns(5).Width = ((0.15 * .Width) - 3)
                .Columns(6).Width = ((0.2 * .Width) - 3)
                .Columns(7).Width = 5
                .Columns(8).Width = 5
                .Columns(9).Width = 5
                .Columns(10).Width = 5
                .Columns(11).Width = 5
                .Columns(12).Width = 5
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .MultiSelect = True

            End With

            ' Same layout as grdFound so rows can be built with the same argument list; column 6
            ' here is named Placeholder and always receives an empty string.
            With grdNotFound
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .ReadOnly = True
                .ColumnCount = 13
                .Columns(0).Name = "ObjectID"
                .Columns(1).Name = "Type"
                .Columns(2).Name = "Database"
                .Columns(3).Name = "Schema (Owner)"
                .Columns(4).Name = "Table/View"
                .Columns(5).Name = "Total Rows In Table"
                .Sort(.Columns(5), System.ComponentModel.ListSortDirection.Ascending)
                .Columns(6).Name = "Placeholder"
                .Columns(7).Name = "SearchTextInd"
                .Columns(8).Name = "SearchNumericRangeInd"
                .Columns(9).Name = "SearchDateRangeInd"
                .Columns(10).Name = "CheckExistDuration"
                .Columns(11).Name = "GetRowCountsDuration"
                .Columns(12).Name = "GetDataDuration"
                .Columns(0).Visible = False
                .Columns(1).Visible = True
                .Columns(5).Visible = False
                .Columns(6).Visible = False
                .Columns(7).Visible = False
                .Columns(8).Visible = False
                .Columns(9).Visible = False
                .Columns(10).Visible = False
                .Columns(11).Visible = False
                .Columns(12).Visible = False
                .Columns(0).Width = 5
                .Columns(1).Width = ((0.075 * .Width) - 3)
                .Columns(2).Width = ((0.175 * .Width) - 3)
                .Columns(3).Width = ((0.1 * .Width) - 3)
                .Columns(4).Width = ((0.3 * .Width) - 3)
                .Columns(5).Width = ((0.15 * .Width) - 3)
                .Columns(6).Width = ((0.2 * .Width) - 3)
                .Columns(7).Width = 5
                .Columns(8).Width = 5
                .Columns(9).Width = 5
                .Columns(10).Width = 5
                .Columns(11).Width = 5
                .Columns(12).Width = 5
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .MultiSelect = True
            End With

            ' Clearing again after the columns are defined leaves both grids empty before any
            ' stage adds rows, which keeps the found and not-found counts at zero.
            grdFound.Rows.Clear()
            grdNotFound.Rows.Clear()

            ' In archive mode the buttons are relabelled because they read archived results rather
            ' than query the live data.
            If gboolInArchiveMode = True Then
                btnGetData.Text = "Get Archived &Data..."
                btnGetRowCounts.Text = "Get Archived &Counts"
            End If
            ' Get Data, Get Row Counts and Export stay disabled until the existence stage has
            ' produced rows; Timer4 and ShowArchive enable them again.
            If btnGetRowCounts.Enabled = True Then
                btnGetRowCounts.Enabled = False
            End If
            btnGetData.Enabled = False
            btnExport.Enabled = False

            ' DateAndTime.Timer returns seconds since midnight, so elapsed times are differences
            ' on that scale.
            lngStartTime = DateAndTime.Timer
            lblQueryTime.Text = "Timer: " & gCurrentTimerSeconds(lngStartTime) - lngStartTime & " seconds. "

            ' Every query in this form follows this pattern: a script from the project resources,
            ' a tempdb variant when the repository database is named "tempdb", and the
            ' <<PROJECTID>> token replaced by gstrProjectID. The setup script runs synchronously
            ' with 60 passed as the last argument, and its result goes into gboolError.
            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.ProjectSearchClauseSetupTempdb, "<<PROJECTID>>", gstrProjectID)
            Else
                QueryString = Replace(My.Resources.ProjectSearchClauseSetup, "<<PROJECTID>>", gstrProjectID)
            End If
            gboolError = gExecuteQueryAndReturnNothing(0, QueryString, 60)

            ' The date and time texts are joined with a space and converted implicitly to a Date;
            ' text that does not parse raises an exception that the handler below reports and
            ' logs.
            If FrmSearchDefinition.chkSchedule.Checked = True Then
                dateSchedule = (FrmSearchDefinition.pickerScheduleDate.Text & " " & FrmSearchDefinition.pickerScheduleTime.Text)
            End If

            ' Computes the deadline from the current time; Timer1 calls it again when a scheduled
            ' run actually starts, so the limit counts from the real start rather than from when
            ' the form opened.
            ResetSearchRunDuration()

            boolScheduledRunStarted = False

            ' A live search begins with one slot: waitHandles holds a single element and slot 0 is
            ' marked ready, so Timer1's first tick starts the catalogue query.
            If gboolInArchiveMode = False Then
                ReDim waitHandles(0)
                boolReadyToRunAsyncQuery0 = True
                boolCheckForAsyncResults0 = False
                Timer1.Enabled = True
            Else
                lblStatus.Text = "Status: " & "Calculating permutations..."
                Timer2.Enabled = True
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, vbCritical + vbOKOnly)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub

    ''' <summary>
    ''' Sets dateMaxSearchTime to Now plus the quantity chosen on FrmSearchDefinition in the chosen
    ''' unit. For example, 15 with "minutes" at 10:00:00 gives 10:15:00. Only "minutes", "hours" and
    ''' "seconds" are matched; any other unit, or an unchecked max-search box, leaves the previous
    ''' deadline unchanged.
    ''' </summary>
    Private Sub ResetSearchRunDuration()
        Try

            Dim tmpIntervalType As Object
            If FrmSearchDefinition.chkMaxSearch.Checked = True Then
                tmpIntervalType = FrmSearchDefinition.cmbMaxSearchUnit.SelectedItem
                ' SelectedItem is an Object, so the comparison with the unit text is resolved at
                ' run time; a combo with nothing selected matches none of the branches.
                If tmpIntervalType = "minutes" Then
                    dateMaxSearchTime = DateAdd(DateInterval.Minute, CType(FrmSearchDefinition.numMaxSearchQuantity.Value, Double), Now)
                ElseIf tmpIntervalType = "hours" Then
                    dateMaxSearchTime = DateAdd(DateInterval.Hour, CType(FrmSearchDefinition.numMaxSearchQuantity.Value, Double), Now)
                ElseIf tmpIntervalType = "seconds" Then
                    dateMaxSearchTime = DateAdd(DateInterval.Second, CType(FrmSearchDefinition.numMaxSearchQuantity.Value, Double), Now)
                End If
            End If


        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, vbCritical + vbOKOnly)
            gLogError(Me.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' In archive mode only, narrows the buttons to what the archive can supply: Get Data and Get
    ''' Row Counts are enabled only when their global archive flag is "1" and grdFound has rows.
    ''' Export is enabled when either grid has rows and is never disabled here.
    ''' </summary>
    Private Sub ShowArchive()
        Try
            If gboolInArchiveMode = True Then
                If gstrShowArchivedGetData = "1" And grdFound.Rows.Count > 0 Then
                    btnGetData.Enabled = True
                Else
                    btnGetData.Enabled = False
                End If

                If gstrShowArchivedRowCounts = "1" And grdFound.Rows.Count > 0 Then
                    btnGetRowCounts.Enabled = True
                Else
                    btnGetRowCounts.Enabled = False
                End If

                If grdFound.Rows.Count > 0 Or grdNotFound.Rows.Count > 0 Then
                    btnExport.Enabled = True
                End If
            End If


        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, vbCritical + vbOKOnly)
            gLogError(Me.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Double-clicking a found row acts like pressing Get Data; PerformClick raises the click only
    ''' when the button can be selected, so it has no effect while the button is disabled.
    ''' </summary>
    Private Sub grdFound_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdFound.DoubleClick
        btnGetData.PerformClick()
    End Sub

    ''' <summary>
    ''' Adding or removing rows in either grid re-runs ResizeControls, which is what keeps the found
    ''' and not-found count labels current as results stream in.
    ''' </summary>
    Private Sub grdFoundAvailable_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles grdFound.RowsAdded
        ResizeControls()
    End Sub

    Private Sub grdFoundAvailable_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles grdFound.RowsRemoved
        ResizeControls()
    End Sub

    Private Sub grdNotFound_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles grdNotFound.RowsAdded
        ResizeControls()
    End Sub

    Private Sub grdNotFound_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles grdNotFound.RowsRemoved
        ResizeControls()
    End Sub

    ''' <summary>
    ''' First live stage: waits for a scheduled start if one is set, starts the catalogue population
    ''' script once on slot 0, polls it each tick, and when it completes closes the connection and
    ''' starts Timer2. It also enforces the deadline while the script runs.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim strQueryString As String = ""

        Try

            ' While the scheduled time is in the future each tick only updates the status and
            ' returns. Once it is reached, the start time and deadline are reset and
            ' boolScheduledRunStarted stops this check on later ticks.
            If boolScheduledRunStarted = False Then
                If FrmSearchDefinition.chkSchedule.Checked = True Then
                    If Now < dateSchedule Then
                        lblStatus.Text = "Status: " & "Waiting until " & dateSchedule.ToString & " before searching..."
                        Exit Sub
                    Else
                        lngStartTime = DateAndTime.Timer
                        boolScheduledRunStarted = True

                        ResetSearchRunDuration()
                    End If
                End If
            Else
                ' Without a schedule boolScheduledRunStarted stays False, so the elapsed-time
                ' label is refreshed only when the query starts and when it finishes.
                lblQueryTime.Text = "Timer: " & gCurrentTimerSeconds(lngStartTime) - lngStartTime & " seconds. "
            End If

            If boolReadyToRunAsyncQuery0 = True Then
                'this is the beginning of the loop because if asyncs = 0 then waitany will equal "2"

                ProgressBar1.Visible = True
                ' The ready flag is cleared right after the Begin call, so this block runs exactly
                ' once per catalogue population.
                ProgressBar1.Value = 1
                lblStatus.Text = "Status: " & "Collecting information..."
                lblQueryTime.Text = "Timer: " & gCurrentTimerSeconds(lngStartTime) - lngStartTime & " seconds. "

                If gstrRepositoryDatabaseName = "tempdb" Then
                    strQueryString = Replace(My.Resources.PopulateDBObjectsTempdb, "<<PROJECTID>>", gstrProjectID)
                Else
                    strQueryString = Replace(My.Resources.PopulateDBObjects, "<<PROJECTID>>", gstrProjectID)
                End If

                ' The connection is reopened only when Closed, so a connection left open by an
                ' earlier stage is reused; CommandTimeout = 0 lets the command run without a time
                ' limit.
                If connAsync0.State = ConnectionState.Closed Then
                    connAsync0.ConnectionString = gstrRepositoryAsyncConnectionString
                    connAsync0.Open()
                End If
                With cmdAsync0
                    .Connection = connAsync0
                    .CommandType = CommandType.Text
                    .Parameters.Clear()
                    .CommandText = strQueryString
                    .CommandTimeout = 0
                End With
                AsyncResult0 = cmdAsync0.BeginExecuteNonQuery

                ' Storing the handle at index 0 lets WaitAny below report completion as index 0;
                ' setting the check flag tells the next ticks to poll.
                waitHandles(0) = AsyncResult0.AsyncWaitHandle
                boolCheckForAsyncResults0 = True
                boolReadyToRunAsyncQuery0 = False
                btnStop.Enabled = True
            End If

            If boolCheckForAsyncResults0 = True Then
                ' WaitAny blocks the UI thread for at most 10 ms and returns the index of a
                ' signalled handle. Index 0 means the script finished; any other return leaves the
                ' flags as they are and the next tick polls again.
                Dim handle As Integer = Threading.WaitHandle.WaitAny(waitHandles, 10, False)
                Select Case handle
                    Case 257
                        '0 timeout occurred
                    Case 0
                        'ExecuteNonQuery complete.  Combined with min() above, check handle for matching result.
                        cmdAsync0.EndExecuteNonQuery(AsyncResult0)
                        ' EndExecuteNonQuery is where a failure of the script surfaces as an
                        ' exception, which the handler below turns into a cancel; clearing the
                        ' flag afterwards marks slot 0 as finished.
                        boolCheckForAsyncResults0 = False
                    Case 258
                        'cannot occur.  Always either 0 (complete) or 257 (timeout) for executenonquery 
                End Select
            End If

            ' Both flags False means the script was started and its result consumed, so the stage
            ' hands over to Timer2. Timer1 disables itself here so it will not start the script
            ' again.
            If boolCheckForAsyncResults0 = False And boolReadyToRunAsyncQuery0 = False Then
                If connAsync0.State = ConnectionState.Open Then
                    connAsync0.Close()
                End If
                btnStop.Enabled = False
                Timer1.Enabled = False
                ProgressBar1.Visible = False
                lblQueryTime.Text = "Timer: " & gCurrentTimerSeconds(lngStartTime) - lngStartTime & " seconds. "
                lblStatus.Text = "Status: " & "Calculating workflow..."
                Timer2.Enabled = True
            End If

            ' The deadline is checked on every tick but acts only while something is outstanding,
            ' so a search that has already finished is never reported as stopped.
            If FrmSearchDefinition.chkMaxSearch.Checked = True Then
                If Now > dateMaxSearchTime _
                    And (boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open _
                         Or boolCheckForAsyncResults1 = True Or connAsync1.State = ConnectionState.Open) Then

                    CancelAsync()
                    lblStatus.Text = "Status: " & "Search was stopped because it ran longer than the predefined time limit."
                End If
            End If


        Catch ex As Exception
            ' Any failure in this stage, including one raised by EndExecuteNonQuery, cancels both
            ' slots before reporting, so no stage keeps running on a half-built catalogue.
            ProgressBar1.Visible = False
            CancelAsync()
            MsgBox("Unexpected Error - " & Err.Description, vbCritical + vbOKOnly)
            gLogError(Me.Name, strQueryString)

        End Try


    End Sub

    ''' <summary>
    ''' One-shot stage that loads the object list. In live mode it first runs the column-list script
    ''' synchronously, then reads the existence-object list over gconnRepository into the parallel
    ''' arrays, and finally either reports Done for an empty list or starts Timer3.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick

        Dim intCount As Integer = 0
        Dim drDBObjects As SqlClient.SqlDataReader
        Dim strQueryString As String = ""

        Try
            ' Disabling the timer first makes this a single step even though the work inside can
            ' outlast the 10 ms interval.
            Timer2.Enabled = False
            Cursor = Cursors.WaitCursor

            If gboolInArchiveMode = False Then
                If gstrRepositoryDatabaseName = "tempdb" Then
                    strQueryString = Replace(My.Resources.PopulateColumnListsTempdb, "<<PROJECTID>>", gstrProjectID)
                Else
                    strQueryString = Replace(My.Resources.PopulateColumnLists, "<<PROJECTID>>", gstrProjectID)
                End If
                gboolError = gExecuteQueryAndReturnNothing(0, strQueryString, 0)
            End If

            If gstrRepositoryDatabaseName = "tempdb" Then
                strQueryString = Replace(My.Resources.ListQueryForExistenceObjectsTempdb, "<<PROJECTID>>", gstrProjectID)
            Else
                strQueryString = Replace(My.Resources.ListQueryForExistenceObjects, "<<PROJECTID>>", gstrProjectID)
            End If
            drDBObjects = gExecuteQueryAndReturnDataReader(0, strQueryString, gconnRepository, False, 0)


            ' The include flags are reset only when the reader returns rows; with no rows they
            ' keep their earlier values and the arrays keep the empty element 0 from Load.
            If drDBObjects.HasRows Then
                boolIncludeViews = False
                boolIncludeTables = False
                Do While drDBObjects.Read
                    ' Each row grows every array by one element while keeping earlier values; on
                    ' the third row intCount is 2, so each array then holds indexes 0 to 2.
                    ReDim Preserve strDBObjectID(intCount)
                    ReDim Preserve strObjectType(intCount)
                    ReDim Preserve strDatabaseName(intCount)
                    ReDim Preserve strOwnerName(intCount)
                    ReDim Preserve strObjectName(intCount)
                    ReDim Preserve strRowsCount(intCount)
                    ReDim Preserve lngRowsCount(intCount)
                    ReDim Preserve strSearchTextInd(intCount)
                    ReDim Preserve strSearchNumericRangeInd(intCount)
                    ReDim Preserve strSearchDateRangeInd(intCount)
                    ReDim Preserve strCheckExistDuration(intCount)
                    ReDim Preserve strGetRowCountsDuration(intCount)
                    ReDim Preserve strGetDataDuration(intCount)

                    ' Each column is read by position, and a DBNull or Nothing becomes an empty
                    ' string; the reader's column order 0 to 11 must match the assignments in this
                    ' loop.
                    If IsDBNull(drDBObjects(0)) Or drDBObjects(0) Is Nothing Then
                        strDBObjectID(intCount) = ""
                    Else
                        strDBObjectID(intCount) = drDBObjects(0).ToString
                    End If
                    If IsDBNull(drDBObjects(1)) Or drDBObjects(1) Is Nothing Then
                        strObjectType(intCount) = ""
                    Else
                        strObjectType(intCount) = drDBObjects(1).ToString
                        ' Only the exact texts "View" and "Table" set the include flags; any other
                        ' type text is stored but sets neither.
                        If strObjectType(intCount) = "View" Then
                            boolIncludeViews = True
                        ElseIf strObjectType(intCount) = "Table" Then
                            boolIncludeTables = True
                        End If
                    End If
                    If IsDBNull(drDBObjects(2)) Or drDBObjects(2) Is Nothing Then
                        strDatabaseName(intCount) = ""
                    Else
                        strDatabaseName(intCount) = drDBObjects(2).ToString
                    End If
                    If IsDBNull(drDBObjects(3)) Or drDBObjects(3) Is Nothing Then
                        strOwnerName(intCount) = ""
                    Else
                        strOwnerName(intCount) = drDBObjects(3).ToString
                    End If
                    If IsDBNull(drDBObjects(4)) Or drDBObjects(4) Is Nothing Then
                        strObjectName(intCount) = ""
                    Else
                        strObjectName(intCount) = drDBObjects(4).ToString
                    End If
                    ' The row count is always kept as text; the numeric copy is set only for
                    ' tables, 0 when the value is null, otherwise the reader value converted to
                    ' Long.
                    If IsDBNull(drDBObjects(5)) Or drDBObjects(5) Is Nothing Then
                        strRowsCount(intCount) = ""
                        If strObjectType(intCount) = "Table" Then
                            lngRowsCount(intCount) = 0
                        End If
                    Else
                        strRowsCount(intCount) = drDBObjects(5).ToString
                        If strObjectType(intCount) = "Table" Then
                            lngRowsCount(intCount) = drDBObjects(5)
                        End If
                    End If
                    If IsDBNull(drDBObjects(6)) Or drDBObjects(6) Is Nothing Then
                        strSearchTextInd(intCount) = ""
                    Else
                        strSearchTextInd(intCount) = drDBObjects(6).ToString
                    End If
                    If IsDBNull(drDBObjects(7)) Or drDBObjects(7) Is Nothing Then
                        strSearchNumericRangeInd(intCount) = ""
                    Else
                        strSearchNumericRangeInd(intCount) = drDBObjects(7).ToString
                    End If
                    If IsDBNull(drDBObjects(8)) Or drDBObjects(8) Is Nothing Then
                        strSearchDateRangeInd(intCount) = ""
                    Else
                        strSearchDateRangeInd(intCount) = drDBObjects(8).ToString
                    End If
                    If IsDBNull(drDBObjects(9)) Or drDBObjects(9) Is Nothing Then
                        strCheckExistDuration(intCount) = ""
                    Else
                        strCheckExistDuration(intCount) = drDBObjects(9).ToString
                    End If
                    If IsDBNull(drDBObjects(10)) Or drDBObjects(10) Is Nothing Then
                        strGetRowCountsDuration(intCount) = ""
                    Else
                        strGetRowCountsDuration(intCount) = drDBObjects(10).ToString
                    End If
                    If IsDBNull(drDBObjects(11)) Or drDBObjects(11) Is Nothing Then
                        strGetDataDuration(intCount) = ""
                    Else
                        strGetDataDuration(intCount) = drDBObjects(11).ToString
                    End If
                    intCount += 1
                Loop
                ' strFoundInd is sized once here rather than inside the loop because Timer4 fills
                ' it later, one object at a time.
                ReDim Preserve strFoundInd(intCount)
            End If
            ' Closing the reader releases gconnRepository for the next command sent over it.
            If Not drDBObjects.IsClosed Then
                drDBObjects.Close()
            End If
            ' An empty first id, left over from Load when no row was read, ends the search here;
            ' otherwise the progress bar moves to 6 of 10 and Timer3 builds the existence queries.
            If strDBObjectID(0) = "" Then
                ProgressBar1.Visible = False
                lblStatus.Text = ("Status: " & "Done.")
            Else
                lblStatus.Text = "Status: " & "Building queries to check for existence of data."
                Timer3.Enabled = True
                ProgressBar1.Value = 6
                ProgressBar1.Visible = True
            End If

            lblQueryTime.Text = "Timer: " & gCurrentTimerSeconds(lngStartTime) - lngStartTime & " seconds. "

        Catch ex As Exception
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            MsgBox("Unexpected Error - " & Err.Description, vbCritical + vbOKOnly)
            gLogError(Me.Name, strQueryString)

        Finally
            Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' One-shot stage that, in live mode, runs the script that builds the existence queries, then
    ''' sets up the progress bar over the object indexes and decides how many slots Timer4 may use
    ''' before starting it.
    ''' </summary>
    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        Dim strQueryString As String = ""

        Try

            Timer3.Enabled = False
            Cursor = Cursors.WaitCursor

            If gboolInArchiveMode = False Then
                If gstrRepositoryDatabaseName = "tempdb" Then
                    strQueryString = Replace(My.Resources.BuildQueryForExistenceTempdb, "<<PROJECTID>>", gstrProjectID)
                Else
                    strQueryString = Replace(My.Resources.BuildQueryForExistence, "<<PROJECTID>>", gstrProjectID)
                End If
                intReturnCode = gExecuteQueryAndReturnNothing(0, strQueryString, 0)
            End If

            ' With no objects Timer4 is never started and the progress bar is hidden.
            If strDBObjectID(0) = "" Then
                Timer4.Enabled = False
                ProgressBar1.Visible = False

            Else
                ProgressBar1.Minimum = 0
                ' The bar runs from 0 to the last object index, matching the value
                ' Timer4LoadAsyncQueries sets from intTableCount.
                ProgressBar1.Maximum = UBound(strDBObjectID)
                ProgressBar1.Value = 0
                ProgressBar1.Visible = True

                ' Starting at -1 means the first slot to take work increments the cursor to index
                ' 0.
                intTableCount = -1
                boolReadyToRunAsyncQuery0 = False
                boolReadyToRunAsyncQuery1 = False

                ' One slot is used when there is a single object (UBound 0), when multiple threads
                ' are turned off, or in archive mode; otherwise both slots start ready. For
                ' example, 5 objects give UBound 4 and two slots, and slot 1 is armed only in that
                ' case.
                If UBound(strDBObjectID) = 0 Or gboolUseMultipleThreads = False Then
                    ReDim waitHandles(0)
                    boolReadyToRunAsyncQuery0 = True
                ElseIf gboolInArchiveMode = True Then
                    ReDim waitHandles(0)
                    boolReadyToRunAsyncQuery0 = True
                ElseIf UBound(strDBObjectID) > 0 Then
                    ReDim waitHandles(1)
                    boolReadyToRunAsyncQuery0 = True
                    boolReadyToRunAsyncQuery1 = True
                End If

                lblStatus.Text = "Status: " & "Running existence check queries."
                ' The estimate is cleared so no countdown from an earlier stage is shown before
                ' the first object's estimate is known.
                lngEstimateEndTime = 0
                Timer4.Enabled = True

            End If

        Catch ex As Exception
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            MsgBox("Unexpected Error - " & Err.Description, vbCritical + vbOKOnly)
            gLogError(Me.Name, strQueryString)

        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Starts the existence query for object intTableCount on slot intAsync (0 or 1): sets an
    ''' estimate from the stored duration when it applies, fills the query template, opens the
    ''' slot's connection if needed, begins the reader and records the slot's wait handle.
    ''' Timer4_Tick calls it only after moving the cursor to a valid index.
    ''' </summary>
    Private Sub Timer4LoadAsyncQueries(ByVal intAsync As Integer)

        Dim strQueryString As String = ""

        Try

            ' intTableCount is within the 0 to UBound range set by Timer3, so the bar's value
            ' never leaves its limits here.
            ProgressBar1.Value = intTableCount
            ProgressBar1.Visible = True

            ' A stored duration applies only when the object's indicators match the search mode.
            ' For text searches with the date filter the text and date indicators must both be
            ' "1", without it text "1" and date "0"; number searches follow the same rule with the
            ' numeric indicator; date searches need date "1" with text and numeric both "0". If
            ' gCurrentTimerSeconds returns 36000 and the stored duration is "12", the estimate
            ' becomes 36012 and Timer4 shows a countdown from 12 seconds. When nothing applies the
            ' previous estimate is kept.
            If FrmSearchDefinition.rdoSearchText.Checked = True Then
                If FrmSearchDefinition.chkDateFilter.Checked = True Then
                    If strSearchTextInd(intTableCount) = "1" And strSearchDateRangeInd(intTableCount) = "1" Then
                        If strCheckExistDuration(intTableCount) <> "" Then
                            lngEstimateEndTime = gCurrentTimerSeconds(lngStartTime) + strCheckExistDuration(intTableCount)
                        End If

                    End If
                ElseIf strSearchTextInd(intTableCount) = "1" And strSearchDateRangeInd(intTableCount) = "0" Then
                    If strCheckExistDuration(intTableCount) <> "" Then
                        lngEstimateEndTime = gCurrentTimerSeconds(lngStartTime) + strCheckExistDuration(intTableCount)
                    End If

                End If
            ElseIf FrmSearchDefinition.rdoSearchNumbers.Checked = True Then
                If FrmSearchDefinition.chkDateFilter.Checked = True Then
                    If strSearchNumericRangeInd(intTableCount) = "1" And strSearchDateRangeInd(intTableCount) = "1" Then
                        If strCheckExistDuration(intTableCount) <> "" Then
                            lngEstimateEndTime = gCurrentTimerSeconds(lngStartTime) + strCheckExistDuration(intTableCount)
                        End If

                    End If
                ElseIf strSearchNumericRangeInd(intTableCount) = "1" And strSearchDateRangeInd(intTableCount) = "0" Then
                    If strCheckExistDuration(intTableCount) <> "" Then
                        lngEstimateEndTime = gCurrentTimerSeconds(lngStartTime) + strCheckExistDuration(intTableCount)
                    End If

                End If
            ElseIf FrmSearchDefinition.rdoSearchDates.Checked = True Then
                If strSearchDateRangeInd(intTableCount) = "1" And strSearchTextInd(intTableCount) = "0" And strSearchNumericRangeInd(intTableCount) = "0" Then
                    If strCheckExistDuration(intTableCount) <> "" Then
                        lngEstimateEndTime = gCurrentTimerSeconds(lngStartTime) + strCheckExistDuration(intTableCount)
                    End If

                End If
            End If

            If gstrRepositoryDatabaseName = "tempdb" Then
                strQueryString = Replace(My.Resources.RunQueryForExistenceTempdb, "<<PROJECTID>>", gstrProjectID)
            Else
                strQueryString = Replace(My.Resources.RunQueryForExistence, "<<PROJECTID>>", gstrProjectID)
            End If

            ' The object id and the rerun flag are substituted after the project id; archive mode
            ' passes 0 and a live search passes 1.
            strQueryString = Replace(strQueryString, "<<DBOBJECTID>>", strDBObjectID(intTableCount))
            If gboolInArchiveMode = True Then
                strQueryString = Replace(strQueryString, "<<RERUN>>", "0")
            Else
                strQueryString = Replace(strQueryString, "<<RERUN>>", "1")
            End If

            ' Slot 0 and slot 1 are wired identically but to their own connection, command,
            ' IAsyncResult and wait-handle index, so results from one can never be read through
            ' the other.
            If intAsync = 0 Then
                If connAsync0.State = ConnectionState.Closed Then
                    connAsync0.ConnectionString = gstrRepositoryAsyncConnectionString
                    connAsync0.Open()
                End If
                With cmdAsync0
                    .Connection = connAsync0
                    .CommandType = CommandType.Text
                    .Parameters.Clear()
                    .CommandText = strQueryString
                    .CommandTimeout = 0
                End With
                AsyncResult0 = cmdAsync0.BeginExecuteReader
                waitHandles(0) = AsyncResult0.AsyncWaitHandle
                boolCheckForAsyncResults0 = True
            ElseIf intAsync = 1 Then
                If connAsync1.State = ConnectionState.Closed Then
                    connAsync1.ConnectionString = gstrRepositoryAsyncConnectionString
                    connAsync1.Open()
                End If
                With cmdAsync1
                    .Connection = connAsync1
                    .CommandType = CommandType.Text
                    .Parameters.Clear()
                    .CommandText = strQueryString
                    .CommandTimeout = 0
                End With
                AsyncResult1 = cmdAsync1.BeginExecuteReader
                waitHandles(1) = AsyncResult1.AsyncWaitHandle
                boolCheckForAsyncResults1 = True
            End If

            ' The label shows the zero-based index against the last index; the third of 5 objects
            ' shows "2 out of 4".
            lblXofY.Text = "Scanning table/view: " & intTableCount & " out of " & UBound(strDBObjectID)
            lblXofY.Visible = True

        Catch ex As Exception
            ' A failure to start a query cancels the whole stage rather than leaving one slot
            ' armed with no query behind it.
            CancelAsync()
            MsgBox("Unexpected Error - " & Err.Description, vbCritical + vbOKOnly)
            gLogError(Me.Name, strQueryString)
        End Try

    End Sub

    ''' <summary>
    ''' Dispatcher for the existence stage. Each tick refreshes the timer and estimate, hands the
    ''' next index to any ready slot, polls both wait handles, turns a finished slot's reader into
    ''' grid rows and re-arms that slot, then checks for completion and the deadline. With 3 objects
    ''' and two slots, slot 0 takes 0 and slot 1 takes 1; when slot 0 finishes it takes 2, and the
    ''' next slots to finish move the cursor past 2 and go idle, after which all four flags are
    ''' False and the stage ends.
    ''' </summary>
    Private Sub Timer4_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer4.Tick
        Dim drDBObjects0, drDBObjects1 As SqlClient.SqlDataReader
        Dim intCount, intCount2, intAsyncError As Integer
        Dim strQueryString As String = ""

        Try
            lblQueryTime.Text = "Timer: " & gCurrentTimerSeconds(lngStartTime) - lngStartTime & " seconds. "
            ' The countdown is shown only while the estimate lies ahead of the current reading and
            ' is hidden once it has passed.
            If lngEstimateEndTime > gCurrentTimerSeconds(lngStartTime) Then
                lblEstimate.Text = "Estimated Time Left: " & lngEstimateEndTime - gCurrentTimerSeconds(lngStartTime) & " seconds"
                lblEstimate.Visible = True
            Else
                lblEstimate.Text = ""
                lblEstimate.Visible = False
            End If

            ' Slot 0 takes the next index; if the index is past the last object no query is
            ' started and the slot simply becomes idle.
            If boolReadyToRunAsyncQuery0 = True Then
                intTableCount = intTableCount + 1
                intTableCountQuery0 = intTableCount

                If intTableCount <= UBound(strDBObjectID) Then
                    Dim tmpRowsCount As String
                    ' A numeric row count is shown with thousands separators and anything else as
                    ' "?"; the status line is cut to 80 characters.
                    If IsNumeric(strRowsCount(intTableCount)) Then
                        tmpRowsCount = FormatNumber(strRowsCount(intTableCount), 0)
                    Else
                        tmpRowsCount = "?"
                    End If
                    lblStatus.Text = Strings.Left("Scanning " & tmpRowsCount & " rows in " & strDatabaseName(intTableCount) & "." & strOwnerName(intTableCount) & "." & strObjectName(intTableCount), 80)
                    lblStatus.Visible = True

                    Timer4LoadAsyncQueries(0)
                End If

                ' The ready flag is cleared whether or not a query started; this is what lets the
                ' completion test below succeed once the list is exhausted.
                boolReadyToRunAsyncQuery0 = False
                btnStop.Enabled = True

            End If

            ' Slot 1 is served after slot 0 in the same tick, so on the first tick slot 0 gets
            ' index 0 and slot 1 gets index 1.
            If boolReadyToRunAsyncQuery1 = True Then
                intTableCount = intTableCount + 1
                intTableCountQuery1 = intTableCount

                If intTableCount <= UBound(strDBObjectID) Then
                    Dim tmpRowsCount As String
                    If IsNumeric(strRowsCount(intTableCount)) Then
                        tmpRowsCount = FormatNumber(strRowsCount(intTableCount), 0)
                    Else
                        tmpRowsCount = "?"
                    End If
                    lblStatus2.Text = Strings.Left("Scanning " & tmpRowsCount & " rows in " & strDatabaseName(intTableCount) & "." & strOwnerName(intTableCount) & "." & strObjectName(intTableCount), 80)
                    lblStatus2.Visible = True

                    Timer4LoadAsyncQueries(1)
                End If

                boolReadyToRunAsyncQuery1 = False
                btnStop.Enabled = True

            End If

            If boolCheckForAsyncResults0 = True Or boolCheckForAsyncResults1 = True Then

                'its important that we do Not check number less then count.
                intAsyncError = Threading.WaitHandle.WaitAny(waitHandles, 10, False)
                ' Only indexes 0 and 1 lead to work; any other return leaves both slots waiting,
                ' and the next tick polls again.
                Select Case intAsyncError
                    Case 257
                        '0 timeout occurred
                    Case 0
                        'first query is complete, set boolcheckforasyncresults0 = 0, boolCheckForNewAsync = 1 such that check for execute reader complete and process results
                        intCount = 0
                        ' intCount records which slot was being processed so the error handler can
                        ' re-arm just that slot; EndExecuteReader is also where a failed query
                        ' surfaces as an exception.
                        drDBObjects0 = cmdAsync0.EndExecuteReader(AsyncResult0)
                        ' In archive mode one result holds rows for many objects, each with an id
                        ' and a flag. Each row is matched by a linear search over all ids and sent
                        ' to the found or not-found grid; rows whose id or flag is null are
                        ' skipped, and the first matching id ends the search for that row.
                        If gboolInArchiveMode = True Then

                            If drDBObjects0.HasRows Then
                                Do While drDBObjects0.Read
                                    For intCount2 = 0 To UBound(strDBObjectID)
                                        If IsDBNull(drDBObjects0(0)) Or drDBObjects0(0) Is Nothing Then
                                        ElseIf IsDBNull(drDBObjects0(1)) Or drDBObjects0(1) Is Nothing Then
                                        ElseIf strDBObjectID(intCount2) = drDBObjects0(0).ToString Then
                                            If drDBObjects0(1).ToString = "1" Then
                                                ' Column 5 receives the numeric row count on the
                                                ' table branch and the row-count text otherwise;
                                                ' column 6 is left empty for the row-count stage to
                                                ' fill.
                                                If strObjectType(intCount2) = "Table" And boolIncludeViews = False Then
                                                    grdFound.Rows.Add(strDBObjectID(intCount2), strObjectType(intCount2), strDatabaseName(intCount2), strOwnerName(intCount2), strObjectName(intCount2), lngRowsCount(intCount2), "", strSearchTextInd(intCount2), strSearchNumericRangeInd(intCount2), strSearchDateRangeInd(intCount2), strCheckExistDuration(intCount2), strGetRowCountsDuration(intCount2), strGetDataDuration(intCount2))
                                                Else
                                                    grdFound.Rows.Add(strDBObjectID(intCount2), strObjectType(intCount2), strDatabaseName(intCount2), strOwnerName(intCount2), strObjectName(intCount2), strRowsCount(intCount2), "", strSearchTextInd(intCount2), strSearchNumericRangeInd(intCount2), strSearchDateRangeInd(intCount2), strCheckExistDuration(intCount2), strGetRowCountsDuration(intCount2), strGetDataDuration(intCount2))
                                                End If
                                            Else
                                                If strObjectType(intCount2) = "Table" And boolIncludeViews = False Then
                                                    grdNotFound.Rows.Add(strDBObjectID(intCount2), strObjectType(intCount2), strDatabaseName(intCount2), strOwnerName(intCount2), strObjectName(intCount2), lngRowsCount(intCount2), "", strSearchTextInd(intCount2), strSearchNumericRangeInd(intCount2), strSearchDateRangeInd(intCount2), strCheckExistDuration(intCount2), strGetRowCountsDuration(intCount2), strGetDataDuration(intCount2))
                                                Else
                                                    grdNotFound.Rows.Add(strDBObjectID(intCount2), strObjectType(intCount2), strDatabaseName(intCount2), strOwnerName(intCount2), strObjectName(intCount2), strRowsCount(intCount2), "", strSearchTextInd(intCount2), strSearchNumericRangeInd(intCount2), strSearchDateRangeInd(intCount2), strCheckExistDuration(intCount2), strGetRowCountsDuration(intCount2), strGetDataDuration(intCount2))
                                                End If
                                            End If
                                            Exit For
                                        End If
                                    Next
                                Loop
                            End If

                            ' Setting the cursor to the last index means the next slot to become
                            ' ready moves past the end and idles, since this one archive result
                            ' already covered every object.
                            intTableCount = UBound(strDBObjectID)
                        Else

                            ' In live mode the result has a single row whose first column is the
                            ' flag; it is stored at intTableCountQuery0, the index this slot was
                            ' given, not at the shared cursor.
                            If drDBObjects0.HasRows Then
                                'there is only one record returned in this query
                                Do While drDBObjects0.Read
                                    If IsDBNull(drDBObjects0(0)) Or drDBObjects0(0) Is Nothing Then
                                        strFoundInd(intTableCountQuery0) = ""
                                    Else
                                        strFoundInd(intTableCountQuery0) = drDBObjects0(0).ToString
                                    End If
                                    If strFoundInd(intTableCountQuery0) = "1" Then
                                        If strObjectType(intCount2) = "Table" And boolIncludeViews = False Then
                                            grdFound.Rows.Add(strDBObjectID(intTableCountQuery0), strObjectType(intTableCountQuery0), strDatabaseName(intTableCountQuery0), strOwnerName(intTableCountQuery0), strObjectName(intTableCountQuery0), lngRowsCount(intTableCountQuery0), "", strSearchTextInd(intTableCountQuery0), strSearchNumericRangeInd(intTableCountQuery0), strSearchDateRangeInd(intTableCountQuery0), strCheckExistDuration(intTableCountQuery0), strGetRowCountsDuration(intTableCountQuery0), strGetDataDuration(intTableCountQuery0))
                                        Else
                                            grdFound.Rows.Add(strDBObjectID(intTableCountQuery0), strObjectType(intTableCountQuery0), strDatabaseName(intTableCountQuery0), strOwnerName(intTableCountQuery0), strObjectName(intTableCountQuery0), strRowsCount(intTableCountQuery0), "", strSearchTextInd(intTableCountQuery0), strSearchNumericRangeInd(intTableCountQuery0), strSearchDateRangeInd(intTableCountQuery0), strCheckExistDuration(intTableCountQuery0), strGetRowCountsDuration(intTableCountQuery0), strGetDataDuration(intTableCountQuery0))
                                        End If
                                    Else
                                        If strDBObjectID(intTableCountQuery0) = 113 Then
                                            Console.Write("")
                                        End If
                                        If strObjectType(intCount2) = "Table" And boolIncludeViews = False Then
                                            grdNotFound.Rows.Add(strDBObjectID(intTableCountQuery0), strObjectType(intTableCountQuery0), strDatabaseName(intTableCountQuery0), strOwnerName(intTableCountQuery0), strObjectName(intTableCountQuery0), lngRowsCount(intTableCountQuery0), "", strSearchTextInd(intTableCountQuery0), strSearchNumericRangeInd(intTableCountQuery0), strSearchDateRangeInd(intTableCountQuery0), strCheckExistDuration(intTableCountQuery0), strGetRowCountsDuration(intTableCountQuery0), strGetDataDuration(intTableCountQuery0))
                                        Else
                                            grdNotFound.Rows.Add(strDBObjectID(intTableCountQuery0), strObjectType(intTableCountQuery0), strDatabaseName(intTableCountQuery0), strOwnerName(intTableCountQuery0), strObjectName(intTableCountQuery0), strRowsCount(intTableCountQuery0), "", strSearchTextInd(intTableCountQuery0), strSearchNumericRangeInd(intTableCountQuery0), strSearchDateRangeInd(intTableCountQuery0), strCheckExistDuration(intTableCountQuery0), strGetRowCountsDuration(intTableCountQuery0), strGetDataDuration(intTableCountQuery0))
                                        End If
                                    End If
                                Loop
                            End If

                        End If
                        ' Closing the reader frees connAsync0 for the next query this slot will
                        ' start.
                        If Not drDBObjects0.IsClosed Then
                            drDBObjects0.Close()
                        End If
                        boolCheckForAsyncResults0 = False
                        ' A completed operation's wait handle stays signalled, so it is replaced
                        ' with a fresh unsignalled event; leaving it would make WaitAny return 0
                        ' on every tick even while the slot is idle.
                        waitHandles(0) = New Threading.ManualResetEvent(False)
                        ' Re-arming the ready flag lets the next tick hand this slot the next
                        ' index.
                        boolReadyToRunAsyncQuery0 = True
                        lblStatus.Text = ""

                    ' Slot 1 completion mirrors slot 0, using cmdAsync1, intTableCountQuery1,
                    ' lblStatus2 and index 1 of waitHandles.
                    Case 1
                        'second query is complete, set boolcheckforasyncresults1 = 0, boolCheckForNewAsync = 1 such that check for execute reader complete and process results
                        intCount = 1
                        drDBObjects1 = cmdAsync1.EndExecuteReader(AsyncResult1)
                        If gboolInArchiveMode = True Then

                            If drDBObjects1.HasRows Then
                                Do While drDBObjects1.Read
                                    For intCount2 = 0 To UBound(strDBObjectID)
                                        If IsDBNull(drDBObjects1(0)) Or drDBObjects1(0) Is Nothing Then
                                        ElseIf IsDBNull(drDBObjects1(1)) Or drDBObjects1(1) Is Nothing Then
                                        ElseIf strDBObjectID(intCount2) = drDBObjects1(0).ToString Then
                                            If drDBObjects1(1).ToString = "1" Then
                                                If strObjectType(intCount2) = "Table" And boolIncludeViews = False Then
                                                    grdFound.Rows.Add(strDBObjectID(intCount2), strObjectType(intCount2), strDatabaseName(intCount2), strOwnerName(intCount2), strObjectName(intCount2), lngRowsCount(intCount2), "", strSearchTextInd(intCount2), strSearchNumericRangeInd(intCount2), strSearchDateRangeInd(intCount2), strCheckExistDuration(intCount2), strGetRowCountsDuration(intCount2), strGetDataDuration(intCount2))
                                                Else
                                                    grdFound.Rows.Add(strDBObjectID(intCount2), strObjectType(intCount2), strDatabaseName(intCount2), strOwnerName(intCount2), strObjectName(intCount2), strRowsCount(intCount2), "", strSearchTextInd(intCount2), strSearchNumericRangeInd(intCount2), strSearchDateRangeInd(intCount2), strCheckExistDuration(intCount2), strGetRowCountsDuration(intCount2), strGetDataDuration(intCount2))
                                                End If
                                            Else
                                                If strObjectType(intCount2) = "Table" And boolIncludeViews = False Then
                                                    grdNotFound.Rows.Add(strDBObjectID(intCount2), strObjectType(intCount2), strDatabaseName(intCount2), strOwnerName(intCount2), strObjectName(intCount2), lngRowsCount(intCount2), "", strSearchTextInd(intCount2), strSearchNumericRangeInd(intCount2), strSearchDateRangeInd(intCount2), strCheckExistDuration(intCount2), strGetRowCountsDuration(intCount2), strGetDataDuration(intCount2))
                                                Else
                                                    grdNotFound.Rows.Add(strDBObjectID(intCount2), strObjectType(intCount2), strDatabaseName(intCount2), strOwnerName(intCount2), strObjectName(intCount2), strRowsCount(intCount2), "", strSearchTextInd(intCount2), strSearchNumericRangeInd(intCount2), strSearchDateRangeInd(intCount2), strCheckExistDuration(intCount2), strGetRowCountsDuration(intCount2), strGetDataDuration(intCount2))
                                                End If
                                            End If
                                            Exit For
                                        End If
                                    Next
                                Loop
                            End If
                            ' As for slot 0, the archive result covers every object, so the cursor
                            ' jumps to the last index.
                            intTableCount = UBound(strDBObjectID)
                        Else
                            If drDBObjects1.HasRows Then
                                'there is only one record returned in this query
                                Do While drDBObjects1.Read
                                    If IsDBNull(drDBObjects1(0)) Or drDBObjects1(0) Is Nothing Then
                                        strFoundInd(intTableCountQuery1) = ""
                                    Else
                                        strFoundInd(intTableCountQuery1) = drDBObjects1(0).ToString
                                    End If
                                    If strFoundInd(intTableCountQuery1) = "1" Then
                                        If strObjectType(intCount2) = "Table" And boolIncludeViews = False Then
                                            grdFound.Rows.Add(strDBObjectID(intTableCountQuery1), strObjectType(intTableCountQuery1), strDatabaseName(intTableCountQuery1), strOwnerName(intTableCountQuery1), strObjectName(intTableCountQuery1), lngRowsCount(intTableCountQuery1), "", strSearchTextInd(intTableCountQuery1), strSearchNumericRangeInd(intTableCountQuery1), strSearchDateRangeInd(intTableCountQuery1), strCheckExistDuration(intTableCountQuery1), strGetRowCountsDuration(intTableCountQuery1), strGetDataDuration(intTableCountQuery1))
                                        Else
                                            grdFound.Rows.Add(strDBObjectID(intTableCountQuery1), strObjectType(intTableCountQuery1), strDatabaseName(intTableCountQuery1), strOwnerName(intTableCountQuery1), strObjectName(intTableCountQuery1), strRowsCount(intTableCountQuery1), "", strSearchTextInd(intTableCountQuery1), strSearchNumericRangeInd(intTableCountQuery1), strSearchDateRangeInd(intTableCountQuery1), strCheckExistDuration(intTableCountQuery1), strGetRowCountsDuration(intTableCountQuery1), strGetDataDuration(intTableCountQuery1))
                                        End If
                                    Else
                                        If strDBObjectID(intTableCountQuery1) = 113 Then
                                            Console.Write("")
                                        End If
                                        If strObjectType(intCount2) = "Table" And boolIncludeViews = False Then
                                            grdNotFound.Rows.Add(strDBObjectID(intTableCountQuery1), strObjectType(intTableCountQuery1), strDatabaseName(intTableCountQuery1), strOwnerName(intTableCountQuery1), strObjectName(intTableCountQuery1), lngRowsCount(intTableCountQuery1), "", strSearchTextInd(intTableCountQuery1), strSearchNumericRangeInd(intTableCountQuery1), strSearchDateRangeInd(intTableCountQuery1), strCheckExistDuration(intTableCountQuery1), strGetRowCountsDuration(intTableCountQuery1), strGetDataDuration(intTableCountQuery1))
                                        Else
                                            grdNotFound.Rows.Add(strDBObjectID(intTableCountQuery1), strObjectType(intTableCountQuery1), strDatabaseName(intTableCountQuery1), strOwnerName(intTableCountQuery1), strObjectName(intTableCountQuery1), strRowsCount(intTableCountQuery1), "", strSearchTextInd(intTableCountQuery1), strSearchNumericRangeInd(intTableCountQuery1), strSearchDateRangeInd(intTableCountQuery1), strCheckExistDuration(intTableCountQuery1), strGetRowCountsDuration(intTableCountQuery1), strGetDataDuration(intTableCountQuery1))
                                        End If
                                    End If
                                Loop
                            End If
                        End If
                        ' Closing the reader frees connAsync1 for the next query.
                        If Not drDBObjects1.IsClosed Then
                            drDBObjects1.Close()
                        End If
                        boolCheckForAsyncResults1 = False
                        ' Replaced with an unsignalled event for the same reason as slot 0, so
                        ' WaitAny stops reporting this slot until its next query starts.
                        waitHandles(1) = New Threading.ManualResetEvent(False)
                        boolReadyToRunAsyncQuery1 = True
                        lblStatus2.Text = ""

                    Case 258
                        'cannot occur.  Always either 0 (complete) or 257 (timeout) for executenonquery 
                End Select

                ' Buttons are enabled as soon as either grid has rows, so results can be used
                ' while the search continues; in archive mode ShowArchive then narrows them to
                ' what the archive supports.
                If grdFound.Rows.Count > 0 Or grdNotFound.Rows.Count > 0 Then
                    btnExport.Enabled = True
                End If
                If grdFound.Rows.Count > 0 Then
                    btnGetRowCounts.Enabled = True
                    btnGetData.Enabled = True

                    If gboolInArchiveMode = True Then
                        ShowArchive()
                    End If
                End If

            End If

            ' All four flags False means neither slot has a query running or waiting to start,
            ' which happens only after each armed slot has moved past the last index. Both
            ' connections are then closed, the stage's UI is reset, and TimerTrackExists is
            ' started.
            If boolCheckForAsyncResults0 = False And boolReadyToRunAsyncQuery0 = False _
                And boolCheckForAsyncResults1 = False And boolReadyToRunAsyncQuery1 = False Then

                If connAsync0.State = ConnectionState.Open Then
                    connAsync0.Close()
                End If
                If connAsync1.State = ConnectionState.Open Then
                    connAsync1.Close()
                End If
                btnStop.Enabled = False
                Timer4.Enabled = False
                ProgressBar1.Visible = False
                lblQueryTime.Text = "Timer: " & gCurrentTimerSeconds(lngStartTime) - lngStartTime & " seconds. "
                lblEstimate.Text = ""
                lblEstimate.Visible = False
                lblXofY.Text = ""
                lblXofY.Visible = False
                lblStatus.Text = "Status: Completed at " & TimeOfDay
                lblStatus2.Text = ""
                lblStatus2.Visible = False

                TimerTrackExists.Enabled = True
            End If

            ' Same deadline check as Timer1, applied while either slot still has work.
            If FrmSearchDefinition.chkMaxSearch.Checked = True Then
                If Now > dateMaxSearchTime _
                    And (boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open _
                         Or boolCheckForAsyncResults1 = True Or connAsync1.State = ConnectionState.Open) Then

                    CancelAsync()
                    lblStatus.Text = "Status: " & "Search was stopped because it ran longer than the predefined time limit."
                End If
            End If

        Catch ex As Exception
            ' On error the user may continue: Yes re-arms only the slot named by intCount, 0 when
            ' the failure happened before any result was being read, and restarts the timer. The
            ' object that failed is not retried because the cursor has already moved on. No
            ' cancels everything.
            Timer4.Enabled = False
            If MsgBox("Unexpected Error - " & Err.Description & vbCrLf & vbCrLf & vbCrLf & "Continue Searching?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                If intCount = 1 Then
                    boolCheckForAsyncResults1 = False
                    boolReadyToRunAsyncQuery1 = True
                ElseIf intCount = 0 Then
                    boolCheckForAsyncResults0 = False
                    boolReadyToRunAsyncQuery0 = True
                End If
                Timer4.Enabled = True
            Else
                CancelAsync()
            End If

            gLogError(Me.Name, strQueryString)

        End Try
    End Sub

    ''' <summary>
    ''' One-shot step after the existence stage. In live mode it runs the execution-estimate script
    ''' with &lt;&lt;STAGE&gt;&gt; replaced by the N-prefixed literal CHECK_EXIST_DURATION; the
    ''' row-count stage uses the same template with GET_ROW_COUNTS_DURATION. The status ends as Done
    ''' whether or not the script succeeds.
    ''' </summary>
    Private Sub TimerTrackExists_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerTrackExists.Tick
        Dim strQueryString As String = ""

        Try
            Cursor = Cursors.WaitCursor
            TimerTrackExists.Enabled = False
            If gboolInArchiveMode = False Then
                If gstrRepositoryDatabaseName = "tempdb" Then
                    strQueryString = Replace(My.Resources.TrackExecutionEstimateTempdb, "<<PROJECTID>>", gstrProjectID)
                Else
                    strQueryString = Replace(My.Resources.TrackExecutionEstimate, "<<PROJECTID>>", gstrProjectID)
                End If
                strQueryString = Replace(strQueryString, "<<STAGE>>", "N'CHECK_EXIST_DURATION'")
                gExecuteQueryAndReturnNothing(0, strQueryString, 60)
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, vbCritical + vbOKOnly)
            gLogError(Me.Name, strQueryString)

        Finally
            lblStatus.Text = ("Status: " & "Done.")
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' One-shot setup for row counting. It resets the start time and deadline, disables the action
    ''' buttons, shows the Rows Found column, runs the count-query build script in live mode, then
    ''' chooses one or two slots over the grdFound rows and starts Timer6.
    ''' </summary>
    Private Sub Timer5_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer5.Tick

        Dim strQueryString As String = ""

        Try

            Cursor = Cursors.WaitCursor

            Timer5.Enabled = False
            lngStartTime = DateAndTime.Timer
            ResetSearchRunDuration()
            btnGetRowCounts.Enabled = False
            btnGetData.Enabled = False
            btnExport.Enabled = False

            ' Column 6 becomes visible here because it receives the counts that Timer6 writes.
            If grdFound.Columns(6).Visible = False Then grdFound.Columns(6).Visible = True

            If gboolInArchiveMode = False Then
                If gstrRepositoryDatabaseName = "tempdb" Then
                    strQueryString = Replace(My.Resources.BuildQueryForCountTempdb, "<<PROJECTID>>", gstrProjectID)
                Else
                    strQueryString = Replace(My.Resources.BuildQueryForCount, "<<PROJECTID>>", gstrProjectID)
                End If
                intReturnCode = gExecuteQueryAndReturnNothing(0, strQueryString, 0)
            End If

            If grdFound.Rows.Count = 0 Then
                Timer6.Enabled = False
                ProgressBar1.Visible = False
            Else
                ProgressBar1.Minimum = 0
                ' The bar runs from 0 to the last row index of grdFound, matching the value
                ' Timer6LoadAsyncQueries sets from intTableCount.
                ProgressBar1.Maximum = grdFound.Rows.Count - 1
                ProgressBar1.Value = 0
                ProgressBar1.Visible = True

                intTableCount = -1
                boolReadyToRunAsyncQuery0 = False
                boolReadyToRunAsyncQuery1 = False

                ' One slot is used when grdFound has a single row or multiple threads are off,
                ' otherwise two. Unlike Timer3, archive mode does not force a single slot here. An
                ' empty grid never reaches this point because the branch above stops Timer6.
                If grdFound.Rows.Count - 1 = 0 Or gboolUseMultipleThreads = False Then
                    ReDim waitHandles(0)
                    boolReadyToRunAsyncQuery0 = True
                ElseIf grdFound.Rows.Count - 1 > 0 Then
                    ReDim waitHandles(1)
                    boolReadyToRunAsyncQuery0 = True
                    boolReadyToRunAsyncQuery1 = True
                End If


                lngEstimateEndTime = 0
                Timer6.Enabled = True

            End If

        Catch ex As Exception
            Timer5.Enabled = False
            Timer6.Enabled = False
            MsgBox("Unexpected Error - " & Err.Description, vbCritical + vbOKOnly)
            gLogError(Me.Name, strQueryString)

        Finally
            Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Starts the row-count query for grdFound row intTableCount on slot intAsync. It mirrors
    ''' Timer4LoadAsyncQueries but reads the indicators from hidden cells 7 to 9, the stored
    ''' duration from cell 11 and the object id from cell 0 of the grid row, so it depends on the
    ''' column order set up in Load.
    ''' </summary>
    Private Sub Timer6LoadAsyncQueries(ByVal intAsync As Integer)
        Dim strQueryString As String = ""

        Try
            ProgressBar1.Value = intTableCount
            ProgressBar1.Visible = True
            lblEstimate.Text = ""
            lblEstimate.Visible = False

            If FrmSearchDefinition.rdoSearchText.Checked = True Then
                If FrmSearchDefinition.chkDateFilter.Checked = True Then
                    ' Cell values are Objects compared with "1" at run time; the applicability
                    ' rules for the estimate match those used in the existence stage.
                    If grdFound.Rows(intTableCount).Cells(7).Value = "1" And grdFound.Rows(intTableCount).Cells(9).Value = "1" Then
                        If grdFound.Rows(intTableCount).Cells(11).Value <> "" Then
                            lngEstimateEndTime = gCurrentTimerSeconds(lngStartTime) + grdFound.Rows(intTableCount).Cells(11).Value
                        End If

                    End If
                Else
                    If grdFound.Rows(intTableCount).Cells(7).Value = "1" And grdFound.Rows(intTableCount).Cells(9).Value = "0" Then
                        If grdFound.Rows(intTableCount).Cells(11).Value <> "" Then
                            lngEstimateEndTime = gCurrentTimerSeconds(lngStartTime) + grdFound.Rows(intTableCount).Cells(11).Value
                        End If

                    End If
                End If
            ElseIf FrmSearchDefinition.rdoSearchNumbers.Checked = True Then
                If FrmSearchDefinition.chkDateFilter.Checked = True Then
                    If grdFound.Rows(intTableCount).Cells(8).Value = "1" And grdFound.Rows(intTableCount).Cells(9).Value = "1" Then
                        If grdFound.Rows(intTableCount).Cells(11).Value <> "" Then
                            lngEstimateEndTime = gCurrentTimerSeconds(lngStartTime) + grdFound.Rows(intTableCount).Cells(11).Value
                        End If

                    End If
                Else
                    If grdFound.Rows(intTableCount).Cells(8).Value = "1" And grdFound.Rows(intTableCount).Cells(9).Value = "0" Then
                        If grdFound.Rows(intTableCount).Cells(11).Value <> "" Then
                            lngEstimateEndTime = gCurrentTimerSeconds(lngStartTime) + grdFound.Rows(intTableCount).Cells(11).Value
                        End If

                    End If
                End If
            ElseIf FrmSearchDefinition.rdoSearchDates.Checked = True Then
                If grdFound.Rows(intTableCount).Cells(9).Value = "1" And grdFound.Rows(intTableCount).Cells(7).Value = "0" And grdFound.Rows(intTableCount).Cells(8).Value = "0" Then
                    If grdFound.Rows(intTableCount).Cells(11).Value <> "" Then
                        lngEstimateEndTime = gCurrentTimerSeconds(lngStartTime) + grdFound.Rows(intTableCount).Cells(11).Value
                    End If

                End If
            End If

            If gstrRepositoryDatabaseName = "tempdb" Then
                strQueryString = Replace(My.Resources.RunQueryForCountTempdb, "<<PROJECTID>>", gstrProjectID)
            Else
                strQueryString = Replace(My.Resources.RunQueryForCount, "<<PROJECTID>>", gstrProjectID)
            End If

            ' The object id comes from hidden column 0 of the row being counted, so the grid's
            ' sort order only changes which row is counted first, not which id is sent.
            strQueryString = Replace(strQueryString, "<<DBOBJECTID>>", grdFound.Rows(intTableCount).Cells(0).Value)
            If gboolInArchiveMode = True Then
                strQueryString = Replace(strQueryString, "<<RERUN>>", "0")
            Else
                strQueryString = Replace(strQueryString, "<<RERUN>>", "1")
            End If

            If intAsync = 0 Then
                If connAsync0.State = ConnectionState.Closed Then
                    connAsync0.ConnectionString = gstrRepositoryAsyncConnectionString
                    connAsync0.Open()
                End If
                With cmdAsync0
                    .Connection = connAsync0
                    .CommandType = CommandType.Text
                    .Parameters.Clear()
                    .CommandText = strQueryString
                    .CommandTimeout = 0
                End With
                AsyncResult0 = cmdAsync0.BeginExecuteReader
                waitHandles(0) = AsyncResult0.AsyncWaitHandle
                boolCheckForAsyncResults0 = True
            ElseIf intAsync = 1 Then
                If connAsync1.State = ConnectionState.Closed Then
                    connAsync1.ConnectionString = gstrRepositoryAsyncConnectionString
                    connAsync1.Open()
                End If
                With cmdAsync1
                    .Connection = connAsync1
                    .CommandType = CommandType.Text
                    .Parameters.Clear()
                    .CommandText = strQueryString
                    .CommandTimeout = 0
                End With
                AsyncResult1 = cmdAsync1.BeginExecuteReader
                waitHandles(1) = AsyncResult1.AsyncWaitHandle
                boolCheckForAsyncResults1 = True
            End If

            ' The label is one-based here; row index 0 of 3 rows shows "1 out of 3".
            lblXofY.Text = "Scanning table/view: " & intTableCount + 1 & " out of " & grdFound.Rows.Count
            lblXofY.Visible = True

        Catch ex As Exception
            CancelAsync()
            MsgBox("Unexpected Error - " & Err.Description, vbCritical + vbOKOnly)
            gLogError(Me.Name, strQueryString)

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Dispatcher for the row-count stage, following the same slot protocol as Timer4_Tick but
    ''' bounded by grdFound.Rows.Count. It writes each count into column 6 of the matching row and
    ''' starts TimerTrackCounts once both slots are idle.
    ''' </summary>
    Private Sub Timer6_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer6.Tick

        Dim drDBObjects0, drDBObjects1 As SqlClient.SqlDataReader
        Dim intCount2, intAsyncError As Integer
        Dim strQueryString As String = ""

        Try

            lblQueryTime.Text = "Timer: " & gCurrentTimerSeconds(lngStartTime) - lngStartTime & " seconds. "
            If lngEstimateEndTime > gCurrentTimerSeconds(lngStartTime) Then
                lblEstimate.Text = "Estimated Time Left: " & lngEstimateEndTime - gCurrentTimerSeconds(lngStartTime) & " seconds"
                lblEstimate.Visible = True
            Else
                lblEstimate.Text = ""
                lblEstimate.Visible = False
            End If

            If boolReadyToRunAsyncQuery0 = True Then
                'this is the beginning of the loop because if asyncs = 0 then waitany will equal "2"

                intTableCount = intTableCount + 1
                ' The index is saved before the bounds check, so a slot that moves past the last
                ' row still records an index, but starts no query.
                intTableCountQuery0 = intTableCount
                ' The test is less than Rows.Count because these indexes are grid row indexes;
                ' with 3 rows, indexes 0 to 2 start queries and 3 idles the slot.
                If intTableCount < grdFound.Rows.Count Then
                    Dim tmpRowsCount As String
                    tmpRowsCount = "?"
                    ' Cell 5 holds either a Long or text depending on how Timer4 built the row, so
                    ' it is converted to text before the numeric check.
                    If IsNumeric(grdFound.Rows(intTableCountQuery0).Cells(5).Value.ToString) Then
                        tmpRowsCount = FormatNumber(grdFound.Rows(intTableCountQuery0).Cells(5).Value.ToString, 0)
                    End If
                    lblStatus.Text = Strings.Left("Scanning " & tmpRowsCount & " rows in " & grdFound.Rows(intTableCount).Cells(2).Value & "." & grdFound.Rows(intTableCount).Cells(3).Value & "." & grdFound.Rows(intTableCount).Cells(4).Value, 80)
                    lblStatus.Visible = True

                    Timer6LoadAsyncQueries(0)
                End If

                boolReadyToRunAsyncQuery0 = False
                btnStop.Enabled = True

            End If

            If boolReadyToRunAsyncQuery1 = True Then
                'this is the beginning of the loop because if asyncs = 0 then waitany will equal "2"

                intTableCount = intTableCount + 1
                ' Slot 1 takes the index after slot 0's in the same tick, as in the existence
                ' stage.
                intTableCountQuery1 = intTableCount
                If intTableCount < grdFound.Rows.Count Then
                    Dim tmpRowsCount As String
                    tmpRowsCount = "?"
                    If IsNumeric(grdFound.Rows(intTableCountQuery1).Cells(5).Value.ToString) Then
                        tmpRowsCount = FormatNumber(grdFound.Rows(intTableCountQuery1).Cells(5).Value.ToString, 0)
                    End If
                    lblStatus2.Text = Strings.Left("Scanning " & tmpRowsCount & " rows in " & grdFound.Rows(intTableCount).Cells(2).Value & "." & grdFound.Rows(intTableCount).Cells(3).Value & "." & grdFound.Rows(intTableCount).Cells(4).Value, 80)
                    lblStatus2.Visible = True

                    Timer6LoadAsyncQueries(1)
                End If

                boolReadyToRunAsyncQuery1 = False
                btnStop.Enabled = True

            End If

            If boolCheckForAsyncResults0 = True Or boolCheckForAsyncResults1 = True Then

                'its important that we do Not check number less then count.
                intAsyncError = Threading.WaitHandle.WaitAny(waitHandles, 10, False)
                ' As in Timer4, only indexes 0 and 1 lead to work; anything else waits for the
                ' next tick.
                Select Case intAsyncError
                    Case 257
                        '0 timeout occurred
                    Case 0
                        'first query is complete, set boolcheckforasyncresults0 = 0, boolCheckForNewAsync = 1 such that check for execute reader complete and process results

                        drDBObjects0 = cmdAsync0.EndExecuteReader(AsyncResult0)
                        ' In archive mode the result holds an id and a count per row, and each row
                        ' is matched to a grid row by comparing its first column with hidden
                        ' column 0.
                        If gboolInArchiveMode = True Then

                            'in this case we can do a query to get the ArchivedCounts.
                            If drDBObjects0.HasRows Then
                                Do While drDBObjects0.Read
                                    For intCount2 = 0 To grdFound.Rows.Count - 1
                                        If grdFound.Rows(intCount2).Cells(0).Value.ToString = drDBObjects0(0).ToString Then
                                            'if archive mode, then just display the results
                                            'if the archive stored "" then just leave value null
                                            grdFound.Rows(intCount2).Cells(6).Value = drDBObjects0(1)
                                            Exit For
                                        End If
                                    Next
                                Loop
                            End If

                            ' The archive result covers every row, so the cursor jumps to the last
                            ' row and the next ready slot idles.
                            intTableCount = grdFound.Rows.Count - 1

                        Else
                            ' In live mode the single result value is written to the row this slot
                            ' was given, intTableCountQuery0, not to the shared cursor.
                            If drDBObjects0.HasRows Then
                                'there is only one record returned in this query
                                Do While drDBObjects0.Read
                                    'display count of matching rows for text search
                                    grdFound.Rows(intTableCountQuery0).Cells(6).Value = drDBObjects0(0)

                                Loop
                            End If
                        End If

                        If Not drDBObjects0.IsClosed Then
                            drDBObjects0.Close()
                        End If

                        boolCheckForAsyncResults0 = False
                        ' Replaced with an unsignalled event so WaitAny does not keep reporting
                        ' this finished slot.
                        waitHandles(0) = New Threading.ManualResetEvent(False)
                        boolReadyToRunAsyncQuery0 = True

                    ' Slot 1 completion mirrors slot 0, using intTableCountQuery1 and index 1 of
                    ' waitHandles.
                    Case 1
                        'second query is complete, set boolcheckforasyncresults1 = 0, boolCheckForNewAsync = 1 such that check for execute reader complete and process results

                        drDBObjects1 = cmdAsync1.EndExecuteReader(AsyncResult1)
                        If gboolInArchiveMode = True Then

                            'in this case we can do a query to get the ArchivedCounts.
                            If drDBObjects1.HasRows Then
                                Do While drDBObjects1.Read
                                    For intCount2 = 0 To grdFound.Rows.Count - 1
                                        If grdFound.Rows(intCount2).Cells(0).Value.ToString = drDBObjects1(0).ToString Then
                                            'if archive mode, then just display the results
                                            'if the archive stored "" then just leave value null
                                            grdFound.Rows(intCount2).Cells(6).Value = drDBObjects1(1)
                                            Exit For
                                        End If
                                    Next
                                Loop
                            End If

                            ' Same cursor jump as for slot 0 once the archive counts have been
                            ' written.
                            intTableCount = grdFound.Rows.Count - 1

                        Else
                            If drDBObjects1.HasRows Then
                                'there is only one record returned in this query
                                Do While drDBObjects1.Read
                                    'display count of matching rows for text search
                                    grdFound.Rows(intTableCountQuery1).Cells(6).Value = drDBObjects1(0)
                                Loop
                            End If
                        End If

                        If Not drDBObjects1.IsClosed Then
                            drDBObjects1.Close()
                        End If

                        boolCheckForAsyncResults1 = False
                        ' Replaced with an unsignalled event for the same reason as slot 0.
                        waitHandles(1) = New Threading.ManualResetEvent(False)
                        boolReadyToRunAsyncQuery1 = True
                    Case 258
                        'cannot occur.  Always either 0 (complete) or 257 (timeout) for executenonquery 
                End Select

                ' Export and Get Data become available while counting continues; Get Row Counts is
                ' re-enabled only at completion below.
                If grdFound.Rows.Count > 0 Or grdNotFound.Rows.Count > 0 Then
                    btnExport.Enabled = True
                End If
                If grdFound.Rows.Count > 0 Then
                    btnGetData.Enabled = True
                    If gboolInArchiveMode = True Then
                        ShowArchive()
                    End If
                End If

            End If

            ' Completion works as in Timer4: once neither slot has a query running or pending,
            ' both connections are closed, the UI is reset and the timing script for the row-count
            ' stage is started.
            If boolCheckForAsyncResults0 = False And boolReadyToRunAsyncQuery0 = False _
            And boolCheckForAsyncResults1 = False And boolReadyToRunAsyncQuery1 = False Then

                If connAsync0.State = ConnectionState.Open Then
                    connAsync0.Close()
                End If
                If connAsync1.State = ConnectionState.Open Then
                    connAsync1.Close()
                End If
                btnStop.Enabled = False
                Timer6.Enabled = False
                ProgressBar1.Visible = False
                lblQueryTime.Text = "Timer: " & gCurrentTimerSeconds(lngStartTime) - lngStartTime & " seconds. "
                lblEstimate.Text = ""
                lblEstimate.Visible = False
                lblXofY.Text = ""
                lblXofY.Visible = False
                lblStatus.Text = "Status: " & "Done."
                lblStatus2.Text = ""
                lblStatus2.Visible = False
                If grdFound.Rows.Count > 0 Then
                    btnGetRowCounts.Enabled = True
                End If

                TimerTrackCounts.Enabled = True
            End If

            ' Same deadline check as the other stages.
            If FrmSearchDefinition.chkMaxSearch.Checked = True Then
                If Now > dateMaxSearchTime _
                    And (boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open _
                         Or boolCheckForAsyncResults1 = True Or connAsync1.State = ConnectionState.Open) Then

                    CancelAsync()
                    lblStatus.Text = "Status: " & "Search was stopped because it ran longer than the predefined time limit."
                End If
            End If

        Catch ex As Exception
            ' Any failure in this stage stops Timer6 and cancels both slots before reporting.
            Timer6.Enabled = False
            CancelAsync()
            ProgressBar1.Visible = False
            lblQueryTime.Text = "Timer: " & gCurrentTimerSeconds(lngStartTime) - lngStartTime & " seconds. "
            MsgBox("Unexpected Error - " & Err.Description, vbCritical + vbOKOnly)
            gLogError(Me.Name, strQueryString)

        Finally
            Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' One-shot step after row counting: in live mode it runs the execution-estimate template with
    ''' GET_ROW_COUNTS_DURATION as the stage; the status ends as Done whether or not it succeeds.
    ''' </summary>
    Private Sub TimerTrackCounts_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerTrackCounts.Tick
        Dim strQueryString As String = ""

        Try
            TimerTrackCounts.Enabled = False

            If gboolInArchiveMode = False Then
                If gstrRepositoryDatabaseName = "tempdb" Then
                    strQueryString = Replace(My.Resources.TrackExecutionEstimateTempdb, "<<PROJECTID>>", gstrProjectID)
                Else
                    strQueryString = Replace(My.Resources.TrackExecutionEstimate, "<<PROJECTID>>", gstrProjectID)
                End If
                strQueryString = Replace(strQueryString, "<<STAGE>>", "N'GET_ROW_COUNTS_DURATION'")
                gExecuteQueryAndReturnNothing(0, strQueryString, 60)
            End If


        Catch ex As Exception
            TimerTrackCounts.Enabled = False
            MsgBox("Unexpected Error - " & Err.Description, vbCritical + vbOKOnly)
            gLogError(Me.Name, strQueryString)

        Finally
            lblStatus.Text = "Status: " & "Done."
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Shows the export dialog and, on OK, writes both grids in the format held in
    ''' gstrExportFormat: an Excel workbook, XML data and schema files, delimited or fixed-length
    ''' text, or repository tables via a script. LngReturn tracks the outcome: it is set to 1 after
    ''' a format branch completes and to 2 when the dialog is not confirmed. If it is still 0 when
    ''' Finally runs, an unsuccessful message is shown.
    ''' </summary>
    Private Sub TimerExport_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerExport.Tick
        Dim LngReturn As Integer
        Dim arrFieldWidth(0) As Integer
        Dim intSkipIteration, intRowCount, intColumnCount, intColumnStart, intColumnEnd, intColumnCountHeader As Integer
        Dim intLoopEnd As Integer
        Dim intLoopCount As Integer
        Dim intIteration As Integer = 0
        Dim strOutputString, strValue, strFileName As String
        Dim strSaveFileName(1) As String
        Dim dgSourceDataGrid As DataGridView
        Dim strQueryString As String = ""

        Try
            Cursor = Cursors.WaitCursor
            lngStartTime = DateAndTime.Timer
            TimerExport.Enabled = False

            ' Disposing the default form instance means the next reference creates a fresh dialog,
            ' so no settings from an earlier export remain; the dialog's choices arrive through
            ' the global export variables.
            frmExportResults.Dispose()
            frmExportResults.Tag = ""
            frmExportResults.ShowDialog()
            If (frmExportResults.DialogResult = System.Windows.Forms.DialogResult.OK) Then
                If gstrExportFormat = "ExcelFile" Then
                    Cursor = Cursors.WaitCursor
                    Dim rowCount As Integer
                    Dim colCount As Integer
                    Dim xlsApp As Excel.Application
                    xlsApp = New Excel.ApplicationClass
                    Dim objValueArray(0, 0) As Object
                    Dim strVersion As String
                    Dim intMaxRows, IntMaxColumns As Integer
                    strVersion = xlsApp.Version
                    ' Row and column limits follow the version number Excel reports: 12 or higher
                    ' allows 1,048,576 rows by 16,384 columns, 8 or higher 65,536 by 256, and
                    ' anything older 16,384 by 256.
                    If strVersion >= 12.0 Then
                        intMaxRows = 1048576
                        IntMaxColumns = 16384
                    ElseIf strVersion >= 8.0 Then
                        intMaxRows = 65536
                        IntMaxColumns = 256
                    Else
                        intMaxRows = 16384
                        IntMaxColumns = 256
                    End If

                    xlsApp.Workbooks.Add()
                    strFileName = gstrExportFileSpec

                    ' The loop runs 2 then 1, so the NotFound sheet is added first; each new sheet
                    ' is inserted before the active one, which leaves Found to the left of
                    ' NotFound.
                    For intLoopCount = 2 To 1 Step -1
                        xlsApp.Worksheets.Add()
                        If intLoopCount = 1 Then
                            ' Spaces are removed, so "Not Found" becomes the sheet name
                            ' "NotFound"; the Left call keeps the name within Excel's sheet-name
                            ' length.
                            xlsApp.ActiveSheet.Name() = Replace(Strings.Left("Found", 30), " ", "")
                            dgSourceDataGrid = grdFound
                            ' Found exports columns 0 to 6, including Rows Found, and NotFound
                            ' exports columns 0 to 5.
                            intColumnEnd = 7

                        Else
                            xlsApp.ActiveSheet.Name() = Replace(Strings.Left("Not Found", 30), " ", "")
                            dgSourceDataGrid = grdNotFound
                            intColumnEnd = 6

                        End If

                        ' The header takes one sheet row, so a grid with as many rows as the limit
                        ' cannot fit: 65,536 rows would need 65,537 rows on an older sheet. Exit
                        ' For also skips any sheet not yet written.
                        If dgSourceDataGrid.Rows.Count >= intMaxRows Then
                            MsgBox("You are about to export " & dgSourceDataGrid.Rows.Count & " rows into Excel.  The version of Excel you are using allows a maximum of " & intMaxRows & " rows.  Please reduced the number of rows.", MsgBoxStyle.Information, "Error loading into Excel")
                            Exit For
                        Else
                            If dgSourceDataGrid.Rows.Count > 0 Then

                                If dgSourceDataGrid.Columns.Count >= IntMaxColumns Then
                                    MsgBox("You are about to export " & dgSourceDataGrid.Columns.Count & " columns into Excel.  The version of Excel you are using allows a maximum of " & IntMaxColumns & " columns.  Please reduced the number of columns.", MsgBoxStyle.Information, "Error loading into Excel")
                                    Exit For
                                Else
                                    xlsApp.Visible = True
                                    xlsApp.Range("A1").Value = "Loading the DataSet...."
                                    xlsApp.ScreenUpdating = False

                                    ' Row 0 of the array holds the headers and rows 1 to
                                    ' Rows.Count hold data, so the array has one more row than the
                                    ' grid.
                                    ReDim objValueArray(dgSourceDataGrid.Rows.Count, intColumnEnd - 1)
                                    For colCount = 0 To intColumnEnd - 1
                                        ' Headers come from the column Name, which for these grids
                                        ' is the text set in Load.
                                        If IsDBNull(dgSourceDataGrid.Columns(colCount).Name.ToString) Then
                                            objValueArray(0, colCount) = ""
                                        ElseIf dgSourceDataGrid.Columns(colCount).Name.ToString = Nothing Then
                                            objValueArray(0, colCount) = ""
                                        Else
                                            objValueArray(0, colCount) = dgSourceDataGrid.Columns(colCount).Name.ToString
                                        End If
                                    Next

                                    For rowCount = 0 To dgSourceDataGrid.Rows.Count - 1
                                        For colCount = 0 To intColumnEnd - 1
                                            If Not IsDBNull(dgSourceDataGrid.Rows(rowCount).Cells(colCount).Value) Then
                                                objValueArray(rowCount + 1, colCount) = dgSourceDataGrid.Rows(rowCount).Cells(colCount).Value.ToString
                                            End If
                                        Next
                                    Next

                                    ' After the loops, rowCount equals Rows.Count and colCount
                                    ' equals intColumnEnd, because a For counter ends one past its
                                    ' last value; for 10 found rows the range is A1 resized to 11
                                    ' by 7, exactly the array's shape, written in a single
                                    ' assignment.
                                    xlsApp.Range("A1").Resize(rowCount + 1, colCount).Value = objValueArray
                                    xlsApp.ScreenUpdating = True
                                End If
                            End If
                        End If
                    Next
                    LngReturn = 1
                    If LngReturn = 1 Then
                        MsgBox("Successfully loaded into excel workbooks.", MsgBoxStyle.Information, "Completed loading into Excel")
                    End If
                End If

                If gstrExportFormat = "XMLFile" Then
                    Cursor = Cursors.WaitCursor
                    ' XML export writes four files into the folder of gstrExportFileSpec with
                    ' fixed names, a data file and a schema file per grid; the file name in
                    ' gstrExportFileSpec itself is not used.
                    Dim dtTable As New DataTable("ExportTable")
                    Dim drRow As DataRow
                    Dim fiFileInfo As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(gstrExportFileSpec)
                    Dim strSchemaFile, strDataFile As String

                    For intLoopCount = 1 To 2
                        If intLoopCount = 1 Then
                            dgSourceDataGrid = grdFound
                            strDataFile = System.IO.Path.Combine(fiFileInfo.Directory.ToString, "FoundInTables.xml")
                            strSchemaFile = System.IO.Path.Combine(fiFileInfo.Directory.ToString, "FoundInTables.xsd")
                        Else
                            dgSourceDataGrid = grdNotFound
                            strDataFile = System.IO.Path.Combine(fiFileInfo.Directory.ToString, "NotFoundInTables.xml")
                            strSchemaFile = System.IO.Path.Combine(fiFileInfo.Directory.ToString, "NotFoundInTables.xsd")
                        End If

                        ' A new DataTable is built for each grid because the two grids are written
                        ' to different files.
                        dtTable.Dispose()
                        dtTable = New DataTable("ExportedRecord")

                        ' Columns start at 1, so the hidden ObjectID column is left out while
                        ' every other column, visible or hidden, is exported; row values are
                        ' therefore stored at intColumnCount - 1.
                        For intColumnCount = 1 To dgSourceDataGrid.Columns.Count - 1
                            If IsDBNull(dgSourceDataGrid.Columns(intColumnCount).HeaderText) Then
                                dtTable.Columns.Add("", GetType(String))
                            ElseIf dgSourceDataGrid.Columns(intColumnCount).HeaderText = Nothing Then
                                dtTable.Columns.Add("", GetType(String))
                            ElseIf gboolExportIncludeColumnHeader = True Then
                                dtTable.Columns.Add(dgSourceDataGrid.Columns(intColumnCount).HeaderText.ToString, GetType(String))
                            Else
                                dtTable.Columns.Add("", GetType(String))
                            End If
                        Next

                        For intRowCount = 0 To dgSourceDataGrid.Rows.Count - 1
                            drRow = dtTable.NewRow
                            For intColumnCount = 1 To dgSourceDataGrid.Columns.Count - 1
                                If IsDBNull(dgSourceDataGrid.Rows(intRowCount).Cells(intColumnCount).Value) Then
                                    drRow(intColumnCount - 1) = ""
                                ElseIf dgSourceDataGrid.Rows(intRowCount).Cells(intColumnCount).Value Is Nothing Then
                                    drRow(intColumnCount - 1) = ""
                                Else
                                    drRow(intColumnCount - 1) = dgSourceDataGrid.Rows(intRowCount).Cells(intColumnCount).Value.ToString
                                End If
                            Next
                            dtTable.Rows.Add(drRow)
                        Next
                        ' The schema is written before the data, and both overwrite any files
                        ' already there.
                        dtTable.WriteXmlSchema(strSchemaFile)
                        dtTable.WriteXml(strDataFile)
                    Next

                    LngReturn = 1
                    If LngReturn = 1 Then
                        MsgBox("Successfully exported into XML data and schema files (.XML and .XSD.) located in folder " & fiFileInfo.DirectoryName, MsgBoxStyle.Information, "Completed loading into Excel")
                    End If
                End If

                ' Text export writes one file per grid, named FoundInTables and NotFoundInTables
                ' with the extension of gstrExportFileSpec, or both grids into gstrExportFileSpec
                ' itself when gboolExportOneFile is set, overwriting for the first grid and
                ' appending the second.
                If gstrExportFormat = "DelimitedFile" Or gstrExportFormat = "FixedLengthFile" Then
                    Cursor = Cursors.WaitCursor
                    Dim fiFileInfo As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(gstrExportFileSpec)
                    Dim StreamWriter As System.IO.StreamWriter
                    Dim intHeaderRowCount As Integer

                    For intLoopCount = 1 To 2

                        If intLoopCount = 1 Then
                            dgSourceDataGrid = grdFound
                        Else
                            dgSourceDataGrid = grdNotFound
                        End If
                        If gboolExportOneFile = False Then
                            If intLoopCount = 1 Then
                                strFileName = System.IO.Path.Combine(fiFileInfo.Directory.ToString, String.Concat("FoundInTables", fiFileInfo.Extension))
                            Else
                                strFileName = System.IO.Path.Combine(fiFileInfo.Directory.ToString, String.Concat("NotFoundInTables", fiFileInfo.Extension))
                            End If

                            StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(strFileName, False)
                        Else
                            strFileName = gstrExportFileSpec
                            If intLoopCount = 1 Then
                                StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(strFileName, False)
                            Else
                                StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(strFileName, True)
                            End If

                        End If

                        'if fixed length file then loop through data to see what length needed for each field
                        If gstrExportFormat = "FixedLengthFile" Then
                            ' Fixed-length widths are the longest text per column over all cells
                            ' and the column name, indexed by column number with column 0 unused.
                            ' For a column holding "dbo" and "sales" named "Schema (Owner)", the
                            ' width is 14.
                            ReDim arrFieldWidth(dgSourceDataGrid.Columns.Count - 1)
                            For intRowCount = 0 To dgSourceDataGrid.Rows.Count - 1
                                For intColumnCount = 1 To dgSourceDataGrid.Columns.Count - 1
                                    If IsDBNull(dgSourceDataGrid.Rows(intRowCount).Cells(intColumnCount).Value) Then

                                    ElseIf dgSourceDataGrid.Rows(intRowCount).Cells(intColumnCount).Value Is Nothing Then

                                    Else
                                        If arrFieldWidth(intColumnCount) < Len(dgSourceDataGrid.Rows(intRowCount).Cells(intColumnCount).Value.ToString) Then
                                            arrFieldWidth(intColumnCount) = Len(dgSourceDataGrid.Rows(intRowCount).Cells(intColumnCount).Value.ToString)
                                        End If
                                    End If
                                Next
                            Next
                            For intColumnCount = 1 To dgSourceDataGrid.Columns.Count - 1
                                If IsDBNull(dgSourceDataGrid.Columns(intColumnCount).Name) Then

                                ElseIf dgSourceDataGrid.Columns(intColumnCount).Name = Nothing Then

                                Else
                                    If arrFieldWidth(intColumnCount) < Len(dgSourceDataGrid.Columns(intColumnCount).Name.ToString) Then
                                        arrFieldWidth(intColumnCount) = Len(dgSourceDataGrid.Columns(intColumnCount).Name.ToString)
                                    End If
                                End If

                            Next

                        End If

                        ' With headers, the loop covers row 0 (names) and row 1 (an underline);
                        ' without them it runs from 1 to 0 and writes nothing.
                        If gboolExportIncludeColumnHeader = True Then
                            intHeaderRowCount = 0
                            intLoopEnd = 1
                        Else
                            intHeaderRowCount = 1
                            intLoopEnd = 0
                        End If

                        For intRowCount = intHeaderRowCount To intLoopEnd
                            strOutputString = ""

                            For intColumnCount = 1 To dgSourceDataGrid.Columns.Count - 1

                                If intRowCount = 0 Then
                                    If IsDBNull(dgSourceDataGrid.Columns(intColumnCount).Name) Then
                                        strValue = ""
                                    ElseIf dgSourceDataGrid.Columns(intColumnCount).Name = Nothing Then
                                        strValue = ""
                                    Else
                                        strValue = dgSourceDataGrid.Columns(intColumnCount).Name.ToString
                                    End If

                                    ' Any field or record delimiter inside a name or value is
                                    ' swapped for the replacement delimiter so each output line
                                    ' keeps the expected number of fields.
                                    If InStr(strValue, gstrExportFieldDelimiter) > 0 Or InStr(strValue, gstrExportRecordDelimiter) > 0 Then
                                        strValue = Replace(strValue, gstrExportFieldDelimiter, gstrExportReplaceDelimiter)
                                        strValue = Replace(strValue, gstrExportRecordDelimiter, gstrExportReplaceDelimiter)
                                    End If
                                Else
                                    ' In fixed-length files the underline is one "=" shorter than
                                    ' the column width, so after padding each column ends with a
                                    ' space; a width of 14 gives 13 "=" and a space. Delimited
                                    ' files use "====" for every field.
                                    If gstrExportFormat = "FixedLengthFile" Then

                                        If arrFieldWidth(intColumnCount) > 0 Then
                                            strValue = StrDup(arrFieldWidth(intColumnCount) - 1, "=")
                                        Else
                                            strValue = StrDup(arrFieldWidth(intColumnCount), "=")
                                        End If
                                    Else
                                        strValue = "===="
                                    End If
                                End If

                                ' The first column starts the line and later columns are appended;
                                ' fixed-length values are padded with spaces and cut to the column
                                ' width, so width 5 turns "ab" into "ab   ".
                                If intColumnCount = 1 Then
                                    If gstrExportFormat = "FixedLengthFile" Then
                                        strOutputString = Strings.Left(String.Concat(strValue, Space(arrFieldWidth(intColumnCount))), arrFieldWidth(intColumnCount))
                                    Else
                                        strOutputString = strValue
                                    End If
                                Else
                                    If gstrExportFormat = "FixedLengthFile" Then
                                        strOutputString = strOutputString & Strings.Left(String.Concat(strValue, Space(arrFieldWidth(intColumnCount))), arrFieldWidth(intColumnCount))
                                    Else
                                        strOutputString = String.Concat(strOutputString, gstrExportFieldDelimiter, strValue)
                                    End If

                                End If
                            Next

                            StreamWriter.WriteLine(strOutputString)

                        Next

                        ' Data rows follow the header lines with the same cleaning, padding and
                        ' delimiting rules, again skipping the ObjectID column.
                        For intRowCount = 0 To dgSourceDataGrid.Rows.Count - 1
                            strOutputString = ""
                            For intColumnCount = 1 To dgSourceDataGrid.Columns.Count - 1

                                If IsDBNull(dgSourceDataGrid.Rows(intRowCount).Cells(intColumnCount).Value) Then
                                    strValue = ""
                                ElseIf dgSourceDataGrid.Rows(intRowCount).Cells(intColumnCount).Value Is Nothing Then
                                    strValue = ""
                                Else
                                    strValue = dgSourceDataGrid.Rows(intRowCount).Cells(intColumnCount).Value.ToString
                                End If

                                If InStr(strValue, gstrExportFieldDelimiter) > 0 Or InStr(strValue, gstrExportRecordDelimiter) > 0 Then
                                    strValue = Replace(strValue, gstrExportFieldDelimiter, gstrExportReplaceDelimiter)
                                    strValue = Replace(strValue, gstrExportRecordDelimiter, gstrExportReplaceDelimiter)
                                End If

                                If intColumnCount = 1 Then
                                    If gstrExportFormat = "FixedLengthFile" Then
                                        strOutputString = Strings.Left(String.Concat(strValue, Space(arrFieldWidth(intColumnCount))), arrFieldWidth(intColumnCount))
                                    Else
                                        strOutputString = strValue
                                    End If
                                Else

                                    If gstrExportFormat = "FixedLengthFile" Then
                                        strOutputString = strOutputString & Strings.Left(String.Concat(strValue, Space(arrFieldWidth(intColumnCount))), arrFieldWidth(intColumnCount))
                                    Else
                                        strOutputString = String.Concat(strOutputString, gstrExportFieldDelimiter, strValue)
                                    End If
                                End If

                            Next
                            StreamWriter.WriteLine(strOutputString)

                        Next
                        ' Each writer is closed before the next grid opens the file, which the
                        ' appending one-file mode depends on.
                        StreamWriter.Close()
                    Next
                    LngReturn = 1
                    If LngReturn = 1 Then
                        MsgBox("Saved successfully. The text files are located in " & fiFileInfo.DirectoryName, MsgBoxStyle.Information, "Saved successfully")
                    End If
                End If


                ' The target database name is embedded as an N-prefixed string literal with its
                ' single quotes doubled, and the query type is fixed to PreliminarySummary; Exit
                ' Sub still passes through the Finally block.
                If gstrExportFormat = "DatabaseTables" Then
                    Cursor = Cursors.WaitCursor

                    If gstrRepositoryDatabaseName = "tempdb" Then
                        QueryString = Replace(My.Resources.SaveDataGridToDatabaseTempdb, "<<PROJECTID>>", gstrProjectID)
                    Else
                        QueryString = Replace(My.Resources.SaveDataGridToDatabase, "<<PROJECTID>>", gstrProjectID)
                    End If

                    QueryString = Replace(QueryString, "<<DATABASENAME>>", "N'" & Replace(gstrSaveToDatabaseName, "'", "''") & "'")
                    QueryString = Replace(QueryString, "<<QUERYTYPE>>", "N'PreliminarySummary'")
                    intReturnCode = gExecuteQueryAndReturnNothing(0, QueryString, 0)
                    LngReturn = 1
                    If LngReturn = 1 Then
                        MsgBox("Saved successfully.  Tables (NOT_FOUND_IN_TABLE/VIEW and FOUND_IN_TABLE/VIEW) are now available in the " & gstrSaveToDatabaseName & " database.", MsgBoxStyle.Information, "Saved successfully")
                    End If
                    Exit Sub
                End If
            Else

                ' A cancelled dialog sets 2 so the Finally block does not report the export as
                ' unsuccessful.
                LngReturn = 2 'did not click ok
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, vbCritical + vbOKOnly)
            gLogError(Me.Name, QueryString)
            TimerExport.Enabled = False

        Finally
            lblStatus.Text = "Status: " & "Done."
            lblQueryTime.Text = "Timer: " & gCurrentTimerSeconds(lngStartTime) - lngStartTime & " seconds. "
            Cursor = Cursors.Default
            ' A value still at 0 means the dialog was confirmed but no branch completed, either
            ' because an exception interrupted it or because the format matched none of the
            ' branches.
            If LngReturn = 0 Then
                MsgBox("Save was unsuccessful", MsgBoxStyle.Information, "Unsuccessful")
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Stops the stage timers and the export timer; TimerTrackExists and TimerTrackCounts are not
    ''' included and run once as soon as they are enabled.
    ''' </summary>
    Private Sub TurnOffAllTimers()
        If Timer1.Enabled = True Then
            Timer1.Enabled = False
        End If
        If Timer2.Enabled = True Then
            Timer2.Enabled = False
        End If
        If Timer3.Enabled = True Then
            Timer3.Enabled = False
        End If
        If Timer4.Enabled = True Then
            Timer4.Enabled = False
        End If
        If Timer5.Enabled = True Then
            Timer5.Enabled = False
        End If
        If Timer6.Enabled = True Then
            Timer6.Enabled = False
        End If
        If TimerExport.Enabled = True Then
            TimerExport.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Starts row counting over grdFound, asking first if a query or the existence or count timer
    ''' is still active. A No leaves the running search untouched; otherwise every timer is stopped
    ''' and Timer5 takes over. Timer5 sets the progress bar's range again.
    ''' </summary>
    Private Sub btnGetRowCounts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetRowCounts.Click
        Try
            If grdFound.Rows.Count > 0 Then
                If boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open _
                    Or boolCheckForAsyncResults1 = True Or connAsync1.State = ConnectionState.Open _
                    Or Timer4.Enabled = True Or Timer6.Enabled = True Then

                    If MsgBox("A query is still running in the background.  Stopping it is harmless.  Would you like to stop the query?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Stop Search") = MsgBoxResult.Yes Then
                        CancelAsync()
                    Else
                        Exit Sub
                    End If
                End If

                TurnOffAllTimers()

                ProgressBar1.Minimum = 0
                ProgressBar1.Maximum = grdFound.Rows.Count
                ProgressBar1.Value = 1
                ProgressBar1.Visible = True

                ' The cursor is reset here as well as in Timer5, so nothing left over from the
                ' existence stage reaches Timer6.
                intTableCount = -1
                lngStartTime = DateAndTime.Timer
                lblQueryTime.Text = "Timer: " & gCurrentTimerSeconds(lngStartTime) - lngStartTime & " seconds. "
                lblStatus.Text = "Status: " & "Analyzing row counts."

                Timer5.Enabled = True

            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, vbCritical + vbOKOnly)
            gLogError(Me.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Runs the export from TimerExport rather than here, so the click handler returns and the
    ''' status text is shown before the modal dialog opens; a No to the running-query prompt leaves
    ''' the search running and exports nothing.
    ''' </summary>
    Private Sub btnSaveToFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Try

            If boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open _
                Or boolCheckForAsyncResults1 = True Or connAsync1.State = ConnectionState.Open _
                Or Timer4.Enabled = True Or Timer6.Enabled = True Then

                If MsgBox("A query is still running in the background.  Stopping it is harmless.  Would you like to stop the query?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Stop Search") = MsgBoxResult.Yes Then
                    CancelAsync()
                Else
                    Exit Sub
                End If
            End If

            lblStatus.Text = "Status: " & "Exporting..."
            TimerExport.Enabled = True

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, vbCritical + vbOKOnly)
            gLogError(Me.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Shows or hides the Total Rows In Table column in both grids together, keeping their visible
    ''' layouts the same.
    ''' </summary>
    Private Sub chkShowTotalRecords_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowTotalRecords.CheckedChanged
        If chkShowTotalRecords.Checked = True Then
            grdFound.Columns(5).Visible = True
            grdNotFound.Columns(5).Visible = True
        Else
            grdFound.Columns(5).Visible = False
            grdNotFound.Columns(5).Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Refreshes the found and not-found counts and lays out the grids beside TableLayoutPanel1.
    ''' Layout changes only when the form is wider or taller than 200 pixels. The space left after
    ''' labels and margins is split 70/30 between the grids: at a form height of 700 with 15-pixel
    ''' labels, (700 - 80 - 15 - 40 - 15 - 10) = 540 gives 378 and 162.
    ''' </summary>
    Private Sub ResizeControls()

        lblFoundCount.Text = grdFound.RowCount
        lblNotFoundCount.Text = grdNotFound.RowCount
        If Me.Width > 200 Then
            grdFound.Width = Me.Width - 30 - TableLayoutPanel1.Width - 10
            grdNotFound.Width = Me.Width - 30 - TableLayoutPanel1.Width - 10
            TableLayoutPanel1.Left = grdFound.Left + grdFound.Width + 10
            lblFoundCount.AutoSize = True
            lblFoundCount.Left = grdFound.Left
            lblAvailableFound.Left = lblFoundCount.Left + lblFoundCount.Width
            lblNotFoundCount.AutoSize = True
            lblNotFoundCount.Left = grdNotFound.Left
            lblNotFound.Left = lblNotFoundCount.Left + lblNotFoundCount.Width
            chkShowTotalRecords.Left = TableLayoutPanel1.Left + 4
        End If
        If Me.Height > 200 Then
            grdFound.Height = CInt((Me.Height - 80 - lblNotFoundCount.Height - 40 - lblFoundCount.Height - 10) * 0.7)
            grdNotFound.Height = CInt((Me.Height - 80 - lblNotFoundCount.Height - 40 - lblFoundCount.Height - 10) * 0.3)
            TableLayoutPanel1.Top = grdFound.Top
            lblNotFoundCount.Top = grdFound.Top + grdFound.Height + 20
            lblNotFound.Top = lblNotFoundCount.Top
            grdNotFound.Top = lblNotFoundCount.Top + 20
            chkShowTotalRecords.Top = TableLayoutPanel1.Top + TableLayoutPanel1.Height + 10
        End If

    End Sub

    ''' <summary>
    ''' Any change in form size re-runs the layout.
    ''' </summary>
    Private Sub frmSearchResultsSummary_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ResizeControls()
    End Sub

    ''' <summary>
    ''' Opens the table-selection dialog for the found rows, asking first if a search is still
    ''' active; a No leaves the search running and opens nothing. The dialog's default instance is
    ''' disposed so a fresh one opens, and this form closes afterwards when gboolCloseSearchForms
    ''' has been set.
    ''' </summary>
    Private Sub btnGetData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetData.Click
        Try
            If grdFound.Rows.Count > 0 Then
                If boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open _
                    Or boolCheckForAsyncResults1 = True Or connAsync1.State = ConnectionState.Open _
                    Or Timer4.Enabled = True Or Timer6.Enabled = True Then
                    If MsgBox("A query is still running in the background.  Stopping it is harmless.  Would you like to stop the query?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Stop Search") = MsgBoxResult.Yes Then
                        CancelAsync()
                    Else
                        Exit Sub
                    End If

                End If

                TurnOffAllTimers()

                frmSelectTablesForData.Dispose()
                frmSelectTablesForData.ShowDialog()
                If gboolCloseSearchForms = True Then
                    Me.Close()
                End If
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, vbCritical + vbOKOnly)
            gLogError(Me.Name, "")
        End Try


    End Sub

    ''' <summary>
    ''' Only slot activity triggers the prompt here; after a Yes, CancelAsync has cleared the flags,
    ''' closed the connections and stopped the timers, so FormClosing finds nothing busy and closes
    ''' without asking again.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            If boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open _
                    Or boolCheckForAsyncResults1 = True Or connAsync1.State = ConnectionState.Open Then

                If MsgBox("A query is still running in the background.  Stopping it is harmless.  Would you like to stop the query?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Stop Search") = MsgBoxResult.Yes Then
                    CancelAsync()
                Else
                    Exit Sub
                End If
            End If

            Me.Close()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, vbCritical + vbOKOnly)
            gLogError(Me.Name, "")
        End Try
    End Sub

End Class
