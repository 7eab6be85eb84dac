''' <summary>
''' Tools > View Database Access Permissions: one row a database of the gstr_DB_* arrays with its
''' flags, read again from the server on load and on Refresh.
''' </summary>
Public Class frmViewPermissions

    Private Sub frmViewPermissions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RefreshForm()
    End Sub

    Private Sub RefreshForm()
        Dim dtPermissions As New DataTable
        Dim i As Integer

        Try
            Me.Cursor = Cursors.WaitCursor
            ' Refills the gstr_DB_* arrays read below; when its query fails they keep their
            ' earlier contents.
            gGetDatabasePermissions()

            ' Rows.Add below fills cells by position, so its arguments must stay in the order of
            ' these headers.
            For Each strColumn As String In New String() {"Database", "Has Access", "Select", "Insert", "Update", "Delete", _
                    "Create Tables", "Alter Any Schema", "Repository", "System Database", "State", "User Access", "Read Only"}
                dtPermissions.Columns.Add(strColumn)
            Next
            ' An empty ID in slot 0 means no database was loaded, so the grid shows the headers
            ' with no rows and the count reads 0.
            If gstr_DB_DatabaseID(0) <> "" Then
                For i = 0 To UBound(gstr_DB_DatabaseID)
                    dtPermissions.Rows.Add(gstr_DB_DatabaseName(i), gstr_DB_HasAccess(i), gstr_DB_CanSelect(i), gstr_DB_CanInsert(i), _
                        gstr_DB_CanUpdate(i), gstr_DB_CanDelete(i), gstr_DB_CreateTables(i), gstr_DB_AlterAnySchemas(i), _
                        gstr_DB_Repository(i), gstr_DB_SystemDatabaseInd(i), gstr_DB_StateDesc(i), gstr_DB_UserAccessDesc(i), gstr_DB_IsReadOnly(i))
                Next
            End If
            grdPermissions.DataSource = dtPermissions
            ' With five databases loaded this reads "Databases: 5", since the count comes from the
            ' table rather than the arrays.
            lblStatus.Text = "Databases: " & dtPermissions.Rows.Count & "   Server: " & gstrSQLServerName

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        Finally
            ' Restores the cursor whether the refresh succeeded or failed.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        RefreshForm()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
