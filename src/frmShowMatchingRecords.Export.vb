' Exports the matching records from every result grid on the form to an Excel workbook, XML data
' and schema files, delimited or fixed-length text files, or repository database tables. The
' export timer's tick disables the timer, asks for settings in an export dialog, and then branches
' on the chosen format. The output paths and options come from shared global settings. Grid
' positions are mapped back to the database, owner and table names through ObjectIndex. The other
' members stop the form's timers, recompute the search deadline from the search definition form,
' close the form and show help text.
Option Explicit On

Imports System.IO

Partial Public Class frmShowMatchingRecords
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' intResult2 decides what the Finally block reports: 0 means failure and shows "Save was
    ''' unsuccessful", 1 means a branch finished, and 2 means the dialog was cancelled. Across every
    ''' format, grid column 0 and grid rows 0 and 1 are never exported as data.
    ''' </summary>
    Private Sub TimerExport_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerExport.Tick
        'export to file or excel or into databases
        Dim inti, intj, inti2, intResult2 As Integer
        ' Sized to one element here. The fixed-length branch ReDims it for each grid and indexes
        ' it by grid column number, so element 0 is never used.
        Dim intColumnWidth(0) As Integer
        Dim rowData As DataRow
        Dim dt As DataTable
        Dim fi As FileInfo
        Dim strValue As String
        Dim sw As StreamWriter
        Dim strOutputHeader As String
        Dim strOutputRecord As String
        Dim strFilePath As String
        Dim strFilePath2 As String
        Dim Obj(,) As Object

        Dim intRow As Integer
        Dim intColumn As Integer
        Dim strExcelVersion As String
        Dim xlapp As Excel.Application

        Try
            Me.Cursor = Cursors.WaitCursor
            ' Microsoft.VisualBasic.Timer returns seconds since midnight. The Finally block passes
            ' this value to gCurrentTimerSeconds to show the elapsed time.
            lngStartTime = CLng(Microsoft.VisualBasic.Timer) 'used for timing bar on status bar

            ' The timer only starts the export, so it is disabled first to stop another tick from
            ' firing while the modal dialog is open.
            TimerExport.Enabled = False
            ' Disposing the default instance means the next access creates a fresh dialog. It does
            ' not reuse the last export's state.
            frmExportResults.Dispose()
            frmExportResults.Tag = ""

            intResult2 = 0
            ' Any result other than OK skips every branch and sets intResult2 to 2, so a cancelled
            ' dialog shows no failure message.
            If frmExportResults.ShowDialog() = Windows.Forms.DialogResult.OK Then

                'excel
                If gstrExportFormat = "ExcelFile" Then
                    Me.Cursor = Cursors.WaitCursor
                    ' Start with a 1x1 array. Each grid later ReDims it to that grid's size.
                    ReDim Obj(0, 0)

                    xlapp = New Excel.ApplicationClass
                    strExcelVersion = xlapp.Version

                    'set maximum columns and rows based on excel version http://office.microsoft.com/en-us/excel-help/excel-specifications-and-limits-HP010342495.aspx
                    If CDbl(strExcelVersion) >= 12 Then         'excel 2007
                        intRow = 1000000 '1 million, plus headers
                        intColumn = 16384
                    ElseIf CDbl(strExcelVersion) >= 8 Then          'excel 2000 to 2003
                        intRow = 65536 '64 thousand
                        intColumn = 256
                    Else
                        intRow = 16384 '16 thousand
                        intColumn = 256

                    End If

                    xlapp.Workbooks.Add()
                    strFilePath = CStr(gstrExportFileSpec)

                    ' Worksheets.Add inserts the new sheet before the active sheet. Walking the
                    ' grids from the highest index down to 0 therefore leaves grid 0's sheet first
                    ' in the workbook.
                    For inti = intDataGridViewsHighestIndex To 0 Step -1
                        xlapp.Worksheets.Add()
                        ' Each sheet is named index_database_owner_table, cut to 30 characters,
                        ' with spaces then removed. The index prefix keeps the names distinct when
                        ' two grids share a table name.
                        xlapp.ActiveSheet.Name = Replace(Strings.Left(CStr(inti) & "_" & strDatabaseName(ObjectIndex(inti)) & "_" & strOwnerName(ObjectIndex(inti)) & "_" & strTableName(ObjectIndex(inti)), 30), " ", "")

                        xlapp.Visible = True
                        xlapp.Range("A1").Value = "Loading the DataSet...."
                        xlapp.ScreenUpdating = False
                        ' A grid at or over the row cap stops the whole loop. Because inti is then
                        ' still 0 or more, intResult2 stays 0 and the failure message appears
                        ' after this warning.
                        If DataGridView(inti).Rows.Count >= intRow Then
                            MsgBox("You are about to export " & CStr(DataGridView(inti).Rows.Count) & " rows into Excel.  The version of Excel you are using allows a maximum of " & CStr(intRow) & " rows.  Please reduced the number of rows.", MsgBoxStyle.Information, "Error loading into Excel")
                            Exit For
                        ElseIf DataGridView(inti).Rows.Count > 0 Then
                            If DataGridView(inti).Columns.Count >= intColumn Then
                                MsgBox("You are about to export " & CStr(DataGridView(inti).Columns.Count) & " columns into Excel.  The version of Excel you are using allows a maximum of " & CStr(intColumn) & " columns.  Please reduced the number of columns.", MsgBoxStyle.Information, "Error loading into Excel")
                                Exit For
                            Else

                                ' Array row 0 holds the qualified table name, row 1 the column
                                ' names, and rows 2 onward the data at the same row numbers as the
                                ' grid. Grid column j is stored in array column j-1.
                                ReDim Obj(DataGridView(inti).Rows.Count, DataGridView(inti).Columns.Count - 1)
                                Obj(0, 0) = strDatabaseName(ObjectIndex(inti)) & "." & strOwnerName(ObjectIndex(inti)) & "." & strTableName(ObjectIndex(inti))
                                For intj = 1 To DataGridView(inti).Columns.Count - 1
                                    If IsDBNull(DataGridView(inti).Columns(intj).Name.ToString) = True Then
                                        Obj(1, intj - 1) = ""
                                    ElseIf DataGridView(inti).Columns(intj).Name.ToString = Nothing Then
                                        Obj(1, intj - 1) = ""
                                    Else
                                        Obj(1, intj - 1) = DataGridView(inti).Columns(intj).Name.ToString
                                    End If
                                Next intj

                                ' Array rows 0 and 1 are filled above, so data is copied starting
                                ' from grid row 2.
                                For inti2 = 2 To DataGridView(inti).Rows.Count - 1
                                    For intj = 1 To DataGridView(inti).Columns.Count - 1
                                        If IsDBNull(DataGridView(inti).Rows(inti2).Cells(intj).Value) = True Then
                                            Obj(inti2, intj - 1) = ""
                                        ElseIf DataGridView(inti).Rows(inti2).Cells(intj).Value = Nothing Then
                                            Obj(inti2, intj - 1) = ""
                                        Else
                                            Obj(inti2, intj - 1) = DataGridView(inti).Rows(inti2).Cells(intj).Value.ToString
                                        End If
                                    Next intj
                                Next inti2

                                ' After the loops, inti2 equals Rows.Count and intj equals
                                ' Columns.Count. For example, a grid with 5 rows and 4 columns
                                ' gives a 6x4 array and a 5x4 range, so the unfilled last array
                                ' row is not written.
                                xlapp.Range("A1").Resize(inti2, intj).Value = Obj
                                xlapp.ScreenUpdating = True

                            End If

                        End If

                    Next inti
                    xlapp.ScreenUpdating = True

                    ' The loop counter is -1 only when every grid was processed without an Exit
                    ' For. Only then is the export counted as a success.
                    If inti < 0 Then intResult2 = 1

                    If intResult2 = 1 Then
                        MsgBox("Successfully loaded into excel workbooks.", MsgBoxStyle.Information, "Completed loading into Excel")
                    End If

                End If

                'xml
                If gstrExportFormat = "XMLFile" Then
                    Me.Cursor = Cursors.WaitCursor
                    ' This first table is a placeholder. It is disposed and replaced at the start
                    ' of each grid's pass.
                    dt = New DataTable("ExportTable")

                    ' Only the directory of the chosen file is used. Each grid writes its own
                    ' database_owner_table .xml and .xsd pair there, overwriting any earlier pair
                    ' with the same name.
                    fi = My.Computer.FileSystem.GetFileInfo(CStr(gstrExportFileSpec))
                    For inti = 0 To intDataGridViewsHighestIndex
                        strFilePath2 = Path.Combine(fi.Directory.ToString, strDatabaseName(ObjectIndex(inti)) & "_" & strOwnerName(ObjectIndex(inti)) & "_" & strTableName(ObjectIndex(inti)) & ".xml")
                        strFilePath = Path.Combine(fi.Directory.ToString, strDatabaseName(ObjectIndex(inti)) & "_" & strOwnerName(ObjectIndex(inti)) & "_" & strTableName(ObjectIndex(inti)) & ".xsd")

                        dt.Dispose()
                        ' A new table for each grid keeps one grid's columns and rows out of the
                        ' next grid's files.
                        dt = New DataTable("ExportedRecord")

                        'define columns
                        For intj = 1 To DataGridView(inti).Columns.Count - 1
                            If IsDBNull(DataGridView(inti).Columns(intj).HeaderText) = True Then
                                dt.Columns.Add("", Type.GetType("System.String"))
                            ElseIf DataGridView(inti).Columns(intj).HeaderText = Nothing Then
                                dt.Columns.Add("", Type.GetType("System.String"))
                            Else
                                If gboolExportIncludeColumnHeader = True Then
                                    dt.Columns.Add(DataGridView(inti).Columns(intj).HeaderText, Type.GetType("System.String"))
                                Else
                                    dt.Columns.Add("", Type.GetType("System.String"))
                                End If
                            End If
                        Next intj

                        'add actual rows
                        For inti2 = 2 To DataGridView(inti).Rows.Count - 1
                            rowData = dt.NewRow()

                            For intj = 1 To DataGridView(inti).Columns.Count - 1
                                If IsDBNull(DataGridView(inti).Rows(inti2).Cells(intj).Value) = True Then
                                    rowData(intj - 1) = ""
                                ElseIf DataGridView(inti).Rows(inti2).Cells(intj).Value = Nothing Then
                                    rowData(intj - 1) = ""
                                Else
                                    rowData(intj - 1) = DataGridView(inti).Rows(inti2).Cells(intj).Value.ToString
                                End If
                            Next intj

                            dt.Rows.Add(rowData)
                        Next inti2

                        'databuilt, output it
                        dt.WriteXmlSchema(strFilePath)
                        dt.WriteXml(strFilePath2)

                    Next inti

                    ' Set unconditionally, because any failure in the loop jumps to the Catch
                    ' block before this line.
                    intResult2 = 1

                    If intResult2 = 1 Then
                        MsgBox("Successfully exported into XML data and schema files (.XML and .XSD.) located in folder " & fi.DirectoryName, MsgBoxStyle.Information, "Completed loading into Excel")
                    End If
                End If

                'comma, tab, pipe and fixed length
                If gstrExportFormat = "DelimitedFile" Or gstrExportFormat = "FixedLengthFile" Then
                    Me.Cursor = Cursors.WaitCursor
                    ' The directory and extension of the chosen file are reused for the per-table
                    ' file names.
                    fi = My.Computer.FileSystem.GetFileInfo(CStr(gstrExportFileSpec))

                    For inti = 0 To intDataGridViewsHighestIndex

                        ' In one-file mode, grid 0 overwrites the chosen file and later grids
                        ' append to it. Otherwise, each grid overwrites its own
                        ' database_owner_table file, which keeps the chosen extension.
                        If gboolExportOneFile = False Then
                            strFilePath = Path.Combine(fi.Directory.ToString, strDatabaseName(ObjectIndex(inti)) & "_" & strOwnerName(ObjectIndex(inti)) & "_" & strTableName(ObjectIndex(inti)) & fi.Extension)
                            sw = My.Computer.FileSystem.OpenTextFileWriter(strFilePath, False)
                        Else
                            strFilePath = CStr(gstrExportFileSpec)
                            If inti = 0 Then
                                sw = My.Computer.FileSystem.OpenTextFileWriter(strFilePath, False)
                            Else
                                sw = My.Computer.FileSystem.OpenTextFileWriter(strFilePath, True)
                            End If
                        End If


                        ' Each column's width is the longest of its cell text and its column Name.
                        ' For example, cells "abc" and "12345" with the name "id" give a width of
                        ' 5. Names count even when headers are not written.
                        If gstrExportFormat = "FixedLengthFile" Then 'determine max width for each column
                            ReDim intColumnWidth(DataGridView(inti).Columns.Count - 1)
                            For inti2 = 2 To DataGridView(inti).Rows.Count - 1
                                For intj = 1 To DataGridView(inti).Columns.Count - 1
                                    If IsDBNull(DataGridView(inti).Rows(inti2).Cells(intj).Value) = True Then
                                    ElseIf DataGridView(inti).Rows(inti2).Cells(intj).Value = Nothing Then
                                    Else
                                        If intColumnWidth(intj) < Len(DataGridView(inti).Rows(inti2).Cells(intj).Value.ToString) Then
                                            intColumnWidth(intj) = Len(DataGridView(inti).Rows(inti2).Cells(intj).Value.ToString)
                                        End If
                                    End If
                                Next intj
                            Next inti2

                            For intj = 1 To DataGridView(inti).Columns.Count - 1
                                If IsDBNull(DataGridView(inti).Columns(intj).Name) = True Then
                                ElseIf DataGridView(inti).Columns(intj).Name = Nothing Then
                                Else
                                    If intColumnWidth(intj) < Len(DataGridView(inti).Columns(intj).Name.ToString) Then
                                        intColumnWidth(intj) = Len(DataGridView(inti).Columns(intj).Name.ToString)
                                    End If
                                End If
                            Next intj

                        End If

                        'display headers
                        If gboolExportIncludeColumnHeader = True Then
                            ' Pass 0 writes the column names and pass 1 writes a separator line
                            ' under them.
                            For inti2 = 0 To 1

                                strOutputHeader = ""
                                For intj = 1 To DataGridView(inti).Columns.Count - 1

                                    If inti2 = 0 Then
                                        If IsDBNull(DataGridView(inti).Columns(intj).Name) = True Then
                                            strValue = ""
                                        ElseIf DataGridView(inti).Columns(intj).Name = Nothing Then
                                            strValue = ""
                                        Else
                                            strValue = DataGridView(inti).Columns(intj).Name.ToString
                                        End If

                                        ' Delimiter characters inside a name are replaced with
                                        ' gstrExportReplaceDelimiter so that the name cannot split
                                        ' a field or a record.
                                        If InStr(strValue, gstrExportFieldDelimiter) > 0 Or InStr(strValue, gstrExportRecordDelimiter) > 0 Then
                                            strValue = Replace(strValue, gstrExportFieldDelimiter, gstrExportReplaceDelimiter)
                                            strValue = Replace(strValue, gstrExportRecordDelimiter, gstrExportReplaceDelimiter)
                                        End If
                                    Else
                                        'fixed length
                                        If gstrExportFormat = "FixedLengthFile" Then
                                            ' The separator is one character shorter than the
                                            ' column, which leaves a space between columns. A
                                            ' width of 5 gives "====" padded to "==== ".
                                            If intColumnWidth(intj) > 0 Then
                                                strValue = StrDup(intColumnWidth(intj) - 1, "=")
                                            Else
                                                strValue = StrDup(intColumnWidth(intj), "=")
                                            End If
                                        Else
                                            strValue = "===="
                                        End If
                                    End If

                                    If intj = 1 Then
                                        If gstrExportFormat = "FixedLengthFile" Then
                                            ' Left of the value plus width spaces pads or
                                            ' truncates the text to exactly the column width. With
                                            ' a width of 5, "ab" becomes "ab   " and "abcdefg"
                                            ' becomes "abcde".
                                            strOutputHeader = Strings.Left(strValue & Space(intColumnWidth(intj)), intColumnWidth(intj))
                                        Else
                                            strOutputHeader = strValue
                                        End If
                                    Else
                                        If gstrExportFormat = "FixedLengthFile" Then
                                            strOutputHeader = strOutputHeader & Strings.Left(strValue & Space(intColumnWidth(intj)), intColumnWidth(intj))
                                        Else
                                            ' Delimited output puts the field delimiter between
                                            ' values only, so a line has no leading or trailing
                                            ' delimiter.
                                            strOutputHeader = strOutputHeader & gstrExportFieldDelimiter & strValue
                                        End If
                                    End If

                                Next intj
                                sw.WriteLine(strOutputHeader)
                            Next inti2
                        End If

                        ' Data lines start at grid row 2. Null or Nothing cells are written as
                        ' empty fields.
                        For inti2 = 2 To DataGridView(inti).Rows.Count - 1
                            strOutputRecord = ""

                            For intj = 1 To DataGridView(inti).Columns.Count - 1
                                If IsDBNull(DataGridView(inti).Rows(inti2).Cells(intj).Value) = True Then
                                    strValue = ""
                                ElseIf DataGridView(inti).Rows(inti2).Cells(intj).Value = Nothing Then
                                    strValue = ""
                                Else
                                    strValue = DataGridView(inti).Rows(inti2).Cells(intj).Value.ToString
                                End If

                                ' The same delimiter replacement as the header runs for
                                ' fixed-length output too, so a fixed-length file never contains
                                ' the delimiter characters.
                                If InStr(strValue, gstrExportFieldDelimiter) > 0 Or InStr(strValue, gstrExportRecordDelimiter) > 0 Then
                                    strValue = Replace(strValue, gstrExportFieldDelimiter, gstrExportReplaceDelimiter)
                                    strValue = Replace(strValue, gstrExportRecordDelimiter, gstrExportReplaceDelimiter)
                                End If

                                If intj = 1 Then
                                    If gstrExportFormat = "FixedLengthFile" Then
                                        strOutputRecord = Strings.Left(strValue & Space(intColumnWidth(intj)), intColumnWidth(intj))
                                    Else
                                        strOutputRecord = strValue
                                    End If
                                Else
                                    If gstrExportFormat = "FixedLengthFile" Then
                                        strOutputRecord = strOutputRecord & Strings.Left(strValue & Space(intColumnWidth(intj)), intColumnWidth(intj))
                                    Else
                                        strOutputRecord = strOutputRecord & gstrExportFieldDelimiter & strValue
                                    End If
                                End If

                            Next intj
                            sw.WriteLine(strOutputRecord)
                        Next inti2

                        ' Closing the writer after each grid flushes it. In one-file mode, the
                        ' next grid reopens the same file in append mode.
                        sw.Close()

                    Next inti

                    intResult2 = 1

                    If intResult2 = 1 Then
                        MsgBox("Saved successfully. The text files are located in " & fi.DirectoryName, MsgBoxStyle.Information, "Saved completed")
                    End If

                End If

                'save to database
                If gstrExportFormat = "DatabaseTables" Then
                    Me.Cursor = Cursors.WaitCursor

                    ' The query text comes from one of two resource templates, chosen by whether
                    ' the repository database is tempdb. The project ID is then substituted into
                    ' it.
                    If gstrRepositoryDatabaseName = "tempdb" Then
                        QueryString = Replace(My.Resources.SaveDataGridToDatabaseTempdb, "<<PROJECTID>>", gstrProjectID)
                    Else
                        QueryString = Replace(My.Resources.SaveDataGridToDatabase, "<<PROJECTID>>", gstrProjectID)
                    End If

                    QueryString = Replace(QueryString, "<<QUERYTYPE>>", "N'SaveDataGrids'")
                    ' The target database name is sent as an N'' Unicode literal with its single
                    ' quotes doubled, so a quote in the name stays inside the literal.
                    QueryString = Replace(QueryString, "<<DATABASENAME>>", "N'" & Replace(gstrSaveToDatabaseName, "'", "''") & "'")

                    ' The return code is stored, but the success message below is shown regardless
                    ' of its value.
                    intReturnCode = CInt(gExecuteQueryAndReturnNothing(0, QueryString, 0))
                    intResult2 = 1

                    If intResult2 = 1 Then
                        MsgBox("Saved successfully.  New tables are now available in the " & gstrSaveToDatabaseName & " database.", MsgBoxStyle.Information, "Saved successfully")
                    End If
                    ' Leaving here still runs the Finally block, which resets the status, the
                    ' timer label and the cursor.
                    Exit Sub
                End If
            Else
                intResult2 = 2
            End If
        Catch ex As System.Exception
            ' QueryString is logged even for file exports, where it still holds whatever the last
            ' query set it to. Since intResult2 is usually still 0 here, the failure message
            ' follows in Finally.
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, QueryString)
            TimerExport.Enabled = False
        Finally
            lblStatus.Text = "Status: Done."
            ' The elapsed time is measured from the seconds-since-midnight value captured at the
            ' start of the tick.
            lblQueryTime.Text = "Timer: " & CStr(gCurrentTimerSeconds(lngStartTime) - lngStartTime) & " seconds. "
            Me.Cursor = Cursors.Default

            ' Reached for both thrown errors and an Excel loop stopped by a size limit.
            If intResult2 = 0 Then
                MsgBox("Save was unsuccessful", MsgBoxStyle.Information, "Unsuccessful")
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Stops every timer on the form, including the export timer.
    ''' </summary>
    ''' <summary>
    ''' The position in the object arrays of grid inti's object. Grids are numbered in the order
    ''' their tables finished, so the names are found through the object ID in the grid's Tag.
    ''' </summary>
    Private Function ObjectIndex(ByVal inti As Integer) As Integer
        ' Array.IndexOf returns -1 when no object ID matches the grid's Tag.
        Return Array.IndexOf(strDBObjectID, DataGridView(inti).Tag)
    End Function

    ''' <summary>
    ''' Each timer is disabled only if it is running, so calling this when they are already stopped
    ''' changes nothing.
    ''' </summary>
    Private Sub TurnOffAllTimers()
        'turn off timers
        If Timer1.Enabled Then
            Timer1.Enabled = False
        End If
        If Timer2.Enabled Then
            Timer2.Enabled = False
        End If
        If Timer3.Enabled Then
            Timer3.Enabled = False
        End If
        If Timer5.Enabled Then
            Timer5.Enabled = False
        End If
        If TimerExport.Enabled Then
            TimerExport.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The new deadline is now plus the quantity in the chosen unit, for example 90 with "seconds"
    ''' gives now plus 90 seconds. It is set only when the maximum-search box is checked.
    ''' </summary>
    Private Sub ResetSearchRunDuration()
        'set new DateMaxSearchTime
        Try
            If FrmSearchDefinition.chkMaxSearch.Checked = True Then
                ' Any unit other than the three listed leaves dateMaxSearchTime unchanged.
                Select Case FrmSearchDefinition.cmbMaxSearchUnit.SelectedItem
                    Case "minutes"
                        dateMaxSearchTime = DateAdd(DateInterval.Minute, CDbl(FrmSearchDefinition.numMaxSearchQuantity.Value), Now)
                    Case "hours"
                        dateMaxSearchTime = DateAdd(DateInterval.Hour, CDbl(FrmSearchDefinition.numMaxSearchQuantity.Value), Now)
                    Case "seconds"
                        dateMaxSearchTime = DateAdd(DateInterval.Second, CDbl(FrmSearchDefinition.numMaxSearchQuantity.Value), Now)

                End Select
            End If
        Catch ex As System.Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

    End Sub

    Private Sub btnCloseAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCloseAll.Click
        ' The shared flag is set before closing, so it is already true by the time this form's
        ' closing events run.
        gboolCloseSearchForms = True
        Me.Close()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        MsgBox("Show column definition displays the schema of the column, including whether or not it is part of a primary key or unique index." & vbCrLf & vbCrLf & _
               "Show occurrences displays the number of matches found within each column or row." & vbCrLf & vbCrLf & _
               "Search results can be saved to text or xml files, Excel, or to another database." & vbCrLf & vbCrLf & _
               "You can generates a script to replace the matching results.  Only tables with primary keys are scripted." & vbCrLf & vbCrLf & _
               "You can generates a script to delete search results.  Only tables with primary keys are scripted." & vbCrLf & vbCrLf & _
               "It is safe to stop searching midway.", MsgBoxStyle.Information, "Help")
    End Sub

End Class
