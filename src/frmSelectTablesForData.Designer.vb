<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectTablesForData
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectTablesForData))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnShowData = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnCloseAll = New System.Windows.Forms.Button()
        Me.lblSelectedFound = New System.Windows.Forms.Label()
        Me.btnRemoveAll = New System.Windows.Forms.Button()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnAddAll = New System.Windows.Forms.Button()
        Me.btnAddSingle = New System.Windows.Forms.Button()
        Me.lblAvailableFound = New System.Windows.Forms.Label()
        Me.grdFoundAvailable = New System.Windows.Forms.DataGridView()
        Me.lblTop1 = New System.Windows.Forms.Label()
        Me.grdFoundSelected = New System.Windows.Forms.DataGridView()
        Me.lblTop2 = New System.Windows.Forms.Label()
        Me.numTOP = New System.Windows.Forms.NumericUpDown()
        Me.lblSelectedCount = New System.Windows.Forms.Label()
        Me.lblAvailableCount = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.grdFoundAvailable, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdFoundSelected, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numTOP, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.TableLayoutPanel1.Controls.Add(Me.btnShowData, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnCancel, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnCloseAll, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(373, 423)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(369, 29)
        Me.TableLayoutPanel1.TabIndex = 9
        '
        'btnShowData
        '
        Me.btnShowData.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnShowData.Location = New System.Drawing.Point(257, 3)
        Me.btnShowData.Name = "btnShowData"
        Me.btnShowData.Size = New System.Drawing.Size(104, 23)
        Me.btnShowData.TabIndex = 11
        Me.btnShowData.Text = "&Next >"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(143, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(104, 23)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "&Close"
        '
        'btnCloseAll
        '
        Me.btnCloseAll.Location = New System.Drawing.Point(3, 3)
        Me.btnCloseAll.Name = "btnCloseAll"
        Me.btnCloseAll.Size = New System.Drawing.Size(114, 23)
        Me.btnCloseAll.TabIndex = 12
        Me.btnCloseAll.Text = "Close Search &Forms"
        Me.btnCloseAll.UseVisualStyleBackColor = True
        '
        'lblSelectedFound
        '
        Me.lblSelectedFound.AutoSize = True
        Me.lblSelectedFound.Location = New System.Drawing.Point(482, 9)
        Me.lblSelectedFound.Name = "lblSelectedFound"
        Me.lblSelectedFound.Size = New System.Drawing.Size(117, 13)
        Me.lblSelectedFound.TabIndex = 27
        Me.lblSelectedFound.Text = "Selected Tables/Views"
        '
        'btnRemoveAll
        '
        Me.btnRemoveAll.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnRemoveAll.Location = New System.Drawing.Point(329, 159)
        Me.btnRemoveAll.Name = "btnRemoveAll"
        Me.btnRemoveAll.Size = New System.Drawing.Size(85, 23)
        Me.btnRemoveAll.TabIndex = 5
        Me.btnRemoveAll.Text = "<< &Remove All"
        Me.btnRemoveAll.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnRemove.Location = New System.Drawing.Point(329, 130)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(85, 23)
        Me.btnRemove.TabIndex = 4
        Me.btnRemove.Text = "< Re&move"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnAddAll
        '
        Me.btnAddAll.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnAddAll.Location = New System.Drawing.Point(329, 101)
        Me.btnAddAll.Name = "btnAddAll"
        Me.btnAddAll.Size = New System.Drawing.Size(85, 23)
        Me.btnAddAll.TabIndex = 3
        Me.btnAddAll.Text = "Add &All >>"
        Me.btnAddAll.UseVisualStyleBackColor = True
        '
        'btnAddSingle
        '
        Me.btnAddSingle.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnAddSingle.Location = New System.Drawing.Point(329, 72)
        Me.btnAddSingle.Name = "btnAddSingle"
        Me.btnAddSingle.Size = New System.Drawing.Size(85, 23)
        Me.btnAddSingle.TabIndex = 2
        Me.btnAddSingle.Text = "A&dd >"
        Me.btnAddSingle.UseVisualStyleBackColor = True
        '
        'lblAvailableFound
        '
        Me.lblAvailableFound.AutoSize = True
        Me.lblAvailableFound.Location = New System.Drawing.Point(60, 9)
        Me.lblAvailableFound.Name = "lblAvailableFound"
        Me.lblAvailableFound.Size = New System.Drawing.Size(118, 13)
        Me.lblAvailableFound.TabIndex = 22
        Me.lblAvailableFound.Text = "Available Tables/Views"
        '
        'grdFoundAvailable
        '
        Me.grdFoundAvailable.AllowUserToAddRows = False
        Me.grdFoundAvailable.AllowUserToDeleteRows = False
        Me.grdFoundAvailable.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdFoundAvailable.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdFoundAvailable.Location = New System.Drawing.Point(4, 25)
        Me.grdFoundAvailable.Name = "grdFoundAvailable"
        Me.grdFoundAvailable.ReadOnly = True
        Me.grdFoundAvailable.RowHeadersVisible = False
        Me.grdFoundAvailable.RowTemplate.ReadOnly = True
        Me.grdFoundAvailable.Size = New System.Drawing.Size(320, 349)
        Me.grdFoundAvailable.TabIndex = 1
        '
        'lblTop1
        '
        Me.lblTop1.AutoSize = True
        Me.lblTop1.Location = New System.Drawing.Point(1, 397)
        Me.lblTop1.Name = "lblTop1"
        Me.lblTop1.Size = New System.Drawing.Size(246, 13)
        Me.lblTop1.TabIndex = 30
        Me.lblTop1.Text = "Limit the number of rows returned for each table to:"
        '
        'grdFoundSelected
        '
        Me.grdFoundSelected.AllowUserToAddRows = False
        Me.grdFoundSelected.AllowUserToDeleteRows = False
        Me.grdFoundSelected.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdFoundSelected.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdFoundSelected.Location = New System.Drawing.Point(422, 25)
        Me.grdFoundSelected.Name = "grdFoundSelected"
        Me.grdFoundSelected.ReadOnly = True
        Me.grdFoundSelected.RowHeadersVisible = False
        Me.grdFoundSelected.RowTemplate.ReadOnly = True
        Me.grdFoundSelected.Size = New System.Drawing.Size(320, 349)
        Me.grdFoundSelected.TabIndex = 6
        '
        'lblTop2
        '
        Me.lblTop2.AutoSize = True
        Me.lblTop2.Location = New System.Drawing.Point(1, 413)
        Me.lblTop2.Name = "lblTop2"
        Me.lblTop2.Size = New System.Drawing.Size(242, 13)
        Me.lblTop2.TabIndex = 33
        Me.lblTop2.Text = "(A high limit may noticeably slow down the search)"
        '
        'numTOP
        '
        Me.numTOP.Location = New System.Drawing.Point(266, 395)
        Me.numTOP.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numTOP.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numTOP.Name = "numTOP"
        Me.numTOP.Size = New System.Drawing.Size(70, 20)
        Me.numTOP.TabIndex = 8
        Me.numTOP.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblSelectedCount
        '
        Me.lblSelectedCount.AutoSize = True
        Me.lblSelectedCount.Location = New System.Drawing.Point(419, 9)
        Me.lblSelectedCount.Name = "lblSelectedCount"
        Me.lblSelectedCount.Size = New System.Drawing.Size(42, 13)
        Me.lblSelectedCount.TabIndex = 35
        Me.lblSelectedCount.Text = "#####"
        '
        'lblAvailableCount
        '
        Me.lblAvailableCount.AutoSize = True
        Me.lblAvailableCount.Location = New System.Drawing.Point(1, 9)
        Me.lblAvailableCount.Name = "lblAvailableCount"
        Me.lblAvailableCount.Size = New System.Drawing.Size(42, 13)
        Me.lblAvailableCount.TabIndex = 34
        Me.lblAvailableCount.Text = "#####"
        '
        'frmSelectTablesForData
        '
        Me.AcceptButton = Me.btnShowData
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(754, 464)
        Me.Controls.Add(Me.lblSelectedCount)
        Me.Controls.Add(Me.lblAvailableCount)
        Me.Controls.Add(Me.numTOP)
        Me.Controls.Add(Me.lblTop2)
        Me.Controls.Add(Me.grdFoundSelected)
        Me.Controls.Add(Me.lblTop1)
        Me.Controls.Add(Me.lblSelectedFound)
        Me.Controls.Add(Me.btnRemoveAll)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnAddAll)
        Me.Controls.Add(Me.btnAddSingle)
        Me.Controls.Add(Me.lblAvailableFound)
        Me.Controls.Add(Me.grdFoundAvailable)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSelectTablesForData"
        Me.ShowInTaskbar = False
        Me.Text = "Select Tables/Views for Displaying Data"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.grdFoundAvailable, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdFoundSelected, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numTOP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnShowData As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblSelectedFound As System.Windows.Forms.Label
    Friend WithEvents btnRemoveAll As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnAddAll As System.Windows.Forms.Button
    Friend WithEvents btnAddSingle As System.Windows.Forms.Button
    Friend WithEvents lblAvailableFound As System.Windows.Forms.Label
    Friend WithEvents grdFoundAvailable As System.Windows.Forms.DataGridView
    Friend WithEvents lblTop1 As System.Windows.Forms.Label
    Friend WithEvents grdFoundSelected As System.Windows.Forms.DataGridView
    Friend WithEvents lblTop2 As System.Windows.Forms.Label
    Friend WithEvents numTOP As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblSelectedCount As System.Windows.Forms.Label
    Friend WithEvents lblAvailableCount As System.Windows.Forms.Label
    Friend WithEvents btnCloseAll As System.Windows.Forms.Button
End Class
