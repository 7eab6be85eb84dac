Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

Public Class MatchingRecordsTests

    ''' <summary>
    ''' As a new user behind the licence check, after a search for smith that found two
    ''' tables and counted their rows: Get Data, keep both tables, TOP 2. The table with three
    ''' matching rows shows two, the other all its two, the cells holding smith marked; Found in
    ''' Column and Found in Row show the counts; Show Column Schema shows each column's type and the
    ''' primary key; Zoom In and Zoom Out change the grids' font. A table whose rows are gone by Get
    ''' Data gets no grid, and the next table's label tells its own count.
    ''' </summary>
    <Fact>
    Public Sub GetDataShowsMarkedRowsCountsAndSchema()
        Const DB As String = "MatchingRecordsTestsData"
        Dim shown As New List(Of String)
        Dim sizes As New List(Of Single)

        Sql("IF DB_ID(N'" & DB & "') IS NULL CREATE DATABASE " & DB)
        Sql("IF OBJECT_ID(N'" & DB & ".dbo.Person') IS NULL CREATE TABLE " & DB & ".dbo.Person (PersonID int PRIMARY KEY, FirstName nvarchar(30), LastName nvarchar(30), City nvarchar(30))")
        Sql("DELETE FROM " & DB & ".dbo.Person; INSERT INTO " & DB & ".dbo.Person VALUES (1, N'Anna', N'Smith', N'London'); INSERT INTO " & DB & ".dbo.Person VALUES (2, N'Bob', N'Jones', N'Smithville'); " &
            "INSERT INTO " & DB & ".dbo.Person VALUES (3, N'Carl', N'SMITH', N'Paris'); INSERT INTO " & DB & ".dbo.Person VALUES (4, N'Dan', N'Brown', N'Rome')")
        Sql("IF OBJECT_ID(N'" & DB & ".dbo.Company') IS NULL CREATE TABLE " & DB & ".dbo.Company (CompanyID int PRIMARY KEY, Name nvarchar(40), Contact nvarchar(40))")
        Sql("DELETE FROM " & DB & ".dbo.Company; INSERT INTO " & DB & ".dbo.Company VALUES (1, N'Smith & Co', N'Ed'); INSERT INTO " & DB & ".dbo.Company VALUES (2, N'Acme', N'Jo smith'); " &
            "INSERT INTO " & DB & ".dbo.Company VALUES (3, N'Zed', N'Al')")
        Sql("IF OBJECT_ID(N'" & DB & ".dbo.Plain') IS NULL CREATE TABLE " & DB & ".dbo.Plain (PlainID int PRIMARY KEY, Body nvarchar(40))")
        UseRepository("MatchingRecordsTestsRepo")

        OnUi(Sub() SearchText("smith"),
             Function(frm) AnswerSearch(frm, DB, AddressOf CountRows, intTop:=2, onData:=
                 Sub(smr)
                     smr.chkFoundInColumn.Checked = True
                     smr.chkFoundInRow.Checked = True
                     smr.chkShowColumnSchema.Checked = True
                     PumpUntil(Function() Not smr.Timer5.Enabled)
                     ' Each grid is followed by its label in the panel.
                     Dim ctls As List(Of Control) = smr.Panel1.Controls.Cast(Of Control).ToList()
                     For Each grid As DataGridView In ctls.OfType(Of DataGridView)().OrderBy(Function(g) ctls(ctls.IndexOf(g) + 1).Text)
                         shown.Add(ctls(ctls.IndexOf(grid) + 1).Text)
                         For Each row As DataGridViewRow In grid.Rows
                             shown.Add(String.Join("|", row.Cells.Cast(Of DataGridViewCell).Select(Function(c) If(c.Style.BackColor = Color.Yellow, "*", "") & c.Value)) & If(row.Visible, "", " (hidden)"))
                         Next
                     Next
                     Dim first As DataGridView = ctls.OfType(Of DataGridView)().First()
                     sizes.Add(first.Font.Size)
                     CallHandler(smr, "btnZoomIn_Click")
                     sizes.Add(first.Font.Size)
                     CallHandler(smr, "btnZoomOut_Click")
                     sizes.Add(first.Font.Size)
                 End Sub))

        Assert.Equal(New String() {
            DB & ".dbo.Company  (2 rows found but only 2 are shown)",
            "|0 Found|1 Found|1 Found",
            "|int NOT NULL PK|nvarchar(40) NULL|nvarchar(40) NULL",
            "1 Found|1|*Smith & Co|Ed",
            "1 Found|2|Acme|*Jo smith",
            DB & ".dbo.Person  (3 rows found but only 2 are shown)",
            "|0 Found|0 Found|1 Found|1 Found",
            "|int NOT NULL PK|nvarchar(30) NULL|nvarchar(30) NULL|nvarchar(30) NULL",
            "1 Found|1|Anna|*Smith|London",
            "1 Found|2|Bob|Jones|*Smithville"}, shown.ToArray())
        Assert.True(sizes(1) > sizes(0) AndAlso sizes(2) < sizes(1), String.Join(", ", sizes))

        ' Company's rows are gone by Get Data, so Person's grid comes first; its label still weighs
        ' Person's own count against TOP 3.
        Dim labels As New List(Of String)
        OnUi(Sub() SearchText("smith"),
             Function(frm) AnswerSearch(frm, DB, Sub(summary)
                                                     CountRows(summary)
                                                     Sql("DELETE FROM " & DB & ".dbo.Company")
                                                 End Sub, intTop:=3, onData:=
                 Sub(smr)
                     Dim ctls As List(Of Control) = smr.Panel1.Controls.Cast(Of Control).ToList()
                     labels.AddRange(ctls.OfType(Of DataGridView)().Select(Function(g) ctls(ctls.IndexOf(g) + 1).Text))
                 End Sub))
        Assert.Equal(New String() {DB & ".dbo.Person  (3 rows found but only 3 are shown)"}, labels.ToArray())
    End Sub

End Class
