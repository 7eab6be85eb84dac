' Generates a SQL script for the current project in four timer-driven stages and shows it in
' RichTextBox1, where it can be saved, reloaded, zoomed and copied. Load starts Timer1, or Timer3
' directly in archive mode. Timer1 hands off to Timer2 for UPDATE scripts and otherwise straight
' to Timer2b; Timer2 hands off to Timer2b, and Timer2b to Timer3, which reads the generated
' statements back. Every stage reuses one connection, one command and one wait handle, coordinated
' by two flags: "ready to run" means the next tick must start the stage's query, and "check for
' results" means a query is in flight. Stop, a confirmed close while running, and any stage error
' all go through CancelAsync, which halts the timers and releases the command and connection.
Imports System.Text
Imports System.Threading
Imports System.Data.SqlClient

Public Class frmScripted

    ''' <summary>
    ''' SQL text of the stage currently being run; it is also handed to gLogError so a failure is
    ''' logged together with the query that was executing.
    ''' </summary>
    Private QueryString As String = ""

    Private intReturnCode As Integer = -1
    ''' <summary>
    ''' Set once at load from DateAndTime.Timer, which is seconds since midnight rounded into a
    ''' Long, and used as the base for every "Timer:" label update.
    ''' </summary>
    Private lngStartTime As Long
    Private strLongText As String = ""
    Public strExecutionResult As String

#Region " Async query 0 "
    ''' <summary>
    ''' True when the active stage's next tick must build and start its query; it is set at load and
    ''' again by each finishing stage just before it enables the next timer.
    ''' </summary>
    Private boolReadyToRunAsyncQuery0 As Boolean
    ''' <summary>
    ''' True from the moment a query is begun until its End call returns; stop and close also test
    ''' it to decide whether a query is still running.
    ''' </summary>
    Private boolCheckForAsyncResults0 As Boolean
    ''' <summary>
    ''' A one-element array because WaitHandle.WaitAny takes an array; slot 0 holds the handle of
    ''' the query in flight, so a WaitAny result of 0 means that query has completed.
    ''' </summary>
    Private waitHandles(0) As WaitHandle
    ''' <summary>
    ''' Shared by all four stages; each stage opens it only when it is closed and closes it again
    ''' when the stage finishes.
    ''' </summary>
    Private connAsync0 As New SqlConnection
    Private cmdAsync0 As New SqlCommand
    ''' <summary>
    ''' Token returned by the Begin call; it must be passed back to the matching End call to collect
    ''' the result or the error.
    ''' </summary>
    Private AsyncResult0 As IAsyncResult
#End Region

#Region "Async Cancel"
    ''' <summary>
    ''' Turns off every timer before anything else, so no tick can start or poll the query while the
    ''' command and connection are being released. It then shows the elapsed time and the cancelled
    ''' status, and clears the in-flight flag so later stop or close checks see nothing running once
    ''' the connection is closed.
    ''' </summary>
    Private Sub CancelAsync()
        Try
            ' Stop the timers.
            TurnOffAllTimers()

            btnStop.Enabled = False
            ToolStripStatus.Visible = False
            ToolStripProgressBar.Visible = False
            lblQueryTimer.Text = "Timer: " & CStr(gCurrentTimerSeconds(lngStartTime) - lngStartTime) & " seconds. "
            lblStatus.Text = "Status: Search Cancelled."

            ' Close out query 0.
            If boolCheckForAsyncResults0 = True Or connAsync0.State <> ConnectionState.Closed Then
                cmdAsync0.Dispose()
                boolCheckForAsyncResults0 = False
                If connAsync0.State <> ConnectionState.Closed Then
                    connAsync0.Close()
                End If
            End If

            cmdAsync0.Dispose()
            boolCheckForAsyncResults0 = False
        Catch ex As Exception
            ' Err.Description holds the same message as ex, because VB sets Err when a Catch block
            ' runs.
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub
#End Region

#Region " Stop button "
    ''' <summary>
    ''' The prompt appears only while a query is flagged or the connection is open; at any other
    ''' time the click does nothing.
    ''' </summary>
    Private Sub btnStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStop.Click
        If boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open Then
            If MsgBox("A query is still running in the background.  Stopping it is harmless.  Would you like to stop the query?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Cancel Search") = MsgBoxResult.Yes Then
                CancelAsync()
            End If
        End If
    End Sub
#End Region

