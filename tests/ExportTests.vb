Imports System.IO
Imports System.Windows.Forms
Imports Xunit

Public Class ExportTests

    Const DB As String = "ExportTestsData"
    Private strFormat As String = ""
    Private strPath As String = ""
    Private dlgExport As frmExportResults
    Private dlgCreate As frmCreateDatabase
    Private boolCreateOpen As Boolean = True

    ''' <summary>
    ''' As a new user behind the licence check, after a search for smith that found two of
    ''' three tables: Save Summaries As... to Excel (sheets Found and NotFound), XML, a tab-delimited
    ''' file and a fixed-length file (an empty table's row count written as 0), and to tables of a
    ''' database made from the dialog after a refused name, which then closes at once; Save Data
    ''' Sets As... of the matching rows to Excel, XML, separate tab-delimited files and a database;
    ''' Browse Database's Save Data As... to Excel and a delimited file; the settings chosen last are
    ''' kept and the dialog opens with them.
    ''' </summary>
    <Fact>
    Public Sub ExportSummaryDataSetsAndBrowse()
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "ExportTests")
        Dim strExcel As String = Path.Combine(strDir, "excel")
        Dim strKept As String = ""
        If Directory.Exists(strDir) Then Directory.Delete(strDir, True)
        Directory.CreateDirectory(strExcel)
        Environment.SetEnvironmentVariable("SQLLOCATOR_EXCEL_DIR", strExcel)
        Sql("IF DB_ID(N'" & DB & "') IS NOT NULL DROP DATABASE " & DB)
        Sql("IF DB_ID(N'ExportTestsSaved') IS NOT NULL DROP DATABASE ExportTestsSaved")
        Sql("CREATE DATABASE " & DB)
        Sql("CREATE TABLE " & DB & ".dbo.Person (PersonID int PRIMARY KEY, LastName nvarchar(30))")
        Sql("INSERT INTO " & DB & ".dbo.Person VALUES (1, N'Smith'); INSERT INTO " & DB & ".dbo.Person VALUES (2, N'Jones'); INSERT INTO " & DB & ".dbo.Person VALUES (3, N'smithers')")
        Sql("CREATE TABLE " & DB & ".dbo.Company (CompanyID int PRIMARY KEY, Name nvarchar(30))")
        Sql("INSERT INTO " & DB & ".dbo.Company VALUES (7, N'Smith & Co')")
        Sql("CREATE TABLE " & DB & ".dbo.Plain (PlainID int PRIMARY KEY, Body nvarchar(30))")
        Sql("INSERT INTO " & DB & ".dbo.Plain VALUES (1, N'nothing')")
        Sql("CREATE TABLE " & DB & ".dbo.Bare (BareID int PRIMARY KEY, Body nvarchar(30))")
        UseRepository("ExportTestsRepo")

        OnUi(Sub()
                 SearchText("smith")

                 ' Browse Database, all three tables, then its exports.
                 CallHandler(SQLLocator.My.MyProject.Forms.frmMain, "mnuBrowseDatabase_Click")
                 Dim browse As frmBrowseDatabase = SQLLocator.My.MyProject.Forms.frmBrowseDatabase
                 browse.cboDatabase.SelectedItem = DB
                 CallHandler(browse, "btnBrowse_Click")
                 PumpUntil(Function() Not browse.Timer1.Enabled)
                 Export(browse, "btnExport_Click", browse.TimerExport, "Excel", "")
                 Export(browse, "btnExport_Click", browse.TimerExport, "Tab", Path.Combine(strDir, "browse", "Browse.txt"))
                 browse.Close()

                 ' The settings are written at the end and read at the next start.
                 gWriteSettingsToRegistry()
                 gstrExportFormat = "" : gstrExportFileSpec = ""
                 gReadSettingsFromRegistry()
                 Dim again As frmExportResults = SQLLocator.My.MyProject.Forms.frmExportResults
                 again.Dispose()
                 again = SQLLocator.My.MyProject.Forms.frmExportResults
                 again.Show()
                 strKept = again.radDelimitedText.Checked & "|" & again.cboFieldDelimiter.Text & "|" & again.lblFileSpec.Text & "|" & again.radOneFile.Checked
                 again.Close()
             End Sub,
             AddressOf Answer)

        ' The summary: Excel sheets, XML, tab-delimited and fixed-length files, database tables.
        Assert.Equal(New String() {"ObjectID", "Type", "Database", "Schema (Owner)", "Table/View", "Total Rows In Table", "Rows Found"}, Cells(Path.Combine(strExcel, "Found.tsv"), 0).Take(7).ToArray())
        Assert.Equal(New String() {"Table|Company", "Table|Person"}, Lines(Path.Combine(strExcel, "Found.tsv")).Skip(1).Select(Function(l) Field(l, vbTab, 1) & "|" & Field(l, vbTab, 4)).OrderBy(Function(s) s).ToArray())
        Assert.Equal(New String() {"Bare", "Plain"}, Lines(Path.Combine(strExcel, "NotFound.tsv")).Skip(1).Select(Function(l) Field(l, vbTab, 4)).OrderBy(Function(s) s).ToArray())
        Assert.Contains("<Table_x002F_View>Person</Table_x002F_View>", File.ReadAllText(Path.Combine(strDir, "summary", "FoundInTables.xml")))
        Assert.True(File.Exists(Path.Combine(strDir, "summary", "FoundInTables.xsd")))
        Dim strNotFound As String = File.ReadAllText(Path.Combine(strDir, "summary", "NotFoundInTables.xml")).Replace(vbCr, "")
        Assert.Contains("<Table_x002F_View>Plain</Table_x002F_View>", strNotFound)
        Assert.Contains("<Table_x002F_View>Bare</Table_x002F_View>" & vbLf & "    <Total_x0020_Rows_x0020_In_x0020_Table>0</Total_x0020_Rows_x0020_In_x0020_Table>", strNotFound)
        Dim tab = Lines(Path.Combine(strDir, "summary", "Summary.txt"))
        Assert.Equal("Type" & vbTab & "Database" & vbTab & "Schema (Owner)" & vbTab & "Table/View" & vbTab & "Total Rows In Table", String.Join(vbTab, tab(0).Split(vbTab).Take(5)))
        Assert.Equal(New String() {"Bare|0", "Company|1", "Person|3", "Plain|1"}, tab.Where(Function(l) l.StartsWith("Table" & vbTab)).Select(Function(l) Field(l, vbTab, 3) & "|" & Field(l, vbTab, 4)).OrderBy(Function(s) s).ToArray())
        ' Fixed length: each table name and row count starts in the column of its header.
        Dim fixedLines = Lines(Path.Combine(strDir, "summary", "Fixed.txt"))
        Dim intAt As Integer = fixedLines(0).IndexOf("Table/View")
        Dim intRowsAt As Integer = fixedLines(0).IndexOf("Total Rows In Table")
        Assert.Equal(New String() {"Bare|0", "Company|1", "Person|3", "Plain|1"}, fixedLines.Where(Function(l) l.StartsWith("Table" & DB)).Select(Function(l) l.Substring(intAt).Split(" "c)(0) & "|" & l.Substring(intRowsAt).Split(" "c)(0)).OrderBy(Function(s) s).ToArray())
        Assert.False(boolCreateOpen, "the Create Database dialog stayed open")
        Assert.Equal("Company,Person", Sql("SELECT MIN(ObjectName) + N',' + MAX(ObjectName) FROM ExportTestsSaved.dbo.[FOUND_IN_TABLE/VIEW]"))
        Assert.Equal("Bare,Plain", Sql("SELECT MIN(ObjectName) + N',' + MAX(ObjectName) FROM ExportTestsSaved.dbo.[NOT_FOUND_IN_TABLE/VIEW]"))

        ' The data sets: a sheet, XML and a text file per table, and a table per table in the database.
        Dim sheets = Directory.GetFiles(strExcel, "*_" & DB & "_dbo_*.tsv").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(s) s.Substring(2)).ToArray()
        Assert.Equal(2, sheets.Length)
        Assert.Contains("Smith & Co", File.ReadAllText(Path.Combine(strExcel, sheets(0))))
        Assert.Contains("smithers", File.ReadAllText(Path.Combine(strExcel, sheets(1))))
        Assert.Contains("<LastName>smithers</LastName>", File.ReadAllText(Path.Combine(strDir, "smr", DB & "_dbo_Person.xml")))
        Assert.Equal(New String() {"PersonID" & vbTab & "LastName", "====" & vbTab & "====", "1" & vbTab & "Smith", "3" & vbTab & "smithers"}, Lines(Path.Combine(strDir, "smr", DB & "_dbo_Person.txt")))
        Assert.Equal(New String() {"CompanyID" & vbTab & "Name", "====" & vbTab & "====", "7" & vbTab & "Smith & Co"}, Lines(Path.Combine(strDir, "smr", DB & "_dbo_Company.txt")))
        Assert.Equal("1,3", Sql("SELECT CAST(MIN(PersonID) AS nvarchar(10)) + N',' + CAST(MAX(PersonID) AS nvarchar(10)) FROM ExportTestsSaved.dbo.[" & DB & "_dbo_Person]"))
        Assert.Equal("Smith & Co", Sql("SELECT Name FROM ExportTestsSaved.dbo.[" & DB & "_dbo_Company]"))

        ' Browse: the sheet and the text file hold the browsed rows.
        Dim browsed = File.ReadAllText(Path.Combine(strExcel, "Browse__Results.tsv"))
        Dim browsedText = File.ReadAllText(Path.Combine(strDir, "browse", "Browse.txt"))
        For Each strValue In {"Smith & Co", "smithers", "Jones", "nothing"}
            Assert.Contains(strValue, browsed)
            Assert.Contains(strValue, browsedText)
        Next

        ' The last choice (a tab-delimited single file) is what the dialog shows after a restart.
        Assert.Equal("True||{horizontal tabulation}||" & Path.Combine(strDir, "browse", "Browse.txt") & "|True", strKept)
    End Sub

    ''' <summary>Opens the export dialog through the form's handler and waits until the export is done.</summary>
    Private Sub Export(ByVal frm As Form, ByVal strHandler As String, ByVal timer As Timer, ByVal strNewFormat As String, ByVal strNewPath As String)
        strFormat = strNewFormat
        strPath = strNewPath
        If strPath <> "" Then Directory.CreateDirectory(Path.GetDirectoryName(strPath))
        CallHandler(frm, strHandler)
        PumpUntil(Function() Not timer.Enabled)
    End Sub

    ''' <summary>Answers the dialogs of the search and export chain as a user would.</summary>
    Private Function Answer(ByVal frm As Form) As Boolean
        If AnswerSearch(frm, DB,
            Sub(summary)
                CountRows(summary)
                Dim strSummary As String = Path.Combine(Path.GetTempPath(), "ExportTests", "summary")
                Export(summary, "btnSaveToFiles_Click", summary.TimerExport, "Excel", "")
                Export(summary, "btnSaveToFiles_Click", summary.TimerExport, "XML", Path.Combine(strSummary, "Summary.xml"))
                Export(summary, "btnSaveToFiles_Click", summary.TimerExport, "Tab", Path.Combine(strSummary, "Summary.txt"))
                Export(summary, "btnSaveToFiles_Click", summary.TimerExport, "Fixed", Path.Combine(strSummary, "Fixed.txt"))
                Export(summary, "btnSaveToFiles_Click", summary.TimerExport, "Database", "")
            End Sub,
            Sub(smr)
                Dim strSmr As String = Path.Combine(Path.GetTempPath(), "ExportTests", "smr")
                Export(smr, "btnSaveToFile_Click", smr.TimerExport, "Excel", "")
                Export(smr, "btnSaveToFile_Click", smr.TimerExport, "XML", Path.Combine(strSmr, "Sets.xml"))
                Export(smr, "btnSaveToFile_Click", smr.TimerExport, "TabMany", Path.Combine(strSmr, "Sets.txt"))
                Export(smr, "btnSaveToFile_Click", smr.TimerExport, "Database", "")
            End Sub) Then Return True
        Dim exp As frmExportResults = TryCast(frm, frmExportResults)
        If exp IsNot Nothing Then
            dlgExport = exp
            exp.radToFiles.Checked = True
            exp.radOneFile.Checked = True
            Select Case strFormat
                Case "Excel" : exp.radExcel.Checked = True
                Case "XML" : exp.radXML.Checked = True
                Case "Fixed" : exp.radFixedLength.Checked = True
                Case "Database" : exp.radToDatabase.Checked = True
                Case Else
                    exp.radDelimitedText.Checked = True
                    exp.cboFieldDelimiter.Text = "|{horizontal tabulation}|"
                    exp.radManyFiles.Checked = (strFormat = "TabMany")
            End Select
            If strFormat = "Database" AndAlso exp.cboDatabase.Items.Contains("ExportTestsSaved") Then
                exp.cboDatabase.SelectedItem = "ExportTestsSaved"
                Click(exp.btnExport)
            ElseIf strFormat = "Database" Then
                Click(exp.btnCreateDatabase)
            ElseIf strPath = "" Then
                Click(exp.btnExport)
            Else
                Click(exp.btnFileLocation)
            End If
            Return True
        End If
        ' New database: a name beginning with a digit is refused first, then the good one is made.
        Dim create As frmCreateDatabase = TryCast(frm, frmCreateDatabase)
        If create IsNot Nothing Then
            dlgCreate = create
            create.txtNewDBName.Text = "9ExportTestsSaved"
            Click(create.OK_Button)
            Return True
        End If
        If frm.Text = "Invalid database name" Then
            Click(FindButton(frm, "OK"))
            Later(Sub()
                      dlgCreate.txtNewDBName.Text = "ExportTestsSaved"
                      Click(dlgCreate.OK_Button)
                      Later(Sub()
                                boolCreateOpen = dlgCreate.Visible
                                dlgExport.cboDatabase.SelectedItem = "ExportTestsSaved"
                                Click(dlgExport.btnExport)
                            End Sub)
                  End Sub)
            Return True
        End If
        If FillFileDialog(frm, strPath) Then
            Later(Sub() Click(dlgExport.btnExport))
            Return True
        End If
        Return False
    End Function

    Private Function Lines(ByVal strFile As String) As String()
        Return File.ReadAllLines(strFile).Where(Function(l) l.Trim() <> "").ToArray()
    End Function

    Private Function Cells(ByVal strFile As String, ByVal intLine As Integer) As String()
        Return Lines(strFile)(intLine).Split(vbTab)
    End Function

    Private Function Field(ByVal strLine As String, ByVal strDelimiter As String, ByVal intField As Integer) As String
        Return strLine.Split(strDelimiter)(intField)
    End Function

End Class
