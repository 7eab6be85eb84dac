' Runs a search as a chain of asynchronous database commands paced by timers, so each tick blocks
' the UI thread for at most 50 ms. Timer1 runs a preparatory non-query and then hands off to
' Timer2, which runs a second one and calls SetupTimer3. SetupTimer3 arms Timer3 with one or two
' reader slots, and LoadAsyncQueries starts a reader for the current grid row in a given slot. The
' stages share the ready and check flags, the connAsync/cmdAsync/AsyncResult pairs and the
' waitHandles array. A stage starts work only when its ready flag is set, and an exception or an
' exceeded time limit goes through CancelAsync.
Imports System.Threading

Partial Public Class frmShowMatchingRecords
  Inherits System.Windows.Forms.Form

  'Asynchronous


  Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick

    ' Each tick can start the column-list command if the ready flag is set, poll it, and, once it
    ' has finished, reset state and hand control to Timer2. Starting sets the check flag, so the
    ' tick that launches the command also polls it once.
    Dim iResponse As Integer

    Try

      ' The ready flag is true only before the launch; clearing it below stops later ticks from
      ' starting the command again while it runs.
      If boolReadyToRunAsyncQuery0 Then
        ProgressBar1.Visible = True
        ProgressBar1.Value = 1
        lblStatus.Text = "Status: Calculating schema permutations ..."
        lblQueryTime.Text = "Timer: " & CStr(gCurrentTimerSeconds(lngStartTime) - lngStartTime) & " seconds. "
        ' A tempdb repository uses a different script variant; either way the project ID
        ' placeholder is filled in by plain text replacement.
        If gstrRepositoryDatabaseName = "tempdb" Then
          QueryString = Replace(My.Resources.PopulateCaseColumnListsTempdb, "<<PROJECTID>>", gstrProjectID)
        Else
          QueryString = Replace(My.Resources.PopulateCaseColumnLists, "<<PROJECTID>>", gstrProjectID)
        End If
        ' The connection is shared across stages and is opened only when it is closed, so one left
        ' open by an earlier stage is reused as is.
        If connAsync0.State = ConnectionState.Closed Then
          connAsync0.ConnectionString = gstrRepositoryAsyncConnectionString
          connAsync0.Open()
        End If
        With cmdAsync0
          .Connection = connAsync0
          .CommandType = CommandType.Text
          .Parameters.Clear()
          .CommandText = QueryString
          ' Zero disables the command timeout, so the max-search check below is what bounds the
          ' run here.
          .CommandTimeout = 0
        End With
        ' Starts the command without blocking; its wait handle goes into slot 0 so WaitAny can
        ' poll it.
        AsyncResult0 = cmdAsync0.BeginExecuteNonQuery
        waitHandles(0) = AsyncResult0.AsyncWaitHandle
        boolCheckForAsyncResults0 = True
        boolReadyToRunAsyncQuery0 = False
        btnStop.Enabled = True
      End If

      If boolCheckForAsyncResults0 Then
        ' Waits at most 50 ms. It returns 0 when slot 0 is signalled, or WaitTimeout, in which
        ' case nothing changes and the next tick polls again.
        iResponse = WaitHandle.WaitAny(waitHandles, 50, False)
        Select Case iResponse
          Case 0 'cmdAsync0 is finished
            ' EndExecuteNonQuery completes the call and rethrows any server error, which lands in
            ' the Catch and cancels the search.
            cmdAsync0.EndExecuteNonQuery(AsyncResult0)
            boolCheckForAsyncResults0 = False
          Case WaitHandle.WaitTimeout
        End Select
      End If

      ' Both flags are false only after a started command has finished; before the launch the
      ' ready flag is still true, so this block cannot fire early.
      If boolCheckForAsyncResults0 = False And boolReadyToRunAsyncQuery0 = False Then
        If connAsync0.State = ConnectionState.Open Then
          connAsync0.Close()
        End If
        ' Shrinks the handle array back to one slot and re-arms the ready flag, so the first
        ' Timer2 tick starts its own command on slot 0.
        ReDim waitHandles(0)
        boolReadyToRunAsyncQuery0 = True
        boolCheckForAsyncResults0 = False
        intDBObjectCount = 0
        btnStop.Enabled = False
        ' Timer1 is disabled before Timer2 is enabled, so the two stages never poll the shared
        ' slot at the same time.
        Timer1.Enabled = False

        ProgressBar1.Value = 6
        ProgressBar1.Visible = False
        lblQueryTime.Text = "Timer: " & CStr(gCurrentTimerSeconds(lngStartTime) - lngStartTime) & " seconds. "

        Timer2.Enabled = True
      End If

      ' The time limit applies only when the option is checked, and it cancels only if work is
      ' still pending or a connection is open on either slot.
      If FrmSearchDefinition.chkMaxSearch.Checked Then
        If Now > dateMaxSearchTime Then
          If boolCheckForAsyncResults0 Or _
             connAsync0.State = ConnectionState.Open Or _
             boolCheckForAsyncResults1 Or _
             connAsync1.State = ConnectionState.Open Then

            CancelAsync()

            lblStatus.Text = "Status: Search was stopped because it ran longer than the predefined time limit."

          End If
        End If
      End If

    Catch ex As Exception

      ' A failure cancels outstanding async work before reporting, and the current query text is
      ' logged with the error.
      CancelAsync()

      MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
      gLogError(Me.Name, QueryString)

    End Try

  End Sub

  ''' <summary>
  ''' Same start, poll and finish cycle as Timer1_Tick, but it runs the data-query building script
  ''' and, on completion, leaves the flag and timer resets to SetupTimer3.
  ''' </summary>
  Private Sub Timer2_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer2.Tick

    Dim iResponse As Integer

    Try

      If boolReadyToRunAsyncQuery0 Then
        ProgressBar1.Visible = True
        ProgressBar1.Value = 1
        lblStatus.Text = "Status: Preparing to retrieve data..."
        lblQueryTime.Text = "Timer: " & CStr(gCurrentTimerSeconds(lngStartTime) - lngStartTime) & " seconds. "
        If gstrRepositoryDatabaseName = "tempdb" Then
          QueryString = Replace(My.Resources.BuildQueryForGettingDataTempdb, "<<PROJECTID>>", gstrProjectID)
        Else
          QueryString = Replace(My.Resources.BuildQueryForGettingData, "<<PROJECTID>>", gstrProjectID)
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
        AsyncResult0 = cmdAsync0.BeginExecuteNonQuery
        waitHandles(0) = AsyncResult0.AsyncWaitHandle
        boolCheckForAsyncResults0 = True
        boolReadyToRunAsyncQuery0 = False
        btnStop.Enabled = True
      End If

      If boolCheckForAsyncResults0 Then
        iResponse = WaitHandle.WaitAny(waitHandles, 50, False)
        Select Case iResponse
          Case 0 'cmdAsync0 is finished
            cmdAsync0.EndExecuteNonQuery(AsyncResult0)
            boolCheckForAsyncResults0 = False
          Case WaitHandle.WaitTimeout
        End Select
      End If

      ' Unlike Timer1, this block does not set the ready flag back to true; SetupTimer3 decides
      ' which slots become ready.
      If boolCheckForAsyncResults0 = False And boolReadyToRunAsyncQuery0 = False Then
        If connAsync0.State = ConnectionState.Open Then
          connAsync0.Close()
        End If

        SetupTimer3()

      End If

      If FrmSearchDefinition.chkMaxSearch.Checked Then
        If Now > dateMaxSearchTime Then
          If boolCheckForAsyncResults0 Or _
             connAsync0.State = ConnectionState.Open Or _
             boolCheckForAsyncResults1 Or _
             connAsync1.State = ConnectionState.Open Then

            CancelAsync()

            lblStatus.Text = "Status: Search was stopped because it ran longer than the predefined time limit."

          End If
        End If
      End If

    Catch ex As Exception

      CancelAsync()

      MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
      gLogError(Me.Name, QueryString)

    End Try

  End Sub


  ''' <summary>
  ''' Moves from the two preparatory stages to the per-table reader stage. It stops Timer2, sets
  ''' both row counters to -1 (before any row), sizes waitHandles to one or two slots, marks those
  ''' slots ready and enables Timer3.
  ''' </summary>
  Private Sub SetupTimer3()

    Try

      btnStop.Enabled = False
      Timer2.Enabled = False

      ProgressBar1.Maximum = intTablesCount
      ProgressBar1.Value = 0
      ProgressBar1.Visible = False

      intDBObjectCount = -1
      intTableCountQueryJustCompleted = -1
      boolReadyToRunAsyncQuery0 = False
      boolReadyToRunAsyncQuery1 = False
      ' One slot is used when there is at most one table, multiple threads are off, or archive
      ' mode is on. Otherwise two readers can run at once, each on its own connection; for
      ' example, 5 tables with threads enabled outside archive mode give waitHandles(1) and both
      ' slots ready.
      If intTablesCount <= 1 Or gboolUseMultipleThreads = False Then
        ReDim waitHandles(0)
        boolReadyToRunAsyncQuery0 = True
      Else
        If gboolInArchiveMode Then
          ReDim waitHandles(0)
          boolReadyToRunAsyncQuery0 = True
        Else
          If intTablesCount > 0 Then
            ReDim waitHandles(1)
            boolReadyToRunAsyncQuery0 = True
            boolReadyToRunAsyncQuery1 = True
          End If
        End If
      End If

      lblStatus.Text = "Status: Retrieving results."
      lblStatus.Visible = True
      lblStatus2.Text = ""
      lblStatus2.Visible = False

      ' Zero means no estimated end time is known yet; LoadAsyncQueries sets it when a row
      ' supplies one.
      lngEstimateEndTime = 0

      Timer3.Enabled = True

      ' If every grid fits at 165 pixels inside the panel less a 50-pixel margin, the space is
      ' split evenly less 15 per grid; otherwise each grid is 150 high. For example, with height
      ' 710, (710-50)/165 = 4, so 2 tables give 660/2-15 = 315.
      If intTablesCount < (Panel1.Height - 50) / 165 Then
        intGridHeight = (Panel1.Height - 50) / intTablesCount - 15
      Else
        intGridHeight = 150
      End If

    Catch ex As Exception

      MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
      gLogError(Me.Name, "")

    End Try

  End Sub

  ''' <summary>
  ''' Starts a reader for grid row intDBObjectCount on slot intAsync. Slots 0 and 1 are handled; any
  ''' other value still builds the query and runs the preparatory script but starts no reader.
  ''' </summary>
  Private Sub LoadAsyncQueries(ByVal intAsync As Integer)

    Dim boolCreateNewTable As Boolean
    Dim RunQueryForCreatingTable As String

    Try

      ' The estimate is taken from column 12 only when the row's flags in columns 7, 8 and 9 match
      ' the search type and the date filter. A text search with the date filter, for instance,
      ' needs 7 and 9 both "1". The estimate is current timer seconds plus that value, so 40 plus
      ' "25" gives 65, while a non-matching or blank row keeps the earlier estimate.
      If FrmSearchDefinition.rdoSearchText.Checked Then
        If FrmSearchDefinition.chkDateFilter.Checked Then
          If frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(7).Value = "1" And _
             frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(9).Value = "1" Then
            If frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(12).Value <> "" Then
              lngEstimateEndTime = gCurrentTimerSeconds(lngStartTime) + frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(12).Value
            End If
          End If
        Else
          If frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(7).Value = "1" And _
             frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(9).Value = "0" Then
            If frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(12).Value <> "" Then
              lngEstimateEndTime = gCurrentTimerSeconds(lngStartTime) + frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(12).Value
            End If
          End If
        End If
      ElseIf FrmSearchDefinition.rdoSearchNumbers.Checked Then
        If FrmSearchDefinition.chkDateFilter.Checked Then
          If frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(8).Value = "1" And _
             frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(9).Value = "1" Then
            If frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(12).Value <> "" Then
              lngEstimateEndTime = gCurrentTimerSeconds(lngStartTime) + frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(12).Value
            End If
          End If
        Else
          If frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(8).Value = "1" And _
             frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(9).Value = "0" Then
            If frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(12).Value <> "" Then
              lngEstimateEndTime = gCurrentTimerSeconds(lngStartTime) + frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(12).Value
            End If
          End If
        End If
      ElseIf FrmSearchDefinition.rdoSearchDates.Checked Then
        ' A date search needs column 9 set and both 7 and 8 clear, whatever the date filter
        ' checkbox says.
        If frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(9).Value = "1" And _
           frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(7).Value = "0" And _
           frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(8).Value = "0" Then
          If frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(12).Value <> "" Then
            lngEstimateEndTime = gCurrentTimerSeconds(lngStartTime) + frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(12).Value
          End If
        End If
      End If

      '------------------------------------------------------------------------------------------------------
      'Build string for the queries
      '------------------------------------------------------------------------------------------------------

      If gstrRepositoryDatabaseName = "tempdb" Then
        QueryString = Replace(My.Resources.RunQueryForGettingDataTempdb, "<<PROJECTID>>", gstrProjectID)
        RunQueryForCreatingTable = Replace(My.Resources.RunQueryForCreatingTableTempdb, "<<PROJECTID>>", gstrProjectID)
      Else
        QueryString = Replace(My.Resources.RunQueryForGettingData, "<<PROJECTID>>", gstrProjectID)
        RunQueryForCreatingTable = Replace(My.Resources.RunQueryForCreatingTable, "<<PROJECTID>>", gstrProjectID)
      End If
      ' The row's column 0 value is spliced into both scripts as text.
      QueryString = Replace(QueryString, "<<DBOBJECTID>>", frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(0).Value)
      RunQueryForCreatingTable = Replace(RunQueryForCreatingTable, "<<DBOBJECTID>>", frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(0).Value)

      ' Archive mode puts 0 in the rerun placeholder and skips the preparatory script. Otherwise
      ' that script runs synchronously on this thread before the reader is started.
      If gboolInArchiveMode Then
        QueryString = Replace(QueryString, "<<RERUN>>", "0")
      Else
        QueryString = Replace(QueryString, "<<RERUN>>", "1")
        boolCreateNewTable = gExecuteQueryAndReturnNothing(0, RunQueryForCreatingTable, 0)
      End If

      ' The smaller limit applies only when column 6 holds a number larger than numTOP. For
      ' example, column 6 = 500 and numTOP = 100 give '100', while 50 against 100 or a blank cell
      ' gives an empty quoted string; quotes are doubled so the value stays a valid SQL literal.
      Dim boolUpdateSmallerTop As Boolean
      boolUpdateSmallerTop = False
      If CStr(frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(6).Value) <> "" Then
        If IsNumeric(frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(6).Value) Then
          If IsNumeric(CStr(frmSelectTablesForData.numTOP.Value)) Then
            If CInt(CStr(frmSelectTablesForData.numTOP.Value)) < frmSelectTablesForData.grdFoundSelected.Rows(intDBObjectCount).Cells(6).Value Then
              boolUpdateSmallerTop = True
            End If
          End If
        End If
      End If
      If boolUpdateSmallerTop Then
        QueryString = Replace(QueryString, "<<SMALLERTOP>>", "'" & Replace(frmSelectTablesForData.numTOP.Value.ToString, "'", "''") & "'")
      Else
        QueryString = Replace(QueryString, "<<SMALLERTOP>>", "''")
      End If

      ' Each slot has its own connection, command, async result and wait-handle index, so two rows
      ' can be read at once. The row index is copied per slot because intDBObjectCount is shared
      ' by both slots.
      If intAsync = 0 Then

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
        ' This stage uses BeginExecuteReader because it returns rows; the handle in slot 0 lets
        ' WaitAny report which slot finished.
        AsyncResult0 = cmdAsync0.BeginExecuteReader
        waitHandles(0) = AsyncResult0.AsyncWaitHandle
        intDBObjectCountAsync0 = intDBObjectCount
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
          .CommandText = QueryString
          .CommandTimeout = 0
        End With
        AsyncResult1 = cmdAsync1.BeginExecuteReader
        waitHandles(1) = AsyncResult1.AsyncWaitHandle
        intDBObjectCountAsync1 = intDBObjectCount
        boolCheckForAsyncResults1 = True

      End If

      ' Shows a 1-based position, so index 0 of 5 tables reads "1 out of 5".
      lblXofY.Text = "Scanning table/view: " & CStr(intDBObjectCount + 1) & " out of " & CStr(intTablesCount)
      lblXofY.Visible = True

    Catch ex As Exception

      ' A failure while building or starting the query cancels both slots before the error is
      ' shown and logged with the query text.
      CancelAsync()

      MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
      gLogError(Me.Name, QueryString)

    End Try

  End Sub

End Class
