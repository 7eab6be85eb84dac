Imports System.Windows.Forms
Imports Xunit

Public Class SearchRulesTests

    ''' <summary>
    ''' The search rules, each through a new search as a user makes it: a case-sensitive "smith"
    ''' misses a table holding only "Smith", a case-insensitive one finds it; for "red blue" the exact
    ''' phrase needs the phrase in a cell, all of these words needs both words in one cell, one or more
    ''' needs either; the date filter keeps only tables with a matching row whose date lies in 2011.
    ''' </summary>
    <Fact>
    Public Sub SearchRulesDecideWhatIsFound()
        Const A As String = "RulesTestsA"
        Dim found As New List(Of String)

        Sql("IF DB_ID(N'" & A & "') IS NULL CREATE DATABASE " & A)
        For Each strTable As String In {"Upper", "Lower"}
            Sql("IF OBJECT_ID(N'" & A & ".dbo." & strTable & "') IS NULL CREATE TABLE " & A & ".dbo." & strTable & " (ID int PRIMARY KEY, Name nvarchar(50), Seen datetime)")
        Next
        For Each strTable As String In {"Phrase", "Apart", "Split"}
            Sql("IF OBJECT_ID(N'" & A & ".dbo." & strTable & "') IS NULL CREATE TABLE " & A & ".dbo." & strTable & " (ID int PRIMARY KEY, First nvarchar(50), Second nvarchar(50))")
        Next
        ' Upper: "Smith" only, dated 2011. Lower: "smith" dated 2013, another row dated 2011.
        ' Phrase: the phrase; Apart: both words in one cell, not as the phrase; Split: the words in
        ' two cells of one row (and "smith", no date column).
        Sql("DELETE FROM " & A & ".dbo.Upper; INSERT INTO " & A & ".dbo.Upper VALUES (1, N'John Smith', '2011-03-01'); " &
            "DELETE FROM " & A & ".dbo.Lower; INSERT INTO " & A & ".dbo.Lower VALUES (1, N'anna smith', '2013-01-01'); INSERT INTO " & A & ".dbo.Lower VALUES (2, N'Bob', '2011-05-01'); " &
            "DELETE FROM " & A & ".dbo.Phrase; INSERT INTO " & A & ".dbo.Phrase VALUES (1, N'a red blue car', N'x'); " &
            "DELETE FROM " & A & ".dbo.Apart; INSERT INTO " & A & ".dbo.Apart VALUES (1, N'blue and red', N'x'); " &
            "DELETE FROM " & A & ".dbo.Split; INSERT INTO " & A & ".dbo.Split VALUES (1, N'red', N'blue smith')")
        UseRepository("RulesTestsRepo")

        Dim Search = Sub(strMode As String, strText As String, boolInsensitive As Boolean, boolFilter As Boolean)
                         CallHandler(SQLLocator.My.MyProject.Forms.frmMain, "mnuNewSearch_Click")
                         Dim def As FrmSearchDefinition = SQLLocator.My.MyProject.Forms.FrmSearchDefinition
                         CallHandler(def, "btnEditDatabases_Click")
                         def.chkIncludeTables.Checked = True
                         def.rdoSearchText.Checked = True
                         def.cboWordSearch.SelectedItem = "Search for " & strMode & ":"
                         def.txtText.Text = strText
                         def.chkCaseInsensitive.Checked = boolInsensitive
                         def.chkDateFilter.Checked = boolFilter
                         def.pickFromDate2.Value = #1/1/2011#
                         def.pickToDate2.Value = #12/31/2011 11:59:00 PM#
                         CallHandler(def, "btnSearch_Click")
                         def.Close()
                     End Sub
        OnUi(Sub()
                 Search("this exact wording or phrase", "smith", False, False)
                 Search("this exact wording or phrase", "smith", True, False)
                 Search("this exact wording or phrase", "red blue", True, False)
                 Search("all of these words", "red blue", True, False)
                 Search("one or more of these words", "red blue", True, False)
                 Search("this exact wording or phrase", "smith", True, True)
             End Sub,
             Function(frm) AnswerSearch(frm, A, Sub(s) found.Add(String.Join(",", s.grdFound.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(4).Value)).OrderBy(Function(n) n))), Nothing, False))

        Assert.Equal(New String() {"Lower,Split", "Lower,Split,Upper", "Phrase", "Apart,Phrase", "Apart,Phrase,Split", "Upper"}, found.ToArray())
    End Sub

End Class
