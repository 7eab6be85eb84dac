' Runs a dialog that collects search suggestions from databases the user picks, one database at a
' time, and shows what earlier builds produced. Loads are deferred through Timer1: LoadFormData
' enables it, and its single tick reloads the suggestion count, the per-column setting and both
' database lists. Start primes a counter and two flags, then Timer2 drives a polling loop that
' launches one asynchronous StartBuild query per selected database on a shared connection and
' command, waits on its handle in 10 ms slices, and finishes by closing the connection and
' reloading. Stop and form closing both go through CancelAsync, which stops Timer2, drops the
' pending result and reloads. Every query is built by filling placeholders in a resource template,
' choosing the tempdb variant when the repository database is tempdb.
Imports System.Data.SqlClient
Imports System.Threading

Public Class frmSearchSuggestions
    ''' <summary>
    ''' When True, the next Timer2 tick advances intDatabaseCounter and launches the query for that
    ''' database; it is cleared on that same tick whether or not a query was started.
    ''' </summary>
    Private boolReadyToRunAsyncQuery0 As Boolean
    ''' <summary>
    ''' When True, Timer2 polls waitHandles for the running query. When both this flag and the one
    ''' above are False during a Timer2 tick, the run is treated as finished.
    ''' </summary>
    Private boolCheckForAsyncResults0 As Boolean
    ''' <summary>
    ''' Value last read from the repository by LoadSuggestionsPerColumn; btnStart compares it with
    ''' the control to decide whether to save first.
    ''' </summary>
    Private lngSuggestionsPerColumn As Long
    ''' <summary>
    ''' Seconds since midnight taken from DateAndTime.Timer; storing that Double in a Long rounds it
    ''' to whole seconds.
    ''' </summary>
    Private lngStartTime As Long

    ''' <summary>
    ''' One-element array because WaitHandle.WaitAny takes an array; slot 0 holds the handle of the
    ''' single query in flight, so a return of 0 means that query finished.
    ''' </summary>
    Private waitHandles(0) As WaitHandle

    ''' <summary>
    ''' Result of BeginExecuteNonQuery; the same object must be handed back to EndExecuteNonQuery to
    ''' complete the call.
    ''' </summary>
    Private AsyncResult0 As IAsyncResult

    ''' <summary>
    ''' Shared by every database in a run: opened on the first launch if Closed, kept open between
    ''' databases, and closed by the finishing block, CancelAsync or FormClosing.
    ''' </summary>
    Private connAsync0 As New SqlConnection
    Private cmdAsync0 As New SqlCommand

    ''' <summary>
    ''' Holds the most recently built query text; each catch block passes it to gLogError, so the
    ''' log shows whichever query was built last.
    ''' </summary>
    Private QueryString As String

    ''' <summary>
    ''' Index into lstSelected of the database now being processed. btnStart sets it to -1 so the
    ''' first increment in Timer2 lands on 0.
    ''' </summary>
    Private intDatabaseCounter As Integer

    ''' <summary>
    ''' Restores the saved window size or maximized state, appends the server name to the title, and
    ''' calls RefreshForm, which sets up the grid and schedules the first data load.
    ''' </summary>
    Private Sub frmSearchSuggestions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Set timer intervals
        Timer1.Interval = 1
        ' One millisecond intervals make Timer1 act as a deferred call that fires soon after the
        ' current handler returns, and make Timer2 poll as often as the message loop allows.
        Timer2.Interval = 1

        'Stop Timers
        Timer1.Enabled = False
        ' Both timers start disabled; Timer1 is enabled only through LoadFormData and Timer2 only
        ' by btnStart.
        Timer2.Enabled = False

        Try
            'Show form maximized or not
            If gboolPreviousWindowMaximized = True Then
                Me.WindowState = FormWindowState.Maximized
            Else
                ' A stored width or height of zero or less is ignored, so the designer size stays
                ' in effect until a closing in Normal state records real values.
                If glngPreviousWindowWidth > 0 Then
                    Me.Width = glngPreviousWindowWidth
                End If
                If glngPreviousWindowHeight > 0 Then
                    Me.Height = glngPreviousWindowHeight
                End If
            End If

            Me.Text = Me.Text & " " & gstrSQLServerName

            'Refresh form and data
            RefreshForm()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation, runs the DeleteAllSuggestions query with NULL database and input
    ''' text, then reloads the form whether the user answered Yes or No.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        Try
            Dim intAnswer As Integer

            Me.Cursor = Cursors.WaitCursor

            ' DefaultButton2 makes No the default, so pressing Enter does not delete.
            intAnswer = MsgBox("Do you want to delete all Search Suggestions from the Repository database?  The delete process is very quick, but rebuilding these suggestions could take awhile.", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Warning")

            If intAnswer = MsgBoxResult.Yes Then

                'delete the suggestions
                If gstrRepositoryDatabaseName = "tempdb" Then
                    QueryString = Replace(My.Resources.SuggestionMaintTempdb, "<<QUERYTYPE>>", "N'DeleteAllSuggestions'")
                Else
                    QueryString = Replace(My.Resources.SuggestionMaint, "<<QUERYTYPE>>", "N'DeleteAllSuggestions'")
                End If
                QueryString = Replace(QueryString, "<<DATABASENAME>>", "NULL")
                QueryString = Replace(QueryString, "<<INPUTTEXT>>", "NULL")

                ' The delete runs synchronously on the UI thread, unlike the build queries, which
                ' go through Timer2.
                gboolError = gExecuteQueryAndReturnNothing(0, QueryString, 60)
            End If

            'reload and refresh the form
            LoadFormData()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
            Timer1.Enabled = False
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validates the selection, saves a changed per-column value, refreshes permissions, resets the
    ''' run state and enables Timer2, which does the real work on its ticks.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Try

            'Check to make sure at least one database was selected
            If lstSelected.Items.Count = 0 Then
                MsgBox("Please select one or more databases before starting the collection process.", MsgBoxStyle.Information, "Invalid Selection")
                Exit Sub
            End If

            'Is the suggestions value changed?  if so save
            If lngSuggestionsPerColumn <> numSuggestionsPerColumn.Value Then
                ' Saving happens before any build query starts, so the new sampling size is
                ' already stored when the first StartBuild runs.
                SaveSuggestionsPerColumn()
            End If

            'Get permissions
            Dim boolError As Integer
            boolError = gGetCreateDatabaseOK()
            ' gGetDatabasePermissions is called only when gGetCreateDatabaseOK returns False.
            If boolError = False Then boolError = gGetDatabasePermissions()

            'Set the Database Counter to negative 1 b/c you immediately increment it below
            intDatabaseCounter = -1

            'Set booleans
            boolReadyToRunAsyncQuery0 = False
            boolCheckForAsyncResults0 = False

            'Clear waithandles
            ReDim waitHandles(0)

            ' Setting the ready flag with the checking flag False makes the first Timer2 tick
            ' launch the query for index 0 instead of taking the finishing path.
            boolReadyToRunAsyncQuery0 = True

            'Initialize progress bar
            ProgressBar1.Visible = True
            ' Maximum equals the number of selected databases, while Timer2 sets Value to the
            ' index of the database being started; with 3 databases the bar shows 0, 1 and 2 and
            ' is then hidden.
            ProgressBar1.Maximum = lstSelected.Items.Count

            'make sure label for status is visible
            lblStatus.Visible = True

            'make sure timer label is visible
            lblQueryTime.Visible = True

            'Set start time
            lngStartTime = DateAndTime.Timer

            'Launch timer
            Timer2.Enabled = True

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try

    End Sub

    ''' <summary>
    ''' Each tick does up to three things in order: launch the next database query if the ready flag
    ''' is set, poll the running query for up to 10 ms, and run the finishing block when neither
    ''' flag is set. Example with 3 selected databases: queries start for indexes 0, 1 and 2 on
    ''' successive completions; after the third completes, the next tick raises the counter to 3,
    ''' which fails the bounds test, so nothing starts, both flags end False and the finishing block
    ''' runs.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Dim intResult As Integer
        Dim strDatabaseName As String

        Try
            'Display Timer
            lblQueryTime.Text = "Timer: " & gCurrentTimerSeconds(lngStartTime) - lngStartTime & " seconds. "

            ' Check for a completed result if the application is waiting and
            ' there is a good handle, then process it.
            If boolReadyToRunAsyncQuery0 = True Then
                intDatabaseCounter += 1
                ' Once the counter passes the last index, this block is skipped but the ready flag
                ' is still cleared below, which leads to the finishing block on this same tick.
                If intDatabaseCounter <= lstSelected.Items.Count - 1 Then

                    strDatabaseName = lstSelected.Items(intDatabaseCounter).ToString

                    'Update status
                    lblStatus.Text = "Collecting from database " & strDatabaseName & " ..."

                    'Set QueryString
                    If gstrRepositoryDatabaseName = "tempdb" Then
                        QueryString = Replace(My.Resources.SuggestionMaintTempdb, "<<QUERYTYPE>>", "N'StartBuild'")
                    Else
                        QueryString = Replace(My.Resources.SuggestionMaint, "<<QUERYTYPE>>", "N'StartBuild'")
                    End If
                    ' Single quotes in the name are doubled before it is wrapped as an N'...'
                    ' literal; for example Sales'DB becomes N'Sales''DB'.
                    QueryString = Replace(QueryString, "<<DATABASENAME>>", "N'" & Replace(strDatabaseName, "'", "''") & "'")
                    QueryString = Replace(QueryString, "<<INPUTTEXT>>", "NULL")

                    'Update progress bar
                    ProgressBar1.Value = intDatabaseCounter


                    ' Ensure the connection is open.
                    If connAsync0.State = ConnectionState.Closed Then
                        ' The connection string is set only while the connection is Closed, since
                        ' it cannot be changed on an open connection.
                        connAsync0.ConnectionString = gstrRepositoryAsyncConnectionString
                        connAsync0.Open()
                    End If

                    ' Run a query asynchronously.
                    With cmdAsync0
                        .Connection = connAsync0
                        .CommandType = CommandType.Text
                        .Parameters.Clear()
                        .CommandText = QueryString
                        ' A CommandTimeout of 0 lets a build run with no client-side time limit,
                        ' however long a large database takes.
                        .CommandTimeout = 0

                        ' BeginExecuteNonQuery returns at once, so the UI thread stays free;
                        ' completion is detected by polling the wait handle on later ticks.
                        AsyncResult0 = .BeginExecuteNonQuery()
                    End With

                    ' Update for asynchronous query execution.
                    waitHandles(0) = AsyncResult0.AsyncWaitHandle
                    boolCheckForAsyncResults0 = True

                    ' Disable the Start button and enable the Stop button.
                    btnStop.Enabled = True
                    ' While a query runs, only Stop stays usable, which keeps the shared command
                    ' and connection from being reused mid-query.
                    btnStart.Enabled = False
                    btnDelete.Enabled = False
                    btnRefresh.Enabled = False

                End If

                ' Indicate that this section should not run again until the
                ' wait handle is good.
                boolReadyToRunAsyncQuery0 = False
            End If

            ' When the wait handle for an asynchronous query is ready,
            ' write the result.
            If boolCheckForAsyncResults0 = True Then
                ' Check for a completed result if the application is waiting 
                ' and there is a good handle, then process it.
                ' Wait for a result with a ten-millisecond time-out.
                intResult = WaitHandle.WaitAny(waitHandles, 10, exitContext:=False)

                ' WaitAny returns 0 when the only handle is signaled, or WaitHandle.WaitTimeout
                ' when 10 ms pass without completion.
                Select Case intResult
                    Case 0
                        ' The WaitAny() method returns 0 when a delegate completes.
                        ' This demonstration uses only one thread, adjust the values you pass 
                        ' to the WaitAny() method if you use more than one thread, and 
                        ' evaluate the result as appropriate.

                        'report success
                        cmdAsync0.EndExecuteNonQuery(AsyncResult0)
                        ' EndExecuteNonQuery rethrows any error the server raised for this
                        ' database, which sends control to the catch block and on to CancelAsync,
                        ' so the remaining databases are not processed.
                        boolCheckForAsyncResults0 = False

                        'Set waiting value to False so it immediately runs the next query
                        boolReadyToRunAsyncQuery0 = True

                    ' A timeout changes no flags, so the next tick polls the same handle again.
                    Case WaitHandle.WaitTimeout
                        ' To avoid blocking the user interface, the application is
                        ' checking for a result after each 10-millisecond time-
                        ' out by invoking the WaitAny() method.

                    Case Else
                        ' Otherwise, it is an unexpected error.
                End Select
            End If

            'Reenable buttons when Done
            If boolCheckForAsyncResults0 = False And boolReadyToRunAsyncQuery0 = False Then

                ' Reached only when no query is running or pending, so closing the shared
                ' connection here cannot cut off a query.
                If connAsync0.State = ConnectionState.Open Then
                    connAsync0.Close()
                End If

                'Disable stop button
                btnStop.Enabled = False
                btnStart.Enabled = False
                btnDelete.Enabled = True
                btnRefresh.Enabled = True

                'Stop timer
                Timer2.Enabled = False

                'Update Status
                lblStatus.Text = "Done."
                ' The status label ends up empty; the success message box reports the outcome.
                lblStatus.Text = ""
                lblStatus.Visible = True

                'Hide progress bar
                ProgressBar1.Visible = False

                'Display Timer
                lblQueryTime.Text = "Timer: " & gCurrentTimerSeconds(lngStartTime) - lngStartTime & " seconds. "

                MsgBox("Successfully collected and saved search suggestions.  You can now use these suggestions in your searches.", MsgBoxStyle.Information, "Completed Successfully")

                'Refresh form
                LoadFormData()
            End If

        Catch ex As Exception
            ' Timer2 is stopped before the message box appears, so no further tick can run while
            ' the error dialog is open.
            Timer2.Enabled = False
            CancelAsync()
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the total count of generated suggestions from the repository; the box is set to "0"
    ''' first, so it reads 0 when the query returns no rows or fails.
    ''' </summary>
    Private Sub LoadSuggestionsGeneratedCount()
        Dim rsReader As SqlDataReader

        Try
            Me.Cursor = Cursors.WaitCursor
            Me.txtGeneratedSuggestions.Text = "0"

            'Build query to pull rows
            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.SuggestionMaintTempdb, "<<QUERYTYPE>>", "N'GetSuggestionsGeneratedCount'")
            Else
                QueryString = Replace(My.Resources.SuggestionMaint, "<<QUERYTYPE>>", "N'GetSuggestionsGeneratedCount'")
            End If
            QueryString = Replace(QueryString, "<<DATABASENAME>>", "NULL")
            QueryString = Replace(QueryString, "<<INPUTTEXT>>", "NULL")

            'run query to pull records from SQL server
            rsReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)

            If rsReader.HasRows = True Then
                ' If several rows come back, the first column of the last row is what remains
                ' displayed.
                While rsReader.Read
                    Me.txtGeneratedSuggestions.Text = rsReader.Item(0).ToString
                End While
            End If

            'Close reader
            If rsReader.IsClosed = False Then
                rsReader.Close()
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Fills the grid with the databases from the last build and lstAvailable with every eligible
    ''' database not already in the grid; lstSelected is emptied, so any pending selection is lost
    ''' on each reload.
    ''' </summary>
    Private Sub LoadDatabases()
        Dim rsReader As SqlDataReader
        Dim intCounter As Integer
        Dim lngDuration As Long
        Dim boolInList As Boolean
        Dim intListCounter As Integer

        Try
            Me.Cursor = Cursors.WaitCursor
            lstAvailable.Items.Clear()
            lstSelected.Items.Clear()
            grdCollectedDatabases.Rows.Clear()

            'Build query to pull rows
            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.SuggestionMaintTempdb, "<<QUERYTYPE>>", "N'DatabasesInLastBuild'")
            Else
                QueryString = Replace(My.Resources.SuggestionMaint, "<<QUERYTYPE>>", "N'DatabasesInLastBuild'")
            End If
            QueryString = Replace(QueryString, "<<DATABASENAME>>", "NULL")
            QueryString = Replace(QueryString, "<<INPUTTEXT>>", "NULL")

            'run query to pull records from SQL server
            rsReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)

            If rsReader.HasRows = True Then
                While rsReader.Read

                    'If there is a start time and end time, calc the difference (seconds)
                    If IsDate(rsReader.Item(4).ToString) = True And IsDate(rsReader.Item(3).ToString) = True Then
                        ' Columns 3 and 4 are the start and end times; when both parse as dates
                        ' the duration is their difference in whole seconds, for example 10:00:00
                        ' to 10:02:30 gives 150. Otherwise the duration shows as 0.
                        lngDuration = DateDiff(DateInterval.Second, CDate(rsReader.Item(3)), CDate(rsReader.Item(4)))
                    Else
                        lngDuration = 0
                    End If

                    ' Values go in the column order that RefreshForm sets up: name, total
                    ' suggestions, tables used, duration in seconds, and date collected.
                    grdCollectedDatabases.Rows.Add(rsReader.Item(0).ToString, rsReader.Item(1), rsReader.Item(2), lngDuration, rsReader.Item(4))
                End While
            End If

            'Close reader
            If rsReader.IsClosed = False Then
                rsReader.Close()
            End If

            'Resize columns
            If grdCollectedDatabases.Rows.Count > 0 Then
                grdCollectedDatabases.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
            End If

            'Load databases without search suggestions
            For intCounter = 0 To UBound(gstr_DB_DatabaseID)
                ' The global arrays run in parallel by index; a database qualifies only when
                ' access is "1", the system flag is "0", and the select flag is "1" or "2".
                If gstr_DB_HasAccess(intCounter) = "1" And gstr_DB_SystemDatabaseInd(intCounter) = "0" _
                    And (gstr_DB_CanSelect(intCounter) = "1" Or gstr_DB_CanSelect(intCounter) = "2") Then

                    'Check to see if this is already in the list
                    boolInList = False
                    If grdCollectedDatabases.Rows.Count > 0 Then
                        For intListCounter = 0 To grdCollectedDatabases.Rows.Count - 1
                            ' Matching is an exact string comparison on the database name, so a
                            ' difference in letter case counts as a different database.
                            If grdCollectedDatabases.Rows(intListCounter).Cells(0).Value.ToString = gstr_DB_DatabaseName(intCounter) Then
                                boolInList = True
                            End If
                        Next
                    End If

                    'if not already saved, add to list
                    If boolInList = False Then
                        lstAvailable.Items.Add(gstr_DB_DatabaseName(intCounter))
                    End If
                End If
            Next

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Reads the stored per-column sampling size into both the numeric control and
    ''' lngSuggestionsPerColumn, keeping the two equal right after a load.
    ''' </summary>
    Private Sub LoadSuggestionsPerColumn()
        Dim rsReader As SqlDataReader

        Try
            Me.Cursor = Cursors.WaitCursor

            'Build query to pull rows
            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.RepositorySettingSetupTempdb, "<<QUERYTYPE>>", "N'GetSuggestionsPerColumn'")
            Else
                QueryString = Replace(My.Resources.RepositorySettingSetup, "<<QUERYTYPE>>", "N'GetSuggestionsPerColumn'")
            End If
            QueryString = Replace(QueryString, "<<SETTINGVALUE>>", "NULL")

            'run query to pull records from SQL server
            rsReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)

            If rsReader.HasRows = True Then
                While rsReader.Read
                    ' The text from the reader is converted implicitly to the control's numeric
                    ' type; a value outside the control's range would raise an error and land in
                    ' the catch block.
                    Me.numSuggestionsPerColumn.Value = rsReader.Item(0).ToString
                    lngSuggestionsPerColumn = rsReader.Item(0).ToString
                End While
            End If

            'Close reader
            If rsReader.IsClosed = False Then
                rsReader.Close()
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
            Timer1.Enabled = False
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Writes the control's current value back through the SetSuggestionsPerColumn query.
    ''' lngSuggestionsPerColumn is not updated here; it is refreshed by the next
    ''' LoadSuggestionsPerColumn.
    ''' </summary>
    Private Sub SaveSuggestionsPerColumn()
        Try
            Me.Cursor = Cursors.WaitCursor

            'Build query to run
            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.RepositorySettingSetupTempdb, "<<QUERYTYPE>>", "N'SetSuggestionsPerColumn'")
            Else
                QueryString = Replace(My.Resources.RepositorySettingSetup, "<<QUERYTYPE>>", "N'SetSuggestionsPerColumn'")
            End If
            ' The numeric value is turned into text and quoted the same way as database names,
            ' giving a literal such as N'25'.
            QueryString = Replace(QueryString, "<<SETTINGVALUE>>", "N'" & Replace(numSuggestionsPerColumn.Value, "'", "''") & "'")

            gboolError = gExecuteQueryAndReturnNothing(0, QueryString, 60)

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
            Timer1.Enabled = False
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Runs once per LoadFormData call: it disables itself first, so the three loads run a single
    ''' time even though the interval is 1 ms.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            'Stop Timer
            Timer1.Enabled = False

            'Hide progress bar and timer
            ProgressBar1.Visible = False
            lblQueryTime.Visible = False

            'update status
            lblStatus.Visible = True
            lblStatus.Text = "Refreshing..."

            'load data
            LoadSuggestionsGeneratedCount()
            LoadSuggestionsPerColumn()
            ' LoadDatabases runs last and clears both lists, so the list contents always come from
            ' this reload.
            LoadDatabases()

            'enable delete
            If txtGeneratedSuggestions.Text = "0" Or txtGeneratedSuggestions.Text = "" Then
                If grdCollectedDatabases.Rows.Count = 0 Then
                    btnDelete.Enabled = False
                Else
                    btnDelete.Enabled = True
                End If
            End If

            'update status
            lblStatus.Text = ""

        Catch ex As Exception
            gLogError(Me.Name, QueryString)
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Schedules a reload through Timer1 instead of loading inline, and only when the first entry
    ''' of the global database ID array is non-empty.
    ''' </summary>
    Private Sub LoadFormData()
        If gstr_DB_DatabaseID(0) <> "" Then Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Stops polling, resets the buttons and status, disposes the shared command, closes the shared
    ''' connection if it is not Closed, and schedules a reload. Enabling Timer1 more than once
    ''' before it fires still leads to a single reload.
    ''' </summary>
    Private Sub CancelAsync()

        Try
            Timer2.Enabled = False
            'Disable stop button
            btnStop.Enabled = False
            btnDelete.Enabled = True
            btnRefresh.Enabled = True

            'update status
            lblStatus.Text = "Cancelled."
            ProgressBar1.Visible = False

            ' This branch runs when a result is still awaited or the connection is in use; the
            ' steps after it repeat the dispose, flag reset and reload in every case.
            If boolCheckForAsyncResults0 = True Or connAsync0.State <> ConnectionState.Closed Then
                cmdAsync0.Dispose()
                boolCheckForAsyncResults0 = False

                'check connection status, only close it if its open
                If connAsync0.State <> ConnectionState.Closed Then
                    connAsync0.Close()
                End If

                LoadFormData()
            End If

            cmdAsync0.Dispose()
            boolCheckForAsyncResults0 = False
            LoadFormData()

        Catch ex As Exception
            gLogError(Me.Name, QueryString)
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Prompts only when a query may be running (checking flag set, connection open, or Timer2 on);
    ''' otherwise the click does nothing.
    ''' </summary>
    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        Try
            If boolCheckForAsyncResults0 = True _
                Or connAsync0.State = ConnectionState.Open _
                Or Timer2.Enabled = True Then
                If MsgBox("A query is still running in the background.  Stopping it is harmless.  Would you like to stop the query?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Cancel") = MsgBoxResult.Yes Then
                    CancelAsync()
                End If
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Gives the user a chance to stop a running build or keep the form open, then stores the
    ''' window state and size for the next time the form opens.
    ''' </summary>
    Private Sub frmSearchSuggestions_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try
            If boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open Or Timer2.Enabled = True Then
                If MsgBox("A query is still running in the background.  Stopping it is harmless.  Would you like to stop the query?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Cancel") = MsgBoxResult.Yes Then
                    CancelAsync()
                Else
                    ' Setting e.Cancel keeps the form open; Exit Sub skips storing the window
                    ' state because the form is not closing.
                    e.Cancel = True
                    Exit Sub
                End If
            ElseIf connAsync0.State <> ConnectionState.Closed Then
                connAsync0.Close()
            End If

            Timer2.Enabled = False

            'Capture maximized state
            If Me.WindowState = FormWindowState.Maximized Then
                gboolPreviousWindowMaximized = True
            ElseIf Me.WindowState = FormWindowState.Normal Then
                gboolPreviousWindowMaximized = False
                'store the height and width so this window opens the same way it was closed
                glngPreviousWindowHeight = Me.Height
                glngPreviousWindowWidth = Me.Width
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Lays out the grid and both lists as three equal-width columns with the move buttons between
    ''' the lists. For example, with a form width of 1000, grid left 12 and button width 40, each
    ''' width is (1000-30-12-40-30)/3 = 296.
    ''' </summary>
    Private Sub ResizeControls()
        Try
            'Form Resize
            grdCollectedDatabases.Width = (Me.Width - 30 - grdCollectedDatabases.Left - btnAddSingle.Width - 30) / 3
            lstAvailable.Width = grdCollectedDatabases.Width
            lstSelected.Width = grdCollectedDatabases.Width

            lstAvailable.Left = grdCollectedDatabases.Left + grdCollectedDatabases.Width + 10
            lblAvailable.Left = lstAvailable.Left
            btnAddAll.Left = lstAvailable.Left + lstAvailable.Width + 10
            btnAddSingle.Left = btnAddAll.Left
            btnRemove.Left = btnAddAll.Left
            btnRemoveAll.Left = btnAddAll.Left

            btnAddSingle.Top = lstAvailable.Top
            btnAddAll.Top = btnAddSingle.Top + btnAddSingle.Height + 10
            btnRemove.Top = btnAddAll.Top + btnAddAll.Height + 10
            btnRemoveAll.Top = btnRemove.Top + btnRemove.Height + 10

            lstSelected.Left = btnAddSingle.Left + btnAddSingle.Width + 10
            lblSelected.Left = lstSelected.Left

            ' Heights are tied to the form height, leaving 180 pixels plus the two label heights
            ' for the controls above and below.
            grdCollectedDatabases.Height = Me.Height - lblSuggestionsCollected.Height - lblRecordsPerTable.Height - 180
            lstAvailable.Height = grdCollectedDatabases.Height
            lstSelected.Height = grdCollectedDatabases.Height

            'Move command buttons to left of start button
            TableLayoutPanel1.Top = Me.Height - 100
            TableLayoutPanel1.Left = Me.Width - 30 - TableLayoutPanel1.Width

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    Private Sub frmSearchSuggestions_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ResizeControls()
    End Sub

    ''' <summary>
    ''' Copies the highlighted databases to lstSelected, removes them from lstAvailable, and then
    ''' enables Start only if lstSelected has items.
    ''' </summary>
    Private Sub btnAddSingle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddSingle.Click
        Dim intCounter As Integer

        Try
            If lstAvailable.SelectedItems.Count > 0 Then
                For intCounter = 0 To lstAvailable.SelectedItems.Count - 1
                    lstSelected.Items.Add(lstAvailable.SelectedItems(intCounter).ToString)
                    btnStart.Enabled = True
                Next

                ' Items are removed one at a time from the front of SelectedItems because each
                ' removal shrinks that collection; stepping through it by index would skip
                ' entries.
                Do While lstAvailable.SelectedItems.Count > 0
                    lstAvailable.Items.Remove(lstAvailable.SelectedItems(0).ToString)
                Loop
            End If

            If lstSelected.Items.Count = 0 Then
                btnStart.Enabled = False
            Else
                btnStart.Enabled = True
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of btnAddSingle_Click: moves highlighted entries from lstSelected back to
    ''' lstAvailable, then sets Start to match whether lstSelected has items.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim intCounter As Integer

        Try
            If lstSelected.SelectedItems.Count > 0 Then
                For intCounter = 0 To lstSelected.SelectedItems.Count - 1
                    lstAvailable.Items.Add(lstSelected.SelectedItems(intCounter).ToString)
                Next

                Do While lstSelected.SelectedItems.Count > 0
                    lstSelected.Items.Remove(lstSelected.SelectedItems(0).ToString)
                Loop
            End If

            If lstSelected.Items.Count = 0 Then
                btnStart.Enabled = False
            Else
                btnStart.Enabled = True
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Moves every available database to lstSelected; afterwards Start is enabled only when
    ''' lstSelected is non-empty, which covers an empty available list.
    ''' </summary>
    Private Sub btnAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAll.Click
        Dim intCounter As Integer

        Try

            For intCounter = 0 To lstAvailable.Items.Count - 1
                lstSelected.Items.Add(lstAvailable.Items(intCounter).ToString)
            Next

            ' Removing by the value of the first item until the list is empty clears it one entry
            ' at a time.
            Do While lstAvailable.Items.Count > 0
                lstAvailable.Items.Remove(lstAvailable.Items(0).ToString)
            Loop

            If lstSelected.Items.Count = 0 Then
                btnStart.Enabled = False
            Else
                btnStart.Enabled = True
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Moves every selected database back to lstAvailable, which always leaves lstSelected empty
    ''' and Start disabled.
    ''' </summary>
    Private Sub btnRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click
        Dim intCounter As Integer

        Try

            For intCounter = 0 To lstSelected.Items.Count - 1
                lstAvailable.Items.Add(lstSelected.Items(intCounter).ToString)
            Next

            Do While lstSelected.Items.Count > 0
                lstSelected.Items.Remove(lstSelected.Items(0).ToString)
            Loop

            If lstSelected.Items.Count = 0 Then
                btnStart.Enabled = False
            Else
                btnStart.Enabled = True
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

    Private Sub lstAvailable_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAvailable.DoubleClick
        ' Double-clicking reuses the button handler, so the same move and Start-button rules
        ' apply.
        btnAddSingle.PerformClick()
    End Sub

    Private Sub lstSelected_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSelected.DoubleClick
        btnRemove.PerformClick()
    End Sub

    ''' <summary>
    ''' Defines the five grid columns that LoadDatabases fills, makes the grid read-only, resets the
    ''' buttons and status controls, lays out the controls, and schedules the data load.
    ''' </summary>
    Private Sub RefreshForm()

        Try
            With grdCollectedDatabases
                'Set columns on grid
                .ColumnCount = 5
                .Columns.Item(0).Name = "Database Name"
                .Sort(.Columns.Item(0), System.ComponentModel.ListSortDirection.Ascending)
                .Columns.Item(1).Name = "Total Suggestions Collected"
                .Columns.Item(2).Name = "Tables Used in Collection"
                .Columns.Item(3).Name = "Collection Timer (seconds)"
                .Columns.Item(4).Name = "Date Collected"
                'hide row headers
                .RowHeadersVisible = False
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .SelectionMode = DataGridViewSelectionMode.CellSelect
                .ReadOnly = True
            End With

            'turn off controls
            btnStop.Enabled = False
            ' Start stays disabled until a move button puts at least one database into
            ' lstSelected.
            btnStart.Enabled = False
            btnRefresh.Enabled = True

            'Hide progress bar and timer
            ProgressBar1.Visible = False
            lblStatus.Visible = False
            lblQueryTime.Visible = False

            ResizeControls()

            LoadFormData()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes database permissions and then rebuilds the form through RefreshForm, which also
    ''' schedules a fresh data load.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Dim boolError As Integer

        Try
            Me.Cursor = Cursors.WaitCursor

            'General
            If boolError = False Then boolError = gGetDatabasePermissions()

            'Refresh form (which also loads data)
            RefreshForm()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        MsgBox("Search suggestions provide ideas on what to search for. " & vbCr & vbCr & "Before you can use them in your searches, they have to be collected by sampling data on the SQL server." & vbCr & vbCr & "You can choose which databases to collect from, and you can also set the table sampling size." & vbCr & vbCr & "A large sampling from each table provides a rich set of search suggestion.  However, this will cause the collection process to take longer.", MsgBoxStyle.Information, "Help")
    End Sub

    ''' <summary>
    ''' Keeps the per-column value at or below the control's Maximum.
    ''' </summary>
    Private Sub numSuggestionsPerColumn_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numSuggestionsPerColumn.ValueChanged
        If numSuggestionsPerColumn.Value > numSuggestionsPerColumn.Maximum Then
            numSuggestionsPerColumn.Value = numSuggestionsPerColumn.Maximum
        End If
    End Sub

End Class
