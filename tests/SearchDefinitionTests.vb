Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Drives the search definition form end to end on the UI thread. A scripted new search picks
''' databases, tables and special text through dialogs that the callback answers, and the repository
''' tables are then queried to show what was stored. The project ID is fed back through
''' gstrProjectID to reopen the definition, and later new searches are closed with No to show they
''' leave no rows behind. OnUi returns the titles of the dialogs that came up, in order, so each
''' step also asserts which prompts appeared. main is kept from the first step because later steps
''' call its menu handlers.
''' </summary>
Public Class SearchDefinitionTests

    ''' <summary>
    ''' As a new user behind the licence check, with a repository and two databases whose
    ''' tables hold text, numbers and dates: New Search; both databases, a subset of tables and views
    ''' (listed with their row counts); all these words "smith london zo" plus "ë" from Add Special
    ''' Text, case-insensitive; closed with Yes the repository holds it all and reopening shows it;
    ''' a second new search closed with No leaves no project; an empty text, and with noise-word
    ''' validation on a text of noise words, are refused with the form's own messages.
    ''' </summary>
    <Fact>
    Public Sub DefineSaveReopenAndRefuse()
        Const SALES As String = "SearchDefinitionTestsSales", STAFF As String = "SearchDefinitionTestsStaff"
        Dim main As frmMain = Nothing
        Dim def As FrmSearchDefinition = Nothing
        Dim titles As List(Of String)
        Dim strProjectID As String = "", strScratchID As String = ""
        Dim listed As New Dictionary(Of String, String)
        Dim shown As New List(Of String)

        ' Databases and tables are created only when missing, and each DELETE then INSERT resets
        ' their rows, so a rerun against the same server starts from the same data.
        Sql("IF DB_ID(N'" & SALES & "') IS NULL CREATE DATABASE " & SALES)
        Sql("IF DB_ID(N'" & STAFF & "') IS NULL CREATE DATABASE " & STAFF)
        Sql("IF OBJECT_ID(N'" & SALES & ".dbo.Customer') IS NULL CREATE TABLE " & SALES & ".dbo.Customer (CustomerID int PRIMARY KEY, Name nvarchar(50), City nvarchar(40), Joined datetime, Balance decimal(10,2))")
        Sql("DELETE FROM " & SALES & ".dbo.Customer; INSERT INTO " & SALES & ".dbo.Customer VALUES (1, N'Zoë Smith', N'London', '2020-01-05', 12.5); " &
            "INSERT INTO " & SALES & ".dbo.Customer VALUES (2, N'Anna Smithfield', N'Paris', '2021-03-01', 100); INSERT INTO " & SALES & ".dbo.Customer VALUES (3, N'Bob Jones', N'London', '2022-07-09', 7)")
        ' CREATE VIEW must open its own batch and cannot name another database, so USE and the
        ' view run in nested EXEC calls, with each quote doubled once per level of nesting.
        Sql("IF OBJECT_ID(N'" & SALES & ".dbo.LondonCustomer') IS NULL EXEC (N'USE " & SALES & "; EXEC (N''CREATE VIEW dbo.LondonCustomer AS SELECT CustomerID, Name FROM dbo.Customer WHERE City = N''''London'''''')')")
        Sql("IF OBJECT_ID(N'" & STAFF & ".dbo.Employee') IS NULL CREATE TABLE " & STAFF & ".dbo.Employee (EmployeeID int PRIMARY KEY, FullName nvarchar(60), Office nvarchar(30), Hired datetime, Salary int)")
        Sql("DELETE FROM " & STAFF & ".dbo.Employee; INSERT INTO " & STAFF & ".dbo.Employee VALUES (1, N'Mary Smith', N'London', '2019-02-01', 50000); INSERT INTO " & STAFF & ".dbo.Employee VALUES (2, N'Peter Parker', N'New York', '2018-06-15', 60000)")
        ' Note stays empty and is the one table deselected below, so it never becomes part of the
        ' saved project.
        Sql("IF OBJECT_ID(N'" & STAFF & ".dbo.Note') IS NULL CREATE TABLE " & STAFF & ".dbo.Note (NoteID int, Body nvarchar(200))")
        UseRepository("SearchDefinitionTestsRepo")

        ' New Search, defined through the form and its dialogs, closed with Yes.
        titles = OnUi(Sub()
                          main = SQLLocator.My.MyProject.Forms.frmMain
                          CallHandler(main, "mnuNewSearch_Click")
                          strProjectID = gstrProjectID
                          def = SQLLocator.My.MyProject.Forms.FrmSearchDefinition
                          def.txtSearchName.Text = "Smiths in London"
                          ' Ticking Include Views comes just before the tips message that heads
                          ' the expected titles.
                          def.chkIncludeViews.Checked = True
                          CallHandler(def, "btnEditDatabases_Click")
                          def.radioSomeTables.Checked = True
                          CallHandler(def, "btnEditTables_Click")
                          def.rdoSearchText.Checked = True
                          ' Index 1 of the word-search list is the all-of-these-words mode, read
                          ' back as "Search for all of these words:" on reopening and stored under
                          ' SearchForAllTheseWords.
                          def.cboWordSearch.SelectedIndex = 1
                          def.txtText.Text = "smith london zo"
                          def.chkCaseInsensitive.Checked = True
                          CallHandler(def, "btnSpecialText_Click")
                          ' The text is read after the special-text dialog has been answered, so
                          ' it holds what the dialog appended.
                          shown.Add(def.txtText.Text)
                          ' Closing the changed definition raises the Save Definitions prompt,
                          ' which is last in the expected titles; the callback leaves it to OnUi,
                          ' and the repository queries below show that the definition was kept.
                          def.Close()
                      End Sub,
                      Function(frm)
                          ' Each branch returns True only for the dialog it has dealt with;
                          ' returning False leaves the form to OnUi, as happens for the tips
                          ' message and the save prompt.
                          If ChooseDatabases(frm, SALES, STAFF) Then Return True
                          Dim tables As frmSelectTables = TryCast(frm, frmSelectTables)
                          If tables IsNot Nothing Then
                              tables.grdAvailable.ClearSelection()
                              For Each row As DataGridViewRow In tables.grdAvailable.Rows
                                  ' Cells 2, 4 and 5 give kind, name and row count, so Customer
                                  ' becomes key "Table Customer" with value "3"; appending ""
                                  ' turns a Nothing count into an empty string.
                                  listed(row.Cells(2).Value & " " & row.Cells(4).Value) = row.Cells(5).Value & ""
                                  ' Every row but Note is selected, three objects in all
                                  ' (Customer, LondonCustomer, Employee), which matches the count
                                  ' checked in ProjectDatabaseSpecifiedTable.
                                  row.Selected = row.Cells(4).Value <> "Note"
                              Next
                              Click(tables.btnAddSingle)
                              Click(tables.OK_Button)
                              Return True
                          End If
                          Dim special As frmAddSpecialText = TryCast(frm, frmAddSpecialText)
                          If special IsNot Nothing Then
                              ' The test relies on this cell of the Unicode map holding the ë that
                              ' turns "zo" into "zoë", as the check of shown(0) requires.
                              special.grdUnicodeMap.CurrentCell = special.grdUnicodeMap.Rows(1).Cells(&HEB - &HA1 - 50)
                              Click(special.btnUnicodeCharacters)
                              Click(special.OK_Button)
                              Return True
                          End If
                          Return False
                      End Function)
        Assert.Equal("smith london zoë", shown(0))
        Assert.Equal("3", listed("Table Customer"))
        Assert.Equal("2", listed("Table Employee"))
        Assert.True(listed.ContainsKey("View LondonCustomer"), String.Join(", ", listed.Keys))
        Assert.Equal({"Tips for searching through views", "Select Database(s)", "Select Tables/Views to Search Through", "Add Special Text", "Save Definitions"}, titles.ToArray())

        Dim q As String = "SELECT COUNT(*) FROM SearchDefinitionTestsRepo.SQLLocator."
        Assert.Equal("Smiths in London", Sql("SELECT ProjectName FROM SearchDefinitionTestsRepo.SQLLocator.Project WHERE ProjectID = " & strProjectID))
        ' ProjectDesc only has to contain the quoted search text; the rest of the description is
        ' left unchecked.
        Assert.Contains("""smith london zoë""", CStr(Sql("SELECT ProjectDesc FROM SearchDefinitionTestsRepo.SQLLocator.Project WHERE ProjectID = " & strProjectID)))
        Assert.Equal(2, Sql(q & "ProjectDatabase WHERE ProjectID = " & strProjectID))
        Assert.Equal(3, Sql(q & "ProjectDatabaseSpecifiedTable WHERE ProjectID = " & strProjectID))
        Assert.Equal("smith london zoë", Sql("SELECT SettingValue1 FROM SearchDefinitionTestsRepo.SQLLocator.ProjectConfiguration WHERE SettingName = N'SearchForAllTheseWords' AND ProjectID = " & strProjectID))
        Assert.Equal("1", Sql("SELECT SettingValue1 FROM SearchDefinitionTestsRepo.SQLLocator.ProjectConfiguration WHERE SettingName = N'InsensitiveCaseSearch' AND ProjectID = " & strProjectID))

        ' Reopened through the same project ID: everything comes back, and closing asks nothing.
        shown.Clear()
        titles = OnUi(Sub()
                          ' The project ID is set before the form is fetched and shown, because
                          ' showing it is what loads that project's settings.
                          gstrProjectID = strProjectID
                          def = SQLLocator.My.MyProject.Forms.FrmSearchDefinition
                          def.Show()
                          ' The list converts the Booleans and the row count to strings, so the
                          ' expected values are "True" and "3".
                          shown.AddRange(New String() {def.txtSearchName.Text, def.cboWordSearch.Text, def.txtText.Text, def.chkCaseInsensitive.Checked,
                                          def.chkIncludeTables.Checked, def.chkIncludeViews.Checked, def.radioSomeTables.Checked,
                                          String.Join(",", def.lstDatabases.Items.Cast(Of Object)), def.grdTables.Rows.Count})
                          def.Close()
                      End Sub)
        Assert.Equal({"Smiths in London", "Search for all of these words:", "smith london zoë", "True", "True", "True", "True", SALES & "," & STAFF, "3"}, shown.ToArray())
        ' No titles means that closing the unchanged, reopened definition asked nothing.
        Assert.Empty(titles)

        ' A second new search, changed and closed with No: no project is left behind.
        titles = OnUi(Sub()
                          CallHandler(main, "mnuNewSearch_Click")
                          ' Each New Search sets gstrProjectID to a fresh ID, which is later
                          ' checked to differ from the saved project's.
                          strScratchID = gstrProjectID
                          def = SQLLocator.My.MyProject.Forms.FrmSearchDefinition
                          def.txtSearchName.Text = "scratch"
                          def.Close()
                      End Sub,
                      Function(frm)
                          If frm.Text <> "Save Definitions" Then Return False
                          Click(FindButton(frm, "No"))
                          Return True
                      End Function)
        Assert.Equal({"Save Definitions"}, titles.ToArray())
        Assert.NotEqual(strProjectID, strScratchID)
        ' Answering No must remove both the project row and its configuration rows, so both counts
        ' are zero.
        Assert.Equal(0, Sql(q & "Project WHERE ProjectID = " & strScratchID))
        Assert.Equal(0, Sql(q & "ProjectConfiguration WHERE ProjectID = " & strScratchID))

        ' Noise-word validation on (Tools > Options); an empty text, then "the", are refused.
        titles = OnUi(Sub()
                          CallHandler(main, "mnuOptions_Click")
                          Dim prefs As frmSetupPreferences = SQLLocator.My.MyProject.Forms.frmSetupPreferences
                          ' The tab's Enter handler runs first, as it would when a user opens the
                          ' tab, before the noise-word box is ticked.
                          CallHandler(prefs, "tabNoiseWordsAndEndings_Enter")
                          prefs.chkValidateNoiseWords.Checked = True
                          prefs.Close()
                          CallHandler(main, "mnuNewSearch_Click")
                          strScratchID = gstrProjectID
                          def = SQLLocator.My.MyProject.Forms.FrmSearchDefinition
                          CallHandler(def, "btnEditDatabases_Click")
                          def.rdoSearchText.Checked = True
                          ' With the text box still empty this click is refused with "Invalid
                          ' Search Text"; the next click, with "the", brings "Search Criteria
                          ' Warning" because noise-word validation is on.
                          CallHandler(def, "btnSearch_Click")
                          def.txtText.Text = "the"
                          CallHandler(def, "btnSearch_Click")
                          def.Close()
                      End Sub,
                      Function(frm)
                          ' Only the sales database is chosen, so the search has a database and
                          ' both refusals come from the text alone.
                          If ChooseDatabases(frm, SALES) Then Return True
                          If frm.Text <> "Save Definitions" Then Return False
                          Click(FindButton(frm, "No"))
                          Return True
                      End Function)
        Assert.Equal({"Select Database(s)", "Invalid Search Text", "Search Criteria Warning", "Save Definitions"}, titles.ToArray())
        ' Neither refusal saved the scratch project, and closing with No leaves no project row.
        Assert.Equal(0, Sql(q & "Project WHERE ProjectID = " & strScratchID))
    End Sub

End Class
