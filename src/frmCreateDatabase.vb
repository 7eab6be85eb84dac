''' <summary>
''' Dialog that collects a name, data and log directories and sizes for a new SQL Server database,
''' then creates it from a resource query template. On load it fills in default file locations and a
''' free-space list by running the ServerProperties template against gconnMaster. The OK click
''' checks its inputs in order and calls CreateNewDb, which substitutes escaped values into the
''' CreateDatabase template, runs it and then runs the two permission lookups; the form closes only
''' once CreateNewDb reports no error. A refused entry sets boolDonotClose, and FormClosing uses
''' that flag to cancel one close. Every error handler logs the form name together with QueryString,
''' so the log shows the last query built.
''' </summary>
Public Class frmCreateDatabase
    ''' <summary>
    ''' Set when an entry is refused and cleared at each OK click; FormClosing cancels the next
    ''' close while this is set and then clears it, so each set blocks exactly one close.
    ''' </summary>
    Dim boolDonotClose As Boolean
    ''' <summary>
    ''' Assigned before each query is run, so when an error handler logs it, it holds the query that
    ''' was in progress or the last one built.
    ''' </summary>
    Dim QueryString As String '//store query last executed

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            ' Cleared first so that a refusal from an earlier click cannot cancel the close that a
            ' successful click requests.
            Me.boolDonotClose = False

            If txtNewDBName.Text = "" Then
                txtNewDBName.Focus()
                MsgBox("Please correct the database name and try again, or contact your database administrator for assistance", vbInformation, "Invalid Entry")
                Me.boolDonotClose = True
                Exit Sub
            End If

            'Check if database name begins with number
            If Len(txtNewDBName.Text) > 0 Then
                Dim intAscii As Integer
                ' Only the first character is tested; for example, for "1Repo" Asc returns 49,
                ' which lies in the ASCII range 48 to 57 for the digits 0 to 9, so the name is
                ' refused.
                intAscii = Asc(Mid(txtNewDBName.Text, 1, 1))
                If intAscii >= 48 And intAscii <= 57 Then
                    MsgBox("The database name cannot begin with number.", vbInformation, _
                           "Invalid database name")
                    Me.boolDonotClose = True
                    Exit Sub
                End If
            End If

            If txtNewDBDataFile.Text = "" Then
                txtNewDBDataFile.Focus()
                Me.boolDonotClose = True
                MsgBox("Please correct the database file directory and try again, or contact your database administrator for assistance", vbInformation, "Invalid Entry")
                Exit Sub
            End If

            If txtNewDbLogFile.Text = "" Then
                txtNewDbLogFile.Focus()
                Me.boolDonotClose = True
                MsgBox("Please correct the database log directory and try again, or contact your database administrator for assistance", vbInformation, "Invalid Entry")
                Exit Sub
            End If

            'Create new Repository database
            If CreateNewDb() = True Then
                txtNewDBName.Focus()
                Exit Sub
            End If

            Dim boolUserHasAccess As Boolean
            boolUserHasAccess = gGetCreateDatabaseOK()
            boolUserHasAccess = gGetDatabasePermissions()
            ' Reached only after CreateNewDb succeeded, and boolDonotClose is False at this point,
            ' so FormClosing lets this close through whatever the two calls above returned.
            Me.Close()

        Catch ex As Exception
            ' Inside a Catch block Err still carries the exception's message, and the form name
            ' and last query are logged with it.
            MsgBox("Unexpected Error - " + Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Setting DialogResult to Cancel lets the caller tell a cancel apart from a completed
        ' creation.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmCreateDatabase_FormClosing(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.FormClosingEventArgs) _
        Handles Me.FormClosing

        If Me.boolDonotClose = True Then
            Me.boolDonotClose = False
            e.Cancel = True
        End If

    End Sub

    Private Sub frmCreateDatabase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'Assign tooltip text
            Me.ToolTip1.IsBalloon = False
            Me.ToolTip1.UseFading = True
            Me.ToolTip1.SetToolTip(Me.txtNewDBDataFile, _
                "The directory should have write permission. The filename is provided automatically so please do not include the filename here.")
            Me.ToolTip1.SetToolTip(Me.txtNewDbLogFile, _
                "The directory should have write permission.  The filename is provided automatically so please do not include the filename here.")
            Me.ToolTip1.SetToolTip(Me.txtNewDBName, _
                "The database name should not begin with a number")
            Me.ToolTip1.SetToolTip(Me.numNewDbDataSize, _
                "Check for available disk space")
            Me.ToolTip1.SetToolTip(Me.numNewDbLogSize, _
                "Check for available disk space")

            'Enable the new database group on form load
            Me.grpNewDb.Enabled = True

            'Set the closing option to false
            Me.boolDonotClose = False

            Dim objDR As System.Data.SqlClient.SqlDataReader

            'Start wait cursor
            Me.Cursor = Cursors.WaitCursor

            'Retrieve default file and log locations on SQL Server
            QueryString = Replace(My.Resources.ServerProperties, "<<QUERYTYPE>>", "N'DatabaseFileLocation'")
            ' Each row supplies the data directory in column 0 and the log directory in column 1;
            ' if several rows come back, the last row's values stay in the text boxes.
            objDR = gExecuteQueryAndReturnDataReader(1, QueryString, gconnMaster, False, 60)
            If objDR.HasRows = True Then
                'Has data
                Do While objDR.Read = True
                    Me.txtNewDBDataFile.Text = objDR(0).ToString
                    Me.txtNewDbLogFile.Text = objDR(1).ToString
                Loop
            End If
            ' The reader is closed before objDR is reassigned to the second query.
            If objDR.IsClosed = False Then objDR.Close()

            'Set default data and log file sizes
            Me.numNewDbDataSize.Text = 50
            Me.numNewDbLogSize.Text = 10

            'Retrieve free disk space on SQL Server
            Me.lstFreeDiskSpace.Items.Clear()
            QueryString = Replace(My.Resources.ServerProperties, "<<QUERYTYPE>>", "N'FreeDriveSpace'")
            objDR = gExecuteQueryAndReturnDataReader(1, QueryString, gconnMaster, False, 60)
            If objDR.HasRows = True Then
                'Has data
                Do While objDR.Read = True
                    ' Column 0 is shown as the drive and column 1 as the free gigabytes, each
                    ' converted with CStr.
                    Me.lstFreeDiskSpace.Items.Add("Drive " + CStr(objDR(0)) + " on SQL Server " + _
                        gstrSQLServerName + " has " + CStr(objDR(1)) + " GB free.")
                Loop
                Me.lstFreeDiskSpace.Visible = True
                Me.lblFreeDiskSpace.Visible = True
            Else
                ' When the query returns no rows, the list and its label are hidden rather than
                ' shown empty.
                Me.lstFreeDiskSpace.Visible = False
                Me.lblFreeDiskSpace.Visible = False
            End If
            If objDR.IsClosed = False Then objDR.Close()

        Catch ex As Exception
            MsgBox("Unexpected Error - " + Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        Finally
            'Set cursor to return to defaut state
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Builds the create statement from the form's fields and returns True if any stage fails, so
    ''' the caller keeps the dialog open.
    ''' </summary>
    Private Function CreateNewDb() As Boolean
        'Create new Repository database
        'Returns true if error occurred, false otherwise

        Dim boolError As Boolean
        boolError = False

        Try
            'Start wait cursor
            Me.Cursor = Cursors.WaitCursor

            ' This is only a notice and does not stop creation; for example, 250 and 60 sum to
            ' 310, which shows it before the query runs.
            If Me.numNewDbDataSize.Value + Me.numNewDbLogSize.Value > 300 Then
                MsgBox("Depending on the specified size, creating a new database may take some time.", _
                                  MsgBoxStyle.Information, "Creating Repository Database")
            End If

            ' Text values are wrapped as N'…' literals with embedded single quotes doubled, so a
            ' name such as O'Brien becomes N'O''Brien'; the two sizes are substituted without
            ' quotes.
            QueryString = Replace(My.Resources.CreateDatabase, "<<DATABASENAME>>", _
                                       "N'" + Replace(txtNewDBName.Text, "'", "''") + "'")
            QueryString = Replace(QueryString, "<<DATAFILEPATH>>", _
                                       "N'" + Replace(txtNewDBDataFile.Text, "'", "''") + "'")
            QueryString = Replace(QueryString, "<<DATAFILESIZE>>", _
                                       Replace(Me.numNewDbDataSize.Text, "'", "''"))
            QueryString = Replace(QueryString, "<<LOGFILEPATH>>", _
                                       "N'" + Replace(txtNewDbLogFile.Text, "'", "''") + "'")
            QueryString = Replace(QueryString, "<<LOGFILESIZE>>", _
                                       Replace(Me.numNewDbLogSize.Text, "'", "''"))
            ' The return value is treated as an error flag, the same as every other stage in this
            ' function.
            boolError = gExecuteQueryAndReturnNothing(1, QueryString, 60)

            ' Each following stage runs only when every earlier stage reported no error, so the
            ' first failure stops the chain.
            If boolError = False Then
                'Get user's access
                boolError = gGetCreateDatabaseOK()
            End If

            'Check user permission
            If boolError = False Then
                boolError = gGetDatabasePermissions()
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " + Err.Description, _
                   MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
            ' An exception counts as a failure, so the OK handler keeps the dialog open.
            boolError = True
        Finally
            ' The cursor is reset in Finally so that it is restored on the error path as well.
            Me.Cursor = Cursors.Default
        End Try

        Return boolError
    End Function

    Private Sub btnHelp_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles btnHelp.Click
        ' The text is fixed and repeats the rules that OK_Button_Click enforces: no leading digit
        ' in the name, and enough free disk space.
        MsgBox("Your access level allowed you to create a new database." + ControlChars.CrLf + _
               ControlChars.CrLf + _
               "Your results can be saved in this database." + ControlChars.CrLf + _
               ControlChars.CrLf + _
               "Please keep in mind that the first character of the database name cannot be a number and the database should not already exist." + _
               ControlChars.CrLf + ControlChars.CrLf + _
               "Also, please check for available disk space.", _
               MsgBoxStyle.Information, _
               "Help")
    End Sub
End Class
