Imports System.Windows.Forms
Imports Xunit

Public Class BrowseDatabaseTests

    ''' <summary>
    ''' As a new user behind the licence check: File > Browse Database on a database of three
    ''' tables (0, 1 and 12 rows) and a view; all of them with 5 rows ordered by row count descending, a
    ''' subset of two tables, the views unticked; and Stop Query on a browse of a slow view.
    ''' </summary>
    <Fact>
    Public Sub BrowseAllSubsetNoViewsAndStop()
        Dim frm As frmBrowseDatabase = Nothing
        Dim all, subset, noViews As List(Of String)
        Dim strStatus As String = ""
        Dim intRowsAfterStop As Integer = -1

        ' The database is dropped and recreated on every run so that the row counts are exactly 0,
        ' 1 and 12, which the expected grid lines below rely on.
        Sql("IF DB_ID(N'BrowseTests') IS NOT NULL DROP DATABASE BrowseTests")
        Sql("CREATE DATABASE BrowseTests")
        Sql("CREATE TABLE BrowseTests.dbo.NoRows (ID int NOT NULL PRIMARY KEY, Name nvarchar(20) NULL)")
        Sql("CREATE TABLE BrowseTests.dbo.OneRow (ID int NOT NULL PRIMARY KEY, Amount decimal(10,2) NULL)")
        Sql("CREATE TABLE BrowseTests.dbo.TwelveRows (ID int NOT NULL PRIMARY KEY, Name nvarchar(20) NULL)")
        Sql("INSERT INTO BrowseTests.dbo.OneRow VALUES (1, 12.50)")
        ' The names come out as n1 to n12, so with TOP 5 the twelve-row table shows n1 to n5.
        Sql("DECLARE @i int; SET @i = 1; WHILE @i <= 12 BEGIN INSERT INTO BrowseTests.dbo.TwelveRows VALUES (@i, N'n' + CAST(@i AS nvarchar(2))); SET @i = @i + 1; END")
        ' The nested EXEC runs USE first because CREATE VIEW must start its own batch and cannot
        ' take a database prefix on the view name.
        Sql("EXEC (N'USE BrowseTests; EXEC (N''CREATE VIEW dbo.EvenRows AS SELECT ID, Name FROM dbo.TwelveRows WHERE ID % 2 = 0'')')")

        LogInAsNewUser()
        Assert.True(gboolConnectedToServer)
        Dim titles = OnUi(Sub()
                              CallHandler(SQLLocator.My.MyProject.Forms.frmMain, "mnuBrowseDatabase_Click")
                              frm = SQLLocator.My.MyProject.Forms.frmBrowseDatabase
                              frm.cboDatabase.SelectedItem = "BrowseTests"
                              frm.chkIncludeViews.Checked = True
                              frm.numTOP.Value = 5
                              ' Sorting by record count descending orders the tables as
                              ' TwelveRows, OneRow, NoRows, and the view with its unknown count
                              ' comes after them in the expected lines.
                              frm.radSortByRecordCount.Checked = True
                              frm.radDescending.Checked = True
                              all = Browse(frm)

                              ' This opens the table picker. The dialog function below handles it
                              ' by choosing OneRow and TwelveRows.
                              CallHandler(frm, "btnSubset_Click")
                              subset = Browse(frm)

                              frm.radAllTables.Checked = True
                              frm.chkIncludeViews.Checked = False
                              noViews = Browse(frm)

                              ' Stop Query while the server still works on a slow view.
                              Sql("EXEC (N'USE BrowseTests; EXEC (N''CREATE VIEW dbo.Slow AS SELECT COUNT(*) AS N FROM dbo.TwelveRows a, dbo.TwelveRows b, dbo.TwelveRows c, dbo.TwelveRows d, dbo.TwelveRows e, dbo.TwelveRows f, dbo.TwelveRows g WHERE CHARINDEX(N''''n'''', a.Name + b.Name + c.Name + d.Name + e.Name + f.Name + g.Name) > 0'')')")
                              frm.chkIncludeViews.Checked = True
                              CallHandler(frm, "btnBrowse_Click")
                              ' Stop is clicked only once btnStop is enabled, that is, while the
                              ' browse is under way.
                              PumpUntil(Function() frm.btnStop.Enabled)
                              CallHandler(frm, "btnStop_Click")
                              ' The condition never holds, so this just pumps messages until the
                              ' limit of 2 runs out, which gives the cancellation time to settle
                              ' before the status and grid are read.
                              PumpUntil(Function() False, 2)
                              strStatus = frm.lblStatus.Text
                              intRowsAfterStop = frm.grdBrowse.Rows.Count
                              frm.Close()
                          End Sub,
                          Function(dlg)
                              Dim pick As frmSelectTablesForBrowsing = TryCast(dlg, frmSelectTablesForBrowsing)
                              If pick Is Nothing Then Return False
                              For Each r As DataGridViewRow In pick.grdAvailable.Rows
                                  ' Column 3 of the picker grid holds the table name, and every
                                  ' row other than the two wanted tables is deselected.
                                  r.Selected = (r.Cells(3).Value = "OneRow" OrElse r.Cells(3).Value = "TwelveRows")
                              Next
                              Click(pick.btnAddSingle)
                              Click(pick.OK_Button)
                              Return True
                          End Function)

        Assert.Contains("Tips when browsing through views", titles)
        ' The view's columns are listed as NULL, and its rows are the even IDs 2 to 10, cut to
        ' five by the TOP 5 limit.
        Assert.Equal(New String() {
            "BrowseTests.dbo.TwelveRows: ID|Name", "(Table has 12 rows): int NOT NULL|nvarchar(20) NULL",
            ": 1|n1", ": 2|n2", ": 3|n3", ": 4|n4", ": 5|n5",
            "BrowseTests.dbo.OneRow: ID|Amount", "(Table has 1 row): int NOT NULL|decimal(10,2) NULL", ": 1|12.50",
            "BrowseTests.dbo.NoRows: ID|Name", "(Table has no rows): int NOT NULL|nvarchar(20) NULL",
            "BrowseTests.dbo.EvenRows: ID|Name", "(View has an unknown number of rows): int NULL|nvarchar(20) NULL",
            ": 2|n2", ": 4|n4", ": 6|n6", ": 8|n8", ": 10|n10"}, all.ToArray())
        Assert.Equal(New String() {"BrowseTests.dbo.TwelveRows", "BrowseTests.dbo.OneRow"}, Labels(subset))
        Assert.Equal(New String() {"BrowseTests.dbo.TwelveRows", "BrowseTests.dbo.OneRow", "BrowseTests.dbo.NoRows"}, Labels(noViews))
        Assert.Contains("Cancel", titles)
        Assert.Equal("Cancelled.", strStatus)
        Assert.Equal(0, intRowsAfterStop)
    End Sub

    ''' <summary>Browse, then the grid as "row header: cells" lines, spacer rows left out.</summary>
    Private Function Browse(ByVal frm As frmBrowseDatabase) As List(Of String)
        Dim lines As New List(Of String)
        CallHandler(frm, "btnBrowse_Click")
        ' The browse counts as finished when Timer1 stops, and the status must then start with
        ' "Status: Completed". The status text doubles as the failure message.
        Assert.True(PumpUntil(Function() Not frm.Timer1.Enabled) AndAlso frm.lblStatus.Text.StartsWith("Status: Completed"), frm.lblStatus.Text)
        For Each r As DataGridViewRow In frm.grdBrowse.Rows
            ' Cells are joined with "|" and trailing separators are trimmed, so a row of empty
            ' cells gives "" and is dropped as a spacer.
            Dim strCells = String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value))).TrimEnd("|"c)
            If strCells <> "" Then lines.Add(CStr(r.HeaderCell.Value) & ": " & strCells)
        Next
        Return lines
    End Function

    Private Function Labels(ByVal lines As List(Of String)) As String()
        ' For example, "BrowseTests.dbo.OneRow: ID|Amount" gives "BrowseTests.dbo.OneRow". Type
        ' lines and data lines do not start with "BrowseTests." and are dropped.
        Return lines.Where(Function(l) l.StartsWith("BrowseTests.")).Select(Function(l) l.Substring(0, l.IndexOf(":"))).ToArray()
    End Function

End Class