#Region " Close "
    ''' <summary>
    ''' If a query is running, the user chooses between stopping it and keeping the form open;
    ''' otherwise the connection and command are released directly. In either closing path, the
    ''' window size is then saved for the next Load.
    ''' </summary>
    Private Sub frmScripted_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            If boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open Then
                If MsgBox("A query is still running in the background.  Stopping it is harmless.  Would you like to stop the query?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Cancel Search") = MsgBoxResult.Yes Then
                    CancelAsync()
                Else
                    ' Cancelling the close keeps the form open, and Exit Sub skips the timer
                    ' shutdown so the active stage keeps polling. When the close came from
                    ' btnClose_Click, that handler re-enables the timers it had stopped.
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                If connAsync0.State <> ConnectionState.Closed Then
                    connAsync0.Close()
                End If
                cmdAsync0.Dispose()
            End If

            ' Stop the timers.
            TurnOffAllTimers()

            ' A maximized window records only the flag, which keeps the last normal size for
            ' later. A normal window records its size. A minimized window changes none of the
            ' globals, so the previous values stay in effect.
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
#End Region

#Region " Form Load "
    ''' <summary>
    ''' Restores the saved window size, builds the title, disables the script buttons until there is
    ''' a script, sets both flags to their starting state and enables the first stage's timer.
    ''' </summary>
    Private Sub frmScripted_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' Show status bar
            ToolStripProgressBar.Minimum = 0
            ToolStripProgressBar.Maximum = 10
            ' Shows 3 out of 10 while the form sets up; the bar is hidden again further down,
            ' before the first stage starts.
            ToolStripProgressBar.Value = 3
            ToolStripProgressBar.Visible = True

            ' save time for the timer on the window.
            lngStartTime = DateAndTime.Timer

            ' The maximized flag takes priority. Otherwise a saved width or height is applied only
            ' when it is positive, so on a first open, when the values are zero, the designer size
            ' is kept.
            If gboolPreviousWindowMaximized = True Then
                Me.WindowState = FormWindowState.Maximized
            Else
                If glngPreviousWindowWidth > 0 Then Me.Width = glngPreviousWindowWidth
                If glngPreviousWindowHeight > 0 Then Me.Height = glngPreviousWindowHeight
            End If

            ' Strips every "&" and "." from the Tag, so a Tag of "&Update..." becomes "Update".
            ' The result is placed before the designer's title, and the shortened search
            ' definition is appended in parentheses.
            Me.Text = Replace(Replace(CStr(Me.Tag), "&", ""), ".", "") & " " & Me.Text _
                & "(" & frmSearchDefinition.strShortenedSearchDefinition & ")"

            ' Stop is enabled only once a query has been begun. Save, zoom and copy wait until
            ' Timer3 has produced text, and Load waits until Timer3 finishes.
            btnStop.Enabled = False
            btnLoad.Enabled = False
            btnSave.Enabled = False
            btnZoomIn.Enabled = False
            btnZoomOut.Enabled = False
            btnCopyToClipboard.Enabled = False

            ' the status bar.
            ToolStripProgressBar.Visible = False
            lblQueryTimer.Text = "Timer: " & CStr(gCurrentTimerSeconds(lngStartTime) - lngStartTime) & " seconds. "
            lblQueryTimer.Visible = True

            ' Creates a fresh handle array and sets ready=True, check=False. Every stage's first
            ' tick expects this exact state.
            ReDim waitHandles(0)
            boolReadyToRunAsyncQuery0 = True
            boolCheckForAsyncResults0 = False

            ' In archive mode the three preparation stages are skipped, and Timer3 reads the
            ' script straight away.
            If gboolInArchiveMode = True Then
                Timer3.Enabled = True
            Else
                Timer1.Enabled = True
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub
#End Region

#Region " Timer 1 "
    ''' <summary>
    ''' First stage: runs the where-column-list script as a non-query. No rows are read; the
    ''' script's work happens on the server, and the later stages depend on it.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        ' Tracks async queries when they complete and read the resultset.

        Dim i As Integer

        Try

            lblQueryTimer.Text = "Timer: " & CStr(gCurrentTimerSeconds(lngStartTime) - lngStartTime) & " seconds. "

            ' if we are ready to initiate query 0, set it up for aysnc execution and start it.
            If boolReadyToRunAsyncQuery0 = True Then

                ' Show current process and status
                ToolStripProgressBar.Visible = True
                ToolStripProgressBar.Maximum = 10
                ToolStripProgressBar.Value = 2
                ToolStripStatus.Text = "Status: Generating Where clauses..."

                ' A repository database named tempdb gets its own variant of each resource script.
                ' Replace substitutes every occurrence of <<PROJECTID>> with gstrProjectID.
                If gstrRepositoryDatabaseName = "tempdb" Then
                    QueryString = Replace(My.Resources.PopulatePKWhereColumnListTempdb, "<<PROJECTID>>", gstrProjectID)
                Else
                    QueryString = Replace(My.Resources.PopulatePKWhereColumnList, "<<PROJECTID>>", gstrProjectID)
                End If

                ' The connection string is assigned only while the connection is closed, because a
                ' SqlConnection refuses a new connection string while it is open. The previous
                ' stage closes the connection, so normally each stage reopens it here.
                If connAsync0.State = ConnectionState.Closed Then
                    ' Open the async connection.
                    connAsync0.ConnectionString = gstrRepositoryAsyncConnectionString
                    connAsync0.Open()
                End If

                ' Start the async action.
                With cmdAsync0
                    .Connection = connAsync0
                    .CommandType = CommandType.Text
                    ' The command object is reused across stages, so its parameters are cleared. A
                    ' CommandTimeout of 0 removes the time limit, which lets long scripts run
                    ' until they finish or are cancelled.
                    .Parameters.Clear()
                    .CommandText = QueryString
                    .CommandTimeout = 0
                End With

                ' BeginExecuteNonQuery returns immediately. Its wait handle goes into slot 0, and
                ' the flags are flipped so that later ticks skip this setup and only poll.
                AsyncResult0 = cmdAsync0.BeginExecuteNonQuery()
                waitHandles(0) = AsyncResult0.AsyncWaitHandle
                boolCheckForAsyncResults0 = True
                boolReadyToRunAsyncQuery0 = False
                btnStop.Enabled = True

            End If

            ' If queries are still running (either just initiated above or still in processing from remainder of timer tick)...
            If boolCheckForAsyncResults0 = True Then
                ' Wait for one of the async queries to finish and find the first one that did finish.
                i = WaitHandle.WaitAny(waitHandles, 10, False)
                ' WaitAny blocks the UI thread for at most 10 ms per tick. A result of 0 means the
                ' query finished, and EndExecuteNonQuery then completes it, raising any SQL error
                ' into the Catch block. WaitTimeout leaves the flags alone so the next tick polls
                ' again.
                Select Case i
                    Case 0
                        ' Close the query since it finished.
                        cmdAsync0.EndExecuteNonQuery(AsyncResult0)
                        boolCheckForAsyncResults0 = False
                    Case System.Threading.WaitHandle.WaitTimeout
                        ' nothing finished, do nothing yet, allow timer tick to run a bit longer.
                End Select
            End If

            ' When query 0 is complete, clean up and start the next step.
            If boolCheckForAsyncResults0 = False And boolReadyToRunAsyncQuery0 = False Then
                ' Both flags are False only after the End call has returned. The stage releases
                ' its resources and resets the flags to ready=True, check=False before enabling
                ' the next timer, so that timer's first tick starts its own query.
                If connAsync0.State = ConnectionState.Open Then connAsync0.Close()
                cmdAsync0.Dispose()
                Timer1.Enabled = False
                ReDim waitHandles(0)
                boolReadyToRunAsyncQuery0 = True
                boolCheckForAsyncResults0 = False
                btnStop.Enabled = False
                ToolStripProgressBar.Visible = False
                lblQueryTimer.Text = "Timer: " & CStr(gCurrentTimerSeconds(lngStartTime) - lngStartTime) & " seconds. "
                ' Only UPDATE scripts need the case-column list built by Timer2; SELECT and DELETE
                ' go directly to Timer2b.
                If gstrScriptForm = "UPDATE" Then   ' If we are trying this form, start this timer.
                    Timer2.Enabled = True
                Else                                ' Else we skipped this form, so this timers task is complete.
                    Timer2b.Enabled = True
                End If
            End If

        Catch ex As Exception
            ' Cancelling first stops every timer, so ticks cannot keep firing while the modal
            ' MsgBox below runs its message loop.
            CancelAsync()
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub
#End Region

