<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectTablesForBrowsing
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectTablesForBrowsing))
        Me.grdSelected = New System.Windows.Forms.DataGridView
        Me.grdAvailable = New System.Windows.Forms.DataGridView
        Me.lblSelected = New System.Windows.Forms.Label
        Me.btnRemoveAll = New System.Windows.Forms.Button
        Me.btnRemove = New System.Windows.Forms.Button
        Me.btnAddAll = New System.Windows.Forms.Button
        Me.btnAddSingle = New System.Windows.Forms.Button
        Me.lblAvailable = New System.Windows.Forms.Label
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.lblSelectedCount = New System.Windows.Forms.Label
        Me.lblAvailableCount = New System.Windows.Forms.Label
        CType(Me.grdSelected, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdAvailable, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grdSelected
        '
        Me.grdSelected.AllowUserToAddRows = False
        Me.grdSelected.AllowUserToDeleteRows = False
        Me.grdSelected.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdSelected.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdSelected.Location = New System.Drawing.Point(430, 25)
        Me.grdSelected.Name = "grdSelected"
        Me.grdSelected.ReadOnly = True
        Me.grdSelected.RowHeadersVisible = False
        Me.grdSelected.RowTemplate.ReadOnly = True
        Me.grdSelected.Size = New System.Drawing.Size(315, 380)
        Me.grdSelected.TabIndex = 6
        '
        'grdAvailable
        '
        Me.grdAvailable.AllowUserToAddRows = False
        Me.grdAvailable.AllowUserToDeleteRows = False
        Me.grdAvailable.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdAvailable.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdAvailable.Location = New System.Drawing.Point(15, 25)
        Me.grdAvailable.Name = "grdAvailable"
        Me.grdAvailable.ReadOnly = True
        Me.grdAvailable.RowHeadersVisible = False
        Me.grdAvailable.RowTemplate.ReadOnly = True
        Me.grdAvailable.Size = New System.Drawing.Size(315, 380)
        Me.grdAvailable.TabIndex = 1
        '
        'lblSelected
        '
        Me.lblSelected.AutoSize = True
        Me.lblSelected.Location = New System.Drawing.Point(481, 9)
        Me.lblSelected.Name = "lblSelected"
        Me.lblSelected.Size = New System.Drawing.Size(117, 13)
        Me.lblSelected.TabIndex = 39
        Me.lblSelected.Text = "Selected Tables/Views"
        '
        'btnRemoveAll
        '
        Me.btnRemoveAll.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnRemoveAll.Location = New System.Drawing.Point(336, 149)
        Me.btnRemoveAll.Name = "btnRemoveAll"
        Me.btnRemoveAll.Size = New System.Drawing.Size(85, 23)
        Me.btnRemoveAll.TabIndex = 5
        Me.btnRemoveAll.Text = "<< &Remove All"
        Me.btnRemoveAll.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnRemove.Location = New System.Drawing.Point(336, 120)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(85, 23)
        Me.btnRemove.TabIndex = 4
        Me.btnRemove.Text = "< Re&move"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnAddAll
        '
        Me.btnAddAll.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnAddAll.Location = New System.Drawing.Point(336, 91)
        Me.btnAddAll.Name = "btnAddAll"
        Me.btnAddAll.Size = New System.Drawing.Size(85, 23)
        Me.btnAddAll.TabIndex = 3
        Me.btnAddAll.Text = "Add &All >>"
        Me.btnAddAll.UseVisualStyleBackColor = True
        '
        'btnAddSingle
        '
        Me.btnAddSingle.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnAddSingle.Location = New System.Drawing.Point(336, 62)
        Me.btnAddSingle.Name = "btnAddSingle"
        Me.btnAddSingle.Size = New System.Drawing.Size(85, 23)
        Me.btnAddSingle.TabIndex = 2
        Me.btnAddSingle.Text = "A&dd >"
        Me.btnAddSingle.UseVisualStyleBackColor = True
        '
        'lblAvailable
        '
        Me.lblAvailable.AutoSize = True
        Me.lblAvailable.Location = New System.Drawing.Point(63, 9)
        Me.lblAvailable.Name = "lblAvailable"
        Me.lblAvailable.Size = New System.Drawing.Size(118, 13)
        Me.lblAvailable.TabIndex = 34
        Me.lblAvailable.Text = "Available Tables/Views"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(521, 433)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(231, 29)
        Me.TableLayoutPanel1.TabIndex = 7
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(118, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(104, 23)
        Me.OK_Button.TabIndex = 9
        Me.OK_Button.Text = "&Next >"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(3, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(104, 23)
        Me.Cancel_Button.TabIndex = 8
        Me.Cancel_Button.Text = "&Cancel"
        '
        'lblSelectedCount
        '
        Me.lblSelectedCount.AutoSize = True
        Me.lblSelectedCount.Location = New System.Drawing.Point(433, 9)
        Me.lblSelectedCount.Name = "lblSelectedCount"
        Me.lblSelectedCount.Size = New System.Drawing.Size(42, 13)
        Me.lblSelectedCount.TabIndex = 41
        Me.lblSelectedCount.Text = "#####"
        '
        'lblAvailableCount
        '
        Me.lblAvailableCount.AutoSize = True
        Me.lblAvailableCount.Location = New System.Drawing.Point(15, 9)
        Me.lblAvailableCount.Name = "lblAvailableCount"
        Me.lblAvailableCount.Size = New System.Drawing.Size(42, 13)
        Me.lblAvailableCount.TabIndex = 40
        Me.lblAvailableCount.Text = "#####"
        '
        'frmSelectTablesForBrowsing
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(764, 474)
        Me.Controls.Add(Me.lblSelectedCount)
        Me.Controls.Add(Me.lblAvailableCount)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.grdSelected)
        Me.Controls.Add(Me.grdAvailable)
        Me.Controls.Add(Me.lblSelected)
        Me.Controls.Add(Me.btnRemoveAll)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnAddAll)
        Me.Controls.Add(Me.btnAddSingle)
        Me.Controls.Add(Me.lblAvailable)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSelectTablesForBrowsing"
        Me.ShowInTaskbar = False
        Me.Text = "Select Tables and Views for Browsing"
        CType(Me.grdSelected, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdAvailable, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grdSelected As System.Windows.Forms.DataGridView
    Friend WithEvents grdAvailable As System.Windows.Forms.DataGridView
    Friend WithEvents lblSelected As System.Windows.Forms.Label
    Friend WithEvents btnRemoveAll As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnAddAll As System.Windows.Forms.Button
    Friend WithEvents btnAddSingle As System.Windows.Forms.Button
    Friend WithEvents lblAvailable As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents lblSelectedCount As System.Windows.Forms.Label
    Friend WithEvents lblAvailableCount As System.Windows.Forms.Label
End Class
