Imports System.Data.SqlClient
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmShowMatchingRecords
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the components
        ' throws.
        Try
            ' components is the container that InitializeComponent passes to every Timer and to
            ' ToolTip1, so disposing it here releases all of them. When disposing is False, as on
            ' the finalizer path, the other managed objects are left alone and only the base form
            ' is called.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmShowMatchingRecords))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnScriptUpdates = New System.Windows.Forms.Button()
        Me.btnSaveToFile = New System.Windows.Forms.Button()
        Me.btnScriptSelect = New System.Windows.Forms.Button()
        Me.btnScriptDeletes = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnCloseAll = New System.Windows.Forms.Button()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblLimit = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.lblQueryTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblXofY = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblEstimate = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.chkFoundInRow = New System.Windows.Forms.CheckBox()
        Me.chkFoundInColumn = New System.Windows.Forms.CheckBox()
        Me.btnZoomIn = New System.Windows.Forms.Button()
        Me.btnZoomOut = New System.Windows.Forms.Button()
        Me.Timer5 = New System.Windows.Forms.Timer(Me.components)
        Me.chkShowColumnSchema = New System.Windows.Forms.CheckBox()
        Me.TimerExport = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.TimerTrackData = New System.Windows.Forms.Timer(Me.components)
        Me.StatusStrip2 = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblStatus2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.StatusStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.btnClose, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnScriptUpdates, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnSaveToFile, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnScriptSelect, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnScriptDeletes, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnHelp, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnCloseAll, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnStop, 1, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(148, 348)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(603, 65)
        Me.TableLayoutPanel1.TabIndex = 7
        '
        'btnClose
        '
        Me.btnClose.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(468, 37)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(133, 23)
        Me.btnClose.TabIndex = 14
        Me.btnClose.Text = "&Close"
        '
        'btnScriptUpdates
        '
        Me.btnScriptUpdates.Location = New System.Drawing.Point(156, 3)
        Me.btnScriptUpdates.Name = "btnScriptUpdates"
        Me.btnScriptUpdates.Size = New System.Drawing.Size(147, 23)
        Me.btnScriptUpdates.TabIndex = 9
        Me.btnScriptUpdates.Text = "&Replace With New Value..."
        Me.btnScriptUpdates.UseVisualStyleBackColor = True
        '
        'btnSaveToFile
        '
        Me.btnSaveToFile.Location = New System.Drawing.Point(3, 3)
        Me.btnSaveToFile.Name = "btnSaveToFile"
        Me.btnSaveToFile.Size = New System.Drawing.Size(147, 23)
        Me.btnSaveToFile.TabIndex = 8
        Me.btnSaveToFile.Text = "Save Data Sets &As..."
        Me.btnSaveToFile.UseVisualStyleBackColor = True
        '
        'btnScriptSelect
        '
        Me.btnScriptSelect.Location = New System.Drawing.Point(468, 3)
        Me.btnScriptSelect.Name = "btnScriptSelect"
        Me.btnScriptSelect.Size = New System.Drawing.Size(132, 23)
        Me.btnScriptSelect.TabIndex = 11
        Me.btnScriptSelect.Text = "Script &Search Results..."
        Me.btnScriptSelect.UseVisualStyleBackColor = True
        '
        'btnScriptDeletes
        '
        Me.btnScriptDeletes.Location = New System.Drawing.Point(312, 3)
        Me.btnScriptDeletes.Name = "btnScriptDeletes"
        Me.btnScriptDeletes.Size = New System.Drawing.Size(150, 23)
        Me.btnScriptDeletes.TabIndex = 10
        Me.btnScriptDeletes.Text = "Script Data &Deletions..."
        Me.btnScriptDeletes.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnHelp.Location = New System.Drawing.Point(3, 35)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(147, 23)
        Me.btnHelp.TabIndex = 12
        Me.btnHelp.Text = "&Help..."
        Me.btnHelp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnHelp.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnCloseAll
        '
        Me.btnCloseAll.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCloseAll.Location = New System.Drawing.Point(312, 37)
        Me.btnCloseAll.Name = "btnCloseAll"
        Me.btnCloseAll.Size = New System.Drawing.Size(150, 23)
        Me.btnCloseAll.TabIndex = 15
        Me.btnCloseAll.Text = "Close Search &Forms"
        '
        'btnStop
        '
        Me.btnStop.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnStop.Enabled = False
        Me.btnStop.Image = CType(resources.GetObject("btnStop.Image"), System.Drawing.Image)
        Me.btnStop.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStop.Location = New System.Drawing.Point(156, 37)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(150, 23)
        Me.btnStop.TabIndex = 13
        Me.btnStop.Text = "Stop &Query"
        Me.btnStop.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnStop.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'Timer1
        '
        Me.Timer1.Interval = 1
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.lblLimit)
        Me.Panel1.Location = New System.Drawing.Point(0, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(738, 310)
        Me.Panel1.TabIndex = 1
        '
        'lblLimit
        '
        Me.lblLimit.AutoSize = True
        Me.lblLimit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLimit.Location = New System.Drawing.Point(4, 4)
        Me.lblLimit.Name = "lblLimit"
        Me.lblLimit.Size = New System.Drawing.Size(177, 13)
        Me.lblLimit.TabIndex = 0
        Me.lblLimit.Text = "Each table is limited to ### records."
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProgressBar1, Me.lblQueryTime, Me.lblXofY, Me.lblEstimate})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 440)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(754, 24)
        Me.StatusStrip1.TabIndex = 3
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(100, 18)
        '
        'lblQueryTime
        '
        Me.lblQueryTime.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.lblQueryTime.Name = "lblQueryTime"
        Me.lblQueryTime.Size = New System.Drawing.Size(45, 19)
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
        Me.lblEstimate.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.lblEstimate.Name = "lblEstimate"
        Me.lblEstimate.Size = New System.Drawing.Size(159, 19)
        Me.lblEstimate.Text = "Estimated Remaining Time :"
        '
        'chkFoundInRow
        '
        Me.chkFoundInRow.AutoSize = True
        Me.chkFoundInRow.Location = New System.Drawing.Point(363, 323)
        Me.chkFoundInRow.Name = "chkFoundInRow"
        Me.chkFoundInRow.Size = New System.Drawing.Size(203, 17)
        Me.chkFoundInRow.TabIndex = 4
        Me.chkFoundInRow.Text = "Show Occurrences Within Each Row"
        Me.chkFoundInRow.UseVisualStyleBackColor = True
        '
        'chkFoundInColumn
        '
        Me.chkFoundInColumn.Location = New System.Drawing.Point(148, 323)
        Me.chkFoundInColumn.Name = "chkFoundInColumn"
        Me.chkFoundInColumn.Size = New System.Drawing.Size(216, 17)
        Me.chkFoundInColumn.TabIndex = 3
        Me.chkFoundInColumn.Text = "Show Occurrences Within Each Column"
        Me.chkFoundInColumn.UseVisualStyleBackColor = True
        '
        'btnZoomIn
        '
        Me.btnZoomIn.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnZoomIn.Image = CType(resources.GetObject("btnZoomIn.Image"), System.Drawing.Image)
        Me.btnZoomIn.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnZoomIn.Location = New System.Drawing.Point(572, 319)
        Me.btnZoomIn.Name = "btnZoomIn"
        Me.btnZoomIn.Size = New System.Drawing.Size(85, 23)
        Me.btnZoomIn.TabIndex = 5
        Me.btnZoomIn.Text = "Zoom &In"
        Me.btnZoomIn.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnZoomIn.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnZoomIn.UseVisualStyleBackColor = True
        '
        'btnZoomOut
        '
        Me.btnZoomOut.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnZoomOut.Image = CType(resources.GetObject("btnZoomOut.Image"), System.Drawing.Image)
        Me.btnZoomOut.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnZoomOut.Location = New System.Drawing.Point(663, 319)
        Me.btnZoomOut.Name = "btnZoomOut"
        Me.btnZoomOut.Size = New System.Drawing.Size(85, 23)
        Me.btnZoomOut.TabIndex = 6
        Me.btnZoomOut.Text = "Zoom &Out"
        Me.btnZoomOut.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnZoomOut.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnZoomOut.UseVisualStyleBackColor = True
        '
        'chkShowColumnSchema
        '
        Me.chkShowColumnSchema.Location = New System.Drawing.Point(0, 323)
        Me.chkShowColumnSchema.Name = "chkShowColumnSchema"
        Me.chkShowColumnSchema.Size = New System.Drawing.Size(142, 17)
        Me.chkShowColumnSchema.TabIndex = 2
        Me.chkShowColumnSchema.Text = "Show Column Definition"
        Me.chkShowColumnSchema.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 6
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.Controls.Add(Me.Button2, 0, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(200, 100)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(3, 3)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(97, 23)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "Pause Query"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(503, 3)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(141, 8)
        Me.Button3.TabIndex = 4
        Me.Button3.Text = "Script Record &Deletions..."
        Me.Button3.UseVisualStyleBackColor = True
        '
        'StatusStrip2
        '
        Me.StatusStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus, Me.lblStatus2})
        Me.StatusStrip2.Location = New System.Drawing.Point(0, 416)
        Me.StatusStrip2.Name = "StatusStrip2"
        Me.StatusStrip2.Size = New System.Drawing.Size(754, 24)
        Me.StatusStrip2.TabIndex = 9
        Me.StatusStrip2.Text = "StatusStrip2"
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
        Me.lblStatus2.Size = New System.Drawing.Size(56, 19)
        Me.lblStatus2.Text = "lblStatus"
        '
        'frmShowMatchingRecords
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(754, 464)
        Me.Controls.Add(Me.StatusStrip2)
        Me.Controls.Add(Me.chkShowColumnSchema)
        Me.Controls.Add(Me.btnZoomOut)
        Me.Controls.Add(Me.btnZoomIn)
        Me.Controls.Add(Me.chkFoundInRow)
        Me.Controls.Add(Me.chkFoundInColumn)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmShowMatchingRecords"
        Me.ShowInTaskbar = False
        Me.Text = "Matching Data for "
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.StatusStrip2.ResumeLayout(False)
        Me.StatusStrip2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' TableLayoutPanel1 lays out the eight action buttons in four columns and two 50 percent rows.
    ''' Its Bottom and Right anchors keep that block at the lower right corner as the form is
    ''' resized.
    ''' </summary>
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    ''' <summary>
    ''' btnStop is created disabled, so it cannot be clicked until some code sets Enabled to True.
    ''' </summary>
    Friend WithEvents btnStop As System.Windows.Forms.Button
    ''' <summary>
    ''' btnClose is also the form's CancelButton and returns DialogResult.Cancel, so pressing Escape
    ''' acts like clicking it.
    ''' </summary>
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnSaveToFile As System.Windows.Forms.Button
    ''' <summary>
    ''' Timer1 ticks on the UI thread, so its handler never runs at the same time as other form
    ''' code.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    ''' <summary>
    ''' Timer2, Timer3, Timer5, TimerExport and TimerTrackData get no settings in
    ''' InitializeComponent, so they start disabled with the default 100 millisecond interval. Only
    ''' Timer1 has its interval set, to 1 millisecond.
    ''' </summary>
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents btnScriptDeletes As System.Windows.Forms.Button
    Friend WithEvents btnScriptUpdates As System.Windows.Forms.Button
    ''' <summary>
    ''' Panel1 has AutoScroll on, so anything placed in it beyond its visible area can be reached
    ''' with scroll bars. The form itself also has AutoScroll on.
    ''' </summary>
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    ''' <summary>
    ''' ProgressBar1 is the first item of StatusStrip1, followed by lblQueryTime, lblXofY and
    ''' lblEstimate. lblQueryTime and lblEstimate draw a left border to set themselves apart.
    ''' </summary>
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents lblQueryTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents chkFoundInRow As System.Windows.Forms.CheckBox
    Friend WithEvents chkFoundInColumn As System.Windows.Forms.CheckBox
    Friend WithEvents btnZoomIn As System.Windows.Forms.Button
    Friend WithEvents btnZoomOut As System.Windows.Forms.Button
    ''' <summary>
    ''' lblLimit is the only control Panel1 holds at design time, and it sits at the panel's top
    ''' left corner.
    ''' </summary>
    Friend WithEvents lblLimit As System.Windows.Forms.Label
    Friend WithEvents Timer5 As System.Windows.Forms.Timer
    Friend WithEvents chkShowColumnSchema As System.Windows.Forms.CheckBox
    Friend WithEvents TimerExport As System.Windows.Forms.Timer
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents TimerTrackData As System.Windows.Forms.Timer
    Friend WithEvents lblEstimate As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' StatusStrip2 is placed at y 416, just above StatusStrip1 at y 440, so the form shows two
    ''' status rows. lblStatus2 draws a left border to split it from lblStatus.
    ''' </summary>
    Friend WithEvents StatusStrip2 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblStatus2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnScriptSelect As System.Windows.Forms.Button
    Friend WithEvents lblXofY As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnCloseAll As System.Windows.Forms.Button

    Private intReturnCode As Integer = -1
    Private intDBObjectCount As Integer = 0
    ''' <summary>
    ''' Read once, when the form is constructed, so the table selection must be made before this
    ''' form is created. If it is zero, every per-table array below is empty.
    ''' </summary>
    Private intTablesCount As Integer = frmSelectTablesForData.grdFoundSelected.Rows.Count
    ''' <summary>
    ''' These per-table arrays share one index, from 0 to intTablesCount - 1, and are never resized,
    ''' so a table added later has no slot.
    ''' </summary>
    Private DataGridView(intTablesCount - 1) As DataGridView
    Private Labels(intTablesCount - 1) As Label
    Private intDataGridViewsHighestIndex As Integer
    Private intDataReaderColumnsCount As Integer = 0 'Datareader columns.  This is different from the DataGrid columns.  This changes throughout module
    Private intDataGridColumnsCount As Integer = 0 'Datagrid columns.  Set once and should not change
    ''' <summary>
    ''' strDBObjectID, strDatabaseName, strTableName and strOwnerName use the same per-table index
    ''' as DataGridView and Labels.
    ''' </summary>
    Private strDBObjectID(intTablesCount - 1) As String
    Private lngStartTime As Long
    Private lngEstimateEndTime As Long
    Private dateMaxSearchTime As Date
    Private DataGridBoldFont As Font
    Private intGridHeight As Integer
    Private strDatabaseName(intTablesCount - 1) As String
    Private strTableName(intTablesCount - 1) As String
    Private strOwnerName(intTablesCount - 1) As String
    Private boolAlreadyPulledColumnSchema As Boolean = False
    ''' <summary>
    ''' lngTotalRowsInAllGrids is Public, unlike the other state here, so code outside this form can
    ''' read or change it.
    ''' </summary>
    Public lngTotalRowsInAllGrids As Long
    Private boolDonePopulatingUniqueIndex As Boolean

    ''' <summary>
    ''' Fields ending in 0 and 1 form two separate sets, each with its own connection, command and
    ''' IAsyncResult, so keep any change paired by suffix.
    ''' </summary>
    Private intDBObjectCountAsync0 As Integer
    Private intDBObjectCountAsync1 As Integer
    Private boolReadyToRunAsyncQuery0 As Boolean
    Private boolReadyToRunAsyncQuery1 As Boolean
    Private boolCheckForAsyncResults0 As Boolean
    Private boolCheckForAsyncResults1 As Boolean
    ''' <summary>
    ''' This array holds exactly one handle.
    ''' </summary>
    Private waitHandles(0) As WaitHandle
    Private AsyncResult0 As IAsyncResult
    Private AsyncResult1 As IAsyncResult
    ''' <summary>
    ''' These connections and commands are built with the form, with no connection string or command
    ''' text. Each must be given them, and each command its connection, before a query can run.
    ''' </summary>
    Private connAsync0 As New SqlConnection
    Private connAsync1 As New SqlConnection
    Private cmdAsync0 As New SqlCommand
    Private cmdAsync1 As New SqlCommand
    Private intTableCountQueryJustCompleted As Integer
    ''' <summary>
    ''' strObjectIDThread0 and strObjectIDThread1 follow the same 0 and 1 pairing as the async
    ''' fields above.
    ''' </summary>
    Private strObjectIDThread0 As String
    Private strObjectIDThread1 As String
    Private QueryString As String

    ''' <summary>
    ''' Field initializers run before InitializeComponent, so they cannot rely on any control
    ''' existing yet.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
