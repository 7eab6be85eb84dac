<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetupRepositoryDb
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetupRepositoryDb))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.btnUnmarkRepositories = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.OK_Button = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.grpNewDb = New System.Windows.Forms.GroupBox
        Me.numNewDbLogSize = New System.Windows.Forms.NumericUpDown
        Me.numNewDbDataSize = New System.Windows.Forms.NumericUpDown
        Me.lstFreeDiskSpace = New System.Windows.Forms.ListBox
        Me.lblFreeDiskSpace = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtNewDbLogFile = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtNewDBDataFile = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtNewDBName = New System.Windows.Forms.TextBox
        Me.optSameDb = New System.Windows.Forms.RadioButton
        Me.grpChooseDB = New System.Windows.Forms.GroupBox
        Me.optTempdb = New System.Windows.Forms.RadioButton
        Me.cmbChooseDb = New System.Windows.Forms.ComboBox
        Me.txtSameDbName = New System.Windows.Forms.TextBox
        Me.optNewDB = New System.Windows.Forms.RadioButton
        Me.optChangeDB = New System.Windows.Forms.RadioButton
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.grpNewDb.SuspendLayout()
        CType(Me.numNewDbLogSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numNewDbDataSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpChooseDB.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 6
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.Controls.Add(Me.btnUnmarkRepositories, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 5, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnHelp, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnRefresh, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(21, 414)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(721, 29)
        Me.TableLayoutPanel1.TabIndex = 14
        '
        'btnUnmarkRepositories
        '
        Me.btnUnmarkRepositories.Location = New System.Drawing.Point(263, 3)
        Me.btnUnmarkRepositories.Name = "btnUnmarkRepositories"
        Me.btnUnmarkRepositories.Size = New System.Drawing.Size(154, 23)
        Me.btnUnmarkRepositories.TabIndex = 17
        Me.btnUnmarkRepositories.Text = "&Unmark Repository..."
        Me.btnUnmarkRepositories.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(588, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(124, 23)
        Me.Cancel_Button.TabIndex = 19
        Me.Cancel_Button.Text = "&Cancel"
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(453, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(124, 23)
        Me.OK_Button.TabIndex = 18
        Me.OK_Button.Text = "&OK"
        '
        'btnHelp
        '
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnHelp.Location = New System.Drawing.Point(3, 3)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(124, 23)
        Me.btnHelp.TabIndex = 15
        Me.btnHelp.Text = "&Help..."
        Me.btnHelp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnHelp.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnRefresh
        '
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.Location = New System.Drawing.Point(133, 3)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(124, 23)
        Me.btnRefresh.TabIndex = 16
        Me.btnRefresh.Text = "&Refresh Form"
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRefresh.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'grpNewDb
        '
        Me.grpNewDb.Controls.Add(Me.numNewDbLogSize)
        Me.grpNewDb.Controls.Add(Me.numNewDbDataSize)
        Me.grpNewDb.Controls.Add(Me.lstFreeDiskSpace)
        Me.grpNewDb.Controls.Add(Me.lblFreeDiskSpace)
        Me.grpNewDb.Controls.Add(Me.Label5)
        Me.grpNewDb.Controls.Add(Me.Label1)
        Me.grpNewDb.Controls.Add(Me.txtNewDbLogFile)
        Me.grpNewDb.Controls.Add(Me.Label4)
        Me.grpNewDb.Controls.Add(Me.txtNewDBDataFile)
        Me.grpNewDb.Controls.Add(Me.Label2)
        Me.grpNewDb.Controls.Add(Me.Label3)
        Me.grpNewDb.Controls.Add(Me.txtNewDBName)
        Me.grpNewDb.Enabled = False
        Me.grpNewDb.Location = New System.Drawing.Point(12, 163)
        Me.grpNewDb.Name = "grpNewDb"
        Me.grpNewDb.Size = New System.Drawing.Size(723, 235)
        Me.grpNewDb.TabIndex = 7
        Me.grpNewDb.TabStop = False
        Me.grpNewDb.Text = "Create New Repository Database"
        '
        'numNewDbLogSize
        '
        Me.numNewDbLogSize.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numNewDbLogSize.Location = New System.Drawing.Point(129, 124)
        Me.numNewDbLogSize.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numNewDbLogSize.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.numNewDbLogSize.Name = "numNewDbLogSize"
        Me.numNewDbLogSize.Size = New System.Drawing.Size(68, 20)
        Me.numNewDbLogSize.TabIndex = 12
        Me.numNewDbLogSize.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'numNewDbDataSize
        '
        Me.numNewDbDataSize.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numNewDbDataSize.Location = New System.Drawing.Point(129, 73)
        Me.numNewDbDataSize.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numNewDbDataSize.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.numNewDbDataSize.Name = "numNewDbDataSize"
        Me.numNewDbDataSize.Size = New System.Drawing.Size(68, 20)
        Me.numNewDbDataSize.TabIndex = 10
        Me.numNewDbDataSize.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'lstFreeDiskSpace
        '
        Me.lstFreeDiskSpace.FormattingEnabled = True
        Me.lstFreeDiskSpace.Location = New System.Drawing.Point(129, 151)
        Me.lstFreeDiskSpace.Name = "lstFreeDiskSpace"
        Me.lstFreeDiskSpace.ScrollAlwaysVisible = True
        Me.lstFreeDiskSpace.SelectionMode = System.Windows.Forms.SelectionMode.None
        Me.lstFreeDiskSpace.Size = New System.Drawing.Size(588, 69)
        Me.lstFreeDiskSpace.Sorted = True
        Me.lstFreeDiskSpace.TabIndex = 13
        '
        'lblFreeDiskSpace
        '
        Me.lblFreeDiskSpace.Location = New System.Drawing.Point(6, 146)
        Me.lblFreeDiskSpace.Name = "lblFreeDiskSpace"
        Me.lblFreeDiskSpace.Size = New System.Drawing.Size(117, 31)
        Me.lblFreeDiskSpace.TabIndex = 25
        Me.lblFreeDiskSpace.Text = "&Free Disk Space (GB):"
        Me.lblFreeDiskSpace.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(6, 66)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(106, 31)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = "Data File Size (MB):"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 118)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(106, 31)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "&Log File Size (MB):"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtNewDbLogFile
        '
        Me.txtNewDbLogFile.Location = New System.Drawing.Point(129, 98)
        Me.txtNewDbLogFile.MaxLength = 500
        Me.txtNewDbLogFile.Name = "txtNewDbLogFile"
        Me.txtNewDbLogFile.Size = New System.Drawing.Size(588, 20)
        Me.txtNewDbLogFile.TabIndex = 11
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(6, 92)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(106, 31)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "&Log File Directory:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtNewDBDataFile
        '
        Me.txtNewDBDataFile.Location = New System.Drawing.Point(129, 46)
        Me.txtNewDBDataFile.MaxLength = 500
        Me.txtNewDBDataFile.Name = "txtNewDBDataFile"
        Me.txtNewDBDataFile.Size = New System.Drawing.Size(588, 20)
        Me.txtNewDBDataFile.TabIndex = 9
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(6, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(106, 23)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Database &Name:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(6, 43)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(106, 23)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "&Data File Directory:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtNewDBName
        '
        Me.txtNewDBName.Location = New System.Drawing.Point(129, 21)
        Me.txtNewDBName.MaxLength = 128
        Me.txtNewDBName.Name = "txtNewDBName"
        Me.txtNewDBName.Size = New System.Drawing.Size(588, 20)
        Me.txtNewDBName.TabIndex = 8
        '
        'optSameDb
        '
        Me.optSameDb.AutoSize = True
        Me.optSameDb.Location = New System.Drawing.Point(9, 22)
        Me.optSameDb.Name = "optSameDb"
        Me.optSameDb.Size = New System.Drawing.Size(209, 17)
        Me.optSameDb.TabIndex = 2
        Me.optSameDb.TabStop = True
        Me.optSameDb.Text = "Continue using this repository database"
        Me.optSameDb.UseVisualStyleBackColor = True
        '
        'grpChooseDB
        '
        Me.grpChooseDB.Controls.Add(Me.optTempdb)
        Me.grpChooseDB.Controls.Add(Me.cmbChooseDb)
        Me.grpChooseDB.Controls.Add(Me.txtSameDbName)
        Me.grpChooseDB.Controls.Add(Me.optNewDB)
        Me.grpChooseDB.Controls.Add(Me.optChangeDB)
        Me.grpChooseDB.Controls.Add(Me.optSameDb)
        Me.grpChooseDB.Location = New System.Drawing.Point(12, 12)
        Me.grpChooseDB.Name = "grpChooseDB"
        Me.grpChooseDB.Size = New System.Drawing.Size(725, 131)
        Me.grpChooseDB.TabIndex = 1
        Me.grpChooseDB.TabStop = False
        Me.grpChooseDB.Text = "Choose a Repository Database"
        '
        'optTempdb
        '
        Me.optTempdb.AutoSize = True
        Me.optTempdb.Location = New System.Drawing.Point(9, 47)
        Me.optTempdb.Name = "optTempdb"
        Me.optTempdb.Size = New System.Drawing.Size(450, 17)
        Me.optTempdb.TabIndex = 3
        Me.optTempdb.TabStop = True
        Me.optTempdb.Text = "Change to tempdb.  Search history, other saved settings will be lost when applica" & _
            "tion exits."
        Me.optTempdb.UseVisualStyleBackColor = True
        '
        'cmbChooseDb
        '
        Me.cmbChooseDb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbChooseDb.FormattingEnabled = True
        Me.cmbChooseDb.Location = New System.Drawing.Point(224, 71)
        Me.cmbChooseDb.Name = "cmbChooseDb"
        Me.cmbChooseDb.Size = New System.Drawing.Size(309, 21)
        Me.cmbChooseDb.Sorted = True
        Me.cmbChooseDb.TabIndex = 5
        '
        'txtSameDbName
        '
        Me.txtSameDbName.BackColor = System.Drawing.SystemColors.Control
        Me.txtSameDbName.Location = New System.Drawing.Point(224, 19)
        Me.txtSameDbName.Name = "txtSameDbName"
        Me.txtSameDbName.ReadOnly = True
        Me.txtSameDbName.Size = New System.Drawing.Size(309, 20)
        Me.txtSameDbName.TabIndex = 4
        Me.txtSameDbName.TabStop = False
        '
        'optNewDB
        '
        Me.optNewDB.AutoSize = True
        Me.optNewDB.Location = New System.Drawing.Point(9, 96)
        Me.optNewDB.Name = "optNewDB"
        Me.optNewDB.Size = New System.Drawing.Size(183, 17)
        Me.optNewDB.TabIndex = 6
        Me.optNewDB.TabStop = True
        Me.optNewDB.Text = "Create a new repository database"
        Me.optNewDB.UseVisualStyleBackColor = True
        '
        'optChangeDB
        '
        Me.optChangeDB.AutoSize = True
        Me.optChangeDB.Location = New System.Drawing.Point(9, 71)
        Me.optChangeDB.Name = "optChangeDB"
        Me.optChangeDB.Size = New System.Drawing.Size(188, 17)
        Me.optChangeDB.TabIndex = 4
        Me.optChangeDB.TabStop = True
        Me.optChangeDB.Text = "Change to this repository database"
        Me.optChangeDB.UseVisualStyleBackColor = True
        '
        'frmSetupRepositoryDb
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(754, 464)
        Me.Controls.Add(Me.grpChooseDB)
        Me.Controls.Add(Me.grpNewDb)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSetupRepositoryDb"
        Me.ShowInTaskbar = False
        Me.Text = "Connect to Repository Database"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.grpNewDb.ResumeLayout(False)
        Me.grpNewDb.PerformLayout()
        CType(Me.numNewDbLogSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numNewDbDataSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpChooseDB.ResumeLayout(False)
        Me.grpChooseDB.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents grpNewDb As System.Windows.Forms.GroupBox
    Friend WithEvents txtNewDbLogFile As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtNewDBDataFile As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtNewDBName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents optSameDb As System.Windows.Forms.RadioButton
    Friend WithEvents grpChooseDB As System.Windows.Forms.GroupBox
    Friend WithEvents optNewDB As System.Windows.Forms.RadioButton
    Friend WithEvents optChangeDB As System.Windows.Forms.RadioButton
    Friend WithEvents txtSameDbName As System.Windows.Forms.TextBox
    Friend WithEvents cmbChooseDb As System.Windows.Forms.ComboBox
    Friend WithEvents lblFreeDiskSpace As System.Windows.Forms.Label
    Friend WithEvents lstFreeDiskSpace As System.Windows.Forms.ListBox
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents numNewDbDataSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents numNewDbLogSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnUnmarkRepositories As System.Windows.Forms.Button
    Friend WithEvents optTempdb As System.Windows.Forms.RadioButton
End Class
