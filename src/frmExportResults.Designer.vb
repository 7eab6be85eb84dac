<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportResults
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExportResults))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.btnExport = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.radExcel = New System.Windows.Forms.RadioButton
        Me.grpDatabase = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnCreateDatabase = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.cboDatabase = New System.Windows.Forms.ComboBox
        Me.radToDatabase = New System.Windows.Forms.RadioButton
        Me.radToFiles = New System.Windows.Forms.RadioButton
        Me.grpFileFormat = New System.Windows.Forms.GroupBox
        Me.lblFileSpec = New System.Windows.Forms.Label
        Me.btnFileLocation = New System.Windows.Forms.Button
        Me.grpDelimiters = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnReplaceDelimiter = New System.Windows.Forms.Button
        Me.cboReplaceDelimiter = New System.Windows.Forms.ComboBox
        Me.chkIncludeColumnHeaders = New System.Windows.Forms.CheckBox
        Me.lblRecordDelimiter = New System.Windows.Forms.Label
        Me.radOneFile = New System.Windows.Forms.RadioButton
        Me.radManyFiles = New System.Windows.Forms.RadioButton
        Me.btnRecordDelimiter = New System.Windows.Forms.Button
        Me.cboRecordDelimiter = New System.Windows.Forms.ComboBox
        Me.lblFieldDelimiter = New System.Windows.Forms.Label
        Me.btnFieldDelimiter = New System.Windows.Forms.Button
        Me.cboFieldDelimiter = New System.Windows.Forms.ComboBox
        Me.radXML = New System.Windows.Forms.RadioButton
        Me.radDelimitedText = New System.Windows.Forms.RadioButton
        Me.radFixedLength = New System.Windows.Forms.RadioButton
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.grpDatabase.SuspendLayout()
        Me.grpFileFormat.SuspendLayout()
        Me.grpDelimiters.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.Controls.Add(Me.btnExport, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnHelp, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(398, 433)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(354, 29)
        Me.TableLayoutPanel1.TabIndex = 23
        '
        'btnExport
        '
        Me.btnExport.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnExport.Location = New System.Drawing.Point(129, 3)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(100, 23)
        Me.btnExport.TabIndex = 25
        Me.btnExport.Text = "&OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(243, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(100, 23)
        Me.Cancel_Button.TabIndex = 26
        Me.Cancel_Button.Text = "&Cancel"
        '
        'btnHelp
        '
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnHelp.Location = New System.Drawing.Point(3, 3)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(100, 23)
        Me.btnHelp.TabIndex = 24
        Me.btnHelp.Text = "&Help..."
        Me.btnHelp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnHelp.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.radExcel)
        Me.GroupBox3.Controls.Add(Me.grpDatabase)
        Me.GroupBox3.Controls.Add(Me.radToDatabase)
        Me.GroupBox3.Controls.Add(Me.radToFiles)
        Me.GroupBox3.Controls.Add(Me.grpFileFormat)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 5)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(746, 422)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        '
        'radExcel
        '
        Me.radExcel.AutoSize = True
        Me.radExcel.Location = New System.Drawing.Point(13, 316)
        Me.radExcel.Name = "radExcel"
        Me.radExcel.Size = New System.Drawing.Size(378, 17)
        Me.radExcel.TabIndex = 18
        Me.radExcel.TabStop = True
        Me.radExcel.Text = "Load into Excel.  (Each set of results will be loaded into its own worksheet.)"
        Me.radExcel.UseVisualStyleBackColor = True
        '
        'grpDatabase
        '
        Me.grpDatabase.Controls.Add(Me.Label3)
        Me.grpDatabase.Controls.Add(Me.btnCreateDatabase)
        Me.grpDatabase.Controls.Add(Me.Label1)
        Me.grpDatabase.Controls.Add(Me.cboDatabase)
        Me.grpDatabase.Location = New System.Drawing.Point(28, 371)
        Me.grpDatabase.Name = "grpDatabase"
        Me.grpDatabase.Size = New System.Drawing.Size(693, 45)
        Me.grpDatabase.TabIndex = 20
        Me.grpDatabase.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(453, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(18, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Or"
        '
        'btnCreateDatabase
        '
        Me.btnCreateDatabase.Location = New System.Drawing.Point(477, 11)
        Me.btnCreateDatabase.Name = "btnCreateDatabase"
        Me.btnCreateDatabase.Size = New System.Drawing.Size(107, 23)
        Me.btnCreateDatabase.TabIndex = 22
        Me.btnCreateDatabase.Text = "Create Database..."
        Me.btnCreateDatabase.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Select a database: "
        '
        'cboDatabase
        '
        Me.cboDatabase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDatabase.FormattingEnabled = True
        Me.cboDatabase.Location = New System.Drawing.Point(102, 13)
        Me.cboDatabase.Name = "cboDatabase"
        Me.cboDatabase.Size = New System.Drawing.Size(345, 21)
        Me.cboDatabase.Sorted = True
        Me.cboDatabase.TabIndex = 21
        '
        'radToDatabase
        '
        Me.radToDatabase.AutoSize = True
        Me.radToDatabase.Location = New System.Drawing.Point(13, 348)
        Me.radToDatabase.Name = "radToDatabase"
        Me.radToDatabase.Size = New System.Drawing.Size(120, 17)
        Me.radToDatabase.TabIndex = 19
        Me.radToDatabase.Text = "Save to a &Database"
        Me.radToDatabase.UseVisualStyleBackColor = True
        '
        'radToFiles
        '
        Me.radToFiles.AutoSize = True
        Me.radToFiles.Checked = True
        Me.radToFiles.Location = New System.Drawing.Point(13, 19)
        Me.radToFiles.Name = "radToFiles"
        Me.radToFiles.Size = New System.Drawing.Size(86, 17)
        Me.radToFiles.TabIndex = 2
        Me.radToFiles.TabStop = True
        Me.radToFiles.Text = "Save to &Files"
        Me.radToFiles.UseVisualStyleBackColor = True
        '
        'grpFileFormat
        '
        Me.grpFileFormat.Controls.Add(Me.lblFileSpec)
        Me.grpFileFormat.Controls.Add(Me.btnFileLocation)
        Me.grpFileFormat.Controls.Add(Me.grpDelimiters)
        Me.grpFileFormat.Controls.Add(Me.radXML)
        Me.grpFileFormat.Controls.Add(Me.radDelimitedText)
        Me.grpFileFormat.Controls.Add(Me.radFixedLength)
        Me.grpFileFormat.Location = New System.Drawing.Point(28, 42)
        Me.grpFileFormat.Name = "grpFileFormat"
        Me.grpFileFormat.Size = New System.Drawing.Size(693, 255)
        Me.grpFileFormat.TabIndex = 3
        Me.grpFileFormat.TabStop = False
        Me.grpFileFormat.Text = "Specify File Format"
        '
        'lblFileSpec
        '
        Me.lblFileSpec.AutoSize = True
        Me.lblFileSpec.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileSpec.Location = New System.Drawing.Point(171, 231)
        Me.lblFileSpec.Name = "lblFileSpec"
        Me.lblFileSpec.Size = New System.Drawing.Size(11, 13)
        Me.lblFileSpec.TabIndex = 9
        Me.lblFileSpec.Text = "."
        '
        'btnFileLocation
        '
        Me.btnFileLocation.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnFileLocation.Location = New System.Drawing.Point(19, 226)
        Me.btnFileLocation.Name = "btnFileLocation"
        Me.btnFileLocation.Size = New System.Drawing.Size(145, 23)
        Me.btnFileLocation.TabIndex = 17
        Me.btnFileLocation.Text = "Save to File Location..."
        Me.btnFileLocation.UseVisualStyleBackColor = True
        '
        'grpDelimiters
        '
        Me.grpDelimiters.Controls.Add(Me.Label2)
        Me.grpDelimiters.Controls.Add(Me.btnReplaceDelimiter)
        Me.grpDelimiters.Controls.Add(Me.cboReplaceDelimiter)
        Me.grpDelimiters.Controls.Add(Me.chkIncludeColumnHeaders)
        Me.grpDelimiters.Controls.Add(Me.lblRecordDelimiter)
        Me.grpDelimiters.Controls.Add(Me.radOneFile)
        Me.grpDelimiters.Controls.Add(Me.radManyFiles)
        Me.grpDelimiters.Controls.Add(Me.btnRecordDelimiter)
        Me.grpDelimiters.Controls.Add(Me.cboRecordDelimiter)
        Me.grpDelimiters.Controls.Add(Me.lblFieldDelimiter)
        Me.grpDelimiters.Controls.Add(Me.btnFieldDelimiter)
        Me.grpDelimiters.Controls.Add(Me.cboFieldDelimiter)
        Me.grpDelimiters.Location = New System.Drawing.Point(57, 42)
        Me.grpDelimiters.Name = "grpDelimiters"
        Me.grpDelimiters.Size = New System.Drawing.Size(619, 145)
        Me.grpDelimiters.TabIndex = 6
        Me.grpDelimiters.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 63)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(303, 13)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "When column/row delimiter is found in the data, replace it with:"
        '
        'btnReplaceDelimiter
        '
        Me.btnReplaceDelimiter.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnReplaceDelimiter.Location = New System.Drawing.Point(467, 60)
        Me.btnReplaceDelimiter.Name = "btnReplaceDelimiter"
        Me.btnReplaceDelimiter.Size = New System.Drawing.Size(121, 23)
        Me.btnReplaceDelimiter.TabIndex = 12
        Me.btnReplaceDelimiter.Text = "&Add Special Text..."
        Me.btnReplaceDelimiter.UseVisualStyleBackColor = True
        '
        'cboReplaceDelimiter
        '
        Me.cboReplaceDelimiter.FormattingEnabled = True
        Me.cboReplaceDelimiter.Location = New System.Drawing.Point(310, 57)
        Me.cboReplaceDelimiter.Name = "cboReplaceDelimiter"
        Me.cboReplaceDelimiter.Size = New System.Drawing.Size(151, 21)
        Me.cboReplaceDelimiter.TabIndex = 11
        '
        'chkIncludeColumnHeaders
        '
        Me.chkIncludeColumnHeaders.AutoSize = True
        Me.chkIncludeColumnHeaders.Checked = True
        Me.chkIncludeColumnHeaders.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncludeColumnHeaders.Location = New System.Drawing.Point(6, 122)
        Me.chkIncludeColumnHeaders.Name = "chkIncludeColumnHeaders"
        Me.chkIncludeColumnHeaders.Size = New System.Drawing.Size(189, 17)
        Me.chkIncludeColumnHeaders.TabIndex = 15
        Me.chkIncludeColumnHeaders.Text = "Include column headers in text file."
        Me.chkIncludeColumnHeaders.UseVisualStyleBackColor = True
        '
        'lblRecordDelimiter
        '
        Me.lblRecordDelimiter.AutoSize = True
        Me.lblRecordDelimiter.Location = New System.Drawing.Point(3, 38)
        Me.lblRecordDelimiter.Name = "lblRecordDelimiter"
        Me.lblRecordDelimiter.Size = New System.Drawing.Size(200, 13)
        Me.lblRecordDelimiter.TabIndex = 20
        Me.lblRecordDelimiter.Text = "Please choose or provide a row delimiter:"
        '
        'radOneFile
        '
        Me.radOneFile.AutoSize = True
        Me.radOneFile.Checked = True
        Me.radOneFile.Location = New System.Drawing.Point(6, 88)
        Me.radOneFile.Name = "radOneFile"
        Me.radOneFile.Size = New System.Drawing.Size(156, 17)
        Me.radOneFile.TabIndex = 13
        Me.radOneFile.TabStop = True
        Me.radOneFile.Text = "Save all results into one file."
        Me.radOneFile.UseVisualStyleBackColor = True
        '
        'radManyFiles
        '
        Me.radManyFiles.AutoSize = True
        Me.radManyFiles.Location = New System.Drawing.Point(168, 88)
        Me.radManyFiles.Name = "radManyFiles"
        Me.radManyFiles.Size = New System.Drawing.Size(211, 17)
        Me.radManyFiles.TabIndex = 14
        Me.radManyFiles.Text = "Save each set of results into its own file"
        Me.radManyFiles.UseVisualStyleBackColor = True
        '
        'btnRecordDelimiter
        '
        Me.btnRecordDelimiter.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnRecordDelimiter.Location = New System.Drawing.Point(467, 36)
        Me.btnRecordDelimiter.Name = "btnRecordDelimiter"
        Me.btnRecordDelimiter.Size = New System.Drawing.Size(121, 23)
        Me.btnRecordDelimiter.TabIndex = 10
        Me.btnRecordDelimiter.Text = "&Add Special Text..."
        Me.btnRecordDelimiter.UseVisualStyleBackColor = True
        '
        'cboRecordDelimiter
        '
        Me.cboRecordDelimiter.FormattingEnabled = True
        Me.cboRecordDelimiter.Location = New System.Drawing.Point(310, 35)
        Me.cboRecordDelimiter.Name = "cboRecordDelimiter"
        Me.cboRecordDelimiter.Size = New System.Drawing.Size(151, 21)
        Me.cboRecordDelimiter.TabIndex = 9
        '
        'lblFieldDelimiter
        '
        Me.lblFieldDelimiter.AutoSize = True
        Me.lblFieldDelimiter.Location = New System.Drawing.Point(3, 16)
        Me.lblFieldDelimiter.Name = "lblFieldDelimiter"
        Me.lblFieldDelimiter.Size = New System.Drawing.Size(217, 13)
        Me.lblFieldDelimiter.TabIndex = 17
        Me.lblFieldDelimiter.Text = "Please choose or provide a column delimiter:"
        '
        'btnFieldDelimiter
        '
        Me.btnFieldDelimiter.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnFieldDelimiter.Location = New System.Drawing.Point(467, 11)
        Me.btnFieldDelimiter.Name = "btnFieldDelimiter"
        Me.btnFieldDelimiter.Size = New System.Drawing.Size(121, 23)
        Me.btnFieldDelimiter.TabIndex = 8
        Me.btnFieldDelimiter.Text = "&Add Special Text..."
        Me.btnFieldDelimiter.UseVisualStyleBackColor = True
        '
        'cboFieldDelimiter
        '
        Me.cboFieldDelimiter.FormattingEnabled = True
        Me.cboFieldDelimiter.Location = New System.Drawing.Point(310, 13)
        Me.cboFieldDelimiter.Name = "cboFieldDelimiter"
        Me.cboFieldDelimiter.Size = New System.Drawing.Size(151, 21)
        Me.cboFieldDelimiter.TabIndex = 7
        '
        'radXML
        '
        Me.radXML.AutoSize = True
        Me.radXML.Location = New System.Drawing.Point(19, 193)
        Me.radXML.Name = "radXML"
        Me.radXML.Size = New System.Drawing.Size(244, 17)
        Me.radXML.TabIndex = 16
        Me.radXML.TabStop = True
        Me.radXML.Text = "Save as XML.  (One file for each set of results)"
        Me.radXML.UseVisualStyleBackColor = True
        '
        'radDelimitedText
        '
        Me.radDelimitedText.AutoSize = True
        Me.radDelimitedText.Checked = True
        Me.radDelimitedText.Location = New System.Drawing.Point(19, 19)
        Me.radDelimitedText.Name = "radDelimitedText"
        Me.radDelimitedText.Size = New System.Drawing.Size(92, 17)
        Me.radDelimitedText.TabIndex = 4
        Me.radDelimitedText.TabStop = True
        Me.radDelimitedText.Text = "Delimited Text"
        Me.radDelimitedText.UseVisualStyleBackColor = True
        '
        'radFixedLength
        '
        Me.radFixedLength.AutoSize = True
        Me.radFixedLength.Location = New System.Drawing.Point(137, 19)
        Me.radFixedLength.Name = "radFixedLength"
        Me.radFixedLength.Size = New System.Drawing.Size(105, 17)
        Me.radFixedLength.TabIndex = 5
        Me.radFixedLength.TabStop = True
        Me.radFixedLength.Text = "Fixed Width Text"
        Me.radFixedLength.UseVisualStyleBackColor = True
        '
        'frmExportResults
        '
        Me.AcceptButton = Me.btnExport
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(764, 474)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExportResults"
        Me.ShowInTaskbar = False
        Me.Text = "Save"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.grpDatabase.ResumeLayout(False)
        Me.grpDatabase.PerformLayout()
        Me.grpFileFormat.ResumeLayout(False)
        Me.grpFileFormat.PerformLayout()
        Me.grpDelimiters.ResumeLayout(False)
        Me.grpDelimiters.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents grpFileFormat As System.Windows.Forms.GroupBox
    Friend WithEvents radXML As System.Windows.Forms.RadioButton
    Friend WithEvents radDelimitedText As System.Windows.Forms.RadioButton
    Friend WithEvents radFixedLength As System.Windows.Forms.RadioButton
    Friend WithEvents radManyFiles As System.Windows.Forms.RadioButton
    Friend WithEvents radOneFile As System.Windows.Forms.RadioButton
    Friend WithEvents grpDatabase As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboDatabase As System.Windows.Forms.ComboBox
    Friend WithEvents radToFiles As System.Windows.Forms.RadioButton
    Friend WithEvents radToDatabase As System.Windows.Forms.RadioButton
    Friend WithEvents btnFileLocation As System.Windows.Forms.Button
    Friend WithEvents lblFileSpec As System.Windows.Forms.Label
    Friend WithEvents chkIncludeColumnHeaders As System.Windows.Forms.CheckBox
    Friend WithEvents grpDelimiters As System.Windows.Forms.GroupBox
    Friend WithEvents btnReplaceDelimiter As System.Windows.Forms.Button
    Friend WithEvents cboReplaceDelimiter As System.Windows.Forms.ComboBox
    Friend WithEvents lblRecordDelimiter As System.Windows.Forms.Label
    Friend WithEvents btnRecordDelimiter As System.Windows.Forms.Button
    Friend WithEvents cboRecordDelimiter As System.Windows.Forms.ComboBox
    Friend WithEvents lblFieldDelimiter As System.Windows.Forms.Label
    Friend WithEvents btnFieldDelimiter As System.Windows.Forms.Button
    Friend WithEvents cboFieldDelimiter As System.Windows.Forms.ComboBox
    Friend WithEvents btnCreateDatabase As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents radExcel As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnHelp As System.Windows.Forms.Button
End Class
