' Runs the matching-records form's background metadata queries and its script and layout handlers.
' Two timers each drive a query on connAsync0 across several ticks. A caller sets
' boolReadyToRunAsyncQuery0, records lngStartTime and enables the timer. The first tick starts the
' command and sets boolCheckForAsyncResults0. Later ticks wait at most 50 ms each for completion,
' then close the connection and stop the timer. The checkboxes show or hide the special leading
' row and column of every grid. The script buttons total the data rows, ensure unique indexes
' exist and open a dialog in the mode stored in gstrScriptForm.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Interop.Excel
Imports System.Threading

Partial Public Class frmShowMatchingRecords

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves a duration statistic for the project in the repository without blocking the UI. Each
    ''' tick moves one step through start, poll and finish. The flags persist between ticks, so the
    ''' tick that starts the command only polls once before returning. If the search time limit is
    ''' enabled and has passed while either async channel is busy or open, CancelAsync stops the
    ''' work.
    ''' </summary>
    Private Sub TimerTrackData_Tick(ByVal sender As System.Object, _
                        ByVal e As System.EventArgs) Handles TimerTrackData.Tick

        Try

            ' Refreshed on every tick so the label keeps counting while the command runs.
            lblQueryTime.Text = "Timer: " & CStr(gCurrentTimerSeconds(lngStartTime) - lngStartTime) & " seconds. "

            If boolReadyToRunAsyncQuery0 = True Then
                ProgressBar1.Maximum = 10
                ProgressBar1.Value = 7
                ProgressBar1.visible = True

                lblStatus.Text = "Status: Saving statistics..."
                lblStatus.Visible = True

                ' A separate script template is used when the repository lives in tempdb; both get
                ' the same placeholder substitution.
                If gstrRepositoryDatabaseName = "tempdb" Then
                    QueryString = Replace(My.Resources.TrackExecutionEstimateTempdb, "<<PROJECTID>>", gstrProjectID)

                Else
                    QueryString = Replace(My.Resources.TrackExecutionEstimate, "<<PROJECTID>>", gstrProjectID)

                End If
                ' The stage name is inserted as a Unicode SQL literal, quotes included, so the
                ' template must not quote it again.
                QueryString = Replace(QueryString, "<<STAGE>>", "N'GET_DATA_DURATION'")

                ' An already open connection is reused; only a closed one gets the async
                ' connection string and is opened.
                If connAsync0.State = ConnectionState.Closed Then
                    connAsync0.ConnectionString = gstrRepositoryAsyncConnectionString
                    connAsync0.Open()

                End If

                With cmdAsync0
                    .Connection = connAsync0
                    .CommandType = CommandType.Text
                    .Parameters.Clear()
                    .CommandText = QueryString
                    ' A timeout of 0 lets the command run without limit; only the max-search check
                    ' below can cut it short.
                    .CommandTimeout = 0

                End With

                ' The wait handle goes into slot 0 so that WaitAny below reports this command as
                ' index 0.
                AsyncResult0 = cmdAsync0.BeginExecuteNonQuery()
                waitHandles(0) = AsyncResult0.AsyncWaitHandle

                ' Flipping both flags keeps later ticks from starting the command again and makes
                ' them poll instead.
                boolCheckForAsyncResults0 = True
                boolReadyToRunAsyncQuery0 = False
                btnStop.Enabled = True
            End If

            Dim Ind As Integer

            If boolCheckForAsyncResults0 = True Then
                ' Wait for query to finish. Have asyncresults0 exe 50ms before timing out

                Ind = System.Threading.WaitHandle.WaitAny(waitHandles, 50, False)

                ' Index 0 means the command finished. A timeout does nothing, so the next tick
                ' waits again. Any other index matches no branch and is likewise ignored.
                Select Case Ind

                    Case 0

                        ' Ending the call completes the command and rethrows any server error,
                        ' which lands in the Catch and cancels the work.
                        cmdAsync0.EndExecuteNonQuery((AsyncResult0))

                        boolCheckForAsyncResults0 = False

                    Case System.Threading.WaitHandle.WaitTimeout

                End Select

            End If

            ' Runs when nothing is pending, which can be the very tick on which the command
            ' completed above.
            If (boolCheckForAsyncResults0 = False And boolReadyToRunAsyncQuery0 = False) Then
                If connAsync0.State = ConnectionState.Open Then connAsync0.Close()

                btnStop.Enabled = False

                TimerTrackData.Enabled = False
                ProgressBar1.Visible = False
                lblQueryTime.Text = "Timer: " & CStr(gCurrentTimerSeconds(lngStartTime) - lngStartTime) & " seconds. "

                lblStatus.Text = "Status: Done."
                lblStatus.Visible = True

            End If

            ' Only checked while the search-definition form has the limit enabled; connAsync1 is
            ' included so a second channel is also cancelled.
            If frmSearchDefinition.chkMaxSearch.Checked Then
                If Microsoft.VisualBasic.DateAndTime.Now > dateMaxSearchTime Then
                    If boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open Or _
                            (boolCheckForAsyncResults1 = True Or connAsync1.State = ConnectionState.Open) Then
                        CancelAsync()
                        lblStatus.Text = "Status: Search was stopped because it ran longer than the predefined time limit."
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any failure cancels outstanding async work before the message, so a broken command
            ' is not polled again.
            CancelAsync()

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)

            Call gLogError(Me.Name, QueryString)

        End Try

    End Sub

    ''' <summary>
    ''' Loads column metadata for the project into row 1 of the grids, using the same
    ''' ready/poll/finish flags as the other timer. A reader row is matched to a grid whose Tag
    ''' equals its first column. Columns after the first fill the cells with the same index and are
    ''' highlighted.
    ''' </summary>
    Private Sub Timer5_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                            Handles Timer5.Tick

        Dim dtrTemp As System.Data.SqlClient.SqlDataReader
        Dim intFieldCount As Integer
        Dim intColumnIndex As Integer
        Dim intColumnNameIndex As Integer
        Dim intReturnVal As Integer

        Try
            lblQueryTime.Text = "Timer: " & CStr(gCurrentTimerSeconds(lngStartTime) - lngStartTime) & " seconds. "

            If boolReadyToRunAsyncQuery0 = True Then

                ProgressBar1.visible = True
                ProgressBar1.Maximum = 10
                ProgressBar1.Value = 7

                lblStatus.Text = "Status: Querying for column metadata."
                lblStatus.Visible = True

                ' The command is set up and started only when at least one grid exists.
                If intDataGridViewsHighestIndex >= 0 Then
                    If gstrRepositoryDatabaseName = "tempdb" Then
                        QueryString = Replace(My.Resources.ListColumnSchemaTempdb, "<<PROJECTID>>", gstrProjectID)

                    Else
                        QueryString = Replace(My.Resources.ListColumnSchema, "<<PROJECTID>>", gstrProjectID)

                    End If

                    If connAsync0.State = ConnectionState.Closed Then
                        connAsync0.ConnectionString = gstrRepositoryAsyncConnectionString
                        connAsync0.Open()

                    End If

                    With cmdAsync0
                        .Connection = connAsync0
                        .CommandType = CommandType.Text
                        .Parameters.Clear()
                        .CommandText = QueryString
                        .CommandTimeout = 0

                    End With

                    ' A reader is started here rather than a non-query because the result rows are
                    ' copied into the grids.
                    AsyncResult0 = cmdAsync0.BeginExecuteReader()
                    waitHandles(0) = AsyncResult0.AsyncWaitHandle

                    boolCheckForAsyncResults0 = True
                    btnStop.Enabled = True

                End If

                ' Cleared even when no grid exists. Then no command was started, and the finish
                ' branch below runs on this same tick.
                boolReadyToRunAsyncQuery0 = False

            End If

            If boolCheckForAsyncResults0 = True Then
                ' Wait for query to finish. Have asyncresults0 exe 50ms before timing out

                intReturnVal = System.Threading.WaitHandle.WaitAny(waitHandles, 50, False)

                Select Case intReturnVal

                    Case 0
                        dtrTemp = cmdAsync0.EndExecuteReader(AsyncResult0)

                        ' Walks every result set. NextResult moves on, and the loop ends once the
                        ' current set reports no rows.
                        If dtrTemp.HasRows Then
                            ' There are results in the reader
                            Do Until dtrTemp.HasRows = False
                                intFieldCount = dtrTemp.FieldCount

                                While (dtrTemp.Read())

                                    For intColumnNameIndex = 0 To intDataGridViewsHighestIndex
                                        ' Only the first grid whose Tag matches the row's first
                                        ' column is filled; Exit For skips any later grid with the
                                        ' same Tag.
                                        If DataGridView(intColumnNameIndex).Tag = dtrTemp(0).ToString Then

                                            For intColumnIndex = 1 To (intFieldCount - 1)
                                                ' Column 0 holds the match key and is skipped. A
                                                ' reader with 4 fields fills cells 1 to 3. Columns
                                                ' from 500 upward are never written.
                                                If intColumnIndex < 500 Then
                                                    DataGridView(intColumnNameIndex).Rows(1).Cells(intColumnIndex).Value = dtrTemp(intColumnIndex).ToString
                                                    DataGridView(intColumnNameIndex).Rows(1).Cells(intColumnIndex).Style.BackColor = Color.Chartreuse

                                                End If
                                            Next

                                            Exit For

                                        End If

                                    Next

                                End While

                                dtrTemp.NextResult()

                            Loop
                        End If

                        boolCheckForAsyncResults0 = False

                    Case System.Threading.WaitHandle.WaitTimeout

                End Select

            End If

            ' Marks the schema as pulled only after completion; chkShowColumnSchema_CheckedChanged
            ' tests this flag to avoid querying twice.
            If (boolCheckForAsyncResults0 = False And boolReadyToRunAsyncQuery0 = False) Then
                If connAsync0.State = ConnectionState.Open Then connAsync0.Close()

                Timer5.Enabled = False

                ProgressBar1.Visible = False
                btnStop.Enabled = False

                lblStatus.Text = "Status: Done"
                lblStatus.Visible = True

                ' This is set only after the metadata query has finished. Until then, checking the
                ' box again restarts the query only if it is no longer running.
                boolAlreadyPulledColumnSchema = True

            End If

            If frmSearchDefinition.chkMaxSearch.Checked Then
                If Microsoft.VisualBasic.DateAndTime.Now > dateMaxSearchTime Then
                    If boolCheckForAsyncResults0 = True Or connAsync0.State = ConnectionState.Open Or _
                            (boolCheckForAsyncResults1 = True Or connAsync1.State = ConnectionState.Open) Then
                        CancelAsync()
                        lblStatus.Text = "Status: Search was stopped because it ran longer than the predefined time limit."
                    End If
                End If
            End If

        Catch ex As Exception
            CancelAsync()

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)

            Call gLogError(Me.Name, QueryString)

        End Try

    End Sub

    ''' <summary>
    ''' Starts the metadata query on first use, then shows or hides row 1 in every grid to match the
    ''' checkbox. The grids are handled late-bound through Object, so a member missing at run time
    ''' fails only when called.
    ''' </summary>
    Private Sub chkShowColumnSchema_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                            Handles chkShowColumnSchema.CheckedChanged

        Dim objDataGridView As Object

        Try
            ' Requires both conditions, so a second click while Timer5 is still polling does not
            ' reset its flags.
            If boolAlreadyPulledColumnSchema = False AndAlso Timer5.Enabled = False Then

                ' Unique indexes are populated first, presumably because the metadata rows depend
                ' on them; it runs at most once through its done flag.
                If boolDonePopulatingUniqueIndex = False Then PopulateUniqueIndexes()

                lngStartTime = CLng(Microsoft.VisualBasic.DateAndTime.Timer)

                boolReadyToRunAsyncQuery0 = True
                boolCheckForAsyncResults0 = False
                Timer5.Enabled = True

            End If

            For Each objDataGridView In DataGridView
                If objDataGridView Is Nothing Then
                Else

                    If objDataGridView.Rows.Count > 0 Then
                        ' Row 1 is the metadata row that Timer5_Tick fills.
                        objDataGridView.Rows(1).Visible() = chkShowColumnSchema.Checked

                    End If

                    If chkShowColumnSchema.Checked Then ' reset
                        If objDataGridView.Columns.Count > 0 Then
                            ' When showing, the grid scrolls so row 1 is in view, starting at
                            ' column 0 if visible, else column 1.
                            If objDataGridView.Columns(0).Visible() = True _
                                    And objDataGridView.Rows(1).Visible() = True Then
                                objDataGridView.FirstDisplayedCell = objDataGridView.Rows(1).Cells(0)
                            Else
                                If objDataGridView.Columns(1).Visible() = True _
                                        And objDataGridView.Rows(1).visible = True Then
                                    objDataGridView.FirstDisplayedCell = objDataGridView.Rows(1).Cells(1)

                                End If

                            End If

                        End If

                    End If

                End If
            Next objDataGridView

            ' Setting the box off and back on raises its CheckedChanged handler twice, reapplying
            ' that display after the row visibility changed.
            If chkFoundInColumn.Checked Then
                chkFoundInColumn.Checked = False
                chkFoundInColumn.Checked = True
            End If

        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)

            Call gLogError(Me.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' Lays the controls out from the form size. A 800-wide form gives Panel1 770 and each child
    ''' 740. A 600-high form with 22-high strips, a 100-high table panel and a 23-high button gives
    ''' a panel height of 373.
    ''' </summary>
    Private Sub ResizeControls()
        Dim objControl As Control

        Try

            If Me.Width - 30 > 100 Then
                ' resize text box
                Panel1.Width = Me.Width - 30

            End If

            ' The height is recomputed only when the form is taller than 300, so very small forms
            ' keep the previous panel height.
            If Me.Height - 200 > 100 Then
                ' resize hight of white space
                Panel1.Height = Me.Height - 30 - StatusStrip1.Height - StatusStrip2.Height - 10 - TableLayoutPanel1.Height - 10 - btnZoomOut.Height - 10

            End If

            For Each objControl In Panel1.Controls
                If objControl Is Nothing Then
                Else
                    ' Every child of Panel1 is stretched to 30 less than the panel, leaving a
                    ' margin on the right.
                    objControl.Width = CInt(Panel1.Width - 30)

                End If

            Next objControl

            ' The checkboxes sit 10 below the panel on one line; the zoom buttons follow them 4
            ' higher, with 3-pixel gaps.
            chkFoundInRow.Top = CInt(Panel1.Top + Panel1.Height + 10)
            chkFoundInColumn.Top = chkFoundInRow.Top
            chkShowColumnSchema.Top = chkFoundInRow.Top

            btnZoomIn.Top = chkFoundInRow.Top - 4
            btnZoomIn.Left = chkFoundInRow.Left + chkFoundInRow.Width + 3

            btnZoomOut.Top = btnZoomIn.Top
            btnZoomOut.Left = btnZoomIn.Left + btnZoomIn.Width + 3

        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)


            Call gLogError(Me.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' Totals the rows of all grids, ensures unique indexes exist, then opens the replace dialog in
    ''' UPDATE mode and closes this form if the dialog asked for it.
    ''' </summary>
    Private Sub btnScriptUpdates_Click(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles btnScriptUpdates.Click
        ' Script updates for all the rows flagged	

        Dim intArrayIndex As Integer

        lngTotalRowsInAllGrids = 0

        For intArrayIndex = 0 To intDataGridViewsHighestIndex
            ' Two rows per grid are excluded from the count. For example, grids with 12 and 7 rows
            ' give 10 + 5 = 15.
            lngTotalRowsInAllGrids = lngTotalRowsInAllGrids + CLng(DataGridView(intArrayIndex).Rows.Count - 2)

        Next intArrayIndex

        If boolDonePopulatingUniqueIndex = False Then PopulateUniqueIndexes()

        ' Disposing the default form instance makes the next reference create a fresh one, so the
        ' dialog opens with fresh state.
        frmSetReplaceWith.Dispose()

        gstrScriptForm = "UPDATE"

        frmSetReplaceWith.ShowDialog()

        ' The flag is read after the modal dialog returns, so the dialog decides whether the
        ' search forms close.
        If gboolCloseSearchForms Then
            Me.Close()
        End If

    End Sub

    Private Sub btnScriptSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
                    Handles btnScriptSelect.Click
        ' Show Results button clicked

        Dim intArrayIndex As Integer

        Try
            lngTotalRowsInAllGrids = 0

            For intArrayIndex = 0 To intDataGridViewsHighestIndex
                lngTotalRowsInAllGrids = lngTotalRowsInAllGrids + CLng(DataGridView(intArrayIndex).Rows.Count - 2)

            Next intArrayIndex

            If boolDonePopulatingUniqueIndex = False Then PopulateUniqueIndexes()

            frmScripted.Dispose()
            ' The button caption goes into Tag and the mode into gstrScriptForm before showing,
            ' since the dialog is created fresh by this reference.
            frmScripted.Tag = btnScriptSelect.Text
            gstrScriptForm = "SELECT"

            frmScripted.ShowDialog()

            If gboolCloseSearchForms Then
                Me.Close()
            End If

        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)

            Call gLogError(Me.Name, "")

        End Try

    End Sub

    Private Sub btnScriptDeletes_Click(ByVal sender As Object, _
                    ByVal e As System.EventArgs) Handles btnScriptDeletes.Click
        ' Show Results button clicked

        Dim intArrayIndex As Integer

        Try
            lngTotalRowsInAllGrids = 0

            For intArrayIndex = 0 To intDataGridViewsHighestIndex
                lngTotalRowsInAllGrids = lngTotalRowsInAllGrids + CLng(DataGridView(intArrayIndex).Rows.Count - 2)

            Next intArrayIndex

            If boolDonePopulatingUniqueIndex = False Then PopulateUniqueIndexes()

            frmScripted.Dispose()
            ' Same flow as the SELECT button, but the script mode is DELETE.
            gstrScriptForm = "DELETE"
            frmScripted.Tag = btnScriptDeletes.Text

            frmScripted.ShowDialog()

            If gboolCloseSearchForms Then
                Me.Close()
            End If

        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)

            Call gLogError(Me.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' Every size change reruns the full layout.
    ''' </summary>
    Private Sub frmShowMatchingRecords_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                            Handles Me.SizeChanged

        ResizeControls()

    End Sub

    ''' <summary>
    ''' Shows or hides column 0 of every grid to match the checkbox, and when showing scrolls that
    ''' column into view.
    ''' </summary>
    Private Sub chkFoundInRow_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                            Handles chkFoundInRow.CheckedChanged
        Dim objDataGridView As Object

        Try
            For Each objDataGridView In DataGridView
                If objDataGridView Is Nothing Then
                Else
                    If objDataGridView.Columns.Count > 0 Then
                        objDataGridView.Columns(0).Visible() = chkFoundInRow.Checked

                    End If

                    If chkFoundInRow.Checked Then ' reset
                        If objDataGridView.Rows.Count > 0 Then
                            ' Scrolls to row 0 if it and column 0 are visible, otherwise to row 1,
                            ' for example when row 0 is hidden.
                            If objDataGridView.Rows(0).Visible() = True _
                                    And objDataGridView.Columns(0).Visible() = True Then
                                objDataGridView.FirstDisplayedCell = objDataGridView.Rows(0).Cells(0)

                            Else
                                If objDataGridView.Rows(1).Visible = True _
                                        And objDataGridView.Columns(0).Visible = True Then
                                    objDataGridView.FirstDisplayedCell = objDataGridView.Rows(1).Cells(0)

                                End If

                            End If

                        End If

                    End If

                End If
            Next objDataGridView

        Catch ex As Exception

            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)

            Call gLogError(Me.Name, "")

        End Try

    End Sub
End Class