#Region " Timer 2 "
    ''' <summary>
    ''' Second stage, used for UPDATE scripts only: runs the case-column-list script with the same
    ''' begin, poll and finish pattern as Timer1, and then always hands off to Timer2b.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer2.Tick
        ' Tracks async queries when they complete and read the resultset.

        Dim i As Integer

        Try

            lblQueryTimer.Text = "Timer: " & CStr(gCurrentTimerSeconds(lngStartTime) - lngStartTime) & " seconds. "

            ' if we are ready to initiate query 0, set it up for aysnc execution and start it.
            If boolReadyToRunAsyncQuery0 = True Then

                ' Show current process and status
                ToolStripProgressBar.Visible = True
                ToolStripProgressBar.Maximum = 10
                ' The progress value rises with each stage: 2, 4, 6 and then 8 out of 10.
                ToolStripProgressBar.Value = 4
                ToolStripStatus.Text = "Status: Generating Cases for PK updates..."

                If gstrRepositoryDatabaseName = "tempdb" Then
                    QueryString = Replace(My.Resources.PopulatePKCaseColumnListTempdb, "<<PROJECTID>>", gstrProjectID)
                Else
                    QueryString = Replace(My.Resources.PopulatePKCaseColumnList, "<<PROJECTID>>", gstrProjectID)
                End If

                If connAsync0.State = ConnectionState.Closed Then
                    ' Open the async connection.
                    connAsync0.ConnectionString = gstrRepositoryAsyncConnectionString
                    connAsync0.Open()
                End If

                ' Start the async action.
                With cmdAsync0
                    .Connection = connAsync0
                    .CommandType = CommandType.Text
                    .Parameters.Clear()
                    .CommandText = QueryString
                    .CommandTimeout = 0
                End With

                AsyncResult0 = cmdAsync0.BeginExecuteNonQuery()
                waitHandles(0) = AsyncResult0.AsyncWaitHandle
                boolCheckForAsyncResults0 = True
                boolReadyToRunAsyncQuery0 = False
                btnStop.Enabled = True

            End If

            ' If queries are still running (either just initiated above or still in processing from remainder of timer tick)...
            If boolCheckForAsyncResults0 = True Then
                ' Wait for one of the async queries to finish and find the first one that did finish.
                i = WaitHandle.WaitAny(waitHandles, 10, False)
                Select Case i
                    Case 0
                        ' Close the query since it finished.
                        cmdAsync0.EndExecuteNonQuery(AsyncResult0)
                        boolCheckForAsyncResults0 = False
                    Case System.Threading.WaitHandle.WaitTimeout
                        ' nothing finished, do nothing yet, allow timer tick to run a bit longer.
                End Select
            End If

            ' When query 0 is complete, clean up and start the next step.
            If boolCheckForAsyncResults0 = False And boolReadyToRunAsyncQuery0 = False Then
                If connAsync0.State = ConnectionState.Open Then connAsync0.Close()
                cmdAsync0.Dispose()
                Timer2.Enabled = False
                ReDim waitHandles(0)
                boolReadyToRunAsyncQuery0 = True
                boolCheckForAsyncResults0 = False
                btnStop.Enabled = False
                ToolStripProgressBar.Visible = False
                lblQueryTimer.Text = "Timer: " & CStr(gCurrentTimerSeconds(lngStartTime) - lngStartTime) & " seconds. "
                ' Timer2b expects the ready=True, check=False state that was just set above.
                Timer2b.Enabled = True
            End If
        Catch ex As Exception
            CancelAsync()
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub
#End Region

#Region " Timer 2b "
    ''' <summary>
    ''' Third stage: runs the query-building script that matches the script form and the repository
    ''' database, as a non-query, and then starts Timer3.
    ''' </summary>
    Private Sub Timer2b_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer2b.Tick
        ' Tracks async queries when they complete and read the resultset.

        Dim i As Integer

        Try

            lblQueryTimer.Text = "Timer: " & CStr(gCurrentTimerSeconds(lngStartTime) - lngStartTime) & " seconds. "

            ' if we are ready to initiate query 0, set it up for aysnc execution and start it.
            If boolReadyToRunAsyncQuery0 = True Then

                ' Show current process and status
                ToolStripProgressBar.Visible = True
                ToolStripProgressBar.Maximum = 10
                ToolStripProgressBar.Value = 6
                ToolStripStatus.Text = "Status: Building " & gstrScriptForm & " queries..."

                If gstrRepositoryDatabaseName = "tempdb" Then
                    ' Any script form other than UPDATE or SELECT uses the Delete script. For
                    ' example, "DELETE" and any unexpected value both end up in the Delete branch.
                    If gstrScriptForm = "UPDATE" Then
                        QueryString = Replace(My.Resources.BuildQueryForUpdateTempdb, "<<PROJECTID>>", gstrProjectID)
                    ElseIf gstrScriptForm = "SELECT" Then
                        QueryString = Replace(My.Resources.BuildQueryForSelectTempdb, "<<PROJECTID>>", gstrProjectID)
                    Else
                        QueryString = Replace(My.Resources.BuildQueryForDeleteTempdb, "<<PROJECTID>>", gstrProjectID)
                    End If
                Else
                    If gstrScriptForm = "UPDATE" Then
                        QueryString = Replace(My.Resources.BuildQueryForUpdate, "<<PROJECTID>>", gstrProjectID)
                    ElseIf gstrScriptForm = "SELECT" Then
                        QueryString = Replace(My.Resources.BuildQueryForSelect, "<<PROJECTID>>", gstrProjectID)
                    Else
                        QueryString = Replace(My.Resources.BuildQueryForDelete, "<<PROJECTID>>", gstrProjectID)
                    End If
                End If

                If connAsync0.State = ConnectionState.Closed Then
                    ' Open the async connection.
                    connAsync0.ConnectionString = gstrRepositoryAsyncConnectionString
                    connAsync0.Open()
                End If

                ' Start the async action.
                With cmdAsync0
                    .Connection = connAsync0
                    .CommandType = CommandType.Text
                    .Parameters.Clear()
                    .CommandText = QueryString
                    .CommandTimeout = 0
                End With

                AsyncResult0 = cmdAsync0.BeginExecuteNonQuery()
                waitHandles(0) = AsyncResult0.AsyncWaitHandle
                boolCheckForAsyncResults0 = True
                boolReadyToRunAsyncQuery0 = False
                btnStop.Enabled = True

            End If

            ' If queries are still running (either just initiated above or still in processing from remainder of timer tick)...
            If boolCheckForAsyncResults0 = True Then
                ' Wait for one of the async queries to finish and find the first one that did finish.
                i = WaitHandle.WaitAny(waitHandles, 10, False)
                Select Case i
                    Case 0
                        ' Close the query since it finished.
                        cmdAsync0.EndExecuteNonQuery(AsyncResult0)
                        boolCheckForAsyncResults0 = False
                    Case System.Threading.WaitHandle.WaitTimeout
                        ' nothing finished, do nothing yet, allow timer tick to run a bit longer.
                End Select
            End If

            ' When query 0 is complete, clean up and start the next step.
            If boolCheckForAsyncResults0 = False And boolReadyToRunAsyncQuery0 = False Then
                ' This stage closes the connection but does not dispose the command; Timer3 sets
                ' the command up again before using it.
                If connAsync0.State = ConnectionState.Open Then connAsync0.Close()
                Timer2b.Enabled = False
                ReDim waitHandles(0)
                boolReadyToRunAsyncQuery0 = True
                boolCheckForAsyncResults0 = False
                btnStop.Enabled = False
                ToolStripProgressBar.Visible = False
                lblQueryTimer.Text = "Timer: " & CStr(gCurrentTimerSeconds(lngStartTime) - lngStartTime) & " seconds. "
                ' Clears the output box so Timer3's result starts empty. If Timer3 returns no
                ' rows, the box stays empty and the script buttons stay disabled.
                RichTextBox1.Clear()
                Timer3.Enabled = True
            End If
        Catch ex As Exception
            CancelAsync()
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub
#End Region

#Region " Timer 3 "
    ''' <summary>
    ''' Final stage: starts the run-query script with BeginExecuteReader, because its rows are the
    ''' script itself. It joins column 0 of every row into one text, shows it, highlights the USE
    ''' statements and enables the buttons.
    ''' </summary>
    Private Sub Timer3_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        ' Tracks async queries when they complete and read the resultset.

        Dim dtrScripted As SqlDataReader
        Dim i As Integer
        Dim tmpSQLToValidate As String

        Dim textLine As New StringBuilder

        Try

            lblQueryTimer.Text = "Timer: " & CStr(gCurrentTimerSeconds(lngStartTime) - lngStartTime) & " seconds. "

            ' if we are ready to initiate query 0, set it up for aysnc execution and start it.
            If boolReadyToRunAsyncQuery0 = True Then

                ' Show current process and status
                ToolStripProgressBar.Visible = True
                ToolStripProgressBar.Maximum = 10
                ToolStripProgressBar.Value = 8
                ToolStripStatus.Text = "Status: Retrieving " & gstrScriptForm & " statement..."

                If gstrRepositoryDatabaseName = "tempdb" Then
                    If gstrScriptForm = "UPDATE" Then
                        QueryString = Replace(My.Resources.RunQueryForUpdateTempdb, "<<PROJECTID>>", gstrProjectID)
                    ElseIf gstrScriptForm = "SELECT" Then
                        QueryString = Replace(My.Resources.RunQueryForSelectTempdb, "<<PROJECTID>>", gstrProjectID)
                    Else
                        QueryString = Replace(My.Resources.RunQueryForDeleteTempdb, "<<PROJECTID>>", gstrProjectID)
                    End If
                Else
                    If gstrScriptForm = "UPDATE" Then
                        QueryString = Replace(My.Resources.RunQueryForUpdate, "<<PROJECTID>>", gstrProjectID)
                    ElseIf gstrScriptForm = "SELECT" Then
                        QueryString = Replace(My.Resources.RunQueryForSelect, "<<PROJECTID>>", gstrProjectID)
                    Else
                        QueryString = Replace(My.Resources.RunQueryForDelete, "<<PROJECTID>>", gstrProjectID)
                    End If
                End If

                If connAsync0.State = ConnectionState.Closed Then
                    ' Open the async connection.
                    connAsync0.ConnectionString = gstrRepositoryAsyncConnectionString
                    connAsync0.Open()
                End If

                ' Start the async action.
                With cmdAsync0
                    .Connection = connAsync0
                    .CommandType = CommandType.Text
                    .Parameters.Clear()
                    .CommandText = QueryString
                    .CommandTimeout = 0
                End With

                ' Uses a reader rather than a non-query because this stage needs the returned
                ' rows.
                AsyncResult0 = cmdAsync0.BeginExecuteReader  ' Begin execute the async query...
                waitHandles(0) = AsyncResult0.AsyncWaitHandle
                boolCheckForAsyncResults0 = True
                boolReadyToRunAsyncQuery0 = False
                btnStop.Enabled = True

            End If

            ' If queries are still running (either just initiated above or still in processing from remainder of timer tick)...
            If boolCheckForAsyncResults0 = True Then
                ' Wait for one of the async queries to finish and find the first one that did finish.
                i = WaitHandle.WaitAny(waitHandles, 10, False)
                Select Case i
                    Case 0
                        ' Read the resultset.
                        dtrScripted = cmdAsync0.EndExecuteReader(AsyncResult0)
                        ' An empty result leaves RichTextBox1 unchanged, and the finish step then
                        ' enables only Load.
                        If dtrScripted.HasRows Then
                            ' if we are in update mode, or delete mode and gotten a LOOOONG list, then warn them before we start record processing.
                            If gstrScriptForm = "UPDATE" Or gstrScriptForm = "DELETE" Then
                                If frmShowMatchingRecords.lngTotalRowsInAllGrids > 5000 Then
                                    tmpSQLToValidate = " /* " & frmShowMatchingRecords.lngTotalRowsInAllGrids & " rows could be affected and may need to be broken up into several smaller scripts. */ " & Chr(13) & Chr(10)
                                    textLine.Append(tmpSQLToValidate)
                                End If
                            End If

                            If gstrScriptForm = "UPDATE" Then

                                ' Build the replacement value from the visible input.
                                Dim tmpReplaceValue As String = ""
                                If frmSetReplaceWith.pickReplaceDate.Visible = True Then
                                    ' Builds a year-month-dayThour:minute:00 value by left-padding
                                    ' with zeros and keeping the rightmost characters. For
                                    ' example, month 3 gives Right("003", 2) = "03" and hour 9
                                    ' gives "09". DatePart Hour uses the 24-hour clock, and the
                                    ' seconds are always ":00".
                                    tmpReplaceValue = CStr(Microsoft.VisualBasic.Right("00" & Year(frmSetReplaceWith.pickReplaceDate.Value).ToString(), 4)) & "-" & CStr(Microsoft.VisualBasic.Right("00" & Month(frmSetReplaceWith.pickReplaceDate.Value).ToString(), 2)) & "-" & CStr(Microsoft.VisualBasic.Right("00" & DatePart(DateInterval.Day, frmSetReplaceWith.pickReplaceDate.Value).ToString(), 2)).ToString() & "T" & CStr(Microsoft.VisualBasic.Right("00" & DatePart(DateInterval.Hour, frmSetReplaceWith.pickReplaceDate.Value), 2)) & ":" & CStr(Microsoft.VisualBasic.Right("00" & DatePart(DateInterval.Minute, frmSetReplaceWith.pickReplaceDate.Value), 2)) & ":00"
                                ElseIf frmSetReplaceWith.NumReplaceNumber.Visible = True Then
                                    ' Invariant culture keeps the decimal separator a period
                                    ' whatever the user's locale. For example, a value shown as
                                    ' 1,5 on a comma-decimal system is written as 1.5.
                                    tmpReplaceValue = frmSetReplaceWith.NumReplaceNumber.Value.ToString(System.Globalization.CultureInfo.InvariantCulture)
                                ElseIf frmSetReplaceWith.txtReplaceText.Visible = True Then
                                    ' Doubles every single quote, so "it's" becomes "it''s" and
                                    ' the value stays inside one T-SQL string literal.
                                    tmpReplaceValue = Replace(frmSetReplaceWith.txtReplaceText.Text, "'", "''")
                                End If

                                Do While dtrScripted.Read()
                                    ' The start marker becomes N' and the stop marker becomes ',
                                    ' which turns each marked span into a T-SQL Unicode string
                                    ' literal.
                                    tmpSQLToValidate = Replace(Replace(dtrScripted(0).ToString, "STARTMÏLËÐ", "N'"), "STOPMÏLËÐ", "'")
                                    ' CompareMethod.Text makes the check case-insensitive. Only
                                    ' rows that contain the new-value placeholder get the
                                    ' replacement value and the control-character conversions.
                                    If InStr(dtrScripted(0), "|{@NewValue@}|", CompareMethod.Text) > 0 Then
                                        tmpSQLToValidate = Replace(tmpSQLToValidate, "|{@NewValue@}|", tmpReplaceValue)
                                        ' Each control-character placeholder closes the open
                                        ' literal, concatenates the character by its code and
                                        ' reopens the literal. For example, a|{line feed}|b inside
                                        ' N'…' becomes N'a' + NCHAR(10) + 'b'. The replacement
                                        ' value is inserted first, so placeholders typed into the
                                        ' replacement text are converted as well.
                                        tmpSQLToValidate = Replace(tmpSQLToValidate, "|{carriage return + line feed combo}|", "' + NCHAR(13) + NCHAR(10) + '")
                                        tmpSQLToValidate = Replace(tmpSQLToValidate, "|{carriage return}|", "' + NCHAR(13) + '")
                                        tmpSQLToValidate = Replace(tmpSQLToValidate, "|{line feed}|", "' + NCHAR(10) + '")
                                        tmpSQLToValidate = Replace(tmpSQLToValidate, "|{horizontal tabulation}|", "' + NCHAR(9) + '")
                                    End If
                                    ' Rows are joined with no separator, so any line breaks come
                                    ' from the row text itself.
                                    textLine.Append(tmpSQLToValidate)
                                Loop
                            ElseIf gstrScriptForm = "SELECT" Then
                                Do While dtrScripted.Read()
                                    tmpSQLToValidate = Replace(Replace(dtrScripted(0).ToString, "STARTMÏLËÐ", "N'"), "STOPMÏLËÐ", "'")
                                    textLine.Append(tmpSQLToValidate)
                                Loop
                            ElseIf gstrScriptForm = "DELETE" Then
                                Do While dtrScripted.Read()
                                    tmpSQLToValidate = Replace(Replace(dtrScripted(0).ToString, "STARTMÏLËÐ", "N'"), "STOPMÏLËÐ", "'")
                                    textLine.Append(tmpSQLToValidate)
                                Loop
                            End If
                            RichTextBox1.Text = textLine.ToString
                        End If
                        boolCheckForAsyncResults0 = False
                    Case System.Threading.WaitHandle.WaitTimeout
                        ' nothing finished, do nothing yet, allow timer tick to run a bit longer.
                End Select
            End If

            ' When result 0 is read, close the connection.
            If boolCheckForAsyncResults0 = False And boolReadyToRunAsyncQuery0 = False Then
                ' Finishes the pipeline: no further timer is enabled. Save, zoom and copy are
                ' enabled only when text came back, while Load is always re-enabled.
                If connAsync0.State = ConnectionState.Open Then connAsync0.Close()
                Timer3.Enabled = False
                ' enable the script buttons.
                If RichTextBox1.TextLength > 0 Then
                    btnSave.Enabled = True
                    btnZoomIn.Enabled = True
                    btnZoomOut.Enabled = True
                    btnCopyToClipboard.Enabled = True
                End If
                btnLoad.Enabled = True
                lblQueryTimer.Text = "Timer: " & CStr(gCurrentTimerSeconds(lngStartTime) - lngStartTime) & " seconds. "
                ToolStripProgressBar.Visible = False
                ToolStripStatus.Text = "Status: Done."
                btnStop.Enabled = False
                ' Highlighting runs after the text is in place, and resizing then fits the panel's
                ' controls to the current window.
                HighlightText()
                ResizeControls()
            End If

        Catch ex As Exception
            CancelAsync()
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub

    ''' <summary>
    ''' Walks every "USE [" in the text and makes its first three characters blue and bold. For
    ''' example, with matches at 10 and 50: styling 10 moves the position to 11, Find then finds 50,
    ''' and the position moves to 51, which is past the limit, so the loop ends.
    ''' </summary>
    Private Sub HighlightText()

        ' Search textbox for "USE" statements and turn the USE keywords blue and bold to indicate where the databases have been switched.

        Dim myFindText As String = "USE ["
        Dim lastIndex As Integer = RichTextBox1.TextLength
        Dim searchPosition As Integer = 0
        ' LastIndexOf returns -1 when there is no match, so the loop body never runs on text
        ' without a USE statement.
        Dim searchLimit As Integer = RichTextBox1.Text.LastIndexOf(myFindText)

        Try
            While searchPosition <= searchLimit
                RichTextBox1.Find(myFindText, searchPosition, lastIndex, RichTextBoxFinds.None)
                ' Shortens the selection made by Find to three characters, so only "USE" is styled
                ' and not the bracket.
                RichTextBox1.SelectionLength = 3
                RichTextBox1.SelectionColor = Color.Blue
                RichTextBox1.SelectionFont = New Font(RichTextBox1.Font, FontStyle.Bold)
                ' Moves one character past the start of the current match, so the next Find lands
                ' on the following occurrence.
                searchPosition = RichTextBox1.Text.IndexOf(myFindText, searchPosition) + 1
            End While

            ' Puts the caret back at the start with nothing selected, so the last styled match is
            ' not left highlighted.
            RichTextBox1.SelectionStart = 0
            RichTextBox1.SelectionLength = 0
            RichTextBox1.DeselectAll()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub
#End Region

#Region " Done "
    ''' <summary>
    ''' Records which stage timer was running and stops all of them before closing. If FormClosing
    ''' keeps the form open while a query is still running, the same timers are switched back on so
    ''' the active stage continues.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            ' Stop the timers.
            Dim boolTimer1On As Boolean = Timer1.Enabled
            Dim boolTimer2On As Boolean = Timer2.Enabled
            Dim boolTimer2bOn As Boolean = Timer2b.Enabled
            Dim boolTimer3On As Boolean = Timer3.Enabled
            TurnOffAllTimers()
            ' DialogResult is set before Close, so the caller sees OK when the form does close.
            Me.DialogResult = DialogResult.OK
            Me.Close()
            ' If the form stayed open with the query still running, resume the stage that was active.
            If Not Me.IsDisposed AndAlso (boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open) Then
                Timer1.Enabled = boolTimer1On
                Timer2.Enabled = boolTimer2On
                Timer2b.Enabled = boolTimer2bOn
                Timer3.Enabled = boolTimer3On
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub
#End Region

#Region " Resize "
    Private Sub frmScriptedUpdates_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ResizeControls()
    End Sub

    Private Sub ResizeControls()
        ' Adjust the positions of the form's fixed controls.
        If Me.Width - 30 > 100 Then
            Panel1.Width = Me.Width - 30
        End If
        Panel1.Height = Me.Height - 170

        Dim ctl As Control
        For Each ctl In Panel1.Controls
            ' Every child control is widened to the panel's width minus 30, but only when that is
            ' above 50 pixels.
            If Panel1.Width - 30 > 50 Then
                ctl.Width = Panel1.Width - 30
            End If
        Next ctl
    End Sub

#End Region

#Region " Save "
    ''' <summary>
    ''' Saves as UnicodePlainText, which writes the text with no colors or fonts. This matches the
    ''' Unicode encoding that btnLoad_Click reads with.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            SaveFileDialog1.RestoreDirectory = True
            SaveFileDialog1.DefaultExt = "txt"
            SaveFileDialog1.Filter = "All files (*.*)|*.*"
            SaveFileDialog1.FilterIndex = 1
            If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
                RichTextBox1.SaveFile(SaveFileDialog1.FileName, RichTextBoxStreamType.UnicodePlainText)
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub
#End Region

