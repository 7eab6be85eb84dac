Imports System.Windows.Forms
Imports Xunit

Public Class ConnectTests

    ''' <summary>
    ''' As a new user behind the licence check, with two databases made beforehand: File >
    ''' Connect to SQL Server with a wrong password fails and leaves the program disconnected; with the
    ''' right one, Browse for more SQL servers lists the stand-in, Test Connection succeeds, Connect
    ''' connects and the status strip shows the server and login; View Database Access Permissions and
    ''' View Database Properties list the databases; the server and user come back in a new run.
    ''' </summary>
    <Fact>
    Public Sub ConnectShowsServerPermissionsAndProperties()
        Dim main As frmMain = Nothing
        Dim login As frmServerLogin = Nothing
        Dim titles As List(Of String)
        Dim browsed As Boolean
        Dim strServerLabel As String = "", strUserLabel As String = ""
        Dim permissions As New Dictionary(Of String, String)
        Dim properties As New Dictionary(Of String, String)

        Sql("IF DB_ID(N'ConnectTestsSales') IS NULL CREATE DATABASE ConnectTestsSales")
        Sql("IF DB_ID(N'ConnectTestsEmpty') IS NULL CREATE DATABASE ConnectTestsEmpty")
        Sql("IF OBJECT_ID(N'ConnectTestsSales.dbo.Customer') IS NULL CREATE TABLE ConnectTestsSales.dbo.Customer (CustomerID int PRIMARY KEY, Name nvarchar(50))")
        Sql("DELETE FROM ConnectTestsSales.dbo.Customer; INSERT INTO ConnectTestsSales.dbo.Customer VALUES (1, N'Smith'); INSERT INTO ConnectTestsSales.dbo.Customer VALUES (2, N'Jones')")

        ' A wrong password: the failure is shown, the user cancels, nothing is connected.
        StartAsNewUser()
        titles = OnUi(Sub() CallHandler(SQLLocator.My.MyProject.Forms.frmMain, "mnuConnectSQL_Click"),
                      Function(frm)
                          If TypeOf frm Is frmServerLogin Then login = frm : Return FillLogin(frm, "wrong")
                          If frm.Text = "Query Error" Then
                              Click(FindButton(frm, "OK"))
                              Later(Sub() Click(login.btnStop))
                              Return True
                          End If
                          Return False
                      End Function)
        Assert.Contains("Query Error", titles)
        Assert.False(gboolConnectedToServer)

        ' The right login: browse, test, connect; the repository dialog that follows is cancelled.
        StartAsNewUser()
        titles = OnUi(Sub()
                          main = SQLLocator.My.MyProject.Forms.frmMain
                          CallHandler(main, "mnuConnectSQL_Click")
                          strServerLabel = main.lblServerName.Text
                          strUserLabel = main.lblUsername.Text

                          CallHandler(main, "mnuPermissions_Click")
                          For Each row As DataRow In CType(SQLLocator.My.MyProject.Forms.frmViewPermissions.grdPermissions.DataSource, DataTable).Rows
                              permissions(row(0).ToString) = String.Join(",", row.ItemArray.Skip(1))
                          Next
                          SQLLocator.My.MyProject.Forms.frmViewPermissions.Close()

                          CallHandler(main, "mnuViewDatabaseProperties_Click")
                          Dim props As frmDatabaseProperties = SQLLocator.My.MyProject.Forms.frmDatabaseProperties
                          PumpUntil(Function() props.lblStatus.Text.StartsWith("Status: Completed"))
                          For Each row As DataGridViewRow In props.DataGridView1.Rows
                              properties(row.Cells(0).Value.ToString) = String.Join(",", row.Cells.Cast(Of DataGridViewCell).Skip(1).Select(Function(c) c.FormattedValue.ToString))
                          Next
                          props.Close()
                      End Sub,
                      Function(frm)
                          If TypeOf frm Is frmServerLogin Then
                              login = frm
                              login.cmbServers.SelectedIndex = login.cmbServers.Items.Count - 1
                              browsed = login.cmbServers.Items.Contains(Environment.MachineName)
                              login.cmbServers.Text = Server
                              login.cmbAuthentication.Text = "SQL Server Authentication"
                              login.txtUsername.Text = TestSupport.Login
                              login.txtPassword.Text = Password
                              Click(login.btnTestConnection)
                              Return True
                          End If
                          If frm.Text = "Successful Test" Then
                              Click(FindButton(frm, "OK"))
                              Later(Sub() Click(login.btnOK))
                              Return True
                          End If
                          If TypeOf frm Is frmSetupRepositoryDb Then Click(CType(frm, frmSetupRepositoryDb).Cancel_Button) : Return True
                          Return False
                      End Function)
        Assert.True(browsed, "Browse for more SQL servers did not list the stand-in")
        Assert.Empty(titles.Intersect({"SQLLocator", "Query Error"}))
        Assert.Equal({"Successful Test", "Unable to connect to repository database"}, titles.Where(Function(t) t.StartsWith("Su") Or t.StartsWith("Un")).ToArray())
        Assert.True(gboolConnectedToServer)
        Assert.Equal("SQL Server: " & Server, strServerLabel)
        Assert.Equal("Username: " & TestSupport.Login, strUserLabel)

        ' Database, has access, select, insert, update, delete, create tables, alter any schema,
        ' repository, system, state, user access, read only.
        Assert.Equal("1,1,1,1,1,1,1,0,1,ONLINE,MULTI_USER,False", permissions("master"))
        Assert.Matches("^1,1,1,1,1,1,1,[01],1,ONLINE,MULTI_USER,False$", permissions("tempdb"))
        Assert.Equal("1,1,1,1,1,1,1,0,0,ONLINE,MULTI_USER,False", permissions("ConnectTestsSales"))
        Assert.Equal("1,1,1,1,1,1,1,0,0,ONLINE,MULTI_USER,False", permissions("ConnectTestsEmpty"))

        ' State, access, read only, tables, views, rows, size (MB), created, collation.
        Assert.Equal(New String() {"master", "tempdb", "ConnectTestsEmpty", "ConnectTestsSales"}.OrderBy(Function(n) n).ToArray(),
                     properties.Keys.Where(Function(n) n = "master" Or n = "tempdb" Or n.StartsWith("ConnectTests")).OrderBy(Function(n) n).ToArray())
        Assert.StartsWith("ONLINE,MULTI_USER,False,1,0,2,", properties("ConnectTestsSales"))
        Assert.StartsWith("ONLINE,MULTI_USER,False,0,0,0,", properties("ConnectTestsEmpty"))

        ' A new run: the login form offers the server and user again.
        gstrSQLServerName = "" : gstrSQLUsername = ""
        StartAsNewUser()
        Dim strServer As String = "", strUser As String = ""
        OnUi(Sub() CallHandler(SQLLocator.My.MyProject.Forms.frmMain, "mnuConnectSQL_Click"),
             Function(frm)
                 If TypeOf frm IsNot frmServerLogin Then Return False
                 login = frm
                 strServer = login.cmbServers.Text
                 strUser = login.txtUsername.Text
                 Click(login.btnStop)
                 Return True
             End Function)
        Assert.Equal(Server, strServer)
        Assert.Equal(TestSupport.Login, strUser)
    End Sub

End Class
