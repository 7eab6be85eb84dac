' Lets a user pick a database on the connected SQL Server and browse the first N rows of its
' tables and views, or of a chosen subset, in a grid, then export that grid to Excel, XML,
' delimited or fixed-length text. Browse sets two flags and enables Timer1: one tick builds the
' query from a resource template and starts an asynchronous reader, later ticks poll its wait
' handle for 10 ms, and the tick that sees it ready copies every result set into grdBrowse. Stop
' and form closing both go through CancelAsync, and the loading loop notices its cleared flag or
' closed connection after each Application.DoEvents. Object lists live in parallel Public string
' arrays, where a single empty first element means an empty list. Export runs in TimerExport,
' which reads the format, path and delimiters from global variables after the export dialog
' closes.
Imports System.IO

Public Class frmBrowseDatabase
    ''' <summary>
    ''' Start of the running clock in whole seconds, taken from DateAndTime.Timer (seconds since
    ''' midnight). btnBrowse resets it, the send step resets it again, and every "Timer:" label
    ''' subtracts it.
    ''' </summary>
    Dim lngStartTime As Long
    ''' <summary>
    ''' intTablesCount is the number of objects LoadTables kept for the current database and type
    ''' filters; btnBrowse and btnSubset refuse to go on while it is 0. intTableCounter counts
    ''' descriptor result sets during loading so the UI is pumped on every 15th object.
    ''' </summary>
    Dim intTablesCount, intTableCounter As Integer
    ''' <summary>
    ''' Set by CancelAsync and cleared by btnBrowse; the completion block in Timer1_Tick reads it to
    ''' write either "Cancelled at" or "Completed at".
    ''' </summary>
    Dim boolCancelled As Boolean
    ''' <summary>
    ''' Public; btnSubset reads and clears it after the subset dialog closes, and empties the grid
    ''' when it was True.
    ''' </summary>
    Public boolSubsetChanged As Boolean
    ''' <summary>
    ''' Two-step state for Timer1. Ready is set by btnBrowse and means the next tick must send the
    ''' query; Check means a query is in flight and each tick polls it. Both False means idle, and
    ''' that is the condition that lets a tick run the completion block.
    ''' </summary>
    Dim boolReadyToRunAsyncQuery0, boolCheckForAsyncResults0 As Boolean
    ''' <summary>
    ''' One element because WaitHandle.WaitAny takes an array; element 0 holds the AsyncWaitHandle
    ''' of the pending BeginExecuteReader, so a WaitAny result of 0 means that reader is ready.
    ''' </summary>
    Dim waitHandles(0) As System.Threading.WaitHandle
    Dim AsyncResult0 As IAsyncResult
    ''' <summary>
    ''' Connection and command are reused across browses. The connection is opened only when closed
    ''' and is closed by the completion block or CancelAsync; FormClosing treats an open connection
    ''' as a query still running.
    ''' </summary>
    Dim connAsync0 As New SqlClient.SqlConnection
    Dim cmdAsync0 As New SqlClient.SqlCommand
    Dim DataReader0 As SqlClient.SqlDataReader
    ''' <summary>
    ''' Last SQL text built by this form. Every error handler passes it to gLogError, so after a
    ''' failure it holds the most recent browse or table-list query.
    ''' </summary>
    Dim QueryString As String
    ''' <summary>
    ''' Parallel arrays, one entry per table or view offered by the current database, with ID,
    ''' schema, type and name at the same index. They never drop below one element, and an empty
    ''' first ID stands for an empty list, which is how LoadTables gets intTablesCount.
    ''' </summary>
    Public strSearchableObjectID(0) As String
    Public strSearchableSchemaName(0) As String
    Public strSearchableObjectType(0) As String
    Public strSearchableObjectName(0) As String
    ''' <summary>
    ''' Parallel arrays of the chosen subset, reset to a single empty element whenever the database
    ''' changes or All is chosen. When radSubset is checked their IDs are joined into the object ID
    ''' list of the browse query; an empty first ID means nothing is selected.
    ''' </summary>
    Public strSelectedObjectID(0) As String
    Public strSelectedSchemaName(0) As String
    Public strSelectedObjectType(0) As String
    Public strSelectedObjectName(0) As String

    ''' <summary>
    ''' Refuses to close while a query is running unless the user agrees to cancel it, then stops
    ''' Timer1 and stores the maximized flag, the normal size and the TOP value in globals that Load
    ''' and LoadDatabases read back the next time the form opens.
    ''' </summary>
    Private Sub frmBrowseDatabase_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'Before closing, save the settings

        Try
            ' A query counts as running when results are being polled or the async connection is
            ' still open. Answering No sets e.Cancel, so the form stays open and none of the
            ' saving below runs.
            If boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open Then
                If MsgBox("A query is still running in the background.  Stopping it is harmless.  Would you like to stop the query?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Cancel") = MsgBoxResult.Yes Then
                    CancelAsync()
                Else
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                If (connAsync0.State = ConnectionState.Closed) = False Then
                    connAsync0.Close()
                End If
            End If

            Timer1.Enabled = False

            If Me.WindowState = FormWindowState.Maximized Then
                ' Size is stored only for a Normal window. A maximized form records just the flag
                ' so the earlier normal size comes back later, and a minimized form leaves all
                ' three values as they were.
                gboolPreviousWindowMaximized = True
            ElseIf Me.WindowState = FormWindowState.Normal Then
                gboolPreviousWindowMaximized = False
                glngPreviousWindowHeight = Me.Height
                glngPreviousWindowWidth = Me.Width
            End If

            ' numTOP.Value (a Decimal) is stored as text; LoadDatabases turns it back into a
            ' number with CDec and uses "5" when it is empty.
            gstrBrowseTOP = numTOP.Value

        Catch Ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the tooltips, restores the saved window size, adds the server name to the caption and
    ''' calls RefreshForm, which resets the options and fills the database list; selecting the first
    ''' database then raises cboDatabase_SelectedIndexChanged, which loads that database's table
    ''' list.
    ''' </summary>
    Private Sub frmBrowseDatabase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ToolTip1.IsBalloon = False
            ToolTip1.UseFading = True
            ToolTip1.SetToolTip(cboDatabase, "Browse contents of selected database")
            ToolTip1.SetToolTip(radSortByTableName, "Browse results are sorted by table/view name")
            ToolTip1.SetToolTip(radSortByRecordCount, "Browse results are sorted by row count")
            ToolTip1.SetToolTip(radAscending, "Browse results are sorted by ascending order")
            ToolTip1.SetToolTip(radDescending, "Browse results are sorted by descending order")
            ToolTip1.SetToolTip(chkIncludeTables, "Browse through tables")
            ToolTip1.SetToolTip(chkIncludeViews, "Browse through views. Views are virtual table whose contents are defined by a query")
            ToolTip1.SetToolTip(radAllTables, "Browse through all tables/views")
            ToolTip1.SetToolTip(radSubset, "Browse through a subset of tables/views")
            ToolTip1.SetToolTip(btnSubset, "Select a subset of tables/views to browse through")
            ToolTip1.SetToolTip(numTOP, "Sets the number of rows to return from each table/view")
            ToolTip1.SetToolTip(btnExport, "Save Browse Results to file, Excel, xml, or to another database")
            ToolTip1.SetToolTip(btnBrowse, "Start Querying the database")
            ToolTip1.SetToolTip(btnStop, "Stop Querying the database")

            'Restore the last window size and position for forms with sizing borders
            If gboolPreviousWindowMaximized = True Then
                Me.WindowState = FormWindowState.Maximized
            Else
                ' A stored width or height of 0 means nothing has been saved yet, so the designer
                ' size is kept.
                If glngPreviousWindowWidth > 0 Then Me.Width = glngPreviousWindowWidth
                If glngPreviousWindowHeight > 0 Then Me.Height = glngPreviousWindowHeight
            End If
            Me.Text = Me.Text & " " & gstrSQLServerName
            RefreshForm()

        Catch Ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Export needs more than one grid row. The work runs in TimerExport_Tick, which disables its
    ''' timer first, so one click gives a single export that starts after this handler has returned.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click

        If grdBrowse.Rows.Count > 1 Then
            TimerExport.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' A new database invalidates both the subset and the old results: All is checked (its handler
    ''' also empties the selected arrays), the selected arrays are reset to one empty element, the
    ''' grid is cleared, and LoadTables rebuilds the searchable list and the caption of
    ''' radAllTables.
    ''' </summary>
    Private Sub cboDatabase_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDatabase.SelectedIndexChanged
        Try
            'reset to all results since different databases may have less or more tables
            radAllTables.Checked = True

            'reset objects array 
            ReDim strSelectedObjectID(0)
            ReDim strSelectedSchemaName(0)
            ReDim strSelectedObjectType(0)
            ReDim strSelectedObjectName(0)

            'reset datagridview
            grdBrowse.Rows.Clear()
            LoadTables()
        Catch Ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub

    ''' <summary>
    ''' Drives a browse through up to three steps within a single tick: sending the query when Ready
    ''' is set, polling the reader when Check is set, and the completion block once both flags are
    ''' False. All loading happens in the tick that sees the reader finish, with Timer1 already
    ''' disabled, so no further tick fires while Application.DoEvents runs inside the loading loops.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        Dim intCurrentRowIndex, intProgressBarCounter As Integer
        Dim intFieldCounter, intColumnCounter, intColumnCount As Integer
        Dim strOtherFieldValues(0) As String
        Dim strHeaderFieldValues(0) As String
        ' Bold copy of the grid font, shared by every header row and header cell added during this
        ' tick.
        Dim bFont As Font = New Font(grdBrowse.Font, FontStyle.Bold)
        Dim strDB As String = ""
        Dim strName As String = ""
        Dim strTotalRowCounts As String = ""
        Dim strObjectType As String = ""
        Dim lngEstimatedTotalRows As Long

        Try
            ' Subtraction binds tighter than &, so the elapsed seconds are computed first and then
            ' appended to the text; the same expression refreshes the label throughout loading.
            lblQueryTime.Text = "Timer: " & gCurrentTimerSeconds(lngStartTime) - lngStartTime & " seconds. "

            If boolReadyToRunAsyncQuery0 = True Then

                intProgressBarCounter = 0
                ProgressBar1.Value = intProgressBarCounter
                ProgressBar1.Visible = True
                ' Restarts the clock at the moment the query is sent, so the shown time excludes
                ' anything before this tick.
                lngStartTime = DateAndTime.Timer
                lblStatus.Text = "Status: Querying the database..."

                intTableCounter = 0

                'reset strings
                Dim strObjectIDList As String
                ' For All the ID list stays empty; for a subset the selected IDs are joined with
                ' commas and Mid drops the leading comma. For example IDs 5 and 9 give ",5,9",
                ' then "5,9", which replaces <<OBJECTIDLIST>> as N'5,9'.
                Dim intIndex As Integer

                'compare all results with selected results
                If radAllTables.Checked = True Then
                    strObjectIDList = ""
                Else
                    strObjectIDList = ""

                    For intIndex = 0 To UBound(strSelectedObjectID)
                        strObjectIDList = strObjectIDList & "," & strSelectedObjectID(intIndex)
                    Next

                    'remove begining comma
                    strObjectIDList = Mid(strObjectIDList, 2, (Len(strObjectIDList)))

                End If

                'determine whether to look for tables or views or both
                If chkIncludeViews.Checked = True And chkIncludeTables.Checked = True Then
                    ' Both boxes unchecked would fall through to VIEW, but btnBrowse does not
                    ' start a browse in that case, so the type sent matches the boxes the user
                    ' checked.
                    strObjectType = "BOTH"
                ElseIf chkIncludeTables.Checked = True Then
                    strObjectType = "TABLE"
                Else
                    strObjectType = "VIEW"
                End If

                'build the query
                QueryString = Replace(My.Resources.BrowseDatabase, "<<DATABASENAME>>", "N'" & Replace(cboDatabase.Text.ToString, "'", "''") & "'")
                QueryString = Replace(QueryString, "<<OBJECTIDLIST>>", "N'" & strObjectIDList & "'")
                QueryString = Replace(QueryString, "<<OBJECTTYPE>>", "N'" & Replace(strObjectType, "'", "''") & "'")
                QueryString = Replace(QueryString, "<<TOPROWS>>", Replace(numTOP.Value.ToString, "'", "''"))

                If radSortByRecordCount.Checked = True Then
                    QueryString = Replace(QueryString, "<<ORDERBY>>", "N'ROWCOUNT'")
                ElseIf radSortByTableName.Checked = True Then
                    QueryString = Replace(QueryString, "<<ORDERBY>>", "N'TABLENAME'")
                End If

                If radAscending.Checked = True Then
                    QueryString = Replace(QueryString, "<<ASCENDING>>", "N'TRUE'")
                Else
                    QueryString = Replace(QueryString, "<<ASCENDING>>", "N'FALSE'")
                End If

                'open database connection if it's not open yet
                If connAsync0.State = ConnectionState.Closed Then
                    ' The connection is opened here only when it is closed, using the global async
                    ' connection string; otherwise the already open connection is reused.
                    connAsync0.ConnectionString = gstrMasterAsyncConnectionString
                    connAsync0.Open()
                End If

                'configure the command
                With cmdAsync0
                    .Connection = connAsync0
                    .CommandType = CommandType.Text
                    .Parameters.Clear()
                    .CommandText = QueryString
                    ' A CommandTimeout of 0 lets the query run with no time limit, so a long
                    ' browse ends early only through Stop or closing the form, both of which go
                    ' through CancelAsync.
                    .CommandTimeout = 0
                End With

                'async begin
                AsyncResult0 = cmdAsync0.BeginExecuteReader()
                ' BeginExecuteReader returns at once; its wait handle is kept so later ticks can
                ' poll it without blocking the UI thread.
                waitHandles(0) = AsyncResult0.AsyncWaitHandle

                'switch to check mode
                boolCheckForAsyncResults0 = True
                ' After this switch the next tick skips the send step and only polls. Browse,
                ' Refresh and Export stay disabled until the completion block or CancelAsync turns
                ' them back on.
                boolReadyToRunAsyncQuery0 = False
                btnStop.Enabled = True
                btnExport.Enabled = False
                btnBrowse.Enabled = False
                btnRefresh.Enabled = False
            End If

            If boolCheckForAsyncResults0 = True Then
                'Check for asynchronous complete
                'Async status is checked every 10 milliseconds
                Dim intResult As Integer = System.Threading.WaitHandle.WaitAny(waitHandles, 10, False)

                ' WaitAny waits at most 10 ms and returns 0 when the reader is ready or
                ' WaitHandle.WaitTimeout (258) when it is not; on 258 nothing happens until the
                ' next tick.
                Select Case intResult
                    Case 0
                        'Asynchronous process 0 finished with or without timeout
                        btnStop.Enabled = False
                        lblStatus.Text = "Status: Loading results..."
                        lblQueryTime.Text = "Timer: " & gCurrentTimerSeconds(lngStartTime) - lngStartTime & " seconds. "
                        ' EndExecuteReader raises any error the server returned, which the Catch
                        ' at the end turns into CancelAsync plus an error message. Stop is
                        ' disabled only around this call.
                        DataReader0 = cmdAsync0.EndExecuteReader(AsyncResult0)
                        btnStop.Enabled = True

                        lblQueryTime.Text = "Timer: " & gCurrentTimerSeconds(lngStartTime) - lngStartTime & " seconds. "
                        Timer1.Enabled = False

                        'check contents
                        If DataReader0.HasRows = True Then

                            ' First result set: each row gives the expected number of descriptor
                            ' rows, used as ProgressBar1.Maximum, and the number of grid columns;
                            ' if several rows arrive the last one wins. Both values are assigned
                            ' from ToString text and converted implicitly.
                            While DataReader0.Read
                                If IsDBNull(DataReader0.Item(0)) = True Or DataReader0.Item(0) Is Nothing Then
                                    'if there are no rows, set progress bar to 1 million
                                    ProgressBar1.Maximum = 1000000
                                Else
                                    'number of rows found
                                    ProgressBar1.Maximum = DataReader0.Item(0).ToString
                                End If

                                If IsDBNull(DataReader0.Item(1)) = True Or DataReader0.Item(1) Is Nothing Then
                                    'if there are no columns, set it to 200 columns
                                    intFieldCounter = 200
                                Else
                                    'number of columns found
                                    intFieldCounter = DataReader0.Item(1).ToString
                                End If

                            End While

                            'correct the number of columns once we have a value
                            If intFieldCounter > 0 And intFieldCounter <= 100 Then
                                'set headers to true to display the columns
                                With grdBrowse
                                    ' Up to 100 columns are created in one step through
                                    ' ColumnCount.
                                    .AutoGenerateColumns = True
                                    .ColumnCount = intFieldCounter
                                End With
                            Else
                                'set the number of columns (some text will be displayed in the first column, so we need it)
                                With grdBrowse
                                    ' Above 100 columns, or when no count arrived, the grid starts
                                    ' with one column and the rest are added one by one with
                                    ' FillWeight 1, because DataGridView rejects columns whose
                                    ' FillWeight total would exceed 65535 and the default weight
                                    ' is 100. Header resizing is off while adding and restored
                                    ' afterwards. A count of 200 gives column 0 plus 199 added
                                    ' columns; a count of 0 leaves just one column.
                                    .ColumnCount = 1
                                    .Columns(0).FillWeight = 1
                                    .AutoGenerateColumns = False
                                    .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                                    .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
                                End With

                                'add common (blank) columns
                                For intColumnCounter = 1 To (intFieldCounter - 1)
                                    With grdBrowse
                                        .Columns.Add("", "")
                                        .Columns(intColumnCounter).FillWeight = 1
                                    End With
                                Next

                                'restore default settings for other datagridview properties
                                With grdBrowse
                                    .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing
                                    .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
                                End With
                            End If

                            'move on to next resultset.  The first resultset should be the one containing the extended property
                            DataReader0.NextResult()
                        End If

                        'loop through the resultsets obtained from the query
                        Do While DataReader0.HasRows()
                            ' Before this loop the reader was moved past the column-count set, so
                            ' each pass starts on a descriptor set. Each object uses three result
                            ' sets in turn: the descriptor (database, name, row count, type code),
                            ' a set whose column names become a bold header row and whose rows get
                            ' the row-count label, and a further set whose rows get NULL and
                            ' Boolean formatting plus a closing spacer. The loop ends at the first
                            ' descriptor set with no rows.
                            intTableCounter = intTableCounter + 1

                            ' Every 15th object the label is refreshed and pending UI messages are
                            ' processed, so Stop can be clicked; CancelAsync clears the Check flag
                            ' and closes the connection, and either one ends loading here.
                            If intTableCounter Mod 15 = 0 Then
                                lblQueryTime.Text = "Timer: " & gCurrentTimerSeconds(lngStartTime) - lngStartTime & " seconds. "
                                Application.DoEvents()
                                If connAsync0.State = ConnectionState.Closed Or boolCheckForAsyncResults0 = False Then
                                    Exit Do
                                End If
                            End If

                            ' A descriptor row with any of its four values null or Nothing blanks
                            ' all four fields, so its header reads "." and no row-count label is
                            ' written. Type "V" maps to View and "U" to Table; any other code
                            ' leaves strObjectType as it was. The progress bar advances once per
                            ' descriptor row.
                            While DataReader0.Read()
                                If IsDBNull(DataReader0.Item(0)) = True Or DataReader0.Item(0) Is Nothing Or IsDBNull(DataReader0.Item(1)) = True Or DataReader0.Item(1) Is Nothing _
                                Or IsDBNull(DataReader0.Item(2)) = True Or DataReader0.Item(2) Is Nothing Or IsDBNull(DataReader0.Item(3)) = True Or DataReader0.Item(3) Is Nothing Then
                                    'skip
                                    strDB = ""
                                    strName = ""
                                    strTotalRowCounts = ""
                                    strObjectType = ""
                                Else
                                    strDB = DataReader0.Item(0).ToString
                                    strName = DataReader0.Item(1).ToString
                                    strTotalRowCounts = DataReader0.Item(2).ToString

                                    If Trim(DataReader0.Item(3).ToString) = "V" Then
                                        strObjectType = "View"
                                    ElseIf Trim(DataReader0.Item(3).ToString) = "U" Then
                                        strObjectType = "Table"
                                    End If
                                End If

                                intProgressBarCounter = intProgressBarCounter + 1
                                ProgressBar1.Value = intProgressBarCounter
                            End While

                            'move on to next resultset.
                            DataReader0.NextResult()

                            'get the number of columns
                            intColumnCount = DataReader0.FieldCount


                            ' FieldCount is read right after NextResult, so it describes the set
                            ' whose column names form the header row; the same count sizes the
                            ' value arrays of both sets that follow.
                            If intColumnCount > 0 Then

                                'set the table name and view of the label at begining of row records.
                                ReDim strHeaderFieldValues(intColumnCount - 1)
                                For intColumnCounter = 0 To (intColumnCount - 1)
                                    strHeaderFieldValues(intColumnCounter) = DataReader0.GetName(intColumnCounter).ToString
                                Next

                                ' A header is two grid rows: a silver spacer with a thicker
                                ' divider, then the column names in bold on WhiteSmoke with
                                ' "database.name" in the row header. intCurrentRowIndex keeps the
                                ' index of the names row so the first data row after it can take
                                ' the row-count label.
                                grdBrowse.Rows.Add("")
                                grdBrowse.Rows.Item(grdBrowse.Rows.Count - 1).DefaultCellStyle.BackColor = Color.Silver
                                grdBrowse.Rows.Item(grdBrowse.Rows.Count - 1).DividerHeight = 3
                                grdBrowse.Rows.Add(strHeaderFieldValues)
                                intCurrentRowIndex = grdBrowse.Rows.Count - 1
                                grdBrowse.Rows.Item(intCurrentRowIndex).DefaultCellStyle.BackColor = Color.WhiteSmoke
                                grdBrowse.Rows.Item(intCurrentRowIndex).DefaultCellStyle.Font = bFont
                                grdBrowse.Rows(intCurrentRowIndex).HeaderCell.Value = strDB & "." & strName
                                grdBrowse.Rows.Item(intCurrentRowIndex).HeaderCell.Style.Font = bFont

                            End If

                            'loop through the results and display each row in the datagridview control
                            If DataReader0.HasRows() = True Then

                                ' Values here are copied with ToString, so a DBNull shows as empty
                                ' text, unlike the "NULL" text written for the next result set.
                                While DataReader0.Read() = True
                                    ReDim strOtherFieldValues(intColumnCount - 1)
                                    For intColumnCounter = 0 To (intColumnCount - 1)
                                        strOtherFieldValues(intColumnCounter) = DataReader0.Item(intColumnCounter).ToString
                                    Next
                                    grdBrowse.Rows.Add(strOtherFieldValues)
                                    grdBrowse.Rows.Item(grdBrowse.Rows.Count - 1).DefaultCellStyle.BackColor = Color.WhiteSmoke
                                    grdBrowse.Rows.Item(grdBrowse.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.DimGray
                                    grdBrowse.Rows.Item(grdBrowse.Rows.Count - 1).DividerHeight = 3

                                    ' True only for the first row added after the header row, so
                                    ' the row-count label is written once per object. Counts of 1
                                    ' and 0 get their own wording and -1 means unknown; a blanked
                                    ' count gets no label. For example, "12" gives "(Table has 12 rows)".
                                    If grdBrowse.Rows.Count - 1 = intCurrentRowIndex + 1 Then
                                        If Val(strTotalRowCounts) > 1 Then
                                            grdBrowse.Rows(intCurrentRowIndex + 1).HeaderCell.Value = "(" & strObjectType & " has " & strTotalRowCounts & " rows)"
                                        ElseIf strTotalRowCounts = "0" Then
                                            grdBrowse.Rows(intCurrentRowIndex + 1).HeaderCell.Value = "(" & strObjectType & " has no rows)"
                                        ElseIf strTotalRowCounts = "1" Then
                                            grdBrowse.Rows(intCurrentRowIndex + 1).HeaderCell.Value = "(" & strObjectType & " has " & strTotalRowCounts & " row)"
                                        ElseIf strTotalRowCounts = "-1" Then
                                            grdBrowse.Rows(intCurrentRowIndex + 1).HeaderCell.Value = "(" & strObjectType & " has an unknown number of rows)"
                                        End If

                                    End If
                                End While

                            End If

                            'move to next resultset.
                            DataReader0.NextResult()

                            'calculate an estimated count of rows (# tables/views * # rows per table/view)
                            lngEstimatedTotalRows = System.Convert.ToInt64(intTablesCount * numTOP.Value)

                            ' In this set DBNull becomes the text "NULL" and Boolean columns
                            ' become "1" or "0" by comparing ToString with "True"; other types use
                            ' ToString. After the last row the divider is thickened and a silver
                            ' spacer row closes the object's block.
                            If DataReader0.HasRows() = True Then

                                While DataReader0.Read() = True
                                    ReDim strOtherFieldValues(intColumnCount - 1)
                                    For intColumnCounter = 0 To (intColumnCount - 1)
                                        If IsDBNull(DataReader0.Item(intColumnCounter)) = True Then
                                            strOtherFieldValues(intColumnCounter) = "NULL"
                                        Else

                                            Dim objType As String = DataReader0.GetFieldType(intColumnCounter).FullName.ToString
                                            Select Case objType
                                                Case "System.Boolean"
                                                    If DataReader0.Item(intColumnCounter).ToString = "True" Then
                                                        strOtherFieldValues(intColumnCounter) = "1"
                                                    Else
                                                        strOtherFieldValues(intColumnCounter) = "0"
                                                    End If

                                                Case Else
                                                    strOtherFieldValues(intColumnCounter) = DataReader0.Item(intColumnCounter).ToString

                                            End Select
                                        End If
                                    Next
                                    grdBrowse.Rows.Add(strOtherFieldValues)

                                    ' Every 1500 grid rows, header and spacer rows included, the
                                    ' UI is pumped as above; Exit Do leaves both this While and
                                    ' the outer Do, so the reader is closed next.
                                    If grdBrowse.Rows.Count Mod 1500 = 0 Then
                                        lblQueryTime.Text = "Timer: " & gCurrentTimerSeconds(lngStartTime) - lngStartTime & " seconds. "
                                        Application.DoEvents()
                                        If connAsync0.State = ConnectionState.Closed Or boolCheckForAsyncResults0 = False Then
                                            Exit Do
                                        End If
                                    End If

                                End While
                                grdBrowse.Rows.Item(grdBrowse.Rows.Count - 1).DividerHeight = 3
                                grdBrowse.Rows.Add("")
                                grdBrowse.Rows.Item(grdBrowse.Rows.Count - 1).DefaultCellStyle.BackColor = Color.Silver
                            End If

                            'move on to another resultset
                            DataReader0.NextResult()

                        Loop

                        ' Clearing the Check flag, with Ready already False, makes the completion
                        ' block below run in this same tick.
                        If DataReader0.IsClosed = False Then DataReader0.Close()
                        boolCheckForAsyncResults0 = False

                    Case 258
                        'Asynchronous process 0 continues
                End Select
            End If

            ' Runs when both flags are False: after loading finishes, or after a cancel noticed
            ' inside the loading loop. Closes the connection, hides the progress bar, writes
            ' Completed or Cancelled with the time of day according to boolCancelled, and turns
            ' the buttons back on; column headers are made visible only now.
            If boolCheckForAsyncResults0 = False And boolReadyToRunAsyncQuery0 = False Then
                If connAsync0.State = ConnectionState.Open Then
                    connAsync0.Close()
                End If
                Timer1.Enabled = False
                ProgressBar1.Visible = False


                If boolCancelled = True Then
                    lblStatus.Text = "Status: Cancelled at " & TimeOfDay
                Else
                    lblStatus.Text = "Status: Completed at " & TimeOfDay
                End If

                lblQueryTime.Text = "Timer: " & gCurrentTimerSeconds(lngStartTime) - lngStartTime & " seconds. "

                btnStop.Enabled = False
                btnBrowse.Enabled = True
                btnRefresh.Enabled = True
                grdBrowse.ColumnHeadersVisible = True

                ' Export is re-enabled once at least one row exists; btnExport itself still needs
                ' more than one.
                If grdBrowse.Rows.Count > 0 Then btnExport.Enabled = True

            End If

        Catch Ex As Exception
            ' Any failure, including one raised by EndExecuteReader, stops polling and goes
            ' through CancelAsync so the buttons and connection are reset before the message
            ' appears.
            Timer1.Enabled = False
            CancelAsync()
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)

        End Try
    End Sub

    ''' <summary>
    ''' Runs one export. The export dialog is shown modally and, when it returns OK,
    ''' gstrExportFormat picks Excel, XML or text output, with path and delimiters taken from other
    ''' globals. intReturnValue stays 0 until a branch finishes (1) or the dialog is dismissed (2);
    ''' Finally reports 0 as an unsuccessful save, so an unrecognised format or an exception before
    ''' a branch finishes also ends with that message.
    ''' </summary>
    Private Sub TimerExport_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerExport.Tick

        Dim intCounter, intRowCounter, intColumnCounter, intReturnValue As Integer
        Dim strSpaces() As Integer = New Integer() {0}
        Dim FileDetails As System.IO.FileInfo
        Dim strRowTextValue As String = ""
        Dim strTempName, strDefaultXMLFileName, strDefaultXSDFileName As String
        strTempName = ""

        Dim dgv As DataGridView = Nothing
        intReturnValue = 0

        Try
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' Disabled first so the timer cannot fire again while the modal dialog or a long
            ' export runs.
            TimerExport.Enabled = False
            ' Disposing the default instance makes the next reference create a new form, so the
            ' dialog opens with fresh state, and the Tag is set on that new instance before
            ' ShowDialog.
            frmExportResults.Dispose()
            frmExportResults.Tag = "NoDatabaseExporting"
            frmExportResults.ShowDialog()

            If frmExportResults.DialogResult = Windows.Forms.DialogResult.OK Then
                If gstrExportFormat = "ExcelFile" Then
                    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                    'initialize and create a new excel instance
                    Dim xlApp As New Excel.ApplicationClass
                    Dim xlValues(0, 0) As Object
                    Dim i As Integer
                    Dim intMaxRows As Integer
                    Dim intMaxCols As Integer
                    ' Version is text such as "12.0"; comparing it with a number converts it to a
                    ' numeric value, so 12 and above gets 1000000 rows by 16384 columns, 8 up to
                    ' 12 gets 65536 by 256, and anything lower gets 16384 by 256.
                    Dim strVersion As String = xlApp.Version

                    'Under Vista, Office may need to run as an administrator to get here.

                    If strVersion >= 12 Then
                        intMaxRows = 1000000
                        intMaxCols = 16384
                        'excel 2007 or higher

                    ElseIf strVersion >= 8 Then
                        intMaxRows = 65536
                        intMaxCols = 256
                        'excel 97 to excel 2003

                    Else
                        intMaxRows = 16384
                        intMaxCols = 256
                        'excel 95 or lower

                    End If


                    'Add a workbook
                    xlApp.Workbooks.Add()
                    strTempName = gstrExportFileSpec

                    'add a worksheet for the browse results
                    For i = 1 To 1
                        ' A single pass copies grdBrowse into a new worksheet named
                        ' Browse__Results; Exit For leaves before any value is written when the
                        ' grid reaches the row or column limit chosen above.
                        xlApp.Worksheets.Add()
                        If i = 1 Then
                            xlApp.ActiveSheet.Name = Replace(Microsoft.VisualBasic.Left("Browse__Results", 30), " ", "")
                            dgv = grdBrowse
                        End If
                        If dgv.Rows.Count >= intMaxRows Then
                            'if rowcount is too large
                            MsgBox("You are about to export " & dgv.Rows.Count & " rows into Excel.  The version of Excel you are using allows a maximum of " & intMaxRows & " rows.  Please reduced the number of rows.", MsgBoxStyle.Information, "Error loading into Excel")
                            Exit For
                        ElseIf dgv.Rows.Count > 0 Then
                            'if between 1 and the max number of rows
                            If dgv.Columns.Count >= intMaxCols Then
                                MsgBox("You are about to export " & dgv.Columns.Count & " columns into Excel.  The version of Excel you are using allows a maximum of " & intMaxCols & " columns.  Please reduced the number of columns.", MsgBoxStyle.Information, "Error loading into Excel")
                                Exit For
                            Else
                                'set the variable that will hold all of the results
                                ReDim xlValues(dgv.Rows.Count - 1, dgv.Columns.Count)

                                'set excel properties, and turn off screen updating, then load the values into variable
                                xlApp.Visible = True
                                xlApp.Range("A1").Value = "Loading the DataSet...."
                                xlApp.ScreenUpdating = False

                                'load the values into variable
                                For intRowCounter = 0 To dgv.Rows.Count - 1
                                    ' xlValues has one more column than the grid: index 0 takes
                                    ' the row header text (database.name or the row-count label)
                                    ' and index c+1 takes grid column c. Every value is cut to at
                                    ' most 4000 characters with Mid, and DBNull or Nothing becomes
                                    ' empty text.
                                    If IsDBNull(dgv.Rows(intRowCounter).HeaderCell.Value) = True Then
                                        xlValues(intRowCounter, 0) = ""
                                    ElseIf dgv.Rows(intRowCounter).HeaderCell.Value Is Nothing = True Then
                                        xlValues(intRowCounter, 0) = ""
                                    Else
                                        xlValues(intRowCounter, 0) = Mid(dgv.Rows(intRowCounter).HeaderCell.Value.ToString, 1, 4000)
                                    End If
                                    For intColumnCounter = 0 To dgv.Columns.Count - 1
                                        If IsDBNull(dgv.Rows(intRowCounter).Cells(intColumnCounter).Value) = True Then
                                            xlValues(intRowCounter, intColumnCounter + 1) = ""
                                        ElseIf dgv.Rows(intRowCounter).Cells(intColumnCounter).Value Is Nothing = True Then
                                            xlValues(intRowCounter, intColumnCounter + 1) = ""
                                        Else
                                            xlValues(intRowCounter, intColumnCounter + 1) = Mid(dgv.Rows(intRowCounter).Cells(intColumnCounter).Value.ToString, 1, 4000)
                                        End If
                                    Next
                                Next
                                ' After both loops the counters sit one past their last value,
                                ' intRowCounter at the row count and intColumnCounter at the
                                ' column count, so Resize matches the array exactly. For 10 rows
                                ' and 3 columns the array is 10 by 4 and fills A2:D11 in one
                                ' assignment; A1 shows the loading text until then.
                                xlApp.Range("A2").Resize(intRowCounter, intColumnCounter + 1).Value = xlValues

                                'turn updating back to default and display completion status.
                                xlApp.Range("A1").Value = ""
                                xlApp.ScreenUpdating = True
                            End If
                        End If
                    Next
                    intReturnValue = 1

                    If intReturnValue = 1 Then
                        MsgBox("Successfully loaded into excel workbooks.", MsgBoxStyle.Information, "Completed loading into Excel")
                    End If

                End If

                ' XML export copies the grid, row headers included, into a DataTable of string
                ' columns and writes its schema and data as .xsd and .xml files into the folder of
                ' the chosen file path.
                If gstrExportFormat = "XMLFile" Then
                    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                    'initialize datatable, default names and locations
                    Dim dt As New DataTable("ExportTable")
                    'initialize the file information object to retrieve the short name (localized into  english) of the file info object
                    FileDetails = My.Computer.FileSystem.GetFileInfo(gstrExportFileSpec)

                    'loop once to export the browse data
                    For intCounter = 1 To 1
                        If intCounter = 1 Then
                            dgv = grdBrowse
                            strDefaultXMLFileName = Path.Combine(FileDetails.Directory.ToString, Path.GetFileNameWithoutExtension(FileDetails.DirectoryName) & ".xml")
                            strDefaultXSDFileName = Path.Combine(FileDetails.Directory.ToString, Path.GetFileNameWithoutExtension(FileDetails.DirectoryName) & ".xsd")
                        End If

                        'reset datatable
                        dt.Dispose()
                        dt = New DataTable("ExportedRecord")

                        'add the table structure
                        For intColumnCounter = 0 To dgv.Columns.Count
                            ' The loop runs to Columns.Count inclusive, giving one more column
                            ' than the grid for the row header text; columns added with an empty
                            ' name receive automatic names from the DataTable.
                            dt.Columns.Add("", System.Type.GetType("System.String"))
                        Next

                        'add each search result into the datatable
                        For intRowCounter = 0 To dgv.Rows.Count - 1
                            Dim dr As DataRow = dt.NewRow()

                            ' Row headers are read from grdBrowse and cells from dgv; in this pass
                            ' both refer to the same grid.
                            If IsDBNull(grdBrowse.Rows(intRowCounter).HeaderCell.Value) = True Then
                                dr.Item(0) = ""
                            ElseIf grdBrowse.Rows(intRowCounter).HeaderCell.Value Is Nothing = True Then
                                dr.Item(0) = ""
                            Else
                                dr.Item(0) = CType(grdBrowse.Rows(intRowCounter).HeaderCell.Value, String)
                            End If

                            For intColumnCounter = 0 To dgv.Columns.Count - 1

                                If IsDBNull(dgv.Rows(intRowCounter).Cells(intColumnCounter).Value) = True Then
                                    dr.Item(intColumnCounter + 1) = ""
                                ElseIf dgv.Rows(intRowCounter).Cells(intColumnCounter).Value Is Nothing = True Then
                                    dr.Item(intColumnCounter + 1) = ""
                                Else
                                    dr.Item(intColumnCounter + 1) = dgv.Rows(intRowCounter).Cells(intColumnCounter).Value.ToString
                                End If
                            Next

                            'and add that row into the datatable
                            dt.Rows.Add(dr)
                        Next

                        'write both the schema (xsd) and data (xml) files in the specified location
                        dt.WriteXmlSchema(strDefaultXSDFileName)
                        ' The schema is written before the data; each call creates its file or
                        ' replaces an existing one.
                        dt.WriteXml(strDefaultXMLFileName)
                    Next
                    intReturnValue = 1

                    If intReturnValue = 1 Then
                        MsgBox("Successfully exported into XML data and schema files (.XML and .XSD.) located in folder " & FileDetails.DirectoryName,
                        MsgBoxStyle.Information, "Completed loading into Excel")
                    End If

                End If

                ' Text export writes one line per grid row: the row header text followed by each
                ' cell. Delimited lines put the field delimiter before every cell, so header "x"
                ' with cells a and b and a comma delimiter gives "x,a,b"; fixed-length lines pad
                ' each value to its column width with no separator between fields.
                If gstrExportFormat = "DelimitedFile" Or gstrExportFormat = "FixedLengthFile" Then

                    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                    'create a new text file (will overwrite if the specified name already exists
                    Dim objStreamWriter As System.IO.StreamWriter
                    Dim strDelimitedRowValue As String = ""

                    'initialize the file information object to retrieve the short name (localized into  english) of the file info object
                    FileDetails = My.Computer.FileSystem.GetFileInfo(gstrExportFileSpec)

                    'loop as many times as the  number of files to export.  If export in one file, then loop just 1 time
                    For intCounter = 1 To 1
                        'initialize the datagridview object to point to the browse results
                        If intCounter = 1 Then
                            dgv = grdBrowse
                        End If  'if intcounter = 1

                        ' With gboolExportOneFile False the name is built in the chosen folder
                        ' with "_Browse" added and the chosen extension kept; otherwise the chosen
                        ' path is used as given. The second argument of OpenTextFileWriter is
                        ' append, so False replaces an existing file.
                        If gboolExportOneFile = False Then
                            If intCounter = 1 Then
                                'setting out filenames
                                strTempName = Path.Combine(FileDetails.Directory.ToString, Path.GetFileNameWithoutExtension(FileDetails.DirectoryName) & "_Browse" & FileDetails.Extension)
                            End If
                            objStreamWriter = My.Computer.FileSystem.OpenTextFileWriter(strTempName, False)
                        Else
                            strTempName = gstrExportFileSpec
                            If intCounter = 1 Then
                                objStreamWriter = My.Computer.FileSystem.OpenTextFileWriter(strTempName, False)
                            Else
                                objStreamWriter = My.Computer.FileSystem.OpenTextFileWriter(strTempName, True)
                            End If
                        End If   'if not gboolExportOneFile then

                        If gstrExportFormat = "FixedLengthFile" Then
                            '############################################################################################################
                            'set the fixed length character size.  Reset the strSpaces size first; and then, populate with zeros
                            'For fixed-length text file option.   Gets the biggest string length.  Minimum length is whatever the header name is
                            ReDim strSpaces(dgv.Columns.Count)

                            ' Width pass: strSpaces gets index 0 for row headers and index c+1 for
                            ' grid column c, each holding the longest text length seen in that
                            ' column over all rows. Null and Nothing values are not measured, so a
                            ' column holding only nulls gets width 0 and contributes nothing to
                            ' the lines.
                            For intRowCounter = 0 To dgv.Rows.Count - 1
                                If IsDBNull(grdBrowse.Rows(intRowCounter).HeaderCell.Value) = True Then
                                ElseIf grdBrowse.Rows(intRowCounter).HeaderCell.Value Is Nothing = True Then
                                Else
                                    'the 0 column position is the column name for every row
                                    If strSpaces(0) < Len(grdBrowse.Rows(intRowCounter).HeaderCell.Value) Then
                                        strSpaces(0) = Len(grdBrowse.Rows(intRowCounter).HeaderCell.Value)
                                    End If
                                End If

                                For intColumnCounter = 0 To dgv.Columns.Count - 1
                                    If IsDBNull(dgv.Rows(intRowCounter).Cells(intColumnCounter).Value) = True Then
                                    ElseIf dgv.Rows(intRowCounter).Cells(intColumnCounter).Value Is Nothing = True Then
                                    Else
                                        If strSpaces(intColumnCounter + 1) < Len(dgv.Rows(intRowCounter).Cells(intColumnCounter).Value.ToString) Then
                                            strSpaces(intColumnCounter + 1) = Len(dgv.Rows(intRowCounter).Cells(intColumnCounter).Value.ToString)
                                        End If
                                    End If
                                Next
                            Next
                            '############################################################################################################
                        End If

                        ' Starts at row 1, so grid row 0 is not written; in a browse that row is
                        ' the spacer added before the first header row.
                        For intRowCounter = 1 To dgv.Rows.Count - 1
                            strDelimitedRowValue = ""

                            'get the row header text
                            If IsDBNull(grdBrowse.Rows(intRowCounter).HeaderCell.Value) = True Then
                                strRowTextValue = ""
                            ElseIf grdBrowse.Rows(intRowCounter).HeaderCell.Value Is Nothing = True Then
                                strRowTextValue = ""
                            Else
                                strRowTextValue = CType(grdBrowse.Rows(intRowCounter).HeaderCell.Value, String)
                            End If
                            'if it contains the record or field delimiter
                            If InStr(strRowTextValue, gstrExportFieldDelimiter) > 0 Or InStr(strRowTextValue, gstrExportRecordDelimiter) > 0 Then
                                'replace it with the literal replacement delimiter
                                strRowTextValue = Replace(strRowTextValue, gstrExportFieldDelimiter, gstrExportReplaceDelimiter)
                                ' Field or record delimiters inside a value are replaced by the
                                ' replacement delimiter so each line still splits correctly; with
                                ' a comma field delimiter and ";" as replacement, "a,b" becomes
                                ' "a;b". The same step is applied to every cell below.
                                strRowTextValue = Replace(strRowTextValue, gstrExportRecordDelimiter, gstrExportReplaceDelimiter)
                            End If

                            ' Left(text & Space(w), w) gives exactly w characters: with w = 5,
                            ' "ab" becomes "ab   ". Since w is the longest measured value, values
                            ' are normally padded; any longer text would be cut to w.
                            If gstrExportFormat = "FixedLengthFile" Then
                                'for padding, adds a sequence of spaces depending on how many spaces is needed to pad
                                strDelimitedRowValue = Microsoft.VisualBasic.Left(strRowTextValue & Space(strSpaces(0)), strSpaces(0))
                            Else
                                'for deliminted, no need for padding
                                strDelimitedRowValue = strRowTextValue
                            End If

                            'loops through each columns
                            For intColumnCounter = 0 To dgv.Columns.Count - 1

                                'finds out the object type
                                If IsDBNull(dgv.Rows(intRowCounter).Cells(intColumnCounter).Value) = True Then
                                    strRowTextValue = ""
                                ElseIf dgv.Rows(intRowCounter).Cells(intColumnCounter).Value Is Nothing = True Then
                                    strRowTextValue = ""
                                Else
                                    strRowTextValue = dgv.Rows(intRowCounter).Cells(intColumnCounter).Value.ToString
                                End If

                                'if it contains the record or field delimiter
                                If InStr(strRowTextValue, gstrExportFieldDelimiter) > 0 Or InStr(strRowTextValue, gstrExportRecordDelimiter) > 0 Then
                                    'replace it with the literal replacement delimiter
                                    strRowTextValue = Replace(strRowTextValue, gstrExportFieldDelimiter, gstrExportReplaceDelimiter)
                                    strRowTextValue = Replace(strRowTextValue, gstrExportRecordDelimiter, gstrExportReplaceDelimiter)
                                End If

                                If gstrExportFormat = "FixedLengthFile" Then
                                    'for padding, adds a sequence of spaces depending on how many spaces is needed to pad
                                    strDelimitedRowValue = strDelimitedRowValue & Microsoft.VisualBasic.Left(strRowTextValue & Space(strSpaces(intColumnCounter + 1)), strSpaces(intColumnCounter + 1))
                                Else
                                    'for deliminted, no need for padding
                                    strDelimitedRowValue = strDelimitedRowValue & gstrExportFieldDelimiter & strRowTextValue
                                End If
                            Next
                            objStreamWriter.WriteLine(strDelimitedRowValue)
                        Next
                        ' Each pass closes its writer before the next; the message then names the
                        ' folder of the chosen file path.
                        objStreamWriter.Close()
                    Next
                    intReturnValue = 1
                    If intReturnValue = 1 Then
                        MsgBox("Saved successfully. The text files are located in " & FileDetails.DirectoryName, MsgBoxStyle.Information, "Saved successfully")
                    End If
                End If
            Else
                ' Dialog closed without OK; 2 keeps Finally from reporting an unsuccessful save.
                intReturnValue = 2
            End If
        Catch Ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            TimerExport.Enabled = False  'if error occured and timer was not automatically disabled, disable it here
            gLogError(Me.Name, QueryString)

        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
            If intReturnValue = 0 Then
                MsgBox("Save was unsuccessful", MsgBoxStyle.Information, "Unsuccessful")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Resets buttons, labels and the progress bar, restores the TOP value, sets grdBrowse up as a
    ''' read-only grid with one column, hidden column headers and 250-pixel row headers (where
    ''' object names and row-count labels appear), and refills cboDatabase from the global database
    ''' arrays.
    ''' </summary>
    Private Sub LoadDatabases()
        Try
            btnStop.Enabled = False
            btnBrowse.Enabled = True
            btnExport.Enabled = False
            btnRefresh.Enabled = True
            ProgressBar1.Value = 0
            ProgressBar1.Visible = False

            'default value incase a previous value was never set
            If gstrBrowseTOP = "" Then
                ' gstrBrowseTOP is text; empty means no value has been stored yet, so 5 rows per
                ' object is used. Non-numeric text would make CDec fail, which the Catch reports.
                gstrBrowseTOP = "5"
            End If

            lblStatus.Text = ""
            lblQueryTime.Text = ""
            numTOP.Value = CDec(gstrBrowseTOP)

            With grdBrowse
                .ColumnCount = 1
                .SelectionMode = DataGridViewSelectionMode.CellSelect
                .MultiSelect = False
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .ReadOnly = True
                .ColumnHeadersVisible = False
                .RowHeadersVisible = True
                .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
                .RowHeadersWidth = 250
                .BackgroundColor = Color.Silver
                .RowHeadersBorderStyle = DataGridViewHeaderBorderStyle.None
                .CellBorderStyle = DataGridViewCellBorderStyle.SingleVertical
            End With

            grdBrowse.Rows.Clear()
            cboDatabase.Items.Clear()

            ' The gstr_DB_ arrays are parallel and read at the same index. A database is listed
            ' only when its HasAccess entry is "1" and its CanSelect entry is "1" or "2". Because
            ' Items.Clear leaves the index at -1, selecting index 0 afterwards raises
            ' SelectedIndexChanged, which loads that database's tables.
            For i As Integer = 0 To UBound(gstr_DB_DatabaseID)
                If gstr_DB_HasAccess(i) = "1" And (gstr_DB_CanSelect(i) = "1" Or gstr_DB_CanSelect(i) = "2") Then
                    cboDatabase.Items.Add(gstr_DB_DatabaseName(i))
                End If
            Next

            If cboDatabase.Items.Count > 0 Then
                cboDatabase.SelectedIndex = 0
            End If
        Catch Ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the searchable arrays for the selected database from the PermissionMaint resource
    ''' query in GetSelectableTables mode, keeping Table rows only when tables are included and View
    ''' rows only when views are included, then sets intTablesCount and the caption of radAllTables.
    ''' Result columns are read by position: 0 object ID, 1 schema, 2 type text, 3 name.
    ''' </summary>
    Private Sub LoadTables()
        Try
            ' Only element 0 of each searchable array is blanked below. When rows are kept, ReDim
            ' Preserve resizes each array to exactly the number kept; when none are, the arrays
            ' keep their old length but the empty first ID makes the count 0.
            Dim intRowCounter As Integer
            Dim DRLocal As SqlClient.SqlDataReader

            'load the searchable array
            intRowCounter = 0
            strSearchableObjectID(0) = ""
            strSearchableSchemaName(0) = ""
            strSearchableObjectType(0) = ""
            strSearchableObjectName(0) = ""

            If cboDatabase.SelectedIndex <> -1 Then
                QueryString = Replace(My.Resources.PermissionMaint, "<<QUERYTYPE>>", "N'GetSelectableTables'")
                QueryString = Replace(QueryString, "<<DATABASENAME>>", "N'" & Replace(cboDatabase.Text.ToString, "'", "''") & "'")
                QueryString = Replace(QueryString, "<<OBJECTID>>", "NULL")
                ' The database name goes in as N'...' with single quotes doubled, and <<OBJECTID>>
                ' becomes SQL NULL; rows are read only when gboolError is 0 after the call.
                DRLocal = gExecuteQueryAndReturnDataReader(1, QueryString, gconnMaster, False, 60)
                If gboolError = 0 Then
                    If DRLocal.HasRows = True Then
                        While DRLocal.Read
                            If DRLocal.Item(2).ToString = "Table" Then
                                'table found
                                If chkIncludeTables.Checked = True Then
                                    ReDim Preserve strSearchableObjectID(intRowCounter)
                                    ReDim Preserve strSearchableSchemaName(intRowCounter)
                                    ReDim Preserve strSearchableObjectType(intRowCounter)
                                    ReDim Preserve strSearchableObjectName(intRowCounter)
                                    strSearchableObjectID(intRowCounter) = DRLocal.Item(0).ToString
                                    strSearchableSchemaName(intRowCounter) = DRLocal.Item(1).ToString
                                    strSearchableObjectType(intRowCounter) = DRLocal.Item(2).ToString
                                    strSearchableObjectName(intRowCounter) = DRLocal.Item(3).ToString
                                    intRowCounter = intRowCounter + 1
                                End If
                            ElseIf DRLocal.Item(2).ToString = "View" Then
                                'view found
                                If chkIncludeViews.Checked = True Then
                                    ReDim Preserve strSearchableObjectID(intRowCounter)
                                    ReDim Preserve strSearchableSchemaName(intRowCounter)
                                    ReDim Preserve strSearchableObjectType(intRowCounter)
                                    ReDim Preserve strSearchableObjectName(intRowCounter)
                                    strSearchableObjectID(intRowCounter) = DRLocal.Item(0).ToString
                                    strSearchableSchemaName(intRowCounter) = DRLocal.Item(1).ToString
                                    strSearchableObjectType(intRowCounter) = DRLocal.Item(2).ToString
                                    strSearchableObjectName(intRowCounter) = DRLocal.Item(3).ToString
                                    intRowCounter = intRowCounter + 1
                                End If
                            End If
                        End While
                    End If
                End If
                If Not DRLocal.IsClosed Then DRLocal.Close()

                'get the maximum value of the tables/views searchable list
                If strSearchableObjectID(0) = "" Then
                    intTablesCount = 0
                Else
                    intTablesCount = UBound(strSearchableObjectID) + 1
                End If

                ' Example: three kept rows give UBound 2, a count of 3 and the caption "All 3
                ' Tables/Views"; no kept rows leave the first ID empty and give "All 0
                ' Tables/Views".
                radAllTables.Text = "All " & intTablesCount & " Tables/Views"

            End If

            Exit Sub

        Catch Ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation and cancels through CancelAsync when results are being polled or
    ''' Timer1 is still running; in any other state the click does nothing.
    ''' </summary>
    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        Try
            If boolCheckForAsyncResults0 = True Or Timer1.Enabled = True Then
                If MsgBox("A query is still running in the background.  Stopping it is harmless.  Would you like to stop the query?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Cancel") = MsgBoxResult.Yes Then
                    CancelAsync()
                End If
            End If

        Catch Ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub

    ''' <summary>
    ''' Stops a browse from any state: Timer1 is disabled so no tick polls again, the buttons return
    ''' to idle, boolCancelled is set, the command is disposed, the Check flag is cleared and the
    ''' connection is closed when it is not already closed. When this runs during
    ''' Application.DoEvents inside Timer1_Tick's loading loop, the cleared flag and closed
    ''' connection make that loop exit and its completion block report Cancelled.
    ''' </summary>
    Private Sub CancelAsync()
        Try
            Timer1.Enabled = False
            btnStop.Enabled = False
            btnBrowse.Enabled = True
            btnRefresh.Enabled = True

            If grdBrowse.Rows.Count > 0 Then btnExport.Enabled = True
            lblStatus.Text = "Cancelled."
            boolCancelled = True
            cmdAsync0.Dispose()
            boolCheckForAsyncResults0 = False

            If boolCheckForAsyncResults0 = True Or connAsync0.State <> ConnectionState.Closed Then
                cmdAsync0.Dispose()
                boolCheckForAsyncResults0 = False

                If connAsync0.State <> ConnectionState.Closed Then
                    connAsync0.Close()
                End If
            End If

        Catch Ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the list because the type filter changed, then shows the browsing tips each time
    ''' views are switched on.
    ''' </summary>
    Private Sub chkIncludeViews_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIncludeViews.CheckedChanged
        Try
            LoadTables()
            If chkIncludeViews.Checked = True Then
                MsgBox("Tips to consider when browsing views." & vbNewLine & vbNewLine & "1. Views may take longer, depending on how they were defined." & vbNewLine & vbNewLine & "2. Poorly constructed views may result in some errors.  The application will attempt to recover from such errors." & vbNewLine & vbNewLine & "3. Views that reference tables outside of the database may not be browsed unless your Database Administrator has granted your account READ access to the external tables.", MsgBoxStyle.Information, "Tips when browsing through views")
            End If

        Catch Ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub

    Private Sub chkIncludeTables_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIncludeTables.CheckedChanged
        LoadTables()
    End Sub

    ''' <summary>
    ''' radAllTables and radSubset keep each other opposite: each handler sets the other, and since
    ''' setting Checked to its current value raises no CheckedChanged, the pair settles after one
    ''' exchange. Choosing All empties the selected arrays to one blank element.
    ''' </summary>
    Private Sub radAllTables_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAllTables.CheckedChanged
        Try
            If radAllTables.Checked = True Then
                radSubset.Checked = False
                ReDim strSelectedObjectID(0)
                ReDim strSelectedSchemaName(0)
                ReDim strSelectedObjectType(0)
                ReDim strSelectedObjectName(0)
            Else
                radSubset.Checked = True
            End If

        Catch Ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub
    Private Sub radSubset_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radSubset.CheckedChanged
        Try
            If radSubset.Checked = True Then
                radAllTables.Checked = False
            Else
                ' Leaving Subset empties the selected arrays and resets its caption to 0, so a
                ' later Subset choice starts from nothing.
                radAllTables.Checked = True

                'reset this value to blank
                ReDim strSelectedObjectID(0)
                ReDim strSelectedSchemaName(0)
                ReDim strSelectedObjectType(0)
                ReDim strSelectedObjectName(0)

                radSubset.Text = "Subset of 0 Tables/Views"
            End If

        Catch Ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the subset dialog only when a type is included and the database has objects; the
    ''' dialog's default instance is disposed first so a fresh one opens. Afterwards
    ''' boolSubsetChanged and the selected arrays, both Public here, decide whether the grid is
    ''' cleared and what the Subset caption shows.
    ''' </summary>
    Private Sub btnSubset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSubset.Click
        Try
            If chkIncludeTables.Checked = False And chkIncludeViews.Checked = False Then
                MsgBox("Please include tables and/or views before choosing a subset.", MsgBoxStyle.Information, "Invalid Selection")
            ElseIf intTablesCount = 0 Then
                MsgBox("The selected database does not have any tables or views.  Please choose another database.", MsgBoxStyle.Information, "Invalid Selection")
            Else
                radSubset.Checked = True
                frmSelectTablesForBrowsing.Dispose()
                frmSelectTablesForBrowsing.ShowDialog()
                If boolSubsetChanged = True Then
                    boolSubsetChanged = False
                    grdBrowse.Rows.Clear()

                End If
                ' Example: one element with an empty ID gives "Subset of 0 Tables/Views", one
                ' element with an ID gives "Subset of 1 Table/View", and UBound 2 gives "Subset of
                ' 3 Tables/Views".
                If UBound(strSelectedObjectID) = 0 Then
                    If strSelectedObjectID(0) = "" Then
                        radSubset.Text = "Subset of 0 Tables/Views"
                    Else
                        radSubset.Text = "Subset of 1 Table/View"
                    End If
                ElseIf UBound(strSelectedObjectID) > 0 Then
                    radSubset.Text = "Subset of " & UBound(strSelectedObjectID) + 1 & " Tables/Views"
                End If
            End If
        Catch Ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub
    ''' <summary>
    ''' Lays the form out by hand: the grid takes the form width minus 30 and height minus 190, and
    ''' every other control is placed below it relative to the grid's bottom edge or to its
    ''' neighbours. For a form 600 pixels high the grid is 410 tall and lblDatabase sits 12 pixels
    ''' under it.
    ''' </summary>
    Private Sub ResizeControls()
        Try
            grdBrowse.Width = Me.Width - 30
            grdBrowse.Height = Me.Height - 190

            lblDatabase.Top = grdBrowse.Top + grdBrowse.Height + 12
            lblDatabase.Left = 5
            cboDatabase.Top = lblDatabase.Top - 2
            cboDatabase.Left = lblDatabase.Left + lblDatabase.Width + 4

            grpSortBy.Top = lblDatabase.Top + lblDatabase.Height + 8
            grpSortBy.Left = 1
            grpAscending.Top = lblDatabase.Top + lblDatabase.Height + 8
            grpAscending.Left = grpSortBy.Left + grpSortBy.Width + 2
            chkIncludeTables.Top = grdBrowse.Top + grdBrowse.Height + 10
            chkIncludeTables.Left = cboDatabase.Left + cboDatabase.Width + 20
            chkIncludeViews.Top = chkIncludeTables.Top + chkIncludeTables.Height + 7
            chkIncludeViews.Left = chkIncludeTables.Left
            grpTables.Top = grdBrowse.Top + grdBrowse.Height + 1
            grpTables.Left = chkIncludeTables.Left + chkIncludeTables.Width + 7
            lblRows.Top = chkIncludeTables.Top + 1
            lblRows.Left = grpTables.Left + grpTables.Width + 7
            numTOP.Top = lblRows.Top - 1
            numTOP.Left = lblRows.Left + lblRows.Width + 4

            TableLayoutPanel1.Top = grpTables.Top + grpTables.Height + 7

        Catch Ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub
    ''' <summary>
    ''' Runs on every size change, including the size restored in Load.
    ''' </summary>
    Private Sub frmBrowseDatabase_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        Try
            ResizeControls()
        Catch Ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the inputs in order (database chosen, TOP at least 1, a type included, a non-empty
    ''' subset when Subset is checked, objects present) and stops at the first failure. When all
    ''' pass it only arms Timer1: Ready is set, Check cleared, the grid emptied and the timer
    ''' enabled, and the next tick sends the query.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Try
            If cboDatabase.SelectedIndex = -1 Then
                MsgBox("Please select a database to browse.", MsgBoxStyle.Information, "Invalid Selection")
            ElseIf numTOP.Value < 1 Then
                MsgBox("Please select how many rows you would want returned for each table.", MsgBoxStyle.Information, "Invalid Selection")
            ElseIf chkIncludeTables.Checked = False And chkIncludeViews.Checked = False Then
                MsgBox("Please include tables and/or views.", MsgBoxStyle.Information, "Invalid Selection")
            ElseIf radSubset.Checked = True And strSelectedObjectID(0) = "" Then
                MsgBox("Please select tables and/or views to browse.", MsgBoxStyle.Information, "Invalid Selection")
            ElseIf intTablesCount = 0 Then
                MsgBox("The selected database does not have any tables or views.  Please choose another database.", MsgBoxStyle.Information, "Invalid Selection")
            Else
                ' Replaces any handle left from a previous browse; the send step stores the new
                ' one.
                ReDim waitHandles(0)
                boolReadyToRunAsyncQuery0 = True
                boolCheckForAsyncResults0 = False
                lngStartTime = DateAndTime.Timer
                boolCancelled = False
                grdBrowse.Rows.Clear()
                Timer1.Enabled = True
            End If

        Catch Ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the options back to their defaults before LoadDatabases; the check box handlers can
    ''' already call LoadTables for the old selection, and LoadDatabases then selects the first
    ''' database, which loads its list again.
    ''' </summary>
    Private Sub RefreshForm()
        radSortByTableName.Checked = True
        radAscending.Checked = True
        radAllTables.Checked = True
        chkIncludeTables.Checked = True
        chkIncludeViews.Checked = False

        LoadDatabases()
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            Dim intResult As Integer = 0

            ' gGetDatabasePermissions runs before RefreshForm, so the database list is rebuilt
            ' from the global arrays as they stand after that call.
            intResult = gGetDatabasePermissions()
            RefreshForm()

        Catch Ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default

        End Try
    End Sub

End Class
