' Drives a login dialog that gathers a SQL Server name, authentication mode, credentials and
' timeout, and turns them into shared connection strings on a global builder. Load fills the
' server list from the pipe-joined saved list and the last-used server. Choosing the browse entry
' enumerates servers on the network. Test Connection and OK both validate, save the connection
' strings and close open connections before trying the server. Only a successful OK marks the app
' connected, stores up to 30 servers and writes settings to the registry, and every close then
' refreshes the main form's menus from the connected flag.
Imports System.Data.SqlClient
Imports System.Data.Sql

Public Class frmServerLogin

    ''' <summary>
    ''' Passed to gLogError by every handler, but set only in btnOK_Click, so errors elsewhere log
    ''' whatever query was last stored, or nothing.
    ''' </summary>
    Dim QueryString As String
    ''' <summary>
    ''' Sentinel item kept at the bottom of cmbServers; selecting it starts the network browse, and
    ''' it is never saved to the server list.
    ''' </summary>
    Dim strBrowseForServers As String = "< Browse for more SQL servers... >"

    ''' <summary>
    ''' Disables every action on the main form, then re-enables only the server-level ones when
    ''' gboolConnectedToServer is True; search-related items stay disabled whatever the connection
    ''' state.
    ''' </summary>
    Private Sub EnableMenuItemsBasedOnServerConnection()
        Try

            With frmMain
                .mnuNewSearch.Enabled = False
                .mnuSavedSearches.Enabled = False
                .mnuOptions.Enabled = False
                .mnuSearchSuggestions.Enabled = False
                .mnuConnectRepository.Enabled = False
                .mnuPermissions.Enabled = False
                .mnuBrowseDatabase.Enabled = False
                .mnuViewDatabaseProperties.Enabled = False
                .lnkNewSearch.Enabled = False
                .lblNewSearch.Enabled = False
                ' mnuSavedSearches was just disabled, so these links always end up disabled here.
                .lnkSaved.Enabled = .mnuSavedSearches.Enabled
                .lblSaved.Enabled = .mnuSavedSearches.Enabled
                .lnkSuggestions.Enabled = False
                .lblSuggestions.Enabled = False
                ' Overrides the False set a few lines above, so these items follow the connection
                ' flag.
                .mnuConnectRepository.Enabled = gboolConnectedToServer
                .mnuPermissions.Enabled = gboolConnectedToServer
                .mnuBrowseDatabase.Enabled = gboolConnectedToServer
                .mnuViewDatabaseProperties.Enabled = gboolConnectedToServer
                .lnkRepository.Enabled = gboolConnectedToServer
                .lnkPermissions.Enabled = gboolConnectedToServer
                .lnkBrowse.Enabled = gboolConnectedToServer
                .lnkDatabaseProperties.Enabled = gboolConnectedToServer

                gRefreshStatusStrip()

            End With

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub

    Private Sub frmServerLogin_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, including a cancel, so after a cancel or a failed OK the main form
        ' shows the disconnected state.
        EnableMenuItemsBasedOnServerConnection()
    End Sub

    Private Sub frmServerLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim strServerArray(0) As String
        Dim strLocalServerList As String
        Dim i As Integer

        Try

            'populate the combobox items
            cmbServers.Items.Clear()
            ' The last-used server goes first and becomes the current text; the loop below skips
            ' it so it is not listed twice.
            If gstrSQLServerName <> "" Then
                cmbServers.Items.Add(gstrSQLServerName)
                cmbServers.Text = gstrSQLServerName
            End If

            If gstrSQLServerList <> "" Then
                ' The saved list uses the same "|"-joined form that btnOK_Click writes, for
                ' example "SRV1|SRV2".
                strServerArray = WordParser(gstrSQLServerList, "|")
                For Each strLocalServerList In strServerArray
                    ' Skips the current server, blank entries and the browse sentinel so each
                    ' appears at most once; the blank and sentinel are appended after the loop to
                    ' keep them last.
                    If (strLocalServerList <> gstrSQLServerName And strLocalServerList <> "" And strLocalServerList <> strBrowseForServers) Then
                        cmbServers.Items.Add(strLocalServerList)
                    End If
                Next
            End If
            cmbServers.Items.Add("")
            cmbServers.Items.Add(strBrowseForServers)

            'populate the authentication items
            cmbAuthentication.Items.Clear()
            ' Unsorted, so the two modes keep the order added and the text comparisons elsewhere
            ' match them exactly.
            cmbAuthentication.Sorted = False
            cmbAuthentication.Items.Add("Windows Authentication")
            cmbAuthentication.Items.Add("SQL Server Authentication")
            If gstrAuthenticationType <> "" Then
                ' Setting Text to a stored mode raises SelectedValueChanged, which runs
                ' RefreshUsernamePassword and sets the text boxes' enabled state.
                cmbAuthentication.Text = gstrAuthenticationType
            End If

            'timeout
            numTimeout.Value = gstrConnectionTimeout

            'set focus
            If cmbServers.Text = "" Then
                ' Focus goes to the first empty field among server, user name and password.
                cmbServers.Focus()
            ElseIf txtUsername.Text = "" Then
                txtUsername.Focus()
            ElseIf txtPassword.Text = "" Then
                txtPassword.Focus()
            End If

            ' The status and timeout controls start hidden; the status shows only during a test,
            ' browse or connect, and btnShowTimeout reveals the timeout.
            lblStatus1.Visible = False
            txtStatus.Visible = False
            lblTimeout.Visible = False
            numTimeout.Visible = False
            lblSeconds.Visible = False

            ' The timer is left disabled here.
            Timer1.Enabled = False
            Timer1.Interval = 10

            ToolTip1.IsBalloon = False
            ToolTip1.UseFading = True
            ToolTip1.SetToolTip(btnTestConnection, "Tests connecting to SQL Server using the provided connection information.")
            ToolTip1.SetToolTip(btnOK, "Connects to the SQL Server using the provided connection information and then saves this information for subsequent connections.")
            ToolTip1.SetToolTip(cmbAuthentication, "Connecting to SQL server can be authenticated either with your Windows user account or with a SQL user account.")
            ToolTip1.SetToolTip(cmbServers, "Specify the SQL server to connect to.  If not known, select the 'Browse for more SQL Servers' to browse for a local list.")
            ToolTip1.SetToolTip(txtUsername, "A user name is required when authenticating using a SQL Server account.  This is not case sensitive.")
            ToolTip1.SetToolTip(txtPassword, "A password is required when authenticating using a SQL Server account.  The password may be case sensitive, depending on the SQL server's settings.")
            ToolTip1.SetToolTip(btnShowTimeout, "Displays the number of seconds to try connecting to the SQL Server before giving up.")
            ToolTip1.SetToolTip(numTimeout, "Set the number of seconds to try connecting to the SQL Server before giving up.")

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the form fields into the shared globals and the shared connection builder, then
    ''' stores master and repository connection strings built from it. Both buttons call it before
    ''' connecting, so even a failed test leaves these globals holding the entered values.
    ''' </summary>
    Private Sub SaveConnectionString()
        Dim intReturnValue As Integer

        Try

            intReturnValue = 0

            ' Any text other than exactly "Windows Authentication" gives SQL Server
            ' authentication.
            If cmbAuthentication.Text = "Windows Authentication" Then
                gconnBuilder.IntegratedSecurity = True
            Else
                gconnBuilder.IntegratedSecurity = False
            End If

            'save user-entered variables for connection string and registry values
            gstrAuthenticationType = cmbAuthentication.Text
            gstrSQLServerName = cmbServers.Text
            gstrSQLUsername = txtUsername.Text
            ' For Windows authentication RefreshUsernamePassword has cleared both boxes, so empty
            ' credentials are stored.
            gstrPassword = txtPassword.Text
            gstrMasterDatabase = "master"
            ' The timeout is always taken from numTimeout, even while that control is hidden.
            gstrConnectionTimeout = numTimeout.Value.ToString

            'initialize the master connection string 
            gconnBuilder.Item("Server") = gstrSQLServerName
            gconnBuilder.UserID = gstrSQLUsername
            gconnBuilder.Password = gstrPassword
            ' The builder is shared, so Initial Catalog must be reset to master here; a repository
            ' catalog may still be set from an earlier call.
            gconnBuilder.Item("Initial Catalog") = gstrMasterDatabase
            gconnBuilder.Item("Connect Timeout") = gstrConnectionTimeout
            ' The async strings equal the plain ones: .NET 4.5 and later need no "Asynchronous
            ' Processing" for Begin/End commands.
            gstrMasterConnectionString = gconnBuilder.ConnectionString
            gstrMasterAsyncConnectionString = gconnBuilder.ConnectionString

            ' With no repository name, the repository strings keep their earlier values, and the
            ' builder is left with master.
            If gstrRepositoryDatabaseName = "" Or gstrRepositoryDatabaseName = Nothing Then Exit Sub

            'save repository connection string
            gconnBuilder.Item("Initial Catalog") = gstrRepositoryDatabaseName
            gstrRepositoryConnectionString = gconnBuilder.ConnectionString
            gstrRepositoryAsyncConnectionString = gconnBuilder.ConnectionString

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub

    ''' <summary>
    ''' Switches the credential boxes to match the chosen mode. Each call refills the user name from
    ''' gstrSQLUsername and clears the password, so leaving the mode box after typing a password
    ''' wipes it.
    ''' </summary>
    Private Sub RefreshUsernamePassword()
        Try

            If cmbAuthentication.Text = "SQL Server Authentication" Then

                'enable username and password labels
                lblUsername.Enabled = True
                lblPassword.Enabled = True

                'enable username and password textbox for SQL authentication only
                txtUsername.Enabled = True
                txtUsername.ReadOnly = False
                txtPassword.Enabled = True
                txtPassword.ReadOnly = False

                'populate the current user's name
                txtUsername.Text = gstrSQLUsername

                'reset the password
                txtPassword.Text = ""
            Else
                'disable the username and password labels
                lblUsername.Enabled = False
                lblPassword.Enabled = False

                'disable username and password textboxes for Windows authentication only
                txtUsername.Enabled = False
                txtUsername.ReadOnly = True
                txtPassword.Enabled = False
                txtPassword.ReadOnly = True

                txtUsername.Text = ""
                txtPassword.Text = ""
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try
    End Sub

    ''' <summary>
    ''' Also fires when the mode has not changed, which is why a password typed before tabbing
    ''' through this box is cleared.
    ''' </summary>
    Private Sub cmbAuthentication_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAuthentication.LostFocus
        RefreshUsernamePassword()
    End Sub

    Private Sub cmbAuthentication_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAuthentication.SelectedValueChanged
        RefreshUsernamePassword()
    End Sub

    Private Sub btnTestConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestConnection.Click

        Try
            ' Shows the status first, and DoEvents lets it paint before the blocking connection
            ' attempt.
            lblStatus1.Visible = True
            txtStatus.Visible = True
            txtStatus.Text = "Testing connection..."
            Application.DoEvents()

            Me.Cursor = Cursors.WaitCursor

            ' ValidateEntries returns True when something is missing; Finally still hides the
            ' status and restores the cursor.
            If ValidateEntries() Then Exit Sub
            SaveConnectionString()
            ' Closes existing connections so the test uses the freshly saved strings.
            gCloseAllConnections()
            gTestServerConnection(Me)

            If gboolConnectedToServer = True Then
                MsgBox("The connection was tested successfully.", MsgBoxStyle.Information, "Successful Test")
                ' A test must not leave the app marked connected; only btnOK_Click sets the flag
                ' for real.
                gboolConnectedToServer = False
            End If

        Catch ex As Exception
            ' Errors raised by the test are reported here as a failed connection, with the message
            ' text appended.
            MsgBox("Testing the connection failed.  Verify the server name, login credentials, and then click Test Connection again.  " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = Cursors.Default
            lblStatus1.Visible = False
            txtStatus.Visible = False
        End Try

    End Sub

    ''' <summary>
    ''' Does nothing unless the browse sentinel is chosen. Then it removes the blank and sentinel
    ''' items, keeps the current server, adds each server returned by the network browse that is not
    ''' already listed, and appends the blank and sentinel again so they stay last.
    ''' </summary>
    Private Sub cmbServers_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbServers.SelectedIndexChanged
        Dim intIndex As Integer
        Dim boolAlreadyInList As Boolean
        Dim dtServers As DataTable = Nothing
        Dim strServer As String
        Try

            If cmbServers.Text.ToString = strBrowseForServers Then

                lblStatus1.Visible = True
                txtStatus.Visible = True
                txtStatus.Text = "Browsing for more SQL servers..."
                ' The browse can take a while, so the status is painted and the wait cursor set
                ' first.
                Application.DoEvents()

                Me.Cursor = Cursors.WaitCursor

                dtServers = SqlDataSourceEnumerator.Instance.GetDataSources()
                strServer = gstrSQLServerName

                'remove <new search...> option
                cmbServers.Items.Remove("")

                'remove <browse for more servers> option
                cmbServers.Items.Remove(strBrowseForServers)

                'if the current search was not in the list, then add it to the bottom
                If strServer <> "" Then
                    'determine if current search was in the list
                    boolAlreadyInList = False
                    For intIndex = 0 To cmbServers.Items.Count - 1
                        If cmbServers.Items(intIndex).ToString = strServer Then
                            'yes, it was in the list
                            boolAlreadyInList = True
                            Exit For
                        End If
                    Next
                    If Not boolAlreadyInList Then
                        'add it to the list
                        cmbServers.Items.Add(strServer)
                    End If
                End If

                'add each server from the returned data to the list
                For Each row As DataRow In dtServers.Rows
                    ' A default instance is listed by server name alone; a named instance is
                    ' joined with a backslash, for example ServerName "DB1" and InstanceName
                    ' "SQLEXPRESS" give "DB1\SQLEXPRESS".
                    If row("InstanceName").ToString = "" Then
                        strServer = row("ServerName")
                    Else
                        strServer = row("ServerName").ToString & "\" & row("InstanceName").ToString
                    End If

                    'determine if server was in the list
                    boolAlreadyInList = False
                    ' Linear duplicate check against the current items, so a server already in the
                    ' list is not added again.
                    For intIndex = 0 To cmbServers.Items.Count - 1
                        If cmbServers.Items(intIndex).ToString = strServer Then
                            'yes, it was in the list
                            boolAlreadyInList = True
                            Exit For
                        End If
                    Next
                    If Not boolAlreadyInList Then
                        'add it to the list
                        cmbServers.Items.Add(strServer)
                    End If
                Next

                'add <new search...> option
                strServer = ""
                cmbServers.Items.Add(strServer)

                'add <browse for more servers> option
                strServer = strBrowseForServers
                cmbServers.Items.Add(strServer)
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = Cursors.Default
            lblStatus1.Visible = False
            txtStatus.Visible = False
            ' The returned table is disposed whether the browse succeeded or failed.
            If Not dtServers Is Nothing Then dtServers.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when an entry is missing, after telling the user. The server name is checked
    ''' first, and a user name is required only for SQL Server authentication.
    ''' </summary>
    Private Function ValidateEntries() As Boolean
        Dim boolError As Boolean = False
        Try

            If cmbServers.Text = "" Then
                boolError = True
                MsgBox("Please enter a valid server name", MsgBoxStyle.Information, "Invalid server name")
            ElseIf txtUsername.Text = "" And cmbAuthentication.Text = "SQL Server Authentication" Then
                boolError = True
                MsgBox("Please enter a user name", MsgBoxStyle.Information, "Invalid user name")
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        End Try

        Return boolError
    End Function

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim dr As SqlDataReader
        Dim i As Integer
        Dim boolDatabasePermissionsOK As Boolean
        Dim strServers As String

        Try
            Me.Cursor = Cursors.WaitCursor

            If ValidateEntries() Then
                ' Keeps the dialog open so the user can fix the entry.
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If

            'save the connection string values
            SaveConnectionString()

            gCloseAllConnections()
            ' Both flags are cleared before the attempt, so any early exit below leaves the app
            ' marked disconnected.
            gboolConnectedToRepositoryDatabase = False
            gboolConnectedToServer = False

            lblStatus1.Visible = True
            txtStatus.Visible = True
            txtStatus.Text = "Connecting to SQL server..."
            Application.DoEvents()

            Me.Cursor = Cursors.WaitCursor

            QueryString = My.Resources.CheckConnection
            'create a command and execute the query
            dr = gExecuteQueryAndReturnDataReader(1, QueryString, gconnMaster, False, 60)

            If gboolError = False Then

                If dr.HasRows Then
                    ' With several rows, the values of the last row are the ones kept.
                    While dr.Read
                        gstrWindowsUsername = dr(0).ToString
                        gstrServerEdition = dr(1).ToString
                        gstrDefaultLanguageID = dr(2).ToString
                        gstrDefaultLanguageName = dr(3).ToString
                        gstrServerProduct = dr(4).ToString
                        gstrServerProductLevel = dr(5).ToString
                    End While
                End If
                If dr.IsClosed = False Then dr.Close()

                'if the server is not 2005 (version 9), 2008 (version 10), or 2008 R2 (version 10.5), then don't support this connection
                If InStr(gstrServerProduct, "10.5") > 0 Or InStr(gstrServerProduct, "10.0") > 0 Or InStr(gstrServerProduct, "9.0") > 0 Then
                Else
                    MsgBox("SQL Locator does not support this version (" & gstrServerProduct & ") of SQL Server.  Please choose another SQL Server.", MsgBoxStyle.Information, "Unsupported Version of SQL Server")
                    Exit Sub
                End If

                txtStatus.Text = "Connected. Reviewing permissions..."
                Application.DoEvents()

                'get user's server level permissions
                'determine if user can create databases
                boolDatabasePermissionsOK = gGetCreateDatabaseOK()

                'if user can't create databases, get database permissions
                If Not boolDatabasePermissionsOK Then
                    Me.Cursor = Cursors.WaitCursor
                    boolDatabasePermissionsOK = gGetDatabasePermissions()
                End If
                ' Set whatever the permission result, so any user who reaches this point is
                ' treated as connected.
                gboolConnectedToServer = True

                'update the list of servers
                strServers = ""
                If cmbServers.Items.Count > 0 Then
                    For i = 0 To cmbServers.Items.Count - 1
                        ' Blank and sentinel items are never stored, and only items at indexes 0
                        ' to 29 are considered, so at most 30 servers are saved.
                        If cmbServers.Items(i).ToString = "" Or cmbServers.Items(i).ToString = strBrowseForServers Then
                            'exclude - Do not store
                        ElseIf i < 30 Then
                            strServers = strServers & "|" & cmbServers.Items(i).ToString
                        End If
                    Next
                    ' Drops the leading pipe: items "SRV1", "SRV2", "" and the sentinel build
                    ' "|SRV1|SRV2", which becomes "SRV1|SRV2". If nothing qualifies, the saved
                    ' list becomes empty.
                    strServers = Mid(strServers, 2, Len(strServers))
                    gstrSQLServerList = strServers
                End If

                'write string back to the registry
                gWriteSettingsToRegistry()

                ' Closing raises FormClosing, which refreshes the main form's menus with the
                ' connected flag now True.
                Me.Close()
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = Cursors.Default
            lblStatus1.Visible = False
            txtStatus.Visible = False
        End Try

    End Sub

    ''' <summary>
    ''' Only reveals the timeout controls; they cannot be hidden again until the form is reloaded.
    ''' </summary>
    Private Sub btnShowTimeout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnShowTimeout.Click
        lblTimeout.Visible = True
        numTimeout.Visible = True
        lblSeconds.Visible = True
    End Sub
End Class
