<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSearchSuggestions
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSearchSuggestions))
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.grdCollectedDatabases = New System.Windows.Forms.DataGridView()
        Me.txtGeneratedSuggestions = New System.Windows.Forms.TextBox()
        Me.lblCollectedDatabase = New System.Windows.Forms.Label()
        Me.lblSuggestionsCollected = New System.Windows.Forms.Label()
        Me.lblRecordsPerTable = New System.Windows.Forms.Label()
        Me.numSuggestionsPerColumn = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.lblQueryTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblSelected = New System.Windows.Forms.Label()
        Me.lstSelected = New System.Windows.Forms.ListBox()
        Me.btnRemoveAll = New System.Windows.Forms.Button()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnAddAll = New System.Windows.Forms.Button()
        Me.btnAddSingle = New System.Windows.Forms.Button()
        Me.lblAvailable = New System.Windows.Forms.Label()
        Me.lstAvailable = New System.Windows.Forms.ListBox()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.grdCollectedDatabases, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSuggestionsPerColumn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Interval = 1
        '
        'Timer2
        '
        Me.Timer2.Interval = 1
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 6
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btnHelp, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 5, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnStart, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnStop, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnRefresh, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnDelete, 2, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 419)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(668, 29)
        Me.TableLayoutPanel1.TabIndex = 9
        '
        'btnHelp
        '
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnHelp.Location = New System.Drawing.Point(3, 3)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(90, 23)
        Me.btnHelp.TabIndex = 10
        Me.btnHelp.Text = "Help..."
        Me.btnHelp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnHelp.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(576, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(90, 23)
        Me.Cancel_Button.TabIndex = 15
        Me.Cancel_Button.Text = "Close"
        '
        'btnStart
        '
        Me.btnStart.Image = CType(resources.GetObject("btnStart.Image"), System.Drawing.Image)
        Me.btnStart.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStart.Location = New System.Drawing.Point(460, 3)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(110, 23)
        Me.btnStart.TabIndex = 14
        Me.btnStart.Text = "Start &Collecting"
        Me.btnStart.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnStart.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'btnStop
        '
        Me.btnStop.Image = CType(resources.GetObject("btnStop.Image"), System.Drawing.Image)
        Me.btnStop.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStop.Location = New System.Drawing.Point(352, 3)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(102, 23)
        Me.btnStop.TabIndex = 13
        Me.btnStop.Text = "Stop &Collecting"
        Me.btnStop.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnStop.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'btnRefresh
        '
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.Location = New System.Drawing.Point(99, 3)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(105, 23)
        Me.btnRefresh.TabIndex = 11
        Me.btnRefresh.Text = "&Refresh Form"
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRefresh.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnDelete.Location = New System.Drawing.Point(210, 3)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(136, 23)
        Me.btnDelete.TabIndex = 12
        Me.btnDelete.Text = "Remove All Suggestions"
        '
        'grdCollectedDatabases
        '
        Me.grdCollectedDatabases.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdCollectedDatabases.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdCollectedDatabases.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdCollectedDatabases.Location = New System.Drawing.Point(13, 83)
        Me.grdCollectedDatabases.Name = "grdCollectedDatabases"
        Me.grdCollectedDatabases.Size = New System.Drawing.Size(220, 238)
        Me.grdCollectedDatabases.TabIndex = 2
        '
        'txtGeneratedSuggestions
        '
        Me.txtGeneratedSuggestions.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGeneratedSuggestions.Location = New System.Drawing.Point(228, 4)
        Me.txtGeneratedSuggestions.Name = "txtGeneratedSuggestions"
        Me.txtGeneratedSuggestions.ReadOnly = True
        Me.txtGeneratedSuggestions.Size = New System.Drawing.Size(155, 21)
        Me.txtGeneratedSuggestions.TabIndex = 65
        '
        'lblCollectedDatabase
        '
        Me.lblCollectedDatabase.AutoSize = True
        Me.lblCollectedDatabase.Location = New System.Drawing.Point(10, 67)
        Me.lblCollectedDatabase.Name = "lblCollectedDatabase"
        Me.lblCollectedDatabase.Size = New System.Drawing.Size(159, 13)
        Me.lblCollectedDatabase.TabIndex = 64
        Me.lblCollectedDatabase.Text = "Previously Collected Databases:"
        '
        'lblSuggestionsCollected
        '
        Me.lblSuggestionsCollected.AutoSize = True
        Me.lblSuggestionsCollected.Location = New System.Drawing.Point(10, 9)
        Me.lblSuggestionsCollected.Name = "lblSuggestionsCollected"
        Me.lblSuggestionsCollected.Size = New System.Drawing.Size(115, 13)
        Me.lblSuggestionsCollected.TabIndex = 63
        Me.lblSuggestionsCollected.Text = "Suggestions Collected:"
        '
        'lblRecordsPerTable
        '
        Me.lblRecordsPerTable.AutoSize = True
        Me.lblRecordsPerTable.Location = New System.Drawing.Point(10, 33)
        Me.lblRecordsPerTable.Name = "lblRecordsPerTable"
        Me.lblRecordsPerTable.Size = New System.Drawing.Size(215, 13)
        Me.lblRecordsPerTable.TabIndex = 71
        Me.lblRecordsPerTable.Text = "Maximum Rows to Collect From Each Table:"
        '
        'numSuggestionsPerColumn
        '
        Me.numSuggestionsPerColumn.Increment = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numSuggestionsPerColumn.Location = New System.Drawing.Point(228, 31)
        Me.numSuggestionsPerColumn.Maximum = New Decimal(New Integer() {200000, 0, 0, 0})
        Me.numSuggestionsPerColumn.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numSuggestionsPerColumn.Name = "numSuggestionsPerColumn"
        Me.numSuggestionsPerColumn.Size = New System.Drawing.Size(155, 20)
        Me.numSuggestionsPerColumn.TabIndex = 1
        Me.numSuggestionsPerColumn.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(282, 243)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(0, 13)
        Me.Label10.TabIndex = 69
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProgressBar1, Me.lblQueryTime, Me.lblStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 462)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(670, 22)
        Me.StatusStrip1.TabIndex = 72
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.BackColor = System.Drawing.SystemColors.Control
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(100, 16)
        '
        'lblQueryTime
        '
        Me.lblQueryTime.Name = "lblQueryTime"
        Me.lblQueryTime.Size = New System.Drawing.Size(41, 17)
        Me.lblQueryTime.Text = "Timer:"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(52, 17)
        Me.lblStatus.Text = "lblStatus"
        '
        'lblSelected
        '
        Me.lblSelected.AutoSize = True
        Me.lblSelected.Location = New System.Drawing.Point(510, 67)
        Me.lblSelected.Name = "lblSelected"
        Me.lblSelected.Size = New System.Drawing.Size(103, 13)
        Me.lblSelected.TabIndex = 81
        Me.lblSelected.Text = "Selected Databases"
        '
        'lstSelected
        '
        Me.lstSelected.FormattingEnabled = True
        Me.lstSelected.HorizontalScrollbar = True
        Me.lstSelected.Location = New System.Drawing.Point(513, 83)
        Me.lstSelected.Name = "lstSelected"
        Me.lstSelected.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstSelected.Size = New System.Drawing.Size(155, 238)
        Me.lstSelected.Sorted = True
        Me.lstSelected.TabIndex = 8
        '
        'btnRemoveAll
        '
        Me.btnRemoveAll.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnRemoveAll.Location = New System.Drawing.Point(417, 174)
        Me.btnRemoveAll.Name = "btnRemoveAll"
        Me.btnRemoveAll.Size = New System.Drawing.Size(85, 23)
        Me.btnRemoveAll.TabIndex = 7
        Me.btnRemoveAll.Text = "<< &Remove All"
        Me.btnRemoveAll.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnRemove.Location = New System.Drawing.Point(417, 145)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(85, 23)
        Me.btnRemove.TabIndex = 6
        Me.btnRemove.Text = "< Re&move"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnAddAll
        '
        Me.btnAddAll.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnAddAll.Location = New System.Drawing.Point(417, 116)
        Me.btnAddAll.Name = "btnAddAll"
        Me.btnAddAll.Size = New System.Drawing.Size(85, 23)
        Me.btnAddAll.TabIndex = 5
        Me.btnAddAll.Text = "Add &All >>"
        Me.btnAddAll.UseVisualStyleBackColor = True
        '
        'btnAddSingle
        '
        Me.btnAddSingle.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnAddSingle.Location = New System.Drawing.Point(417, 87)
        Me.btnAddSingle.Name = "btnAddSingle"
        Me.btnAddSingle.Size = New System.Drawing.Size(85, 23)
        Me.btnAddSingle.TabIndex = 4
        Me.btnAddSingle.Text = "A&dd >"
        Me.btnAddSingle.UseVisualStyleBackColor = True
        '
        'lblAvailable
        '
        Me.lblAvailable.AutoSize = True
        Me.lblAvailable.Location = New System.Drawing.Point(250, 67)
        Me.lblAvailable.Name = "lblAvailable"
        Me.lblAvailable.Size = New System.Drawing.Size(168, 13)
        Me.lblAvailable.TabIndex = 80
        Me.lblAvailable.Text = "Databases Available for Collecting"
        '
        'lstAvailable
        '
        Me.lstAvailable.FormattingEnabled = True
        Me.lstAvailable.HorizontalScrollbar = True
        Me.lstAvailable.Location = New System.Drawing.Point(253, 83)
        Me.lstAvailable.Name = "lstAvailable"
        Me.lstAvailable.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstAvailable.Size = New System.Drawing.Size(155, 238)
        Me.lstAvailable.Sorted = True
        Me.lstAvailable.TabIndex = 3
        '
        'frmSearchSuggestions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(670, 484)
        Me.Controls.Add(Me.lblSelected)
        Me.Controls.Add(Me.lstSelected)
        Me.Controls.Add(Me.btnRemoveAll)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnAddAll)
        Me.Controls.Add(Me.btnAddSingle)
        Me.Controls.Add(Me.lblAvailable)
        Me.Controls.Add(Me.lstAvailable)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.lblRecordsPerTable)
        Me.Controls.Add(Me.numSuggestionsPerColumn)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.grdCollectedDatabases)
        Me.Controls.Add(Me.txtGeneratedSuggestions)
        Me.Controls.Add(Me.lblCollectedDatabase)
        Me.Controls.Add(Me.lblSuggestionsCollected)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSearchSuggestions"
        Me.ShowInTaskbar = False
        Me.Text = "Collect Search Suggestions for SQL Server"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.grdCollectedDatabases, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSuggestionsPerColumn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents grdCollectedDatabases As System.Windows.Forms.DataGridView
    Friend WithEvents txtGeneratedSuggestions As System.Windows.Forms.TextBox
    Friend WithEvents lblCollectedDatabase As System.Windows.Forms.Label
    Friend WithEvents lblSuggestionsCollected As System.Windows.Forms.Label
    Friend WithEvents lblRecordsPerTable As System.Windows.Forms.Label
    Friend WithEvents numSuggestionsPerColumn As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents lblQueryTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblSelected As System.Windows.Forms.Label
    Friend WithEvents lstSelected As System.Windows.Forms.ListBox
    Friend WithEvents btnRemoveAll As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnAddAll As System.Windows.Forms.Button
    Friend WithEvents btnAddSingle As System.Windows.Forms.Button
    Friend WithEvents lblAvailable As System.Windows.Forms.Label
    Friend WithEvents lstAvailable As System.Windows.Forms.ListBox
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
End Class
