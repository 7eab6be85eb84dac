<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSearchSummary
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSearchSummary))
        Me.btnStop = New System.Windows.Forms.Button
        Me.grdFound = New System.Windows.Forms.DataGridView
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblAvailableFound = New System.Windows.Forms.Label
        Me.lblNotFound = New System.Windows.Forms.Label
        Me.grdNotFound = New System.Windows.Forms.DataGridView
        Me.btnGetRowCounts = New System.Windows.Forms.Button
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer4 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer5 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer6 = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.btnGetData = New System.Windows.Forms.Button
        Me.btnExport = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.lblFoundCount = New System.Windows.Forms.Label
        Me.lblNotFoundCount = New System.Windows.Forms.Label
        Me.TimerExport = New System.Windows.Forms.Timer(Me.components)
        Me.TimerTrackExists = New System.Windows.Forms.Timer(Me.components)
        Me.TimerTrackCounts = New System.Windows.Forms.Timer(Me.components)
        Me.chkShowTotalRecords = New System.Windows.Forms.CheckBox
        Me.ProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.lblQueryTime = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblXofY = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblEstimate = New System.Windows.Forms.ToolStripStatusLabel
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblStatus2 = New System.Windows.Forms.ToolStripStatusLabel
        Me.StatusStrip2 = New System.Windows.Forms.StatusStrip
        CType(Me.grdFound, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdNotFound, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.StatusStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnStop
        '
        Me.btnStop.Enabled = False
        Me.btnStop.Image = CType(resources.GetObject("btnStop.Image"), System.Drawing.Image)
        Me.btnStop.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStop.Location = New System.Drawing.Point(3, 61)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(135, 23)
        Me.btnStop.TabIndex = 6
        Me.btnStop.Text = "Stop &Search"
        Me.btnStop.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnStop.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'grdFound
        '
        Me.grdFound.AllowUserToAddRows = False
        Me.grdFound.AllowUserToDeleteRows = False
        Me.grdFound.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdFound.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdFound.Location = New System.Drawing.Point(3, 25)
        Me.grdFound.Name = "grdFound"
        Me.grdFound.ReadOnly = True
        Me.grdFound.RowHeadersVisible = False
        Me.grdFound.RowTemplate.ReadOnly = True
        Me.grdFound.Size = New System.Drawing.Size(570, 235)
        Me.grdFound.TabIndex = 1
        '
        'Timer1
        '
        Me.Timer1.Interval = 1
        '
        'lblAvailableFound
        '
        Me.lblAvailableFound.AutoSize = True
        Me.lblAvailableFound.Location = New System.Drawing.Point(23, 9)
        Me.lblAvailableFound.Name = "lblAvailableFound"
        Me.lblAvailableFound.Size = New System.Drawing.Size(213, 13)
        Me.lblAvailableFound.TabIndex = 7
        Me.lblAvailableFound.Text = "Tables/Views Searched and Found Results"
        '
        'lblNotFound
        '
        Me.lblNotFound.AutoSize = True
        Me.lblNotFound.Location = New System.Drawing.Point(23, 283)
        Me.lblNotFound.Name = "lblNotFound"
        Me.lblNotFound.Size = New System.Drawing.Size(259, 13)
        Me.lblNotFound.TabIndex = 8
        Me.lblNotFound.Text = "Tables/Views Searched and No Results Were Found"
        '
        'grdNotFound
        '
        Me.grdNotFound.AllowUserToAddRows = False
        Me.grdNotFound.AllowUserToDeleteRows = False
        Me.grdNotFound.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdNotFound.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdNotFound.Location = New System.Drawing.Point(0, 299)
        Me.grdNotFound.Name = "grdNotFound"
        Me.grdNotFound.ReadOnly = True
        Me.grdNotFound.RowHeadersVisible = False
        Me.grdNotFound.RowTemplate.ReadOnly = True
        Me.grdNotFound.Size = New System.Drawing.Size(573, 108)
        Me.grdNotFound.TabIndex = 2
        '
        'btnGetRowCounts
        '
        Me.btnGetRowCounts.Location = New System.Drawing.Point(3, 3)
        Me.btnGetRowCounts.Name = "btnGetRowCounts"
        Me.btnGetRowCounts.Size = New System.Drawing.Size(135, 23)
        Me.btnGetRowCounts.TabIndex = 4
        Me.btnGetRowCounts.Text = "Get &Row Counts"
        Me.btnGetRowCounts.UseVisualStyleBackColor = True
        '
        'Timer2
        '
        Me.Timer2.Interval = 1
        '
        'Timer3
        '
        Me.Timer3.Interval = 1
        '
        'Timer4
        '
        Me.Timer4.Interval = 1
        '
        'Timer5
        '
        '
        'Timer6
        '
        Me.Timer6.Interval = 1
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 152.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btnGetRowCounts, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnStop, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.btnGetData, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnExport, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.btnClose, 0, 4)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(590, 25)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 5
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(144, 156)
        Me.TableLayoutPanel1.TabIndex = 3
        '
        'btnGetData
        '
        Me.btnGetData.Location = New System.Drawing.Point(3, 32)
        Me.btnGetData.Name = "btnGetData"
        Me.btnGetData.Size = New System.Drawing.Size(135, 23)
        Me.btnGetData.TabIndex = 5
        Me.btnGetData.Text = "Get &Data..."
        Me.btnGetData.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(3, 90)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(135, 23)
        Me.btnExport.TabIndex = 7
        Me.btnExport.Text = "&Save Summaries As..."
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(3, 119)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(135, 23)
        Me.btnClose.TabIndex = 9
        Me.btnClose.Text = "&Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblFoundCount
        '
        Me.lblFoundCount.AutoSize = True
        Me.lblFoundCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFoundCount.Location = New System.Drawing.Point(3, 9)
        Me.lblFoundCount.Name = "lblFoundCount"
        Me.lblFoundCount.Size = New System.Drawing.Size(14, 13)
        Me.lblFoundCount.TabIndex = 55
        Me.lblFoundCount.Text = "0"
        '
        'lblNotFoundCount
        '
        Me.lblNotFoundCount.AutoSize = True
        Me.lblNotFoundCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNotFoundCount.Location = New System.Drawing.Point(3, 283)
        Me.lblNotFoundCount.Name = "lblNotFoundCount"
        Me.lblNotFoundCount.Size = New System.Drawing.Size(14, 13)
        Me.lblNotFoundCount.TabIndex = 56
        Me.lblNotFoundCount.Text = "0"
        '
        'TimerExport
        '
        Me.TimerExport.Interval = 1
        '
        'TimerTrackExists
        '
        Me.TimerTrackExists.Interval = 1
        '
        'TimerTrackCounts
        '
        Me.TimerTrackCounts.Interval = 1
        '
        'chkShowTotalRecords
        '
        Me.chkShowTotalRecords.AutoSize = True
        Me.chkShowTotalRecords.Location = New System.Drawing.Point(593, 265)
        Me.chkShowTotalRecords.Name = "chkShowTotalRecords"
        Me.chkShowTotalRecords.Size = New System.Drawing.Size(108, 17)
        Me.chkShowTotalRecords.TabIndex = 9
        Me.chkShowTotalRecords.Text = "Display total rows"
        Me.chkShowTotalRecords.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.BackColor = System.Drawing.SystemColors.Control
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(100, 18)
        '
        'lblQueryTime
        '
        Me.lblQueryTime.Name = "lblQueryTime"
        Me.lblQueryTime.Size = New System.Drawing.Size(41, 19)
        Me.lblQueryTime.Text = "Timer:"
        '
        'lblXofY
        '
        Me.lblXofY.Name = "lblXofY"
        Me.lblXofY.Size = New System.Drawing.Size(183, 19)
        Me.lblXofY.Text = "Searching Through Tables/Views:"
        '
        'lblEstimate
        '
        Me.lblEstimate.Name = "lblEstimate"
        Me.lblEstimate.Size = New System.Drawing.Size(55, 19)
        Me.lblEstimate.Text = "Estimate:"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProgressBar1, Me.lblQueryTime, Me.lblXofY, Me.lblEstimate})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 440)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(754, 24)
        Me.StatusStrip1.TabIndex = 24
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(52, 19)
        Me.lblStatus.Text = "lblStatus"
        '
        'lblStatus2
        '
        Me.lblStatus2.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.lblStatus2.Name = "lblStatus2"
        Me.lblStatus2.Size = New System.Drawing.Size(62, 19)
        Me.lblStatus2.Text = "lblStatus2"
        '
        'StatusStrip2
        '
        Me.StatusStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus, Me.lblStatus2})
        Me.StatusStrip2.Location = New System.Drawing.Point(0, 416)
        Me.StatusStrip2.Name = "StatusStrip2"
        Me.StatusStrip2.Size = New System.Drawing.Size(754, 24)
        Me.StatusStrip2.TabIndex = 58
        Me.StatusStrip2.Text = "StatusStrip2"
        '
        'frmSearchSummary
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(754, 464)
        Me.Controls.Add(Me.chkShowTotalRecords)
        Me.Controls.Add(Me.StatusStrip2)
        Me.Controls.Add(Me.lblNotFoundCount)
        Me.Controls.Add(Me.lblFoundCount)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.grdNotFound)
        Me.Controls.Add(Me.lblNotFound)
        Me.Controls.Add(Me.lblAvailableFound)
        Me.Controls.Add(Me.grdFound)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSearchSummary"
        Me.ShowInTaskbar = False
        Me.Text = "Search Summaries for"
        CType(Me.grdFound, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdNotFound, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.StatusStrip2.ResumeLayout(False)
        Me.StatusStrip2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grdFound As System.Windows.Forms.DataGridView
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblAvailableFound As System.Windows.Forms.Label
    Friend WithEvents lblNotFound As System.Windows.Forms.Label
    Friend WithEvents grdNotFound As System.Windows.Forms.DataGridView
    Friend WithEvents btnGetRowCounts As System.Windows.Forms.Button
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents Timer4 As System.Windows.Forms.Timer
    Friend WithEvents Timer5 As System.Windows.Forms.Timer
    Friend WithEvents Timer6 As System.Windows.Forms.Timer
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblFoundCount As System.Windows.Forms.Label
    Friend WithEvents lblNotFoundCount As System.Windows.Forms.Label
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents TimerExport As System.Windows.Forms.Timer
    Friend WithEvents TimerTrackExists As System.Windows.Forms.Timer
    Friend WithEvents TimerTrackCounts As System.Windows.Forms.Timer
    Friend WithEvents chkShowTotalRecords As System.Windows.Forms.CheckBox
    Friend WithEvents btnGetData As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents lblQueryTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblXofY As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblEstimate As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblStatus2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusStrip2 As System.Windows.Forms.StatusStrip
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
