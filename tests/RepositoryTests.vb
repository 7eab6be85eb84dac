Imports Xunit

Public Class RepositoryTests

    ''' <summary>
    ''' Logged in as a new user behind the licence check: File > Connect to Repository
    ''' Database creates a new database as repository (tables, default rows, status strip, New
    ''' Search); opened again it offers that repository; a database holding user tables is confirmed
    ''' before use, and declining it, an empty one is set up instead; Unmark Repository removes the
    ''' first one's repository objects; unmarking the one in use leaves the program without a
    ''' repository, quietly, and New Search then asks for one.
    ''' </summary>
    <Fact>
    Public Sub CreateChangeAndUnmarkRepository()
        Dim main As frmMain = Nothing
        Dim setup As frmSetupRepositoryDb = Nothing
        Dim titles As List(Of String)
        Dim strNew As String = "", strSame As String = "", strLabel As String = ""
        Dim boolNewSearch As Boolean

        Sql("IF DB_ID(N'RepositoryTestsEmpty') IS NULL CREATE DATABASE RepositoryTestsEmpty")
        Sql("IF DB_ID(N'RepositoryTestsUsed') IS NULL CREATE DATABASE RepositoryTestsUsed")
        Sql("IF OBJECT_ID(N'RepositoryTestsUsed.dbo.Orders') IS NULL CREATE TABLE RepositoryTestsUsed.dbo.Orders (OrderID int)")
        titles = LogInAsNewUser()
        Assert.True(gboolConnectedToServer, String.Join(" / ", titles))

        ' Create a new database as repository, with the name and files the dialog proposes.
        titles = OnUi(Sub()
                          main = SQLLocator.My.MyProject.Forms.frmMain
                          CallHandler(main, "mnuConnectRepository_Click")
                          boolNewSearch = main.mnuNewSearch.Enabled
                          strLabel = main.lblRepositoryDatabase.Text
                      End Sub,
                      Function(frm)
                          setup = TryCast(frm, frmSetupRepositoryDb)
                          If setup Is Nothing Then Return False
                          setup.optNewDB.Checked = True
                          strNew = setup.txtNewDBName.Text
                          Click(setup.OK_Button)
                          Return True
                      End Function)
        Assert.Contains("Repository Created", titles)
        Assert.Empty(titles.Intersect({"SQLLocator", "Query Error"}))
        Assert.Equal(strNew, gstrRepositoryDatabaseName)
        Assert.True(gboolConnectedToRepositoryDatabase, String.Join(" / ", titles))
        Assert.True(boolNewSearch, "New Search")
        Assert.Equal("Repository Database: " & strNew, strLabel)
        Assert.Equal(gstrBackendVersion, Sql("SELECT SettingValue FROM [" & strNew & "].SQLLocator.RepositorySetting WHERE SettingName = N'RepositoryVersion'"))
        Assert.Equal("10", Sql("SELECT SettingValue FROM [" & strNew & "].SQLLocator.RepositorySetting WHERE SettingName = N'MaxQuerySuggestionsToDisplay'"))
        Assert.Equal("T", Sql("SELECT SearchKind FROM [" & strNew & "].SQLLocator.DataType WHERE TypeName = N'nvarchar'"))
        Assert.Equal(1, Sql("SELECT COUNT(*) FROM [" & strNew & "].SQLLocator.NoiseWord WHERE NoiseWord = N'the'"))
        Assert.Equal(1, Sql("SELECT COUNT(*) FROM [" & strNew & "].SQLLocator.CharacterMap WHERE Character1Ascii = 13 AND Character2Ascii = 10"))

        ' Opened again it offers the new repository; the used database is declined, the empty one taken.
        titles = OnUi(Sub() CallHandler(main, "mnuConnectRepository_Click"),
                      Function(frm)
                          If TypeOf frm Is frmSetupRepositoryDb Then
                              setup = frm
                              If setup.optSameDb.Enabled Then strSame = setup.txtSameDbName.Text
                              setup.optChangeDB.Checked = True
                              setup.cmbChooseDb.SelectedItem = "RepositoryTestsUsed"
                              Click(setup.OK_Button)
                              Return True
                          End If
                          If frm.Text = "Use non-empty database as a repository" Then
                              Click(FindButton(frm, "No"))
                              Later(Sub()
                                        setup.cmbChooseDb.SelectedItem = "RepositoryTestsEmpty"
                                        Click(setup.OK_Button)
                                    End Sub)
                              Return True
                          End If
                          Return False
                      End Function)
        Assert.Equal(strNew, strSame)
        Assert.Contains("Use non-empty database as a repository", titles)
        Assert.Empty(titles.Intersect({"SQLLocator", "Query Error"}))
        Assert.Equal("RepositoryTestsEmpty", gstrRepositoryDatabaseName)
        Assert.True(gboolConnectedToRepositoryDatabase)
        Assert.Equal(gstrBackendVersion, Sql("SELECT SettingValue FROM RepositoryTestsEmpty.SQLLocator.RepositorySetting WHERE SettingName = N'RepositoryVersion'"))
        Assert.Equal(0, Sql("SELECT COUNT(*) FROM RepositoryTestsUsed.sys.schemas WHERE name = N'SQLLocator'"))

        ' Unmark Repository on the first one.
        titles = OnUi(Sub() CallHandler(main, "mnuConnectRepository_Click"), Function(frm) AnswerUnmark(frm, strNew))
        Assert.Contains("Successfully Unmarked", titles)
        Assert.Empty(titles.Intersect({"SQLLocator", "Query Error"}))
        Assert.Equal(0, Sql("SELECT COUNT(*) FROM [" & strNew & "].sys.objects o JOIN [" & strNew & "].sys.schemas s ON s.schema_id = o.schema_id WHERE s.name = N'SQLLocator'"))
        Assert.Equal(0, Sql("SELECT COUNT(*) FROM [" & strNew & "].sys.schemas WHERE name = N'SQLLocator'"))
        Assert.Equal("0", gstr_DB_Repository(Array.IndexOf(gstr_DB_DatabaseName, strNew)))
        Assert.Equal("1", gstr_DB_Repository(Array.IndexOf(gstr_DB_DatabaseName, "RepositoryTestsEmpty")))
        Assert.Equal("RepositoryTestsEmpty", gstrRepositoryDatabaseName)
        Assert.True(gboolConnectedToRepositoryDatabase)

        ' Unmark Repository on the one in use, then New Search.
        titles = OnUi(Sub()
                          main = SQLLocator.My.MyProject.Forms.frmMain
                          CallHandler(main, "mnuConnectRepository_Click")
                          strLabel = main.lblRepositoryDatabase.Text
                          boolNewSearch = main.mnuNewSearch.Enabled Or main.mnuSavedSearches.Enabled Or main.mnuOptions.Enabled Or main.mnuSearchSuggestions.Enabled
                      End Sub,
                      Function(frm) AnswerUnmark(frm, "RepositoryTestsEmpty"))
        Assert.Contains("Successfully Unmarked", titles)
        Assert.Empty(titles.Intersect({"SQLLocator", "Query Error"}))
        Assert.Equal(0, Sql("SELECT COUNT(*) FROM RepositoryTestsEmpty.sys.schemas WHERE name = N'SQLLocator'"))
        Assert.Equal("Repository Database: ", strLabel)
        Assert.False(boolNewSearch, "repository menus enabled")
        Assert.Equal("", gstrRepositoryDatabaseName)
        Assert.False(gboolConnectedToRepositoryDatabase)
        titles = OnUi(Sub() CallHandler(main, "mnuNewSearch_Click"),
                      Function(frm)
                          If TypeOf frm Is frmSetupRepositoryDb Then Click(CType(frm, frmSetupRepositoryDb).Cancel_Button) : Return True
                          Return False
                      End Function)
        Assert.Equal(New String() {"Unable to connect to repository database", "Connect to Repository Database"}, titles.ToArray())
    End Sub

    ''' <summary>
    ''' Answers Unmark Repositories as a user would: in the repository dialog the named database is
    ''' unmarked, then the list and the dialog are closed. False for any other form.
    ''' </summary>
    Private Function AnswerUnmark(ByVal frm As System.Windows.Forms.Form, ByVal strDatabase As String) As Boolean
        If TypeOf frm Is frmSetupRepositoryDb Then Click(CType(frm, frmSetupRepositoryDb).btnUnmarkRepositories) : Return True
        Dim cleanout As frmSelectRepositoryToCleanout = TryCast(frm, frmSelectRepositoryToCleanout)
        If cleanout IsNot Nothing Then
            cleanout.lstAvailable.ClearSelected()
            cleanout.lstAvailable.SelectedItem = strDatabase
            Click(cleanout.btnAddSingle)
            Click(cleanout.btnRemoveRepository)
            Return True
        End If
        If frm.Text = "Successfully Unmarked" Then
            Click(FindButton(frm, "OK"))
            Later(Sub()
                      Click(SQLLocator.My.MyProject.Forms.frmSelectRepositoryToCleanout.btnClose)
                      Later(Sub() Click(SQLLocator.My.MyProject.Forms.frmSetupRepositoryDb.Cancel_Button))
                  End Sub)
            Return True
        End If
        Return False
    End Function

End Class
