' Handles four actions on a form that shows result grids: showing or hiding each grid's first row,
' zooming the grids and their captions in or out, and starting an export. Grids sit in
' Me.DataGridView and their captions in Me.Labels, and the zoom handlers walk both with one index
' from 0 to intDataGridViewsHighestIndex, so the two must stay aligned and be filled up to that
' index. Export only updates the status label and enables TimerExport. On error, each handler
' except the export shows Err.Description in a message box and calls gLogError with the form name.
Partial Public Class frmShowMatchingRecords
    Inherits System.Windows.Forms.Form

    'Controls

#Region "Event Handlers"

    Private Sub chkFoundInColumn_CheckedChanged(sender As Object, e As EventArgs) Handles chkFoundInColumn.CheckedChanged
        ' DGV is an Object, so Rows, Columns and FirstDisplayedCell are late bound and checked
        ' only at run time; an entry without them raises an error that lands in the Catch.
        Dim DGV As Object
        Try
            For Each DGV In Me.DataGridView
                ' Empty slots in the grid array are skipped rather than treated as errors.
                If DGV Is Nothing Then Continue For
                ' Row 0 is the row this checkbox shows or hides, and a grid with no rows is left
                ' alone.
                If DGV.Rows.Count > 0 Then DGV.Rows(0).Visible = chkFoundInColumn.Checked

                'Handle First Row Visiblity State Change
                If chkFoundInColumn.Checked Then
                    ' When the row is shown again, the grid is scrolled back to it, starting from
                    ' column 0 and falling back to column 1 if column 0 is hidden.
                    If DGV.Columns.Count > 0 AndAlso DGV.Rows.Count > 0 Then
                        'Determine if First Row is Visible
                        If DGV.Columns(0).Visible = True And DGV.Rows(0).Visible = True Then
                            ' FirstDisplayedCell can only be given a visible cell, which is why
                            ' both the row and the column are tested first.
                            DGV.FirstDisplayedCell = DGV.Rows(0).Cells(0)
                        Else
                            If DGV.Columns(1).Visible = True And DGV.Rows(0).Visible = True Then
                                DGV.FirstDisplayedCell = DGV.Rows(0).Cells(1)
                            End If
                        End If

                    End If
                End If
            Next DGV


        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    Private Sub btnZoomIn_Click(sender As Object, _
                 e As EventArgs) Handles btnZoomIn.Click
        Try
            Dim intCounter As Integer
            ' Above 40 the user is asked before zooming; for example, a highest index of 41
            ' prompts and 40 does not.
            Dim intMaxGridForwardImmediate As Integer = 40
            ' These are Decimal despite their prefix and become Single only when each Font is
            ' built.
            Dim sngNewFontSize As Decimal
            Dim sngNewLabelFontSize As Decimal
            If intDataGridViewsHighestIndex > intMaxGridForwardImmediate Then
                If MsgBox("Zooming " & intDataGridViewsHighestIndex & " grids could take some time.  Would you like to zoom?", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "Continue zoom?") = MsgBoxResult.Yes Then
                    Me.Cursor = Cursors.WaitCursor

                    For intCounter = 0 To intDataGridViewsHighestIndex


                        sngNewFontSize = CDec(Me.DataGridView(intCounter).Font.Size)
                        ' Each click adds 1.5 points, so a 8.25 point grid becomes 9.75.
                        sngNewFontSize = CDec(sngNewFontSize) + 1.5
                        sngNewLabelFontSize = CDec(Me.Labels(intCounter).Font.Size)
                        sngNewLabelFontSize = CDec(sngNewLabelFontSize) + 1.5
                        If sngNewLabelFontSize > 1 Then
                            ' The new label font is always Bold, whatever style the label had
                            ' before.
                            Me.Labels(intCounter).Font = New Font(Me.Labels(intCounter).Font.FontFamily, CType(sngNewLabelFontSize, Single), FontStyle.Bold)
                        End If

                        ' Grids stop growing below 100 points: a 99 point grid would reach 100.5,
                        ' so it keeps its font while its label still grows.
                        If sngNewFontSize < 100 Then
                            Me.DataGridView(intCounter).Font = New Font(Me.DataGridView(intCounter).Font.FontFamily, CType(sngNewFontSize, Single), FontStyle.Regular)

                            ' Fitting only the displayed cells keeps each grid quick to resize;
                            ' rows and columns off screen keep their old sizes.
                            Me.DataGridView(intCounter).AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
                            Me.DataGridView(intCounter).AutoResizeRows(DataGridViewAutoSizeRowsMode.DisplayedCells)
                        End If
                    Next

                    Me.Cursor = Cursors.Default

                End If

            Else
                ' With 40 or fewer grids the same loop runs without asking.
                Me.Cursor = Cursors.WaitCursor

                For intCounter = 0 To intDataGridViewsHighestIndex

                    sngNewFontSize = CDec(Me.DataGridView(intCounter).Font.Size)
                    sngNewFontSize = CDec(sngNewFontSize) + 1.5
                    sngNewLabelFontSize = CDec(Me.Labels(intCounter).Font.Size)

                    sngNewLabelFontSize = CDec(sngNewLabelFontSize) + 1.5

                    If sngNewLabelFontSize > 1 Then
                        Me.Labels(intCounter).Font = New Font(Me.Labels(intCounter).Font.FontFamily, CType(sngNewLabelFontSize, Single), FontStyle.Bold)
                    End If

                    If sngNewFontSize < 100 Then
                        Me.DataGridView(intCounter).Font = New Font(Me.DataGridView(intCounter).Font.FontFamily, CType(sngNewFontSize, Single), FontStyle.Regular)

                        Me.DataGridView(intCounter).AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
                        Me.DataGridView(intCounter).AutoResizeRows(DataGridViewAutoSizeRowsMode.DisplayedCells)
                    End If
                Next

                Me.Cursor = Cursors.Default

            End If

        Catch ex As Exception
            ' The loop can stop part way, so earlier grids stay zoomed and later ones do not; the
            ' cursor is reset here because the normal reset is skipped.
            Me.Cursor = Cursors.Default
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub
    Private Sub btnZoomOut_Click(sender As Object, _
             e As EventArgs) Handles btnZoomOut.Click
        Try
            Dim intCounter As Integer
            Dim intMaxGridForwardImmediate As Integer = 40
            Dim sngNewFontSize As Decimal
            Dim sngNewLabelFontSize As Decimal

            If intDataGridViewsHighestIndex > intMaxGridForwardImmediate Then
                If MsgBox("Zooming " & intDataGridViewsHighestIndex & " grids could take some time.  Would you like to zoom?", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "Continue zoom?") = MsgBoxResult.Yes Then
                    Me.Cursor = Cursors.WaitCursor
                    For intCounter = 0 To intDataGridViewsHighestIndex

                        sngNewFontSize = CDec(Me.DataGridView(intCounter).Font.Size)
                        ' Zooming out takes off 1.5 points per click, the reverse of zooming in.
                        sngNewFontSize = CDec(sngNewFontSize) - 1.5
                        sngNewLabelFontSize = CDec(Me.Labels(intCounter).Font.Size)

                        sngNewLabelFontSize = CDec(sngNewLabelFontSize) - 1.5
                        If sngNewLabelFontSize > 1 Then
                            Me.Labels(intCounter).Font = New Font(Me.Labels(intCounter).Font.FontFamily, CType(sngNewLabelFontSize, Single), FontStyle.Bold)
                        End If

                        ' The floor keeps sizes above 1: a 2.25 point grid would drop to 0.75, so
                        ' it is left unchanged.
                        If sngNewFontSize > 1 Then
                            ' With no style argument the new font is Regular, so grids end up
                            ' Regular after either zoom.
                            Me.DataGridView(intCounter).Font = New Font(Me.DataGridView(intCounter).Font.FontFamily, CType(sngNewFontSize, Single))

                            Me.DataGridView(intCounter).AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
                            Me.DataGridView(intCounter).AutoResizeRows(DataGridViewAutoSizeRowsMode.DisplayedCells)
                        End If
                    Next
                    Me.Cursor = Cursors.Default
                End If
            Else
                ' With 40 or fewer grids zooming out also runs without a prompt.
                Me.Cursor = Cursors.WaitCursor
                For intCounter = 0 To intDataGridViewsHighestIndex

                    sngNewFontSize = CDec(Me.DataGridView(intCounter).Font.Size)
                    sngNewFontSize = CDec(sngNewFontSize) - 1.5
                    sngNewLabelFontSize = CDec(Me.Labels(intCounter).Font.Size)

                    sngNewLabelFontSize = CDec(sngNewLabelFontSize) - 1.5
                    If sngNewLabelFontSize > 1 Then
                        Me.Labels(intCounter).Font = New Font(Me.Labels(intCounter).Font.FontFamily, CType(sngNewLabelFontSize, Single), FontStyle.Bold)
                    End If

                    If sngNewFontSize > 1 Then
                        Me.DataGridView(intCounter).Font = New Font(Me.DataGridView(intCounter).Font.FontFamily, CType(sngNewFontSize, Single))

                        Me.DataGridView(intCounter).AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
                        Me.DataGridView(intCounter).AutoResizeRows(DataGridViewAutoSizeRowsMode.DisplayedCells)

                    End If
                Next
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub
    Private Sub btnSaveToFile_Click(sender As Object, e As EventArgs) Handles btnSaveToFile.Click

        lblStatus.Text = "Status: Exporting..."
        ' Clicking while the timer is already on only resets the status text and leaves the timer
        ' as it is.
        If Not TimerExport.Enabled = True Then
            TimerExport.Enabled = True
        End If
    End Sub
#End Region

End Class
