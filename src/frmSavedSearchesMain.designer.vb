<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSavedSearches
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSavedSearches))
        Me.btnArchive = New System.Windows.Forms.Button
        Me.grdSaveSearches = New System.Windows.Forms.DataGridView
        Me.btnShared = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnEditDefinition = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.btnRename = New System.Windows.Forms.Button
        Me.lblCount = New System.Windows.Forms.Label
        Me.numMaxArchivedSearches = New System.Windows.Forms.NumericUpDown
        Me.lblCount2 = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        CType(Me.grdSaveSearches, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMaxArchivedSearches, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnArchive
        '
        Me.btnArchive.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnArchive.Enabled = False
        Me.btnArchive.Location = New System.Drawing.Point(336, 3)
        Me.btnArchive.Name = "btnArchive"
        Me.btnArchive.Size = New System.Drawing.Size(134, 23)
        Me.btnArchive.TabIndex = 7
        Me.btnArchive.Text = "Get &Archived Results..."
        Me.btnArchive.UseVisualStyleBackColor = True
        '
        'grdSaveSearches
        '
        Me.grdSaveSearches.AllowUserToAddRows = False
        Me.grdSaveSearches.AllowUserToDeleteRows = False
        Me.grdSaveSearches.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdSaveSearches.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdSaveSearches.Location = New System.Drawing.Point(12, 12)
        Me.grdSaveSearches.Name = "grdSaveSearches"
        Me.grdSaveSearches.ReadOnly = True
        Me.grdSaveSearches.RowHeadersVisible = False
        Me.grdSaveSearches.RowTemplate.ReadOnly = True
        Me.grdSaveSearches.Size = New System.Drawing.Size(739, 339)
        Me.grdSaveSearches.TabIndex = 1
        '
        'btnShared
        '
        Me.btnShared.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnShared.Location = New System.Drawing.Point(225, 3)
        Me.btnShared.Name = "btnShared"
        Me.btnShared.Size = New System.Drawing.Size(105, 23)
        Me.btnShared.TabIndex = 6
        Me.btnShared.Text = "Share Search..."
        Me.btnShared.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnDelete.Location = New System.Drawing.Point(114, 3)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(105, 23)
        Me.btnDelete.TabIndex = 5
        Me.btnDelete.Text = "&Delete Search..."
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnEditDefinition
        '
        Me.btnEditDefinition.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnEditDefinition.Location = New System.Drawing.Point(476, 3)
        Me.btnEditDefinition.Name = "btnEditDefinition"
        Me.btnEditDefinition.Size = New System.Drawing.Size(105, 23)
        Me.btnEditDefinition.TabIndex = 8
        Me.btnEditDefinition.Text = "&Edit Search..."
        Me.btnEditDefinition.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(590, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(105, 23)
        Me.Cancel_Button.TabIndex = 9
        Me.Cancel_Button.Text = "&Close"
        '
        'btnRename
        '
        Me.btnRename.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnRename.Location = New System.Drawing.Point(3, 3)
        Me.btnRename.Name = "btnRename"
        Me.btnRename.Size = New System.Drawing.Size(105, 23)
        Me.btnRename.TabIndex = 4
        Me.btnRename.Text = "&Rename Search..."
        Me.btnRename.UseVisualStyleBackColor = True
        '
        'lblCount
        '
        Me.lblCount.AutoSize = True
        Me.lblCount.Location = New System.Drawing.Point(9, 359)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(117, 13)
        Me.lblCount.TabIndex = 14
        Me.lblCount.Text = "Display the most recent"
        '
        'numMaxArchivedSearches
        '
        Me.numMaxArchivedSearches.Location = New System.Drawing.Point(132, 359)
        Me.numMaxArchivedSearches.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.numMaxArchivedSearches.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numMaxArchivedSearches.Name = "numMaxArchivedSearches"
        Me.numMaxArchivedSearches.Size = New System.Drawing.Size(69, 20)
        Me.numMaxArchivedSearches.TabIndex = 2
        Me.numMaxArchivedSearches.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblCount2
        '
        Me.lblCount2.AutoSize = True
        Me.lblCount2.Location = New System.Drawing.Point(207, 361)
        Me.lblCount2.Name = "lblCount2"
        Me.lblCount2.Size = New System.Drawing.Size(53, 13)
        Me.lblCount2.TabIndex = 15
        Me.lblCount2.Text = "searches."
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 6
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.Controls.Add(Me.btnRename, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnDelete, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnShared, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnArchive, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnEditDefinition, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 5, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(41, 404)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(701, 30)
        Me.TableLayoutPanel1.TabIndex = 16
        '
        'frmSavedSearches
        '
        Me.AcceptButton = Me.btnEditDefinition
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(754, 464)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.lblCount2)
        Me.Controls.Add(Me.lblCount)
        Me.Controls.Add(Me.numMaxArchivedSearches)
        Me.Controls.Add(Me.grdSaveSearches)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSavedSearches"
        Me.ShowInTaskbar = False
        Me.Text = "Saved Searches"
        CType(Me.grdSaveSearches, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMaxArchivedSearches, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grdSaveSearches As System.Windows.Forms.DataGridView
    Friend WithEvents btnArchive As System.Windows.Forms.Button
    Friend WithEvents btnShared As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnEditDefinition As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents btnRename As System.Windows.Forms.Button
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents numMaxArchivedSearches As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblCount2 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel

End Class
