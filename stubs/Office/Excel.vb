' Stand-in for Microsoft Excel automation (Microsoft.Office.Interop.Excel): only the members the
' program's exports call. Workbooks live in memory. Whenever cells are set, the whole worksheet is
' written to <SheetName>.tsv (UTF-8 without BOM, tab-separated, one line per sheet row from row 1,
' an empty field for an empty cell; tabs and line breaks inside a value are written as spaces) in
' the folder named by the environment variable SQLLOCATOR_EXCEL_DIR, or the temp folder if unset.
' A later sheet of the same name overwrites the file.
Imports System.IO

Namespace Microsoft.Office.Interop.Excel

    Public Class Application
        Private mWorkbooks As New Workbooks(Me)
        Friend ActiveWorkbook As Workbook

        Public Property Visible As Boolean
        Public Property ScreenUpdating As Boolean = True

        ' Excel 2016 and later report 16.0.
        Public ReadOnly Property Version As String
            Get
                Return "16.0"
            End Get
        End Property

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return mWorkbooks
            End Get
        End Property

        ' The sheets of the active workbook.
        Public ReadOnly Property Worksheets As Sheets
            Get
                Return ActiveWorkbook.Worksheets
            End Get
        End Property

        ' Object, as in Excel, so callers set .Name late-bound.
        Public ReadOnly Property ActiveSheet As Object
            Get
                Return ActiveWorkbook.Worksheets.ActiveSheet
            End Get
        End Property

        ' A range of the active sheet, addressed by one cell such as "A1".
        Public ReadOnly Property Range(ByVal Cell1 As Object) As Range
            Get
                Return ActiveWorkbook.Worksheets.ActiveSheet.Range(Cell1)
            End Get
        End Property
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Workbooks
        Private mApplication As Application

        Friend Sub New(ByVal app As Application)
            mApplication = app
        End Sub

        ' A new workbook holds one sheet, Sheet1, and becomes the active workbook.
        Public Function Add() As Workbook
            mApplication.ActiveWorkbook = New Workbook
            Return mApplication.ActiveWorkbook
        End Function
    End Class

    Public Class Workbook
        Friend Worksheets As New Sheets
    End Class

    Public Class Sheets
        Private mSheets As New List(Of Worksheet)
        Private mNamed As Integer
        Friend ActiveSheet As Worksheet

        Friend Sub New()
            Add()
        End Sub

        ' The new sheet goes before the active one and becomes active, named Sheet1, Sheet2, ...
        Public Function Add() As Worksheet
            mNamed += 1
            Dim sheet As New Worksheet("Sheet" & mNamed)
            If ActiveSheet Is Nothing Then
                mSheets.Add(sheet)
            Else
                mSheets.Insert(mSheets.IndexOf(ActiveSheet), sheet)
            End If
            ActiveSheet = sheet
            Return sheet
        End Function
    End Class

    Public Class Worksheet
        Private mRows As New List(Of Object())

        Public Property Name As String

        Friend Sub New(ByVal sheetName As String)
            Name = sheetName
        End Sub

        Public ReadOnly Property Range(ByVal Cell1 As Object) As Range
            Get
                ' Column letters then the row number, e.g. "A1" or "AB12".
                Dim strCell As String = UCase(CStr(Cell1))
                Dim intPos As Integer = 0
                Dim intColumn As Integer = 0
                Do While intPos < strCell.Length AndAlso Char.IsLetter(strCell(intPos))
                    intColumn = intColumn * 26 + AscW(strCell(intPos)) - AscW("A"c) + 1
                    intPos += 1
                Loop
                Return New Range(Me, CInt(strCell.Substring(intPos)), intColumn, 1, 1)
            End Get
        End Property

        Friend Sub SetCell(ByVal intRow As Integer, ByVal intColumn As Integer, ByVal value As Object)
            Do While mRows.Count < intRow
                mRows.Add(New Object() {})
            Loop
            Dim cells As Object() = mRows(intRow - 1)
            If cells.Length < intColumn Then
                ReDim Preserve cells(intColumn - 1)
                mRows(intRow - 1) = cells
            End If
            cells(intColumn - 1) = value
        End Sub

        Friend Sub Save()
            Dim strFolder As String = Environment.GetEnvironmentVariable("SQLLOCATOR_EXCEL_DIR")
            If String.IsNullOrEmpty(strFolder) Then strFolder = Path.GetTempPath()
            Directory.CreateDirectory(strFolder)
            Using writer As New StreamWriter(Path.Combine(strFolder, Name & ".tsv"), False, New System.Text.UTF8Encoding(False))
                For Each cells As Object() In mRows
                    Dim fields(cells.Length - 1) As String
                    For intColumn As Integer = 0 To cells.Length - 1
                        If cells(intColumn) IsNot Nothing Then
                            fields(intColumn) = cells(intColumn).ToString.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace(vbTab, " ")
                        End If
                    Next
                    writer.Write(String.Join(vbTab, fields) & vbLf)
                Next
            End Using
        End Sub
    End Class

    Public Class Range
        Private mSheet As Worksheet
        Private mRow, mColumn, mRowCount, mColumnCount As Integer

        Friend Sub New(ByVal sheet As Worksheet, ByVal intRow As Integer, ByVal intColumn As Integer, ByVal intRowCount As Integer, ByVal intColumnCount As Integer)
            mSheet = sheet
            mRow = intRow
            mColumn = intColumn
            mRowCount = intRowCount
            mColumnCount = intColumnCount
        End Sub

        ' The same top-left cell, RowSize rows by ColumnSize columns.
        Public ReadOnly Property Resize(ByVal RowSize As Integer, ByVal ColumnSize As Integer) As Range
            Get
                Return New Range(mSheet, mRow, mColumn, RowSize, ColumnSize)
            End Get
        End Property

        ' A 2-D array fills the range from its first element; cells past the array's end get #N/A
        ' and array elements past the range's end are dropped, as in Excel. Any other value goes
        ' into every cell of the range. The sheet file is then rewritten.
        Public WriteOnly Property Value As Object
            Set(ByVal newValue As Object)
                Dim arr As Array = TryCast(newValue, Array)
                For intRow As Integer = 0 To mRowCount - 1
                    For intColumn As Integer = 0 To mColumnCount - 1
                        If arr Is Nothing OrElse arr.Rank <> 2 Then
                            mSheet.SetCell(mRow + intRow, mColumn + intColumn, newValue)
                        ElseIf intRow < arr.GetLength(0) AndAlso intColumn < arr.GetLength(1) Then
                            mSheet.SetCell(mRow + intRow, mColumn + intColumn, arr.GetValue(arr.GetLowerBound(0) + intRow, arr.GetLowerBound(1) + intColumn))
                        Else
                            mSheet.SetCell(mRow + intRow, mColumn + intColumn, "#N/A")
                        End If
                    Next
                Next
                mSheet.Save()
            End Set
        End Property
    End Class

End Namespace
