Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Xunit

Public Class TempdbRepositoryTests

    ''' <summary>
    ''' As a new user behind the licence check, against a stand-in of its own so that it can
    ''' be restarted: tempdb chosen as repository gets the repository tables and default rows, the
    ''' start's second run of both setup steps changes nothing, a new search works; after a restart
    ''' of the stand-in (which empties tempdb) File > Connect to SQL Server makes the tables again,
    ''' empty, and a new search works again.
    ''' </summary>
    <Fact>
    Public Sub TempdbRepositoryIsMadeAgainAfterRestart()
        Dim strData As String = Path.Combine(Path.GetTempPath(), "TempdbRepositoryTests" & Guid.NewGuid().ToString("N"))
        Dim intPort As Integer = FreePort()
        Dim strServer As String = "127.0.0.1," & intPort
        Dim standIn As Process = StartStandIn(intPort, strData)
        Dim titles As List(Of String)
        Try
            ' Log in; the repository dialog that follows: tempdb.
            StartAsNewUser()
            titles = OnUi(Sub() CallHandler(SQLLocator.My.MyProject.Forms.frmMain, "mnuConnectSQL_Click"),
                          Function(frm)
                              Dim setup As frmSetupRepositoryDb = TryCast(frm, frmSetupRepositoryDb)
                              If setup Is Nothing Then Return FillLogin(frm, strServer:=strServer)
                              setup.optTempdb.Checked = True
                              Click(setup.OK_Button)
                              Return True
                          End Function)
            Assert.Equal("tempdb", gstrRepositoryDatabaseName)
            Assert.True(gboolConnectedToRepositoryDatabase, String.Join(" / ", titles))
            Assert.Empty(titles.Intersect({"SQLLocator", "Query Error"}))
            Assert.Equal(gstrBackendVersion, Sql("SELECT SettingValue FROM tempdb.SQLLocator.RepositorySetting WHERE SettingName = N'RepositoryVersion'", strServer))
            Dim strCounts As String = Counts(strServer)

            ' frmMain_Load and CheckConnectionToRepository both set tempdb up: a second run adds nothing.
            Assert.False(gCreateRepositoryTables())
            Assert.False(gPrepopulateRepositoryTables())
            Assert.Equal(strCounts, Counts(strServer))
            NewSearchWorks(strServer)

            ' Restart the stand-in, log in again.
            standIn.Kill()
            standIn.WaitForExit()
            standIn = StartStandIn(intPort, strData)
            titles = OnUi(Sub() CallHandler(SQLLocator.My.MyProject.Forms.frmMain, "mnuConnectSQL_Click"),
                          Function(frm) FillLogin(frm, strServer:=strServer))
            Assert.True(gboolConnectedToServer, String.Join(" / ", titles))
            Assert.Equal("tempdb", gstrRepositoryDatabaseName)
            Assert.True(gboolConnectedToRepositoryDatabase, String.Join(" / ", titles))
            Assert.Empty(titles.Intersect({"SQLLocator", "Query Error"}))
            Assert.Equal(strCounts, Counts(strServer))
            Assert.Equal(0, Sql("SELECT COUNT(*) FROM tempdb.SQLLocator.Project", strServer))
            NewSearchWorks(strServer)
        Finally
            If Not standIn.HasExited Then standIn.Kill()
            standIn.WaitForExit()
            gCloseAllConnections()
            Directory.Delete(strData, True)
        End Try
    End Sub

    ''' <summary>
    ''' File > New Search: a project more in the tempdb repository while its search window is open
    ''' (closed unsaved, the new search is dropped again).
    ''' </summary>
    Private Sub NewSearchWorks(ByVal strServer As String)
        Dim intProjects As Integer = Sql("SELECT COUNT(*) FROM tempdb.SQLLocator.Project", strServer)
        Dim intOpen As Integer
        Dim boolShown As Boolean
        gstrProjectID = ""
        Dim titles As List(Of String) = OnUi(Sub()
                 CallHandler(SQLLocator.My.MyProject.Forms.frmMain, "mnuNewSearch_Click")
                 boolShown = SQLLocator.My.MyProject.Forms.FrmSearchDefinition.Visible
                 intOpen = Sql("SELECT COUNT(*) FROM tempdb.SQLLocator.Project", strServer)
                 SQLLocator.My.MyProject.Forms.FrmSearchDefinition.Close()
             End Sub,
             Function(frm)
                 If frm.Text <> "Save Definitions" Then Return False
                 Click(FindButton(frm, "No"))
                 Return True
             End Function)
        Assert.True(boolShown)
        Assert.Empty(titles.Intersect({"SQLLocator", "Query Error"}))
        Assert.NotEqual("", gstrProjectID)
        Assert.Equal(intProjects + 1, intOpen)
    End Sub

    ''' <summary>The default rows of the repository in tempdb, counted table by table.</summary>
    Private Function Counts(ByVal strServer As String) As String
        Return Sql("SELECT CAST((SELECT COUNT(*) FROM tempdb.SQLLocator.RepositorySetting) AS nvarchar(10)) + N'/' + " &
                   "CAST((SELECT COUNT(*) FROM tempdb.SQLLocator.DataType) AS nvarchar(10)) + N'/' + " &
                   "CAST((SELECT COUNT(*) FROM tempdb.SQLLocator.NoiseWord) AS nvarchar(10)) + N'/' + " &
                   "CAST((SELECT COUNT(*) FROM tempdb.SQLLocator.WordEnding) AS nvarchar(10)) + N'/' + " &
                   "CAST((SELECT COUNT(*) FROM tempdb.SQLLocator.CharacterMap) AS nvarchar(10))", strServer)
    End Function

    Private Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    ''' <summary>Starts the SQL Server stand-in built beside the tests, and waits for its port.</summary>
    Private Function StartStandIn(ByVal intPort As Integer, ByVal strData As String) As Process
        Dim strDll As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(TempdbRepositoryTests).Assembly.Location),
            "../../../../stubs/SqlServer/bin/Release/net10.0/SqlServerStandIn.dll"))
        Dim standIn As Process = Process.Start(New ProcessStartInfo("dotnet",
            """" & strDll & """ " & intPort & " """ & strData & """ """ & Login & ":" & Password & """") With {.UseShellExecute = False})
        For i As Integer = 1 To 150
            Try
                Using client As New TcpClient("127.0.0.1", intPort)
                End Using
                Return standIn
            Catch ex As SocketException
                Threading.Thread.Sleep(200)
            End Try
        Next
        Throw New Exception("the stand-in did not start: " & strDll)
    End Function

End Class
