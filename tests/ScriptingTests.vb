Imports System.Data.SqlClient
Imports System.IO
Imports Xunit

Public Class ScriptingTests

    ''' <summary>
    ''' As a new user behind the licence check, after Get Data showed rows holding smith in
    ''' three tables (one keyed by a text and a date, one without a primary key): Script Search
    ''' Results gives SELECTs that return exactly those rows by key; Save Script to File writes the
    ''' text shown and Load Script from File shows it again; Replace With New Value "O'Smyth" gives
    ''' UPDATEs that, run by hand, change exactly those cells; Script Data Deletions gives DELETEs of
    ''' exactly those rows; the table without a primary key is left out of each script.
    ''' </summary>
    <Fact>
    Public Sub ScriptSelectUpdateDeleteOfMatchingRows()
        Const DB As String = "ScriptingTestsData"
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "ScriptingTests.sql")
        Dim scripts As New Dictionary(Of String, String)
        Dim strSaved As String = "", strLoaded As String = ""

        Sql("IF DB_ID(N'" & DB & "') IS NOT NULL DROP DATABASE " & DB)
        Sql("CREATE DATABASE " & DB)
        Sql("CREATE TABLE " & DB & ".dbo.Customer (CustomerID int PRIMARY KEY, Name nvarchar(30), Note nvarchar(30))")
        Sql("INSERT INTO " & DB & ".dbo.Customer VALUES (1, N'Ann Smith', N'x'); INSERT INTO " & DB & ".dbo.Customer VALUES (2, N'Bob', N'smith''s pal'); INSERT INTO " & DB & ".dbo.Customer VALUES (3, N'Cy', N'none')")
        Sql("CREATE TABLE " & DB & ".dbo.Visit (Code nvarchar(10) NOT NULL, VisitDate datetime NOT NULL, Host nvarchar(30), PRIMARY KEY (Code, VisitDate))")
        Sql("INSERT INTO " & DB & ".dbo.Visit VALUES (N'O''K', '2020-01-02T10:30:00', N'smith'); INSERT INTO " & DB & ".dbo.Visit VALUES (N'B', '2020-01-03T00:00:00', N'Jones')")
        Sql("CREATE TABLE " & DB & ".dbo.Remark (Body nvarchar(40))")
        Sql("INSERT INTO " & DB & ".dbo.Remark VALUES (N'smith called'); INSERT INTO " & DB & ".dbo.Remark VALUES (N'other')")
        File.Delete(strFile)
        UseRepository("ScriptingTestsRepo")

        OnUi(Sub() SearchText("smith"),
             Function(frm) AnswerSearch(frm, DB, onData:=
                 Sub(smr)
                     CallHandler(smr, "btnScriptSelect_Click")
                     CallHandler(smr, "btnScriptUpdates_Click")
                     CallHandler(smr, "btnScriptDeletes_Click")
                 End Sub) OrElse AnswerScripts(frm,
                 Sub(scripted)
                     scripts(gstrScriptForm) = scripted.RichTextBox1.Text
                     If gstrScriptForm = "SELECT" Then
                         CallHandler(scripted, "btnSave_Click")
                         strSaved = File.ReadAllText(strFile, System.Text.Encoding.Unicode)
                         scripted.RichTextBox1.Text = ""
                         CallHandler(scripted, "btnLoad_Click")
                         strLoaded = scripted.RichTextBox1.Text
                     End If
                 End Sub, "O'Smyth") OrElse FillFileDialog(frm, strFile))

        ' Each script names the table without a key and leaves it out; it switches to the database.
        For Each strType As String In New String() {"SELECT", "UPDATE", "DELETE"}
            Assert.True(scripts.ContainsKey(strType), strType)
            Assert.Contains("-- [" & DB & "].[dbo].[Remark] has no primary key or unique index and is left out.", scripts(strType))
            Assert.Contains("USE [" & DB & "]", scripts(strType))
        Next
        ' Mono's RichTextBox saves its lines with LF alone.
        Assert.Equal(scripts("SELECT").Replace(vbCr, ""), strSaved)
        Assert.Equal(strSaved.Split(vbLf), strLoaded.Replace(vbCr, "").Split(vbLf))

        Assert.Equal(New String() {"1|Ann Smith|x", "2|Bob|smith's pal", "O'K|2020-01-02 10:30|smith"}, Rows(scripts("SELECT")))
        Assert.Contains("N'O''Smyth'", scripts("UPDATE"))
        Rows(scripts("UPDATE"))
        Assert.Equal(New String() {"1|Ann O'Smyth|x", "2|Bob|O'Smyth's pal", "3|Cy|none", "B|2020-01-03 00:00|Jones", "O'K|2020-01-02 10:30|O'Smyth", "other", "smith called"},
                     Rows("SELECT * FROM " & DB & ".dbo.Customer ORDER BY CustomerID; SELECT * FROM " & DB & ".dbo.Visit ORDER BY Code; SELECT * FROM " & DB & ".dbo.Remark ORDER BY Body"))
        Rows(scripts("DELETE"))
        Assert.Equal(New String() {"3|Cy|none", "B|2020-01-03 00:00|Jones", "other", "smith called"},
                     Rows("SELECT * FROM " & DB & ".dbo.Customer ORDER BY CustomerID; SELECT * FROM " & DB & ".dbo.Visit ORDER BY Code; SELECT * FROM " & DB & ".dbo.Remark ORDER BY Body"))
    End Sub

    ''' <summary>Runs a script by hand on the stand-in; every row of every result set as "a|b|c" (dates to the minute).</summary>
    Private Function Rows(ByVal strScript As String) As String()
        Dim lines As New List(Of String)
        Using conn As New SqlConnection("Server=" & Server & ";Initial Catalog=master;User ID=" & Login & ";Password=" & Password & ";Pooling=False")
            conn.Open()
            Using dr As SqlDataReader = New SqlCommand(strScript, conn).ExecuteReader()
                Do
                    While dr.Read()
                        lines.Add(String.Join("|", Enumerable.Range(0, dr.FieldCount).Select(Function(i) If(TypeOf dr(i) Is Date, CDate(dr(i)).ToString("yyyy-MM-dd HH:mm"), dr(i).ToString()))))
                    End While
                Loop While dr.NextResult()
            End Using
        End Using
        Return lines.ToArray()
    End Function

End Class