#Region " Load "
    ''' <summary>
    ''' Reads the file as UTF-16 to match btnSave_Click's output. Highlighting is applied again
    ''' because plain text carries no formatting.
    ''' </summary>
    Private Sub btnLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLoad.Click
        Try
            OpenFileDialog1.DefaultExt = "txt"
            OpenFileDialog1.Filter = "All files (*.*)|*.*"
            OpenFileDialog1.FilterIndex = 1
            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                RichTextBox1.Text = System.IO.File.ReadAllText(OpenFileDialog1.FileName, System.Text.Encoding.Unicode)
                HighlightText()
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub
#End Region

#Region " Exit Clean "
    ''' <summary>
    ''' The designer-generated InitializeComponent must run first, so that the controls exist before
    ''' any handler touches them.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
#End Region

#Region " Zoom In "
    Private Sub btnZoomIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnZoomIn.Click
        ' Zooms in by 0.25 per click and applies a step only while the result stays below 64, the
        ' RichTextBox upper limit.
        If RichTextBox1.ZoomFactor + 0.25 < 64 Then
            RichTextBox1.ZoomFactor = RichTextBox1.ZoomFactor + 0.25
            RichTextBox1.Refresh()
        End If
    End Sub
#End Region

#Region " Zoom Out "
    Private Sub btnZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZoomOut.Click
        ' Zooms out by 0.25 per click, but only while the result stays above 1/64. Starting from
        ' 1.0, clicks give 0.75, 0.5 and 0.25, after which 0 would fail the test and the zoom
        ' stays at 0.25.
        If RichTextBox1.ZoomFactor - 0.25 > 0.015625 Then
            RichTextBox1.ZoomFactor = RichTextBox1.ZoomFactor - 0.25
            RichTextBox1.Refresh()
        End If
    End Sub
#End Region

#Region " Turn off all timers "
    ''' <summary>
    ''' Disables each of the four stage timers. CancelAsync, FormClosing and btnClose_Click use it
    ''' so no stage tick runs while a query is being stopped or the form is closing.
    ''' </summary>
    Private Sub TurnOffAllTimers()
        If Timer1.Enabled = True Then Timer1.Enabled = False
        If Timer2.Enabled = True Then Timer2.Enabled = False
        If Timer2b.Enabled = True Then Timer2b.Enabled = False
        If Timer3.Enabled = True Then Timer3.Enabled = False
    End Sub
#End Region

#Region " Copy To Clipboard "
    ''' <summary>
    ''' Selects all the text and copies it, so the copy includes the script even if the user had
    ''' selected only part of it; the whole text is left selected afterwards.
    ''' </summary>
    Private Sub btnCopyToClipboard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopyToClipboard.Click
        RichTextBox1.SelectAll()
        RichTextBox1.Copy()
        MsgBox("Copied script to the clipboard.", MsgBoxStyle.Information, "Copied to clipboard")

    End Sub
#End Region

    ''' <summary>
    ''' Shows fixed guidance text only and does not touch the query state.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        MsgBox("The script uses primary keys for row identification.  If primary keys are missing from tables you would like to be included, consider adding primary keys and then regenerate the script." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "The scripts were designed to roll back (undo) upon encountering an error.  " & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "The application does not provide a way to execute the script on the SQL Server.  Consider running the script against a test environment before execute against a production server." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "You can copy the script to the clipboard, save it to a text file, or reload previously saved scripts from a file." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "You can safely stop the script generation at any time.", MsgBoxStyle.Information, "Help")
    End Sub

    Private Sub btnCloseAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCloseAll.Click
        ' The global flag is set before Close, so it is set even when FormClosing keeps the form
        ' open.
        gboolCloseSearchForms = True
        Me.Close()
    End Sub

End Class
