<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectDatabases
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectDatabases))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnViewSizeOfDatabases = New System.Windows.Forms.Button()
        Me.lblSelected = New System.Windows.Forms.Label()
        Me.lstSelected = New System.Windows.Forms.ListBox()
        Me.btnRemoveAll = New System.Windows.Forms.Button()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnAddAll = New System.Windows.Forms.Button()
        Me.btnAddSingle = New System.Windows.Forms.Button()
        Me.lblAvailable = New System.Windows.Forms.Label()
        Me.lstAvailable = New System.Windows.Forms.ListBox()
        Me.chkIncludeSystemDatabases = New System.Windows.Forms.CheckBox()
        Me.lblAvailableCount = New System.Windows.Forms.Label()
        Me.lblSelectedCount = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnRefresh, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(396, 423)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(346, 29)
        Me.TableLayoutPanel1.TabIndex = 8
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(237, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(97, 23)
        Me.OK_Button.TabIndex = 11
        Me.OK_Button.Text = "&Next >"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(126, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(97, 23)
        Me.Cancel_Button.TabIndex = 10
        Me.Cancel_Button.Text = "&Cancel"
        '
        'btnRefresh
        '
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.Location = New System.Drawing.Point(3, 3)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(97, 23)
        Me.btnRefresh.TabIndex = 9
        Me.btnRefresh.Text = "&Refresh Form"
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRefresh.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'btnViewSizeOfDatabases
        '
        Me.btnViewSizeOfDatabases.Location = New System.Drawing.Point(318, 192)
        Me.btnViewSizeOfDatabases.Name = "btnViewSizeOfDatabases"
        Me.btnViewSizeOfDatabases.Size = New System.Drawing.Size(123, 23)
        Me.btnViewSizeOfDatabases.TabIndex = 9
        Me.btnViewSizeOfDatabases.Text = "&Database Properties..."
        Me.btnViewSizeOfDatabases.UseVisualStyleBackColor = True
        '
        'lblSelected
        '
        Me.lblSelected.AutoSize = True
        Me.lblSelected.Location = New System.Drawing.Point(487, 20)
        Me.lblSelected.Name = "lblSelected"
        Me.lblSelected.Size = New System.Drawing.Size(103, 13)
        Me.lblSelected.TabIndex = 16
        Me.lblSelected.Text = "Selected Databases"
        '
        'lstSelected
        '
        Me.lstSelected.FormattingEnabled = True
        Me.lstSelected.HorizontalScrollbar = True
        Me.lstSelected.Location = New System.Drawing.Point(442, 36)
        Me.lstSelected.Name = "lstSelected"
        Me.lstSelected.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstSelected.Size = New System.Drawing.Size(300, 368)
        Me.lstSelected.Sorted = True
        Me.lstSelected.TabIndex = 6
        '
        'btnRemoveAll
        '
        Me.btnRemoveAll.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnRemoveAll.Location = New System.Drawing.Point(318, 153)
        Me.btnRemoveAll.Name = "btnRemoveAll"
        Me.btnRemoveAll.Size = New System.Drawing.Size(123, 23)
        Me.btnRemoveAll.TabIndex = 5
        Me.btnRemoveAll.Text = "<< &Remove All"
        Me.btnRemoveAll.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnRemove.Location = New System.Drawing.Point(318, 124)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(123, 23)
        Me.btnRemove.TabIndex = 4
        Me.btnRemove.Text = "< Re&move"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnAddAll
        '
        Me.btnAddAll.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnAddAll.Location = New System.Drawing.Point(318, 95)
        Me.btnAddAll.Name = "btnAddAll"
        Me.btnAddAll.Size = New System.Drawing.Size(123, 23)
        Me.btnAddAll.TabIndex = 3
        Me.btnAddAll.Text = "Add &All >>"
        Me.btnAddAll.UseVisualStyleBackColor = True
        '
        'btnAddSingle
        '
        Me.btnAddSingle.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnAddSingle.Location = New System.Drawing.Point(318, 66)
        Me.btnAddSingle.Name = "btnAddSingle"
        Me.btnAddSingle.Size = New System.Drawing.Size(123, 23)
        Me.btnAddSingle.TabIndex = 2
        Me.btnAddSingle.Text = "A&dd >"
        Me.btnAddSingle.UseVisualStyleBackColor = True
        '
        'lblAvailable
        '
        Me.lblAvailable.AutoSize = True
        Me.lblAvailable.Location = New System.Drawing.Point(57, 20)
        Me.lblAvailable.Name = "lblAvailable"
        Me.lblAvailable.Size = New System.Drawing.Size(104, 13)
        Me.lblAvailable.TabIndex = 10
        Me.lblAvailable.Text = "Available Databases"
        '
        'lstAvailable
        '
        Me.lstAvailable.FormattingEnabled = True
        Me.lstAvailable.HorizontalScrollbar = True
        Me.lstAvailable.Location = New System.Drawing.Point(12, 36)
        Me.lstAvailable.Name = "lstAvailable"
        Me.lstAvailable.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstAvailable.Size = New System.Drawing.Size(300, 368)
        Me.lstAvailable.Sorted = True
        Me.lstAvailable.TabIndex = 1
        '
        'chkIncludeSystemDatabases
        '
        Me.chkIncludeSystemDatabases.AutoSize = True
        Me.chkIncludeSystemDatabases.Location = New System.Drawing.Point(15, 423)
        Me.chkIncludeSystemDatabases.Name = "chkIncludeSystemDatabases"
        Me.chkIncludeSystemDatabases.Size = New System.Drawing.Size(152, 17)
        Me.chkIncludeSystemDatabases.TabIndex = 7
        Me.chkIncludeSystemDatabases.Text = "Include System Databases"
        Me.chkIncludeSystemDatabases.UseVisualStyleBackColor = True
        '
        'lblAvailableCount
        '
        Me.lblAvailableCount.AutoSize = True
        Me.lblAvailableCount.Location = New System.Drawing.Point(9, 20)
        Me.lblAvailableCount.Name = "lblAvailableCount"
        Me.lblAvailableCount.Size = New System.Drawing.Size(42, 13)
        Me.lblAvailableCount.TabIndex = 17
        Me.lblAvailableCount.Text = "#####"
        '
        'lblSelectedCount
        '
        Me.lblSelectedCount.AutoSize = True
        Me.lblSelectedCount.Location = New System.Drawing.Point(439, 20)
        Me.lblSelectedCount.Name = "lblSelectedCount"
        Me.lblSelectedCount.Size = New System.Drawing.Size(42, 13)
        Me.lblSelectedCount.TabIndex = 18
        Me.lblSelectedCount.Text = "#####"
        '
        'frmSelectDatabases
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(754, 464)
        Me.Controls.Add(Me.lblSelectedCount)
        Me.Controls.Add(Me.lblAvailableCount)
        Me.Controls.Add(Me.btnViewSizeOfDatabases)
        Me.Controls.Add(Me.chkIncludeSystemDatabases)
        Me.Controls.Add(Me.lblSelected)
        Me.Controls.Add(Me.lstSelected)
        Me.Controls.Add(Me.btnRemoveAll)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnAddAll)
        Me.Controls.Add(Me.btnAddSingle)
        Me.Controls.Add(Me.lblAvailable)
        Me.Controls.Add(Me.lstAvailable)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSelectDatabases"
        Me.ShowInTaskbar = False
        Me.Text = "Select Database(s)"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblSelected As System.Windows.Forms.Label
    Friend WithEvents lstSelected As System.Windows.Forms.ListBox
    Friend WithEvents btnRemoveAll As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnAddAll As System.Windows.Forms.Button
    Friend WithEvents btnAddSingle As System.Windows.Forms.Button
    Friend WithEvents lblAvailable As System.Windows.Forms.Label
    Friend WithEvents lstAvailable As System.Windows.Forms.ListBox
    Friend WithEvents btnViewSizeOfDatabases As System.Windows.Forms.Button
    Friend WithEvents chkIncludeSystemDatabases As System.Windows.Forms.CheckBox
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents lblAvailableCount As System.Windows.Forms.Label
    Friend WithEvents lblSelectedCount As System.Windows.Forms.Label
End Class
