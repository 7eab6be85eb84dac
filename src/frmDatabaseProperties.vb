' Lists the databases visible on the current SQL Server with their properties, using one
' asynchronous query that a timer polls so the window stays responsive. RefreshForm resets the
' grid, arms a ready flag and starts Timer1. The first tick then begins the reader, and later
' ticks wait up to 10 ms on its wait handle until it signals, then fill, sort and label the grid.
' The two Boolean flags, the reused connection and command, and Timer1's enabled state are shared
' state: closing the form and the Stop button read them and call CancelAsync. Window size or
' maximized state is saved to g-prefixed variables on close and reapplied on load.
Imports System.Data.SqlClient

Public Class frmDatabaseProperties

    ''' <summary>
    ''' Seconds-since-midnight value from DateAndTime.Timer, set when the form refreshes and again
    ''' when the query starts, and used for every elapsed-time label.
    ''' </summary>
    Private lngStartTime As Long
    ''' <summary>
    ''' True means the next tick must start the query; RefreshForm sets it and the tick clears it
    ''' once the reader is begun.
    ''' </summary>
    Private boolReadyToRunAsyncQuery0 As Boolean
    ''' <summary>
    ''' True while a query is in flight and each tick must poll it. When both flags are false, the
    ''' tick runs the completion block.
    ''' </summary>
    Private boolCheckForAsyncResults0 As Boolean

    ''' <summary>
    ''' WaitAny takes an array, so the single slot holds the pending query's wait handle.
    ''' </summary>
    Dim waitHandles(0) As System.Threading.WaitHandle
    Dim AsyncResult0 As System.IAsyncResult
    ''' <summary>
    ''' Connection and command are created once with the form and reused by every refresh.
    ''' </summary>
    Dim connAsync0 As New SqlConnection
    Dim cmdAsync0 As New SqlCommand
    Dim DataReader0 As SqlDataReader
    ''' <summary>
    ''' Holds the last built query text, which every error handler passes to gLogError.
    ''' </summary>
    Dim QueryString As String

    Private Sub frmDatabaseProperties_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try

            ' A query counts as running if results are pending, the connection is open, or the
            ' timer is still on. Or evaluates all three operands.
            If boolCheckForAsyncResults0 Or _
            connAsync0.State = ConnectionState.Open Or _
            Timer1.Enabled = True Then

                If MsgBox("A query is still running in the background.  Stopping it is harmless.  Would you like to stop the query?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Cancel") = MsgBoxResult.Yes Then
                    CancelAsync()
                Else
                    ' Keeps the form open and skips saving the window size below.
                    e.Cancel = True
                    Exit Sub
                End If
            ElseIf connAsync0.State <> ConnectionState.Closed Then
                ' Reached when the connection is neither open nor closed, so it is closed before
                ' the form goes.
                connAsync0.Close()
            End If
            Timer1.Enabled = False
            ' Size is recorded only in the Normal state, so closing while minimized leaves the
            ' previously saved size unchanged.
            If Me.WindowState = FormWindowState.Maximized Then
                gboolPreviousWindowMaximized = True
            ElseIf Me.WindowState = FormWindowState.Normal Then
                gboolPreviousWindowMaximized = False
                glngPreviousWindowHeight = Me.Height
                glngPreviousWindowWidth = Me.Width
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical + vbOKOnly, vbNullString)
            Call gLogError(Me.Name, QueryString)
        End Try
    End Sub

    Private Sub frmDatabaseProperties_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Text = Me.Text & " " & gstrSQLServerName

            If gboolPreviousWindowMaximized Then
                Me.WindowState = FormWindowState.Maximized
            Else
                ' A zero value means no size has been saved yet, so the designer size is kept.
                If glngPreviousWindowWidth > 0 Then Me.Width = glngPreviousWindowWidth
                If glngPreviousWindowHeight > 0 Then Me.Height = glngPreviousWindowHeight
            End If

            ' Starts loading through the timer rather than querying here.
            Call RefreshForm()
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical + vbOKOnly, vbNullString)
            Call gLogError(Me.Name, QueryString)
        End Try
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            lblQueryTime.Text = "Timer: " & CStr(gCurrentTimerSeconds(lngStartTime) - lngStartTime) & " seconds. "
            Dim intListPosition As Integer
            Dim intWaitResult As Integer

            If boolReadyToRunAsyncQuery0 = True Then
                ' The bar is shown full while the query runs; the increment in the read loop never
                ' passes Maximum.
                ProgressBar1.Value = ProgressBar1.Maximum
                ProgressBar1.Visible = True
                lngStartTime = DateAndTime.Timer
                lblStatus.Text = "Status: Querying the database..."
                ' Fills the script's placeholders: <<QUERYTYPE>> becomes the literal
                ' N'DatabaseProperties' and <<DATABASENAME>> becomes NULL.
                QueryString = Replace(My.Resources.DatabaseProperties, "<<QUERYTYPE>>", "N'DatabaseProperties'")
                QueryString = Replace(QueryString, "<<DATABASENAME>>", "NULL")

                ' ConnectionString is assigned only while closed, because it cannot be changed on
                ' an open connection; an open connection is reused as is.
                If connAsync0.State = ConnectionState.Closed Then
                    connAsync0.ConnectionString = gstrMasterAsyncConnectionString
                    connAsync0.Open()
                End If

                With cmdAsync0
                    .Connection = connAsync0
                    .CommandType = CommandType.Text
                    .Parameters.Clear()
                    .CommandText = QueryString
                    ' Zero disables the command timeout, so a long query runs until it finishes or
                    ' the user presses Stop.
                    .CommandTimeout = 0
                End With

                ' Returns at once. The IAsyncResult is kept for EndExecuteReader and its handle
                ' for polling.
                AsyncResult0 = cmdAsync0.BeginExecuteReader
                waitHandles(0) = AsyncResult0.AsyncWaitHandle

                ' Flips the flags so later ticks poll instead of starting a second query.
                boolCheckForAsyncResults0 = True
                boolReadyToRunAsyncQuery0 = False

                btnStop.Enabled = True
                btnRefresh.Enabled = False
            End If

            If boolCheckForAsyncResults0 = True Then
                ' Blocks the UI thread for at most 10 ms. The result is 0 when the query's handle
                ' is signalled, or WaitTimeout, in which case the next tick tries again.
                intWaitResult = System.Threading.WaitHandle.WaitAny(waitHandles, 10, False)
                Select Case intWaitResult
                    Case 0
                        btnStop.Enabled = False
                        btnRefresh.Enabled = True

                        lblQueryTime.Text = "Timer: " & CStr(gCurrentTimerSeconds(lngStartTime) - lngStartTime) & " seconds. "

                        ' Completes the call. A server error thrown here goes to Catch, which
                        ' stops the timer and cancels.
                        DataReader0 = cmdAsync0.EndExecuteReader(AsyncResult0)

                        btnStop.Enabled = True
                        btnRefresh.Enabled = False
                        lblQueryTime.Text = "Timer: " & CStr(gCurrentTimerSeconds(lngStartTime) - lngStartTime) & " seconds. "

                        ' Stops further ticks. The completion block below still runs in this same
                        ' tick because both flags end false.
                        Timer1.Enabled = False

                        If DataReader0.HasRows = True Then
                            Do While DataReader0.Read = True
                                With DataGridView1.Rows
                                    ' Expects at least ten result columns in grid order. Columns 3
                                    ' to 7 are added as raw values and the rest as strings; fewer
                                    ' columns throws into Catch.
                                    .Add(DataReader0(0).ToString, DataReader0(1).ToString, DataReader0(2).ToString, DataReader0(3), _
                                                DataReader0(4), DataReader0(5), DataReader0(6), DataReader0(7), DataReader0(8).ToString, DataReader0(9).ToString)
                                End With
                                If ProgressBar1.Value < ProgressBar1.Maximum Then ProgressBar1.Value += 1
                            Loop

                            DataGridView1.Sort(DataGridView1.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

                            If DataGridView1.Rows.Count > 0 Then
                                For intListPosition = 0 To DataGridView1.Rows.Count - 1
                                    ' Puts the collation explanation on each row's column 9 cell.
                                    DataGridView1.Rows(intListPosition).Cells(9).ToolTipText = "Collations are rules for how character data are sorted and compared, based on the norms of particular languages and locales."
                                Next
                            End If
                        End If

                        If Not DataReader0.IsClosed Then DataReader0.Close()

                        boolCheckForAsyncResults0 = False
                    Case System.Threading.WaitHandle.WaitTimeout
                        ' Do nothing.
                End Select
            End If

            ' Both flags false means the query finished, so this tick closes the connection, stops
            ' the timer and restores the buttons.
            If Not boolCheckForAsyncResults0 And _
            Not boolReadyToRunAsyncQuery0 Then
                If connAsync0.State = ConnectionState.Open Then connAsync0.Close()
                Timer1.Enabled = False
                ProgressBar1.Visible = False
                lblStatus.Text = "Status: Completed at " & CStr(TimeOfDay)
                lblQueryTime.Text = "Timer: " & CStr(gCurrentTimerSeconds(lngStartTime) - lngStartTime) & " seconds. "

                btnStop.Enabled = False
                btnRefresh.Enabled = True

                If DataGridView1.Rows.Count > 0 Then
                    ' Prefixes the row count to the first header, for example 12 rows gives "(12)
                    ' Database Names". RefreshForm resets the name on the next refresh.
                    DataGridView1.Columns(0).Name = "(" & DataGridView1.Rows.Count & ") " & DataGridView1.Columns(0).Name
                End If

                Call ResizeControl()
            End If
        Catch ex As Exception
            ' Disables the timer first so a failing tick is not repeated every interval.
            Timer1.Enabled = False
            CancelAsync()
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical + vbOKOnly, vbNullString)
            Call gLogError(Me.Name, QueryString)
        End Try
    End Sub

    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        Try
            If boolCheckForAsyncResults0 Or _
            connAsync0.State = ConnectionState.Open Or _
            Timer1.Enabled Then
                If MsgBox("A query is still running in the background.  Stopping it is harmless.  Would you like to stop the query?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Cancel") = MsgBoxResult.Yes Then
                    CancelAsync()
                End If
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical + vbOKOnly, vbNullString)
            Call gLogError(Me.Name, QueryString)
        End Try
    End Sub

    ''' <summary>
    ''' Stops polling, restores the buttons, disposes the command and closes the connection. Called
    ''' from Stop, from form closing and after tick errors.
    ''' </summary>
    Private Sub CancelAsync()
        Try
            Timer1.Enabled = False
            btnStop.Enabled = False
            btnRefresh.Enabled = True
            lblStatus.Text = "Cancelled."
            cmdAsync0.Dispose()
            boolCheckForAsyncResults0 = False

            ' The flag was just cleared, so in practice this block runs only when the connection
            ' is not closed.
            If boolCheckForAsyncResults0 = True Or _
            connAsync0.State <> ConnectionState.Closed Then
                cmdAsync0.Dispose()
                boolCheckForAsyncResults0 = False

                If connAsync0.State <> ConnectionState.Closed Then connAsync0.Close()
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical + vbOKOnly, vbNullString)
            Call gLogError(Me.Name, QueryString)
        End Try
    End Sub

    ''' <summary>
    ''' Lays out the grid and buttons relative to the form size. The guards skip each axis when the
    ''' form is 100 pixels or less.
    ''' </summary>
    Private Sub ResizeControl()
        Try
            If Me.Width - 50 > 50 Then
                DataGridView1.Width = Me.Width - 50
                ' Buttons are chained right to left from OK with gaps of 10, 30 and 10. For
                ' example, a form 800 wide with OK 75 wide puts OK.Left at 695.
                btnOK.Left = Me.Width - btnOK.Width - 30
                btnStop.Left = btnOK.Left - 10 - btnStop.Width
                btnRefresh.Left = btnStop.Left - 30 - btnRefresh.Width
                btnHelp.Left = btnRefresh.Left - 10 - btnHelp.Width

            End If
            If Me.Height - 50 > 50 Then
                ' Leaves room below the grid for the status label and the button row, which sits
                ' 20 pixels under the grid.
                DataGridView1.Height = Me.Height - lblStatus.Height - 130
                btnOK.Top = DataGridView1.Top + DataGridView1.Height + 20
                btnStop.Top = btnOK.Top
                btnRefresh.Top = btnOK.Top
                btnHelp.Top = btnOK.Top
            End If
            ' Fits columns to their contents, replacing the percentage widths set in RefreshForm.
            DataGridView1.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical + vbOKOnly, vbNullString)
            Call gLogError(Me.Name, QueryString)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Keeps the layout in step with every resize, including the size Load applies.
    ''' </summary>
    Private Sub frmDatabaseProperties_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        Call ResizeControl()
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Call RefreshForm()
    End Sub

    ''' <summary>
    ''' Clears and redefines the ten grid columns, resets progress and labels, and arms the flags so
    ''' the next Timer1 tick starts a new query.
    ''' </summary>
    Private Sub RefreshForm()

        With DataGridView1
            .Rows.Clear()
            .ColumnCount = 10
            .Columns(0).Name = "Database Names"
            .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
            .Columns(1).Name = "Database Status"
            .Columns(2).Name = "Database Access"
            .Columns(3).Name = "Read Only"
            .Columns(4).Name = "Tables Count"
            .Columns(5).Name = "Views Count"
            .Columns(6).Name = "Rows Count"
            .Columns(7).Name = "Database Size (MB)"
            .Columns(8).Name = "Database Create Date"
            .Columns(9).Name = "Collation Name"

            ' Widths are fractions of the grid width minus 8; for a grid 1000 wide, column 0 gets
            ' 242.
            .Columns(0).Width = 0.25 * DataGridView1.Width - 8
            .Columns(1).Width = 0.15 * DataGridView1.Width - 8
            .Columns(2).Width = 0.15 * DataGridView1.Width - 8
            .Columns(3).Width = 0.1 * DataGridView1.Width - 8
            .Columns(4).Width = 0.1 * DataGridView1.Width - 8
            .Columns(5).Width = 0.1 * DataGridView1.Width - 8
            .Columns(6).Width = 0.15 * DataGridView1.Width - 8
            .Columns(7).Width = 0.15 * DataGridView1.Width - 8
            .Columns(8).Width = 0.2 * DataGridView1.Width - 8
            .Columns(9).Width = 0.2 * DataGridView1.Width - 8

            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
        End With

        btnStop.Enabled = False
        btnRefresh.Enabled = True
        ProgressBar1.Value = 0
        ProgressBar1.Visible = False
        lblStatus.Text = ""
        lblQueryTime.Text = ""

        ' Replaces the array with one empty slot, dropping the previous query's handle.
        ReDim waitHandles(0)

        ' Timer1 starts the query on its next tick; the start time is reset here so the first
        ' tick's label reads from zero.
        boolReadyToRunAsyncQuery0 = True
        boolCheckForAsyncResults0 = False
        lngStartTime = DateAndTime.Timer
        Timer1.Enabled = True

    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Static help text; it repeats the collation note used in the column 9 tooltips.
        MsgBox("Shown is a list of database and their properties that your access level can see.  There may be other databases on the SQL Server which you are not able to see." & vbCrLf & vbCrLf & _
        "Databases that are ONLINE and that allows MULTI USERs, are searchable.  To see if you have permission to search these databases, please go to the View Permissions form." & vbCrLf & vbCrLf & _
        "Database size includes both data and log space." & vbCrLf & vbCrLf & _
        "Collations are rules for how character data are sorted and compared, based on the norms of particular languages and locales.", MsgBoxStyle.Information + vbOKOnly, "Help")

    End Sub
End Class
