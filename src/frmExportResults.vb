''' <summary>
''' Lets the user choose where query results go (delimited, fixed-length or XML files, Excel, or a
''' table in a server database) and stores those choices in shared global variables. On load, the
''' form fills its combo boxes and radio buttons from the current globals, turning tab and CR+LF
''' characters into readable placeholder tokens. When Export is clicked, SaveToFile turns the tokens
''' back into characters and writes the globals. SaveToFile returns True to mean "stay open" after a
''' validation message, so the dialog closes with OK only when it returns False. Helper dialogs for
''' special text and database creation are shown modally, and their results are fed back into the
''' combo boxes and the database list.
''' </summary>
Public Class frmExportResults
    Private objFileInfo As System.IO.FileInfo
    Private strFileExtension As String
    Private strFileName As String
    Private strDirectoryName As String
    Private strFileExists As String

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Try
            ' The sense is inverted: True means validation failed and the user must correct the
            ' form, so only a False result closes the dialog with OK. An exception caught inside
            ' SaveToFile also leaves its result False and closes the dialog.
            If SaveToFile() Then
            Else
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If
            Exit Sub
        Catch ex As System.Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
            Exit Sub
        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmSaveGridsToFiles_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            With cboFieldDelimiter
                .Items.Clear()
                ' Placeholder tokens stand in for characters a combo box cannot show readably;
                ' SaveToFile swaps them back, so the tab token becomes Chr(9).
                .Items.Add("|{horizontal tabulation}|")
                .Items.Add(",")
            End With

            With cboRecordDelimiter
                .Items.Clear()
                .Items.Add("|{carriage return + line feed combo}|")
            End With

            With cboReplaceDelimiter
                .Items.Clear()
                .Items.Add("|{carriage return + line feed combo}|")
                .Items.Add("|{horizontal tabulation}|")
            End With

            ' These are set as a baseline; the saved gstrExportFormat below re-checks the matching
            ' option, and the Tag check can then clear the database option.
            radToFiles.Checked = True
            radToDatabase.Checked = True
            radExcel.Checked = True

            ' The server name comes from a global, and the ampersand before D makes Alt+D the
            ' mnemonic for this option.
            radToDatabase.Text = "Save to a &Database on server " & gstrSQLServerName

            If gstrExportFormat = "FixedLengthFile" Or gstrExportFormat = "DelimitedFile" Or gstrExportFormat = "XMLFile" Then
                radToFiles.Checked = True
            ElseIf gstrExportFormat = "ExcelFile" Then
                radExcel.Checked = True
            ElseIf gstrExportFormat = "DatabaseTables" Then
                radToDatabase.Checked = True
            End If

            ' The Tag value is compared as text; a caller that sets it to NoDatabaseExporting
            ' before showing the form disables the database destination.
            If Me.Tag = "NoDatabaseExporting" Then
                radToDatabase.Enabled = False
                radToDatabase.Checked = False
            End If

            If gboolExportOneFile = False Then
                radOneFile.Checked = False
                radManyFiles.Checked = True
            Else
                radOneFile.Checked = True
                radManyFiles.Checked = False
            End If

            ' An empty spec leaves the label with its designer text.
            If gstrExportFileSpec <> "" Then
                lblFileSpec.Text = gstrExportFileSpec
            End If

            ' Saved delimiters are restored only for the delimited format. The field and record
            ' delimiters each map one special character to its token, while the replace delimiter
            ' maps both; a stored field delimiter of Chr(9) shows as the tab token.
            If gstrExportFormat = "DelimitedFile" Then
                radDelimitedText.Checked = True
                cboReplaceDelimiter.Text = Replace(Replace(gstrExportReplaceDelimiter, Chr(9), "|{horizontal tabulation}|"), vbCrLf, "|{carriage return + line feed combo}|")
                cboFieldDelimiter.Text = Replace(gstrExportFieldDelimiter, Chr(9), "|{horizontal tabulation}|")
                cboRecordDelimiter.Text = Replace(gstrExportRecordDelimiter, vbCrLf, "|{carriage return + line feed combo}|")
                chkIncludeColumnHeaders.Checked = gboolExportIncludeColumnHeader
            End If

            ' Any combo still empty gets its first item: tab for the field delimiter, CR+LF for
            ' the record delimiter and CR+LF for the replace delimiter.
            If cboReplaceDelimiter.Text = "" And cboReplaceDelimiter.Items.Count > 0 Then
                cboReplaceDelimiter.SelectedIndex = 0
            End If

            If cboFieldDelimiter.Text = "" And cboFieldDelimiter.Items.Count > 0 Then
                cboFieldDelimiter.SelectedIndex = 0
            End If

            If cboRecordDelimiter.Text = "" And cboRecordDelimiter.Items.Count > 0 Then
                cboRecordDelimiter.SelectedIndex = 0
            End If

            ' Writes the checkbox back at once, so the global matches the form even when no
            ' delimited settings were restored.
            gboolExportIncludeColumnHeader = chkIncludeColumnHeaders.Checked

            RefreshDatabaseList()

            Exit Sub
        Catch ex As System.Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
            Exit Sub
        End Try
    End Sub

    Private Sub RefreshDatabaseList()
        Try
            Dim i As Integer

            ' Clearing first lets this run again after a database is created without duplicating
            ' entries.
            cboDatabase.Items.Clear()

            ' The gstr_DB_ arrays are read as parallel arrays sharing one index; only entries with
            ' CreateTables "1" and SystemDatabaseInd "0" are listed, by name.
            For i = 0 To UBound(gstr_DB_DatabaseID)
                If gstr_DB_CreateTables(i) = "1" And gstr_DB_SystemDatabaseInd(i) = "0" Then
                    cboDatabase.Items.Add(gstr_DB_DatabaseName(i))
                End If
            Next

            Exit Sub
        Catch ex As System.Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
            Exit Sub
        End Try
    End Sub

    Private Sub SpecifyFileSpec()
        Try
            SaveFileDialog1.RestoreDirectory = True
            SaveFileDialog1.Filter = "All files (*.*)|*.*"
            SaveFileDialog1.FilterIndex = 1
            ' With the all-files filter and DefaultExt .txt, a name typed without an extension
            ' gets .txt added.
            SaveFileDialog1.DefaultExt = ".txt"

            ' On Cancel the previous spec and label stay unchanged.
            If SaveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' The global is written immediately, so the chosen path persists even if the
                ' export is later cancelled.
                gstrExportFileSpec = SaveFileDialog1.FileName
                lblFileSpec.Text = SaveFileDialog1.FileName
            End If

            Exit Sub
        Catch ex As System.Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
            Exit Sub
        End Try
    End Sub

    Private Sub btnFileLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFileLocation.Click
        SpecifyFileSpec()
    End Sub

    Private Sub radToFiles_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radToFiles.CheckedChanged
        If radToFiles.Checked = True Then
            grpFileFormat.Enabled = True
        Else
            grpFileFormat.Enabled = False
        End If
    End Sub

    Private Sub radToDatabase_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radToDatabase.CheckedChanged
        If radToDatabase.Checked = True Then
            grpDatabase.Enabled = True
        Else
            grpDatabase.Enabled = False
        End If
    End Sub

    Private Function SaveToFile() As Boolean
        Dim boolFile As Boolean

        boolFile = False
        ' Returns True when the form must stay open because a check failed, and False otherwise;
        ' the globals are written as side effects along the way.
        SaveToFile = False

        Try
            ' Cleared first so later branches overwrite it in turn (delimited, fixed-length, XML,
            ' Excel, database), and the last checked option wins.
            gstrExportFormat = ""

            If radToFiles.Checked = True Then
                If radDelimitedText.Checked = True Then
                    ' Tokens are converted back to real characters, reversing the Load step.
                    gstrExportFieldDelimiter = Replace(cboFieldDelimiter.Text, "|{horizontal tabulation}|", Chr(9))
                    gstrExportRecordDelimiter = Replace(cboRecordDelimiter.Text, "|{carriage return + line feed combo}|", vbCrLf)
                    gstrExportFormat = "DelimitedFile"
                End If

                If radFixedLength.Checked = True Then
                    gstrExportFormat = "FixedLengthFile"
                End If

                ' The replace delimiter is stored only when a delimited or fixed-length format has
                ' been set at this point.
                If gstrExportFormat = "DelimitedFile" Or gstrExportFormat = "FixedLengthFile" Then
                    gstrExportReplaceDelimiter = Replace(Replace(cboReplaceDelimiter.Text, "|{horizontal tabulation}|", Chr(9)), "|{carriage return + line feed combo}|", vbCrLf)
                End If

                If radXML.Checked = True Then
                    gstrExportFormat = "XMLFile"
                End If

                gboolExportOneFile = radOneFile.Checked
                gboolExportIncludeColumnHeader = chkIncludeColumnHeaders.Checked

                If gstrExportFormat = "XMLFile" Or gstrExportFormat = "DelimitedFile" Or gstrExportFormat = "FixedLengthFile" Then
                    ' With no spec chosen, this block is skipped, boolFile stays False, and the
                    ' check below returns True without showing a message.
                    If gstrExportFileSpec <> "" Then
                        objFileInfo = My.Computer.FileSystem.GetFileInfo(gstrExportFileSpec)

                        ' Many files need only a folder, while one file needs a directory, name
                        ' and extension; with One file selected, C:\Out\results has no extension
                        ' and is rejected.
                        If radOneFile.Checked = False And objFileInfo.DirectoryName <> "" Then
                            boolFile = True
                        ElseIf radOneFile.Checked = True And objFileInfo.Extension <> "" And objFileInfo.Name <> "" And objFileInfo.DirectoryName <> "" Then
                            boolFile = True
                        Else
                            If radOneFile.Checked = True Then
                                boolFile = False
                                MsgBox("Please specify a valid path and file name to save to.", MsgBoxStyle.Information, "Invalid File")
                                btnFileLocation.Focus()
                                SaveToFile = True
                            Else
                                boolFile = False
                                MsgBox("Please specify a valid folder to save to.", MsgBoxStyle.Information, "Invalid File")
                                btnFileLocation.Focus()
                                SaveToFile = True
                            End If
                        End If
                    End If

                    ' Any failure in the file checks ends the function here, before the Excel and
                    ' database branches run.
                    If boolFile = False Or SaveToFile = True Then
                        SaveToFile = True
                        Exit Function
                    End If
                End If
            End If

            ' Excel overrides any file format set above.
            If radExcel.Checked = True Then
                gstrExportFormat = "ExcelFile"
            End If

            If radToDatabase.Checked = True Then
                ' Trim rejects a blank or whitespace-only database name; returning True keeps the
                ' form open.
                If Trim(cboDatabase.Text) = "" Then
                    MsgBox("Invalid database selection.", MsgBoxStyle.Information, "Invalid database selection")

                    SaveToFile = True

                    Exit Function
                Else
                    gstrExportFormat = "DatabaseTables"
                    gstrSaveToDatabaseName = cboDatabase.Text
                End If
            End If

            ' Reaching here returns False, which lets the caller close the form with OK.
            Exit Function
        Catch ex As System.Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
            Exit Function
        End Try
    End Function

    Private Sub btnFieldDelimiter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFieldDelimiter.Click
        ' Disposing the default instance first gives a fresh form each time, and the Tag is set on
        ' that instance before it is shown.
        frmAddSpecialText.Dispose()
        frmAddSpecialText.Tag = "DisableSpecialCharacters"
        frmAddSpecialText.ShowDialog()
        frmAddSpecialText.Dispose()

        ' Whatever gstrSpecialText holds after the dialog closes is appended to the current text
        ' rather than replacing it.
        cboFieldDelimiter.Text = cboFieldDelimiter.Text & gstrSpecialText
    End Sub

    Private Sub btnRecordDelimiter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRecordDelimiter.Click
        ' Same sequence as the field delimiter button, appending to the record delimiter.
        frmAddSpecialText.Dispose()
        frmAddSpecialText.Tag = "DisableSpecialCharacters"
        frmAddSpecialText.ShowDialog()
        frmAddSpecialText.Dispose()

        cboRecordDelimiter.Text = cboRecordDelimiter.Text & gstrSpecialText
    End Sub

    Private Sub btnReplaceDelimiter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReplaceDelimiter.Click
        ' Same sequence again, appending to the replace delimiter.
        frmAddSpecialText.Dispose()
        frmAddSpecialText.Tag = "DisableSpecialCharacters"
        frmAddSpecialText.ShowDialog()
        frmAddSpecialText.Dispose()

        cboReplaceDelimiter.Text = cboReplaceDelimiter.Text & gstrSpecialText
    End Sub

    Private Sub radDelimitedText_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radDelimitedText.CheckedChanged
        ' Delimited text turns the field delimiter controls back on after the fixed-length handler
        ' has disabled them.
        If radFixedLength.Checked = True Or radDelimitedText.Checked = True Then
            grpDelimiters.Enabled = True

            lblFieldDelimiter.Enabled = True
            cboFieldDelimiter.Enabled = True
        Else
            grpDelimiters.Enabled = False
        End If
    End Sub

    Private Sub radFixedLength_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radFixedLength.CheckedChanged
        If radFixedLength.Checked = True Or radDelimitedText.Checked = True Then
            grpDelimiters.Enabled = True

            ' SaveToFile reads no field delimiter for fixed-length output, so the combo is
            ' disabled and emptied; switching back to delimited leaves it empty until the user
            ' chooses one.
            lblFieldDelimiter.Enabled = False
            cboFieldDelimiter.Enabled = False
            cboFieldDelimiter.Text = ""
        Else
            grpDelimiters.Enabled = False
        End If
    End Sub

    Private Sub radExcel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If radExcel.Checked = True Then
            btnFileLocation.Enabled = False
            lblFileSpec.Enabled = False
        Else
            btnFileLocation.Enabled = True
            lblFileSpec.Enabled = True
        End If
    End Sub

    Private Sub btnCreateDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateDatabase.Click
        ' A fresh instance of the create-database form is shown each time, and afterwards the list
        ' is rebuilt from the global arrays so any database they now include can be picked.
        frmCreateDatabase.Dispose()
        frmCreateDatabase.ShowDialog()

        RefreshDatabaseList()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        MsgBox("Results can be exported as text or XML files, loaded into Excel, or saved to a database." & vbCrLf & vbCrLf & _
            "Saving to a delimited text file allows you to choose a column and row delimiter (special characters can be used as delimiters).  If you have multiple result sets, you can save each result set into its own file or combine them into one file." & vbCrLf & vbCrLf & _
            "Saving as XML will generate two files, one for the schema and the other for data." & vbCrLf & vbCrLf & _
            "Loading into Excel will launch Excel and import your results into one or more worksheet.  Depending on your version of Excel there may be limits to how many rows and columns are allowed." & vbCrLf & vbCrLf & _
            "Saving your results to a database requires that you have CREATE TABLE and ALTER SCHEMA permissions.  New tables will be created to store your results.", MsgBoxStyle.Information, "Help")
    End Sub
End Class
