Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Runs one search definition through seven searches on the UI thread and checks what the search
''' summary lists: text on one thread and then several, a number range, a date range, a scheduled
''' run, and two runs that are stopped. The first delegate changes the definition and clicks Search.
''' The callback picks databases, and for each summary form it queues work with Later that counts
''' rows, records the found and not-found lists in runs, then closes the form. Shared locals carry
''' state between them: strDatabases decides which databases are chosen, boolStop and the
''' definition's checkboxes decide which path the queued work takes, and strWaiting and dateStarted
''' record the scheduled run.
''' </summary>
Public Class SearchRunTests

    ''' <summary>
    ''' As a new user behind the licence check: two databases whose tables and a view hold
    ''' "Smith" in mixed case, numbers from 1 to 500 and dates in 2011 and 2012. A new search for the
    ''' word smith (case-insensitive) through tables and views, on one connection and then on two,
    ''' lists exactly the objects holding it as found and Get Row Counts counts their matching rows;
    ''' a number range 100-200 and a date range within 2011 find the tables holding such values; a
    ''' search scheduled a few seconds ahead waits for its time; Stop Search, and a maximum search
    ''' time of one second, stop a running search.
    ''' </summary>
    <Fact>
    Public Sub SearchFindsTablesAndCountsRows()
        Const A As String = "SearchRunTestsA", B As String = "SearchRunTestsB", C As String = "SearchRunTestsC"
        Dim def As FrmSearchDefinition = Nothing
        Dim runs As New List(Of String)
        Dim dateScheduled, dateStarted As Date
        Dim strWaiting As String = ""
        Dim boolStop As Boolean
        Dim strDatabases() As String = {A, B}

        Sql("IF DB_ID(N'" & A & "') IS NULL CREATE DATABASE " & A)
        Sql("IF DB_ID(N'" & B & "') IS NULL CREATE DATABASE " & B)
        Sql("IF OBJECT_ID(N'" & A & ".dbo.Customer') IS NULL CREATE TABLE " & A & ".dbo.Customer (CustomerID int PRIMARY KEY, Name nvarchar(50), Amount int, Created datetime)")
        ' Customer holds Smith in two cases, 150 as its only amount between 100 and 200, and one
        ' date in 2011; Supplier adds a lower-case smith, 120 and a 2011 date; Product and Note
        ' match none of the searches.
        Sql("DELETE FROM " & A & ".dbo.Customer; INSERT INTO " & A & ".dbo.Customer VALUES (1, N'John Smith', 50, '2011-03-01'); " &
            "INSERT INTO " & A & ".dbo.Customer VALUES (2, N'SMITH Ltd', 150, '2012-05-01'); INSERT INTO " & A & ".dbo.Customer VALUES (3, N'Mary Jones', 450, '2012-07-01')")
        Sql("IF OBJECT_ID(N'" & A & ".dbo.Product') IS NULL CREATE TABLE " & A & ".dbo.Product (ProductID int PRIMARY KEY, Title nvarchar(50), Price int, Added datetime)")
        Sql("DELETE FROM " & A & ".dbo.Product; INSERT INTO " & A & ".dbo.Product VALUES (1, N'Hammer', 300, '2012-01-01'); INSERT INTO " & A & ".dbo.Product VALUES (2, N'Saw', 499, '2012-02-02')")
        Sql("IF OBJECT_ID(N'" & A & ".dbo.BigCustomer') IS NULL EXEC (N'USE " & A & "; EXEC (N''CREATE VIEW dbo.BigCustomer AS SELECT CustomerID, Name FROM dbo.Customer WHERE Amount > 100'')')")
        Sql("IF OBJECT_ID(N'" & B & ".dbo.Supplier') IS NULL CREATE TABLE " & B & ".dbo.Supplier (SupplierID int PRIMARY KEY, Contact nvarchar(50), Rating int, Since datetime)")
        Sql("DELETE FROM " & B & ".dbo.Supplier; INSERT INTO " & B & ".dbo.Supplier VALUES (7, N'Anna smith', 120, '2011-06-15'); INSERT INTO " & B & ".dbo.Supplier VALUES (8, N'Carl', 5, '2013-01-01')")
        Sql("IF OBJECT_ID(N'" & B & ".dbo.Note') IS NULL CREATE TABLE " & B & ".dbo.Note (NoteID int, Body nvarchar(100))")
        Sql("DELETE FROM " & B & ".dbo.Note; INSERT INTO " & B & ".dbo.Note VALUES (1, N'nothing here')")
        ' A view of 1.4 million rows keeps a search through views running long enough to stop it.
        Sql("IF DB_ID(N'" & C & "') IS NULL CREATE DATABASE " & C)
        ' The table is filled only when it is created; the view cross-joins its 1200 words for
        ' 1200 × 1200 = 1,440,000 rows.
        Sql("IF OBJECT_ID(N'" & C & ".dbo.Word') IS NULL BEGIN CREATE TABLE " & C & ".dbo.Word (WordID int PRIMARY KEY, Word nvarchar(20)); " &
            "DECLARE @i int; SET @i = 1; WHILE @i <= 1200 BEGIN INSERT INTO " & C & ".dbo.Word VALUES (@i, N'word' + CAST(@i AS nvarchar(10))); SET @i = @i + 1; END END")
        Sql("IF OBJECT_ID(N'" & C & ".dbo.WordPair') IS NULL EXEC (N'USE " & C & "; EXEC (N''CREATE VIEW dbo.WordPair AS SELECT a.Word AS First, b.Word AS Second FROM dbo.Word a CROSS JOIN dbo.Word b'')')")
        UseRepository("SearchRunTestsRepo")

        OnUi(Sub()
                 CallHandler(SQLLocator.My.MyProject.Forms.frmMain, "mnuNewSearch_Click")
                 def = SQLLocator.My.MyProject.Forms.FrmSearchDefinition
                 def.chkIncludeTables.Checked = True
                 def.chkIncludeViews.Checked = True
                 CallHandler(def, "btnEditDatabases_Click")
                 def.rdoSearchText.Checked = True
                 def.cboWordSearch.SelectedIndex = 0
                 def.txtText.Text = "smith"
                 def.chkCaseInsensitive.Checked = True
                 ' The flag is a global, so it is switched around each click; both runs must list
                 ' the same objects and counts.
                 gboolUseMultipleThreads = False
                 CallHandler(def, "btnSearch_Click")
                 gboolUseMultipleThreads = True
                 CallHandler(def, "btnSearch_Click")
                 ' Numbers and dates change the search type but keep tables and views, so
                 ' BigCustomer, which shows only IDs 2 and 3 and names, lands among the not-found
                 ' views.
                 def.rdoSearchNumbers.Checked = True
                 def.NumFromNumber.Value = 100
                 def.NumToNumber.Value = 200
                 CallHandler(def, "btnSearch_Click")
                 def.rdoSearchDates.Checked = True
                 def.pickFromDate1.Value = #1/1/2011#
                 def.pickToDate1.Value = #12/31/2011 11:59:00 PM#
                 CallHandler(def, "btnSearch_Click")
                 ' The date settings remain, so the scheduled run repeats the date search and must
                 ' list the same result.
                 def.chkSchedule.Checked = True
                 ' Six seconds ahead leaves time for the summary to show its waiting status before
                 ' the search starts.
                 dateScheduled = Now.AddSeconds(6)
                 def.pickerScheduleDate.Value = dateScheduled
                 def.pickerScheduleTime.Value = dateScheduled
                 CallHandler(def, "btnSearch_Click")
                 def.chkSchedule.Checked = False
                 ' From here the callback chooses only the third database, and unticking tables
                 ' leaves WordPair as the one object searched.
                 strDatabases = {C}
                 CallHandler(def, "btnEditDatabases_Click")
                 def.rdoSearchText.Checked = True
                 def.chkIncludeTables.Checked = False
                 boolStop = True
                 CallHandler(def, "btnSearch_Click")
                 boolStop = False
                 def.chkMaxSearch.Checked = True
                 def.numMaxSearchQuantity.Value = 1
                 def.cmbMaxSearchUnit.SelectedItem = "seconds"
                 CallHandler(def, "btnSearch_Click")
                 def.Close()
             End Sub,
             Function(frm)
                 ' Remove All runs before every choice of databases, so no database chosen earlier
                 ' remains in the list.
                 If TypeOf frm Is frmSelectDatabases Then CallHandler(frm, "btnRemoveAll_Click")
                 If ChooseDatabases(frm, strDatabases) Then Return True
                 Dim summary As frmSearchSummary = TryCast(frm, frmSearchSummary)
                 If summary Is Nothing Then Return False
                 ' The handler returns True at once and the checks are queued with Later, so they
                 ' read boolStop and the checkboxes when they run rather than when the form
                 ' opened.
                 Later(Sub()
                           If boolStop Or def.chkMaxSearch.Checked Then
                               ' Stop Search while the existence query runs (Yes is answered), or
                               ' the one-second limit.
                               If boolStop Then
                                   PumpUntil(Function() summary.Timer4.Enabled)
                                   CallHandler(summary, "btnStop_Click")
                               End If
                               ' The second argument bounds the wait; the status must report
                               ' either the cancellation or the time limit.
                               PumpUntil(Function() summary.lblStatus.Text.Contains("Cancelled") Or summary.lblStatus.Text.Contains("limit"), 20)
                               ' A condition that is never true just pumps messages for the full
                               ' bound, letting the status and grids settle before they are read.
                               PumpUntil(Function() False, 2)
                               ' The two row counts are joined without a separator, so "00" means
                               ' nothing found and nothing listed as not found.
                               runs.Add(summary.lblStatus.Text & " " & summary.grdFound.Rows.Count & summary.grdNotFound.Rows.Count)
                               summary.Close()
                               Return
                           End If
                           If def.chkSchedule.Checked Then
                               ' Captured while the summary is still waiting; the assertion
                               ' expects it to start with "Status: Waiting until ".
                               strWaiting = summary.lblStatus.Text
                               PumpUntil(Function() Not summary.lblStatus.Text.StartsWith("Status: Waiting"))
                               ' Taken once the status has left waiting, as the earliest time the
                               ' search could have started.
                               dateStarted = Now
                           End If
                           CountRows(summary)
                           ' Column 6 of the found grid holds the count that CountRows fills in;
                           ' column 1 of the not-found grid holds Table or View.
                           runs.Add(Listed(summary.grdFound, 6) & " / " & Listed(summary.grdNotFound, 1))
                           summary.Close()
                       End Sub)
                 Return True
             End Function)

        ' BigCustomer counts 1 because SMITH Ltd is its only row containing smith; Customer counts
        ' both of its Smith rows.
        Dim strSmith As String = A & ".dbo.BigCustomer=1, " & A & ".dbo.Customer=2, " & B & ".dbo.Supplier=1 / " & A & ".dbo.Product=Table, " & B & ".dbo.Note=Table"
        Assert.Equal(New String() {strSmith, strSmith,
                                   A & ".dbo.Customer=1, " & B & ".dbo.Supplier=1 / " & A & ".dbo.BigCustomer=View, " & A & ".dbo.Product=Table, " & B & ".dbo.Note=Table",
                                   A & ".dbo.Customer=1, " & B & ".dbo.Supplier=1 / " & A & ".dbo.BigCustomer=View, " & A & ".dbo.Product=Table, " & B & ".dbo.Note=Table",
                                   A & ".dbo.Customer=1, " & B & ".dbo.Supplier=1 / " & A & ".dbo.BigCustomer=View, " & A & ".dbo.Product=Table, " & B & ".dbo.Note=Table",
                                   "Status: Search Cancelled. 00",
                                   "Status: Search was stopped because it ran longer than the predefined time limit. 00"}, runs.ToArray())
        Assert.StartsWith("Status: Waiting until ", strWaiting)
        ' The scheduled time is cut to whole seconds, so a start within the scheduled second still
        ' passes.
        Assert.True(dateStarted >= dateScheduled.AddMilliseconds(-dateScheduled.Millisecond), dateStarted & " < " & dateScheduled)
    End Sub

    ''' <summary>The grid's rows as "database.owner.name=cell", sorted.</summary>
    Private Function Listed(ByVal grid As DataGridView, ByVal intCell As Integer) As String
        ' The rows are sorted as strings, so the result does not depend on the order in which the
        ' search filled the grid.
        Return String.Join(", ", grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(2).Value & "." & r.Cells(3).Value & "." & r.Cells(4).Value & "=" & r.Cells(intCell).Value).OrderBy(Function(s) s))
    End Function

End Class
