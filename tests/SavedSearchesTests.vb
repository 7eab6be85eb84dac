Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Runs the saved-searches scenario end to end, and the answerer below shares state with it:
''' strPhase decides which list in seen receives the recorded lines, so it must be set before each
''' OnUi that runs a search or an archive.
''' </summary>
Public Class SavedSearchesTests

    Const DB As String = "SavedSearchesTestsData"
    ''' <summary>
    ''' Dropped and made again at the start, so the saved-searches list holds only the three
    ''' searches this test runs, and is then reused under the second login.
    ''' </summary>
    Const REPO As String = "SavedSearchesTestsRepo"
    ' What each run showed: "run" for the search itself, "archive" for Get Archived Results.
    Private ReadOnly seen As New Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Takes "runA", "runB", "runC" or "archive".
    ''' </summary>
    Private strPhase As String = ""

    ''' <summary>
    ''' As new users behind the licence check, with two SQL logins and three saved searches
    ''' of the first, one run through Get Data and the three scripts: File > Open Saved Searches lists
    ''' the three newest first and Display the most recent 2 shows two; Rename renames, and a
    ''' cancelled Rename keeps the name; Edit Definition opens the saved definition; Get Archived
    ''' Results, after the tables' data changed, shows the run's found and not-found lists, rows and
    ''' scripts; Delete removes a search and its stored results; Shared... with the second login
    ''' lists the search for that login as shared.
    ''' </summary>
    <Fact>
    Public Sub ListRenameEditArchiveDeleteAndShare()
        Dim saved As frmSavedSearches = Nothing
        Dim lists As New List(Of String)
        Dim strDefinition As String = ""

        ' Both databases are dropped before anything else runs, so no saved search or result from
        ' an earlier run can show up in the lists.
        Sql("IF DB_ID(N'" & REPO & "') IS NOT NULL DROP DATABASE " & REPO)
        Sql("IF DB_ID(N'" & DB & "') IS NOT NULL DROP DATABASE " & DB)
        Sql("CREATE DATABASE " & DB)
        Sql("CREATE TABLE " & DB & ".dbo.Person (PersonID int PRIMARY KEY, LastName nvarchar(30))")
        Sql("INSERT INTO " & DB & ".dbo.Person VALUES (1, N'Smith'); INSERT INTO " & DB & ".dbo.Person VALUES (2, N'Jones')")
        Sql("CREATE TABLE " & DB & ".dbo.Plain (PlainID int PRIMARY KEY, Body nvarchar(30))")
        Sql("INSERT INTO " & DB & ".dbo.Plain VALUES (1, N'nothing')")
        UseRepository(REPO)

        ' Runs in order A, B, C, so C is newest and the first list reads "Search C,Search B,Search
        ' A". The letter names the search and the phase; the text after the colon is what is
        ' searched for.
        For Each strSearch As String In {"A:jones", "B:nothing", "C:smith"}
            strPhase = "run" & strSearch.Substring(0, 1)
            OnUi(Sub() SearchText(strSearch.Substring(2), "Search " & strSearch.Substring(0, 1)), AddressOf Answer)
        Next
        ' Changes the data after the runs. Row 1 is no longer Smith and Plain now holds smith, yet
        ' the archive must still show "1|Smith" and Plain as not found. That proves the archive
        ' replays stored results rather than querying again.
        Sql("UPDATE " & DB & ".dbo.Person SET LastName = N'Changed' WHERE PersonID = 1; INSERT INTO " & DB & ".dbo.Plain VALUES (2, N'smith now')")

        OnUi(Sub()
                 CallHandler(SQLLocator.My.MyProject.Forms.frmMain, "mnuSavedSearches_Click")
                 saved = SQLLocator.My.MyProject.Forms.frmSavedSearches
                 lists.Add(Names(saved))
                 ' The limit only takes effect through the Leave handler; setting it back to 50
                 ' afterwards keeps all three rows selectable.
                 saved.numMaxArchivedSearches.Value = 2
                 CallHandler(saved, "numMaxArchivedSearches_Leave")
                 lists.Add(Names(saved))
                 saved.numMaxArchivedSearches.Value = 50
                 CallHandler(saved, "numMaxArchivedSearches_Leave")
                 ' The first rename answers "Search B2". The second rename finds that name already
                 ' in the box and cancels, so the third list still reads B2.
                 SelectSearch(saved, "Search B")
                 CallHandler(saved, "btnRename_Click")
                 SelectSearch(saved, "Search B2")
                 CallHandler(saved, "btnRename_Click")
                 lists.Add(Names(saved))
                 SelectSearch(saved, "Search A")
                 CallHandler(saved, "btnEditDefinition_Click")
                 SelectSearch(saved, "Search C")
                 CallHandler(saved, "btnShared_Click")
                 ' Column 3 is the search name; after sharing only Search C shows True in column
                 ' 6.
                 lists.Add(String.Join(",", saved.grdSaveSearches.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(3).Value & "=" & r.Cells(6).Value & "/" & r.Cells(12).Value)))
                 ' Must change before Archive, so that the definition dialog it opens is run
                 ' rather than closed, and its lines land in seen("archive").
                 strPhase = "archive"
                 SelectSearch(saved, "Search C")
                 CallHandler(saved, "btnArchive_Click")
                 SelectSearch(saved, "Search A")
                 ' Deletes Search A; lists(4) and the repository count further down confirm that
                 ' it is gone.
                 CallHandler(saved, "btnDelete_Click")
                 lists.Add(Names(saved))
                 saved.Close()
             End Sub,
             Function(frm)
                 If frm.Text = "Renaming Search" Then
                     ' The second rename is cancelled: the name stays.
                     Dim box As TextBox = frm.Controls.OfType(Of TextBox)().First()
                     ' Cancels instead of renaming when the box already holds the new name, which
                     ' is what tells the two rename calls apart.
                     If box.Text = "Search B2" Then Click(FindButton(frm, "Cancel")) : Return True
                     box.Text = "Search B2"
                     Click(FindButton(frm, "OK"))
                     Return True
                 End If
                 Dim share As frmSelectUsersForSharing = TryCast(frm, frmSelectUsersForSharing)
                 If share IsNot Nothing Then
                     For Each r As DataGridViewRow In share.grdAvailable.Rows
                         ' Selects every row with any cell equal to the second login, so that
                         ' btnAddSingle moves that login.
                         r.Selected = r.Cells.Cast(Of DataGridViewCell).Any(Function(c) CStr(c.Value) = Login2)
                     Next
                     Click(share.btnAddSingle)
                     Click(share.OK_Button)
                     Return True
                 End If
                 Dim def As FrmSearchDefinition = TryCast(frm, FrmSearchDefinition)
                 ' Outside the archive phase the dialog came from Edit Definition: the name and
                 ' text are recorded and the close is posted through Later.
                 If def IsNot Nothing AndAlso strPhase <> "archive" Then
                     strDefinition = def.txtSearchName.Text & "|" & def.txtText.Text
                     Later(Sub() CallHandler(def, "btnClose_Click"))
                     Return True
                 ElseIf def IsNot Nothing Then
                     Later(Sub()
                               CallHandler(def, "btnSearch_Click")
                               def.Close()
                           End Sub)
                     Return True
                 End If
                 ' Any other form goes to the shared search chain.
                 Return Answer(frm)
             End Function)

        Assert.Equal("Search C,Search B,Search A", lists(0))
        Assert.Equal("Search C,Search B", lists(1))
        Assert.Equal("Search C,Search B2,Search A", lists(2))
        Assert.Equal("Search A|jones", strDefinition)
        Assert.Equal("Search C=True/True,Search B2=False/True,Search A=False/True", lists(3))
        ' The archive must show exactly what run C showed, in the same order.
        Assert.Equal(seen("runC"), seen("archive"))
        Assert.Contains("found: Person", seen("archive"))
        Assert.Contains("not found: Plain", seen("archive"))
        Assert.Contains("1|Smith", seen("archive"))
        Assert.True(seen("archive").Any(Function(l) l.Contains("SET [LastName] = REPLACE(") AndAlso l.Contains("N'Smyth')")))
        Assert.Equal("Search C,Search B2", lists(4))
        ' Sums the object count and the project count, so 0 holds only when both the search and
        ' its stored results are gone.
        Assert.Equal(0, Sql("SELECT COUNT(*) FROM " & REPO & ".SQLLocator.DBObject o JOIN " & REPO & ".SQLLocator.Project p ON p.ProjectID = o.ProjectID WHERE p.ProjectName = N'Search A'") + Sql("SELECT COUNT(*) FROM " & REPO & ".SQLLocator.Project WHERE ProjectName = N'Search A'"))
        Assert.Equal(1, Sql("SELECT COUNT(*) FROM " & REPO & ".SQLLocator.DBObject o JOIN " & REPO & ".SQLLocator.Project p ON p.ProjectID = o.ProjectID WHERE p.ProjectName = N'Search C' AND o.ObjectName = N'Person' AND o.FoundInd = 1"))

        ' The second login sees the shared search, marked shared, and none of the others.
        UseRepository(REPO, Login2, Password2)
        OnUi(Sub()
                 CallHandler(SQLLocator.My.MyProject.Forms.frmMain, "mnuSavedSearches_Click")
                 saved = SQLLocator.My.MyProject.Forms.frmSavedSearches
                 ' Column 2 shows the first login, the owner, for the search shared with the
                 ' second login.
                 lists.Add(String.Join(",", saved.grdSaveSearches.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(3).Value & "=" & r.Cells(2).Value & "/" & r.Cells(6).Value)))
                 saved.Close()
             End Sub)
        Assert.Equal("Search C=" & Login & "/True", lists(5))
    End Sub

    ''' <summary>
    ''' Joins column 3 in grid order; the assertions rely on that order.
    ''' </summary>
    Private Function Names(ByVal saved As frmSavedSearches) As String
        Return String.Join(",", saved.grdSaveSearches.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(3).Value)))
    End Function

    Private Sub SelectSearch(ByVal saved As frmSavedSearches, ByVal strName As String)
        saved.grdSaveSearches.ClearSelection()
        ' First throws when no row has the name.
        saved.grdSaveSearches.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(3).Value) = strName).Selected = True
    End Sub

    ''' <summary>
    ''' Answers the search chain: the database, the summary (noted; Get Data for smith), the data
    ''' (noted), the three scripts (noted; "Smyth" as the new value).
    ''' </summary>
    Private Function Answer(ByVal frm As Form) As Boolean
        Dim lines As List(Of String) = Nothing
        ' Creates the list once per phase; later calls in the same phase add to it.
        If Not seen.TryGetValue(strPhase, lines) Then lines = New List(Of String) : seen(strPhase) = lines
        ' The flag is true only in the runC and archive phases.
        Return AnswerSearch(frm, DB,
            Sub(summary)
                ' Column 4 of both summary grids holds the table name, giving lines such as
                ' "found: Person".
                For Each r As DataGridViewRow In summary.grdFound.Rows : lines.Add("found: " & CStr(r.Cells(4).Value)) : Next
                For Each r As DataGridViewRow In summary.grdNotFound.Rows : lines.Add("not found: " & CStr(r.Cells(4).Value)) : Next
            End Sub,
            Sub(smr)
                For Each grid As DataGridView In smr.Panel1.Controls.OfType(Of DataGridView)()
                    For Each row As DataGridViewRow In grid.Rows
                        ' Skip(1) leaves out the first cell, so Person's row reads "1|Smith".
                        lines.Add(String.Join("|", row.Cells.Cast(Of DataGridViewCell).Skip(1).Select(Function(c) c.Value)))
                    Next
                Next
                ' Each script dialog is answered by AnswerScripts. Its text is split on CRLF or LF
                ' with empty lines dropped; the update script is expected to use Smyth.
                CallHandler(smr, "btnScriptSelect_Click")
                CallHandler(smr, "btnScriptUpdates_Click")
                CallHandler(smr, "btnScriptDeletes_Click")
            End Sub, strPhase = "runC" OrElse strPhase = "archive") OrElse
            AnswerScripts(frm, Sub(scripted) lines.AddRange(scripted.RichTextBox1.Text.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)))
    End Function

End Class
