<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBrowseDatabase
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
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBrowseDatabase))
        Me.grpTables = New System.Windows.Forms.GroupBox()
        Me.btnSubset = New System.Windows.Forms.Button()
        Me.radAllTables = New System.Windows.Forms.RadioButton()
        Me.radSubset = New System.Windows.Forms.RadioButton()
        Me.grpSortBy = New System.Windows.Forms.GroupBox()
        Me.lblSortBy = New System.Windows.Forms.Label()
        Me.radSortByRecordCount = New System.Windows.Forms.RadioButton()
        Me.radSortByTableName = New System.Windows.Forms.RadioButton()
        Me.chkIncludeTables = New System.Windows.Forms.CheckBox()
        Me.chkIncludeViews = New System.Windows.Forms.CheckBox()
        Me.numTOP = New System.Windows.Forms.NumericUpDown()
        Me.lblRows = New System.Windows.Forms.Label()
        Me.grdBrowse = New System.Windows.Forms.DataGridView()
        Me.lblDatabase = New System.Windows.Forms.Label()
        Me.cboDatabase = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TimerExport = New System.Windows.Forms.Timer(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.lblQueryTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.grpAscending = New System.Windows.Forms.GroupBox()
        Me.radDescending = New System.Windows.Forms.RadioButton()
        Me.radAscending = New System.Windows.Forms.RadioButton()
        Me.grpTables.SuspendLayout()
        Me.grpSortBy.SuspendLayout()
        CType(Me.numTOP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdBrowse, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.grpAscending.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpTables
        '
        Me.grpTables.Controls.Add(Me.btnSubset)
        Me.grpTables.Controls.Add(Me.radAllTables)
        Me.grpTables.Controls.Add(Me.radSubset)
        Me.grpTables.Location = New System.Drawing.Point(383, 336)
        Me.grpTables.Name = "grpTables"
        Me.grpTables.Size = New System.Drawing.Size(179, 86)
        Me.grpTables.TabIndex = 52
        Me.grpTables.TabStop = False
        '
        'btnSubset
        '
        Me.btnSubset.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnSubset.Location = New System.Drawing.Point(24, 58)
        Me.btnSubset.Name = "btnSubset"
        Me.btnSubset.Size = New System.Drawing.Size(99, 23)
        Me.btnSubset.TabIndex = 6
        Me.btnSubset.Text = "S&elect Subset..."
        '
        'radAllTables
        '
        Me.radAllTables.AutoSize = True
        Me.radAllTables.Checked = True
        Me.radAllTables.Location = New System.Drawing.Point(6, 8)
        Me.radAllTables.Name = "radAllTables"
        Me.radAllTables.Size = New System.Drawing.Size(113, 17)
        Me.radAllTables.TabIndex = 4
        Me.radAllTables.TabStop = True
        Me.radAllTables.Text = "&All 0 Tables/Views"
        Me.radAllTables.UseVisualStyleBackColor = True
        '
        'radSubset
        '
        Me.radSubset.AutoSize = True
        Me.radSubset.Location = New System.Drawing.Point(6, 31)
        Me.radSubset.Name = "radSubset"
        Me.radSubset.Size = New System.Drawing.Size(147, 17)
        Me.radSubset.TabIndex = 5
        Me.radSubset.TabStop = True
        Me.radSubset.Text = "&Subset of 0 Tables/Views"
        Me.radSubset.UseVisualStyleBackColor = True
        '
        'grpSortBy
        '
        Me.grpSortBy.Controls.Add(Me.lblSortBy)
        Me.grpSortBy.Controls.Add(Me.radSortByRecordCount)
        Me.grpSortBy.Controls.Add(Me.radSortByTableName)
        Me.grpSortBy.Location = New System.Drawing.Point(6, 371)
        Me.grpSortBy.Name = "grpSortBy"
        Me.grpSortBy.Size = New System.Drawing.Size(155, 57)
        Me.grpSortBy.TabIndex = 53
        Me.grpSortBy.TabStop = False
        '
        'lblSortBy
        '
        Me.lblSortBy.AutoSize = True
        Me.lblSortBy.Location = New System.Drawing.Point(6, 13)
        Me.lblSortBy.Name = "lblSortBy"
        Me.lblSortBy.Size = New System.Drawing.Size(44, 13)
        Me.lblSortBy.TabIndex = 2
        Me.lblSortBy.Text = "Sort By:"
        '
        'radSortByRecordCount
        '
        Me.radSortByRecordCount.AutoSize = True
        Me.radSortByRecordCount.Location = New System.Drawing.Point(61, 34)
        Me.radSortByRecordCount.Name = "radSortByRecordCount"
        Me.radSortByRecordCount.Size = New System.Drawing.Size(83, 17)
        Me.radSortByRecordCount.TabIndex = 9
        Me.radSortByRecordCount.TabStop = True
        Me.radSortByRecordCount.Text = "&Rows Count"
        Me.radSortByRecordCount.UseVisualStyleBackColor = True
        '
        'radSortByTableName
        '
        Me.radSortByTableName.AutoSize = True
        Me.radSortByTableName.Checked = True
        Me.radSortByTableName.Location = New System.Drawing.Point(61, 12)
        Me.radSortByTableName.Name = "radSortByTableName"
        Me.radSortByTableName.Size = New System.Drawing.Size(53, 17)
        Me.radSortByTableName.TabIndex = 8
        Me.radSortByTableName.TabStop = True
        Me.radSortByTableName.Text = "&Name"
        Me.radSortByTableName.UseVisualStyleBackColor = True
        '
        'chkIncludeTables
        '
        Me.chkIncludeTables.AutoSize = True
        Me.chkIncludeTables.Checked = True
        Me.chkIncludeTables.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncludeTables.Location = New System.Drawing.Point(280, 349)
        Me.chkIncludeTables.Name = "chkIncludeTables"
        Me.chkIncludeTables.Size = New System.Drawing.Size(96, 17)
        Me.chkIncludeTables.TabIndex = 55
        Me.chkIncludeTables.Text = "Include Ta&bles"
        Me.chkIncludeTables.UseVisualStyleBackColor = True
        '
        'chkIncludeViews
        '
        Me.chkIncludeViews.AutoSize = True
        Me.chkIncludeViews.Location = New System.Drawing.Point(280, 373)
        Me.chkIncludeViews.Name = "chkIncludeViews"
        Me.chkIncludeViews.Size = New System.Drawing.Size(92, 17)
        Me.chkIncludeViews.TabIndex = 56
        Me.chkIncludeViews.Text = "Include &Views"
        Me.chkIncludeViews.UseVisualStyleBackColor = True
        '
        'numTOP
        '
        Me.numTOP.Location = New System.Drawing.Point(670, 349)
        Me.numTOP.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numTOP.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numTOP.Name = "numTOP"
        Me.numTOP.Size = New System.Drawing.Size(76, 20)
        Me.numTOP.TabIndex = 57
        Me.numTOP.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblRows
        '
        Me.lblRows.AutoSize = True
        Me.lblRows.Location = New System.Drawing.Point(554, 351)
        Me.lblRows.Name = "lblRows"
        Me.lblRows.Size = New System.Drawing.Size(114, 13)
        Me.lblRows.TabIndex = 59
        Me.lblRows.Text = "Rows Per Table/View:"
        '
        'grdBrowse
        '
        Me.grdBrowse.AllowUserToAddRows = False
        Me.grdBrowse.AllowUserToDeleteRows = False
        Me.grdBrowse.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdBrowse.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdBrowse.Location = New System.Drawing.Point(2, 1)
        Me.grdBrowse.MultiSelect = False
        Me.grdBrowse.Name = "grdBrowse"
        Me.grdBrowse.ReadOnly = True
        Me.grdBrowse.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.Color.Goldenrod
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdBrowse.RowHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.grdBrowse.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdBrowse.Size = New System.Drawing.Size(750, 337)
        Me.grdBrowse.TabIndex = 60
        '
        'lblDatabase
        '
        Me.lblDatabase.AutoSize = True
        Me.lblDatabase.Location = New System.Drawing.Point(5, 355)
        Me.lblDatabase.Name = "lblDatabase"
        Me.lblDatabase.Size = New System.Drawing.Size(56, 13)
        Me.lblDatabase.TabIndex = 54
        Me.lblDatabase.Text = "Database:"
        '
        'cboDatabase
        '
        Me.cboDatabase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDatabase.DropDownWidth = 400
        Me.cboDatabase.FormattingEnabled = True
        Me.cboDatabase.Location = New System.Drawing.Point(67, 352)
        Me.cboDatabase.Name = "cboDatabase"
        Me.cboDatabase.Size = New System.Drawing.Size(187, 21)
        Me.cboDatabase.Sorted = True
        Me.cboDatabase.TabIndex = 51
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 5
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.btnStop, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnRefresh, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnExport, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnBrowse, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnClose, 4, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(254, 409)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(498, 29)
        Me.TableLayoutPanel1.TabIndex = 58
        '
        'btnStop
        '
        Me.btnStop.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnStop.Image = CType(resources.GetObject("btnStop.Image"), System.Drawing.Image)
        Me.btnStop.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStop.Location = New System.Drawing.Point(207, 3)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(95, 23)
        Me.btnStop.TabIndex = 19
        Me.btnStop.Text = "Stop Query"
        Me.btnStop.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnStop.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'btnRefresh
        '
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.Location = New System.Drawing.Point(3, 3)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(102, 23)
        Me.btnRefresh.TabIndex = 17
        Me.btnRefresh.Text = "&Refresh Form"
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRefresh.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnExport.Location = New System.Drawing.Point(111, 3)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(90, 23)
        Me.btnExport.TabIndex = 18
        Me.btnExport.Text = "Save &Data As..."
        '
        'btnBrowse
        '
        Me.btnBrowse.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnBrowse.Image = CType(resources.GetObject("btnBrowse.Image"), System.Drawing.Image)
        Me.btnBrowse.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnBrowse.Location = New System.Drawing.Point(308, 3)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(90, 23)
        Me.btnBrowse.TabIndex = 20
        Me.btnBrowse.Text = "&Browse"
        Me.btnBrowse.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnBrowse.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'btnClose
        '
        Me.btnClose.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(404, 3)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 23)
        Me.btnClose.TabIndex = 21
        Me.btnClose.Text = "&Close"
        '
        'TimerExport
        '
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProgressBar1, Me.lblQueryTime, Me.lblStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 452)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(764, 22)
        Me.StatusStrip1.TabIndex = 61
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
        'Timer1
        '
        '
        'grpAscending
        '
        Me.grpAscending.Controls.Add(Me.radDescending)
        Me.grpAscending.Controls.Add(Me.radAscending)
        Me.grpAscending.Location = New System.Drawing.Point(161, 371)
        Me.grpAscending.Name = "grpAscending"
        Me.grpAscending.Size = New System.Drawing.Size(93, 57)
        Me.grpAscending.TabIndex = 54
        Me.grpAscending.TabStop = False
        '
        'radDescending
        '
        Me.radDescending.AutoSize = True
        Me.radDescending.Location = New System.Drawing.Point(5, 32)
        Me.radDescending.Name = "radDescending"
        Me.radDescending.Size = New System.Drawing.Size(82, 17)
        Me.radDescending.TabIndex = 12
        Me.radDescending.Text = "&Descending"
        Me.radDescending.UseVisualStyleBackColor = True
        '
        'radAscending
        '
        Me.radAscending.AutoSize = True
        Me.radAscending.Checked = True
        Me.radAscending.Location = New System.Drawing.Point(6, 10)
        Me.radAscending.Name = "radAscending"
        Me.radAscending.Size = New System.Drawing.Size(75, 17)
        Me.radAscending.TabIndex = 11
        Me.radAscending.TabStop = True
        Me.radAscending.Text = "&Ascending"
        Me.radAscending.UseVisualStyleBackColor = True
        '
        'frmBrowseDatabase
        '
        Me.AcceptButton = Me.btnBrowse
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(764, 474)
        Me.Controls.Add(Me.grpAscending)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.grpTables)
        Me.Controls.Add(Me.grpSortBy)
        Me.Controls.Add(Me.chkIncludeTables)
        Me.Controls.Add(Me.chkIncludeViews)
        Me.Controls.Add(Me.numTOP)
        Me.Controls.Add(Me.lblRows)
        Me.Controls.Add(Me.grdBrowse)
        Me.Controls.Add(Me.lblDatabase)
        Me.Controls.Add(Me.cboDatabase)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmBrowseDatabase"
        Me.ShowInTaskbar = False
        Me.Text = "Browse Database on SQL Server"
        Me.grpTables.ResumeLayout(False)
        Me.grpTables.PerformLayout()
        Me.grpSortBy.ResumeLayout(False)
        Me.grpSortBy.PerformLayout()
        CType(Me.numTOP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdBrowse, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.grpAscending.ResumeLayout(False)
        Me.grpAscending.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpTables As System.Windows.Forms.GroupBox
    Friend WithEvents btnSubset As System.Windows.Forms.Button
    Friend WithEvents radAllTables As System.Windows.Forms.RadioButton
    Friend WithEvents radSubset As System.Windows.Forms.RadioButton
    Friend WithEvents grpSortBy As System.Windows.Forms.GroupBox
    Friend WithEvents lblSortBy As System.Windows.Forms.Label
    Friend WithEvents radSortByRecordCount As System.Windows.Forms.RadioButton
    Friend WithEvents radSortByTableName As System.Windows.Forms.RadioButton
    Friend WithEvents chkIncludeTables As System.Windows.Forms.CheckBox
    Friend WithEvents chkIncludeViews As System.Windows.Forms.CheckBox
    Friend WithEvents numTOP As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblRows As System.Windows.Forms.Label
    Friend WithEvents grdBrowse As System.Windows.Forms.DataGridView
    Friend WithEvents lblDatabase As System.Windows.Forms.Label
    Friend WithEvents cboDatabase As System.Windows.Forms.ComboBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TimerExport As System.Windows.Forms.Timer
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents lblQueryTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents grpAscending As System.Windows.Forms.GroupBox
    Friend WithEvents radDescending As System.Windows.Forms.RadioButton
    Friend WithEvents radAscending As System.Windows.Forms.RadioButton
End Class
