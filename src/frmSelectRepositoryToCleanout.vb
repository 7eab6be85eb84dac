''' <summary>
''' Lets the user move database names between an available list and a selected list, then unmark
''' each selected database as a search repository by running a resource SQL script for each one.
''' Load restores the saved window size from shared globals and calls RefreshForm, which clears the
''' status and has LoadFormData fill the available list from the global database arrays. Every move
''' handler ends in ResizeControls, which lays out the lists and buttons and refreshes the count
''' labels. The unmark click acts only after a move since the last load, and afterwards re-reads
''' permissions and reloads both lists. FormClosing writes the window size back to the globals for
''' the next opening.
''' </summary>
Public Class frmSelectRepositoryToCleanout
    ''' <summary>
    ''' Holds the last SQL text built here; the error handlers pass it to gLogError so the failing
    ''' script is logged.
    ''' </summary>
    Private QueryString As String

    Private DataReader As System.Data.SqlClient.SqlDataReader

    Dim gboolError As Integer

    ''' <summary>
    ''' Set by every move between the lists and cleared by LoadFormData; btnRemoveRepository_Click
    ''' does nothing while it is False.
    ''' </summary>
    Private lboolSomethingOnFormChanged As Boolean
    Private boolSuppressCheckBoxEvent As Boolean

    Private boolSelectedSystemDatabases As Boolean


    ''' <summary>
    ''' Only a normal-state close stores height and width. A maximized close stores just the flag,
    ''' and a minimized close stores nothing, so the last normal size is kept for later.
    ''' </summary>
    Private Sub frmSelectRepositoryToCleanout_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Save size of the window here for next time
        If Me.WindowState = FormWindowState.Maximized Then
            gboolPreviousWindowMaximized = True
        ElseIf Me.WindowState = FormWindowState.Normal Then
            gboolPreviousWindowMaximized = False
            glngPreviousWindowHeight = Me.Height
            glngPreviousWindowWidth = Me.Width
        End If
    End Sub

    Private Sub frmSelectRepositoryToCleanout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            Me.Cursor = Cursors.WaitCursor

            If gboolPreviousWindowMaximized = True Then
                Me.WindowState = FormWindowState.Maximized
            Else
                ' A stored size of zero means nothing was saved yet, so the designer size is left
                ' in place.
                If glngPreviousWindowWidth > 0 Then Me.Width = glngPreviousWindowWidth
                If glngPreviousWindowHeight > 0 Then Me.Height = glngPreviousWindowHeight
            End If

            Call RefreshForm()

        Catch Ex As Exception
            ' Err.Description is the Visual Basic error object's text for the exception just
            ' caught.
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)

        Finally
            Me.Cursor = Cursors.Default

        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds both lists from scratch, so any pending selection is discarded. It also resets the
    ''' change flag, so a fresh load cannot trigger an unmark.
    ''' </summary>
    Private Sub LoadFormData()

        Dim lintRepositoryCtr As Integer

        lboolSomethingOnFormChanged = False

        lstSelected.Items.Clear()
        lstAvailable.Items.Clear()

        ' The gstr_DB_Repository and gstr_DB_DatabaseName arrays are indexed in parallel with
        ' gstr_DB_DatabaseID. Each must reach at least its upper bound.
        For lintRepositoryCtr = 0 To UBound(gstr_DB_DatabaseID)
            ' Only databases whose repository flag is the string "1" are offered.
            If gstr_DB_Repository(lintRepositoryCtr) = "1" Then
                lstAvailable.Items.Add(gstr_DB_DatabaseName(lintRepositoryCtr))
            End If
        Next

        If lstAvailable.Items.Count > 0 Then
            ' Preselects the first entry so the Add button or a double-click acts without a click
            ' first.
            lstAvailable.SelectedIndex = 0
        End If
        Me.lblAvailableCount.Text = lstAvailable.Items.Count
        Me.lblSelectedCount.Text = lstSelected.Items.Count
        If Me.lstSelected.Items.Count > 0 Then
            Me.btnRemoveRepository.Enabled = True
        Else
            Me.btnRemoveRepository.Enabled = False

        End If
        Call ResizeControls()
    End Sub

    Private Sub btnAddSingle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddSingle.Click

        Dim lintCtr As Integer

        ' With nothing selected the click does nothing at all, and the change flag stays as it
        ' was.
        If lstAvailable.SelectedItems.Count > 0 Then
            ' Loop through the number of items in the source list
            For lintCtr = 0 To lstAvailable.SelectedItems.Count - 1
                ' Add the currently selected item in the list box 
                ' to the end of the destination list box
                lstSelected.Items.Add(lstAvailable.SelectedItems.Item(lintCtr).ToString())
                lboolSomethingOnFormChanged = True
            Next

            ' Remove any selected items from the source list box
            ' Another interesting way to loop through the number of items
            ' in the source list box allowing for the fact that items can be
            ' removed from the source list box
            Do Until lstAvailable.SelectedItems.Count = 0
                lstAvailable.Items.Remove(lstAvailable.SelectedItems.Item(0).ToString())
            Loop

            Me.lblAvailableCount.Text = lstAvailable.Items.Count
            Me.lblSelectedCount.Text = lstSelected.Items.Count

            If Me.lstSelected.Items.Count > 0 Then
                Me.btnRemoveRepository.Enabled = True
            Else
                Me.btnRemoveRepository.Enabled = False

            End If

            Call ResizeControls()
        End If

    End Sub

    ''' <summary>
    ''' The count labels are not updated here directly; ResizeControls at the end rewrites them.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim lintCtr As Integer

        If lstSelected.SelectedItems.Count > 0 Then
            ' Loop through the number of items in the source list
            For lintCtr = 0 To lstSelected.SelectedItems.Count - 1
                ' Add the currently selected item in the list box 
                ' to the end of the destination list box
                lstAvailable.Items.Add(lstSelected.SelectedItems.Item(lintCtr).ToString())
                lboolSomethingOnFormChanged = True
            Next

            ' Remove any selected items from the source list box
            ' Another interesting way to loop through the number of items
            ' in the source list box allowing for the fact that items can be
            ' removed from the source list box
            Do Until lstSelected.SelectedItems.Count = 0
                lstSelected.Items.Remove(lstSelected.SelectedItems.Item(0).ToString())
            Loop
            If Me.lstSelected.Items.Count > 0 Then
                Me.btnRemoveRepository.Enabled = True
            Else
                Me.btnRemoveRepository.Enabled = False

            End If
            Call ResizeControls()
        End If

    End Sub

    ''' <summary>
    ''' Moves every available item whether selected or not. The change flag is set inside the loop,
    ''' so it is raised only if at least one item existed.
    ''' </summary>
    Private Sub btnAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAll.Click
        Dim lintCtr As Integer

        For lintCtr = 0 To lstAvailable.Items.Count - 1
            ' Add the currently selected item in the list box 
            ' to the end of the destination list box
            lstSelected.Items.Add(lstAvailable.Items.Item(lintCtr).ToString())
            lboolSomethingOnFormChanged = True
        Next
        Do Until lstAvailable.Items.Count = 0
            lstAvailable.Items.Remove(lstAvailable.Items.Item(0).ToString())
        Loop
        If Me.lstSelected.Items.Count > 0 Then
            Me.btnRemoveRepository.Enabled = True
        Else
            Me.btnRemoveRepository.Enabled = False

        End If
        Call ResizeControls()
    End Sub

    ''' <summary>
    ''' Mirror of btnAddAll_Click, returning every selected item to the available list.
    ''' </summary>
    Private Sub btnRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click
        Dim lintCtr As Integer

        For lintCtr = 0 To lstSelected.Items.Count - 1
            ' Add the currently selected item in the list box 
            ' to the end of the destination list box
            lstAvailable.Items.Add(lstSelected.Items.Item(lintCtr).ToString())
            lboolSomethingOnFormChanged = True
        Next

        Do Until lstSelected.Items.Count = 0
            lstSelected.Items.Remove(lstSelected.Items.Item(0).ToString())
        Loop
        If Me.lstSelected.Items.Count > 0 Then
            Me.btnRemoveRepository.Enabled = True
        Else
            Me.btnRemoveRepository.Enabled = False

        End If
        Call ResizeControls()
    End Sub

    ''' <summary>
    ''' Double-click reuses the button handler through PerformClick, so it follows the same rules
    ''' about selection.
    ''' </summary>
    Private Sub lstAvailable_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstAvailable.DoubleClick

        btnAddSingle.PerformClick()

    End Sub

    Private Sub lstSelected_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSelected.DoubleClick

        btnRemove.PerformClick()

    End Sub

    Private Sub btnViewSizeOfDatabases_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnViewSizeOfDatabases.Click

        Call frmDatabaseProperties.ShowDialog()

    End Sub

    ''' <summary>
    ''' Places the available list, a column of buttons, and then the selected list, left to right.
    ''' Both lists get the same width. Example: a form width of 800 gives (800 - 180) / 2 = 310 for
    ''' each list, and the buttons sit 10 pixels right of the available list.
    ''' </summary>
    Private Sub ResizeControls()

        Me.lblAvailableCount.Text = lstAvailable.Items.Count
        Me.lblSelectedCount.Text = lstSelected.Items.Count
        'Set the width of the two controls
        If Me.Width - 30 > 100 Then
            ' The division yields a Double that is converted to Integer on assignment. A width of
            ' 801 gives 310.5, which rounds to the even value 310.
            lstAvailable.Width = ((Me.Width - 120 - 60) / 2)
            lstSelected.Width = ((Me.Width - 120 - 60) / 2)

            btnAddSingle.Left = lstAvailable.Left + lstAvailable.Width + 10
            btnAddAll.Left = btnAddSingle.Left
            btnRemove.Left = btnAddSingle.Left
            btnRemoveAll.Left = btnAddSingle.Left

            btnAddSingle.Top = lstAvailable.Top
            btnAddAll.Top = btnAddSingle.Top + btnAddSingle.Height + 10
            btnRemove.Top = btnAddAll.Top + btnAddAll.Height + 10
            btnRemoveAll.Top = btnRemove.Top + btnRemove.Height + 10
            btnViewSizeOfDatabases.Top = btnRemoveAll.Top + btnRemoveAll.Height + 30
            btnViewSizeOfDatabases.Left = btnAddSingle.Left

            ' The selected list's position depends on btnViewSizeOfDatabases.Width, so widening
            ' that button pushes the right list over.
            lstSelected.Left = btnViewSizeOfDatabases.Left + btnViewSizeOfDatabases.Width + 10
            ' AutoSize makes the count label's width follow its digits, so the caption label
            ' placed right after it never overlaps the number.
            lblAvailableCount.AutoSize = True
            lblAvailableCount.Text = lstAvailable.Items.Count
            lblAvailableCount.Left = lstAvailable.Left
            lblAvailable.Left = lblAvailableCount.Left + lblAvailableCount.Width

            lblSelectedCount.AutoSize = True
            lblSelectedCount.Text = lstSelected.Items.Count
            lblSelectedCount.Left = lstSelected.Left
            lblSelected.Left = lblSelectedCount.Left + lblSelectedCount.Width


        End If

        ' Heights follow the form once it is taller than 130. A height of 600 gives both lists
        ' 450.
        If Me.Height - 30 > 100 Then
            lstAvailable.Height = (Me.Height - 150)
            lstSelected.Height = lstAvailable.Height

        End If

    End Sub

    Private Sub frmSelectRepositoryToCleanout_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        Call ResizeControls()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()

    End Sub
    ''' <summary>
    ''' Clears the status text and then reloads the lists. Load, Refresh and a successful unmark all
    ''' use it.
    ''' </summary>
    Private Sub RefreshForm()
        lblStatus.Text = ""

        Call LoadFormData()

    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ' This local is always 0 when tested, so gGetDatabasePermissions runs on every click.
        Dim lbooldidthis As Integer
        Try

            lblStatus.Text = "Refreshing permissions"
            ' DoEvents lets the status label repaint before the long permissions call blocks the
            ' interface.
            Application.DoEvents()
            Me.Cursor = Cursors.WaitCursor

            If lbooldidthis = 0 Then
                lbooldidthis = gGetDatabasePermissions()
            End If
            Call RefreshForm()

        Catch Ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")

        Finally
            Me.Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' Runs the removal script once per name in the selected list. It sets the global change flag
    ''' first, even if the user later declines.
    ''' </summary>
    Private Sub btnRemoveRepository_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveRepository.Click
        Dim lintCtr As Integer
        Dim lboolResult As Boolean

        Try

            If lboolSomethingOnFormChanged = True Then
                gboolSomethingOnFormChanged = True

                lblStatus.Text = "Unmarking the selected databases as search repositories."
                Application.DoEvents()

                Me.Cursor = Cursors.WaitCursor

                If Me.lstSelected.Items.Count > 0 Then
                    ' DefaultButton2 makes No the default answer. Declining leaves the lists and
                    ' the change flag untouched, and Finally restores the cursor.
                    If MsgBox("Unmark the selected databases as search repositories?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question, "Unmark databases as repositories") = MsgBoxResult.Yes Then
                        For lintCtr = 0 To Me.lstSelected.Items.Count - 1
                            lblStatus.Text = "Unmarking database: " & Me.lstSelected.Items.Item(lintCtr).ToString
                            Application.DoEvents()

                            ' The name is quoted as an N'...' literal with single quotes doubled.
                            ' A name like O'Neil becomes N'O''Neil' in the script.
                            QueryString = Replace(My.Resources.RemoveRepositoryObjects, "<<DATABASENAME>>", "N'" & Replace(lstSelected.Items.Item(lintCtr).ToString, "'", "''") & "'")

                            ' If any database's query throws, the loop stops there and the
                            ' remaining names are skipped. No success message appears, and
                            ' QueryString still holds that database's script for the log.
                            DataReader = gExecuteQueryAndReturnDataReader(1, QueryString, gconnMaster, False, 60)
                            ' The reader is closed before the next database's query runs.
                            If DataReader.IsClosed = False Then DataReader.Close()
                        Next
                        MsgBox("Successfully unmarked databases", MsgBoxStyle.Information, "Successfully Unmarked")

                        lblStatus.Text = "Refreshing permissions"
                        Application.DoEvents()

                        ' Permissions are re-read before RefreshForm rebuilds the lists from the
                        ' global arrays. The available list is then drawn from the state read
                        ' after the scripts ran.
                        lboolResult = gGetDatabasePermissions()
                        Call Me.RefreshForm()
                        lblStatus.Text = "Done."
                        Application.DoEvents()
                    End If
                End If

            End If

        Catch Ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)

        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

End Class
