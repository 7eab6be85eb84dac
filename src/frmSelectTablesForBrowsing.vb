''' <summary>
''' Lets the user move database objects between an available grid and a selected grid, then writes
''' the chosen set back into four parallel selection arrays on frmBrowseDatabase. On load it reads
''' those arrays and frmBrowseDatabase's searchable-object arrays, and places each searchable object
''' in one grid or the other only when its type ("View" or "Table") is enabled by the matching
''' checkbox on that form. The add and remove buttons, and the double-clicks that route to them,
''' copy rows across and set a form-level change flag. Each ends with ResizeControls, which lays out
''' the controls again and refreshes the row-count labels. OK rebuilds the arrays from the selected
''' grid plus any previously selected objects hidden by the type filter, while Cancel only closes.
''' Window size and maximized state are shared with other forms through globals that are saved on
''' closing and restored on load.
''' </summary>
Public Class frmSelectTablesForBrowsing

    ''' <summary>
    ''' Set to True by every add or remove button click and not reset within this form; OK copies it
    ''' to frmBrowseDatabase.boolSubsetChanged so that form can tell the subset was touched.
    ''' </summary>
    Dim boolSelectionChanged As Boolean = False

    Private Sub OK_Button_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            Dim lngRowCtr As Integer
            ' The current arrays are captured before they are overwritten, because ReDim below
            ' replaces them with new arrays and the hidden entries must still be copied from the
            ' old ones.
            Dim strOldObjectID() As String = frmBrowseDatabase.strSelectedObjectID
            Dim strOldSchemaName() As String = frmBrowseDatabase.strSelectedSchemaName
            Dim strOldObjectType() As String = frmBrowseDatabase.strSelectedObjectType
            Dim strOldObjectName() As String = frmBrowseDatabase.strSelectedObjectName
            Dim lstHidden As New System.Collections.Generic.List(Of Integer)
            ' A blank first ID is how these arrays mark an empty selection, so in that case no
            ' hidden entries are looked for.
            If strOldObjectID(0) <> "" Then
                For lngRowCtr = 0 To UBound(strOldObjectID) Step 1
                    ' An old entry counts as hidden when its type's checkbox on frmBrowseDatabase
                    ' is cleared. Load put such entries in neither grid, so without this list they
                    ' would be lost on OK. Example: an old selection of 3 tables and 2 views, with
                    ' views unchecked, leaves lstHidden holding the two view indexes.
                    If (strOldObjectType(lngRowCtr) = "View" And frmBrowseDatabase.chkIncludeViews.Checked = False) Or (strOldObjectType(lngRowCtr) = "Table" And frmBrowseDatabase.chkIncludeTables.Checked = False) Then
                        lstHidden.Add(lngRowCtr)
                    End If
                Next lngRowCtr
            End If
            If boolSelectionChanged = True Then
                frmBrowseDatabase.boolSubsetChanged = True
            End If
            ' With no grid rows and nothing hidden, the arrays are reset to a single blank
            ' element, which is the same empty marker that Load checks for.
            If grdSelected.Rows.Count + lstHidden.Count = 0 Then
                ReDim frmBrowseDatabase.strSelectedObjectID(0)
                ReDim frmBrowseDatabase.strSelectedSchemaName(0)
                ReDim frmBrowseDatabase.strSelectedObjectType(0)
                ReDim frmBrowseDatabase.strSelectedObjectName(0)
                frmBrowseDatabase.strSelectedObjectID(0) = ""
                frmBrowseDatabase.strSelectedObjectType(0) = ""
                frmBrowseDatabase.strSelectedSchemaName(0) = ""
                frmBrowseDatabase.strSelectedObjectName(0) = ""
            ElseIf grdSelected.Rows.Count + lstHidden.Count > 0 Then
                ' The arrays are rebuilt from grdSelected, followed by previously selected
                ' objects whose type was filtered out at load, which are in neither grid.
                ReDim frmBrowseDatabase.strSelectedObjectID(grdSelected.Rows.Count + lstHidden.Count - 1)
                ReDim frmBrowseDatabase.strSelectedSchemaName(grdSelected.Rows.Count + lstHidden.Count - 1)
                ReDim frmBrowseDatabase.strSelectedObjectType(grdSelected.Rows.Count + lstHidden.Count - 1)
                ReDim frmBrowseDatabase.strSelectedObjectName(grdSelected.Rows.Count + lstHidden.Count - 1)
                For lngRowCtr = 0 To grdSelected.Rows.Count - 1 Step 1
                    ' Cells are read by position in the column order set up in Load (ID, type,
                    ' schema, name), so reordering those columns would put values into the wrong
                    ' arrays.
                    frmBrowseDatabase.strSelectedObjectID(lngRowCtr) = grdSelected.Rows(lngRowCtr).Cells(0).Value.ToString
                    frmBrowseDatabase.strSelectedObjectType(lngRowCtr) = grdSelected.Rows(lngRowCtr).Cells(1).Value.ToString
                    frmBrowseDatabase.strSelectedSchemaName(lngRowCtr) = grdSelected.Rows(lngRowCtr).Cells(2).Value.ToString
                    frmBrowseDatabase.strSelectedObjectName(lngRowCtr) = grdSelected.Rows(lngRowCtr).Cells(3).Value.ToString
                Next lngRowCtr
                For lngRowCtr = 0 To lstHidden.Count - 1 Step 1
                    ' lstHidden holds indexes into the captured old arrays, so the four values of
                    ' each hidden entry stay together at one new position after the grid rows.
                    frmBrowseDatabase.strSelectedObjectID(grdSelected.Rows.Count + lngRowCtr) = strOldObjectID(lstHidden(lngRowCtr))
                    frmBrowseDatabase.strSelectedObjectType(grdSelected.Rows.Count + lngRowCtr) = strOldObjectType(lstHidden(lngRowCtr))
                    frmBrowseDatabase.strSelectedSchemaName(grdSelected.Rows.Count + lngRowCtr) = strOldSchemaName(lstHidden(lngRowCtr))
                    frmBrowseDatabase.strSelectedObjectName(grdSelected.Rows.Count + lngRowCtr) = strOldObjectName(lstHidden(lngRowCtr))
                Next lngRowCtr
            End If
        Catch ex As Exception
            ' Errors are reported and logged but not rethrown. If one occurs partway through, the
            ' arrays may already have been resized and only partly filled.
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Name, "")
        End Try
    End Sub

    Private Sub frmSelectTablesForBrowsing_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only the Maximized and Normal states are saved, so closing while minimized leaves the
        ' globals unchanged. Width and height are stored only from the Normal state, so a
        ' maximized size never becomes the remembered size.
        If Me.WindowState = FormWindowState.Maximized Then
            gboolPreviousWindowMaximized = True
        ElseIf Me.WindowState = FormWindowState.Normal Then
            gboolPreviousWindowMaximized = False
            glngPreviousWindowHeight = Me.Height
            glngPreviousWindowWidth = Me.Width
        End If
    End Sub

    Private Sub frmSelectTablesForBrowsing_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If gboolPreviousWindowMaximized = True Then
                Me.WindowState = FormWindowState.Maximized
            Else
                ' A stored size of zero or less is ignored and the designer size is kept.
                If glngPreviousWindowWidth > 0 Then Me.Width = glngPreviousWindowWidth
                If glngPreviousWindowHeight > 0 Then Me.Height = glngPreviousWindowHeight
            End If

            With grdSelected
                .ColumnCount = 4
                .Columns(0).Name = "ObjectID"
                .Columns(1).Name = "Type"
                .Columns(2).Name = "Schema (Owner)"
                .Columns(3).Name = "Table Name"
                .Sort(.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
                .Columns(0).Width = 5
                ' The ID column is hidden but still carries the key that Load matches on and OK
                ' writes back.
                .Columns(0).Visible = False
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .MultiSelect = True
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .ReadOnly = True
            End With

            With grdAvailable
                .ColumnCount = 4
                .Columns(0).Name = "ObjectID"
                .Columns(1).Name = "Type"
                .Columns(2).Name = "Schema (Owner)"
                .Columns(3).Name = "Table Name"
                .Sort(.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
                .Columns(0).Width = 5
                .Columns(0).Visible = False
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .MultiSelect = True
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .ReadOnly = True
            End With

            grdSelected.Rows.Clear()
            grdAvailable.Rows.Clear()

            Dim boolSelectionFound As Boolean

            ' Each searchable object lands in at most one grid. It goes to the selected grid if
            ' its ID is in the current selection, otherwise to the available grid, and to neither
            ' grid if its type's checkbox is cleared or its type is neither "View" nor "Table".
            ' Selected IDs that are not among the searchable objects are not shown.
            For lngRowCtr As Integer = 0 To UBound(frmBrowseDatabase.strSearchableObjectID) Step 1
                boolSelectionFound = False
                If frmBrowseDatabase.strSelectedObjectID(0) = "" Then
                    ' No need to do anything
                Else
                    For lngRowCtr2 As Integer = 0 To UBound(frmBrowseDatabase.strSelectedObjectID) Step 1
                        If frmBrowseDatabase.strSelectedObjectID(lngRowCtr2) = frmBrowseDatabase.strSearchableObjectID(lngRowCtr) Then
                            boolSelectionFound = True
                            If frmBrowseDatabase.strSelectedObjectType(lngRowCtr2) = "View" And frmBrowseDatabase.chkIncludeViews.Checked = True Then
                                ' The row is built from the selected arrays rather than the
                                ' searchable ones, so the selected entry's own stored schema and
                                ' name are displayed.
                                grdSelected.Rows.Add(frmBrowseDatabase.strSelectedObjectID(lngRowCtr2), frmBrowseDatabase.strSelectedObjectType(lngRowCtr2), frmBrowseDatabase.strSelectedSchemaName(lngRowCtr2), frmBrowseDatabase.strSelectedObjectName(lngRowCtr2))
                            End If
                            If frmBrowseDatabase.strSelectedObjectType(lngRowCtr2) = "Table" And frmBrowseDatabase.chkIncludeTables.Checked = True Then
                                grdSelected.Rows.Add(frmBrowseDatabase.strSelectedObjectID(lngRowCtr2), frmBrowseDatabase.strSelectedObjectType(lngRowCtr2), frmBrowseDatabase.strSelectedSchemaName(lngRowCtr2), frmBrowseDatabase.strSelectedObjectName(lngRowCtr2))
                            End If
                            ' Only the first matching selected entry is used, so duplicate IDs in
                            ' the selection still produce a single row.
                            Exit For
                        End If
                    Next lngRowCtr2
                End If
                If boolSelectionFound = False Then
                    If frmBrowseDatabase.strSearchableObjectType(lngRowCtr) = "View" And frmBrowseDatabase.chkIncludeViews.Checked = True Then
                        grdAvailable.Rows.Add(frmBrowseDatabase.strSearchableObjectID(lngRowCtr), frmBrowseDatabase.strSearchableObjectType(lngRowCtr), frmBrowseDatabase.strSearchableSchemaName(lngRowCtr), frmBrowseDatabase.strSearchableObjectName(lngRowCtr))
                    End If
                    If frmBrowseDatabase.strSearchableObjectType(lngRowCtr) = "Table" And frmBrowseDatabase.chkIncludeTables.Checked = True Then
                        grdAvailable.Rows.Add(frmBrowseDatabase.strSearchableObjectID(lngRowCtr), frmBrowseDatabase.strSearchableObjectType(lngRowCtr), frmBrowseDatabase.strSearchableSchemaName(lngRowCtr), frmBrowseDatabase.strSearchableObjectName(lngRowCtr))
                    End If
                End If
            Next lngRowCtr
            ' Run after filling so that the count labels show the loaded row counts.
            ResizeControls()
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Name, "")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnAddSingle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddSingle.Click
        Try
            Dim lngRowCtr As Integer
            Dim rowElement As DataGridViewRow
            If grdAvailable.SelectedRows.Count > 0 Then
                ' Every selected row is copied, by its position in SelectedRows, before any row is
                ' removed in the second pass.
                For lngRowCtr = 0 To grdAvailable.SelectedRows.Count - 1 Step 1
                    With grdSelected.Rows
                        .Add(grdAvailable.SelectedRows(lngRowCtr).Cells(0).Value, grdAvailable.SelectedRows(lngRowCtr).Cells(1).Value, grdAvailable.SelectedRows(lngRowCtr).Cells(2).Value, grdAvailable.SelectedRows(lngRowCtr).Cells(3).Value)
                    End With
                Next lngRowCtr
                For Each rowElement In grdAvailable.SelectedRows
                    grdAvailable.Rows.Remove(rowElement)
                Next
            End If
            ' Set even when no row was selected, so a click with nothing chosen still marks the
            ' subset as changed for OK.
            boolSelectionChanged = True
            ResizeControls()
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Name, "")
        End Try
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Try
            Dim lngRowCtr As Integer
            Dim rowElement As DataGridViewRow
            If grdSelected.SelectedRows.Count > 0 Then
                For lngRowCtr = 0 To grdSelected.SelectedRows.Count - 1 Step 1
                    With grdAvailable.Rows
                        .Add(grdSelected.SelectedRows(lngRowCtr).Cells(0).Value, grdSelected.SelectedRows(lngRowCtr).Cells(1).Value, grdSelected.SelectedRows(lngRowCtr).Cells(2).Value, grdSelected.SelectedRows(lngRowCtr).Cells(3).Value)
                    End With
                Next lngRowCtr
                For Each rowElement In grdSelected.SelectedRows
                    grdSelected.Rows.Remove(rowElement)
                Next
            End If
            boolSelectionChanged = True
            ResizeControls()
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Name, "")
        End Try
    End Sub

    Private Sub btnAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAll.Click
        Try
            Dim lngRowCtr As Integer
            ' Every row is copied first, and the source grid is then emptied in one Clear call
            ' instead of row by row.
            For lngRowCtr = 0 To grdAvailable.Rows.Count - 1 Step 1
                With grdSelected.Rows
                    .Add(grdAvailable.Rows(lngRowCtr).Cells(0).Value, grdAvailable.Rows(lngRowCtr).Cells(1).Value, grdAvailable.Rows(lngRowCtr).Cells(2).Value, grdAvailable.Rows(lngRowCtr).Cells(3).Value)
                End With
            Next lngRowCtr
            grdAvailable.Rows.Clear()
            boolSelectionChanged = True
            ResizeControls()
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Name, "")
        End Try
    End Sub

    Private Sub btnRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click
        Try
            Dim lngRowCtr As Integer
            For lngRowCtr = 0 To grdSelected.Rows.Count - 1 Step 1
                With grdAvailable.Rows
                    .Add(grdSelected.Rows(lngRowCtr).Cells(0).Value, grdSelected.Rows(lngRowCtr).Cells(1).Value, grdSelected.Rows(lngRowCtr).Cells(2).Value, grdSelected.Rows(lngRowCtr).Cells(3).Value)
                End With
            Next lngRowCtr
            grdSelected.Rows.Clear()
            boolSelectionChanged = True
            ResizeControls()
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Name, "")
        End Try
    End Sub

    Private Sub grdSelected_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdSelected.DoubleClick
        ' Double-clicking runs the same path as the button, including the change flag and the
        ' relayout.
        btnRemove.PerformClick()
    End Sub

    Private Sub grdAvailable_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdAvailable.DoubleClick
        btnAddSingle.PerformClick()
    End Sub

    Private Sub ResizeControls()
        Try
            ' The guard requires a width above 130. Each grid gets half of the width minus 185; a
            ' width of 785 gives 300 per grid. CInt rounds halves to even, so a width of 786 gives
            ' 300.5, which also becomes 300.
            If Me.Width - 30 > 100 Then
                grdAvailable.Width = CInt((Me.Width - 125 - 60) / 2)
                grdSelected.Width = CInt((Me.Width - 125 - 60) / 2)

                ' The buttons stack 10 pixels apart in one column, 20 pixels right of
                ' grdAvailable, and grdSelected starts 20 pixels right of that column. The whole
                ' layout therefore hangs off grdAvailable.Left, which is never moved here.
                btnAddSingle.Left = grdAvailable.Left + grdAvailable.Width + 20
                btnAddAll.Left = btnAddSingle.Left
                btnRemove.Left = btnAddSingle.Left
                btnRemoveAll.Left = btnAddSingle.Left

                btnAddSingle.Top = grdAvailable.Top
                btnAddAll.Top = btnAddSingle.Top + btnAddSingle.Height + 10
                btnRemove.Top = btnAddAll.Top + btnAddAll.Height + 10
                btnRemoveAll.Top = btnRemove.Top + btnRemove.Height + 10

                grdSelected.Left = btnAddSingle.Left + btnAddSingle.Width + 20

                ' AutoSize is turned on so the count label's width follows its new text before the
                ' caption label is placed directly after it.
                lblAvailableCount.AutoSize = True
                lblAvailableCount.Text = CStr(grdAvailable.Rows.Count)
                lblAvailableCount.Left = grdAvailable.Left
                lblAvailable.Left = lblAvailableCount.Left + lblAvailableCount.Width

                lblSelectedCount.AutoSize = True
                lblSelectedCount.Text = CStr(grdSelected.Rows.Count)
                lblSelectedCount.Left = grdSelected.Left
                lblSelected.Left = lblSelectedCount.Left + lblSelectedCount.Width

                grdAvailable.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
                grdSelected.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
            End If
            ' A height above 130 gives both grids the form height minus 150; for a height of 600
            ' that is 450.
            If Me.Height - 30 > 100 Then
                grdAvailable.Height = Me.Height - 150
                grdSelected.Height = grdAvailable.Height
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Name, "")
        End Try
    End Sub

    Private Sub frmSelectTablesForBrowsing_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' Keeps the layout in step with manual resizing and with the size or maximized state
        ' applied in Load.
        ResizeControls()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Closes without touching the frmBrowseDatabase arrays or boolSubsetChanged, so every move
        ' made in this form is discarded.
        Me.Close()
    End Sub
End Class
