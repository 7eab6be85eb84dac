<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddSpecialText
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddSpecialText))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.btnZoomIn = New System.Windows.Forms.Button()
        Me.btnZoomOut = New System.Windows.Forms.Button()
        Me.btnUnicodeCharacters = New System.Windows.Forms.Button()
        Me.txtSpecialText = New System.Windows.Forms.TextBox()
        Me.grdUnicodeMap = New System.Windows.Forms.DataGridView()
        Me.lblUnicodeMap = New System.Windows.Forms.Label()
        Me.btnSpecialCharacters = New System.Windows.Forms.Button()
        Me.lblSelectedText = New System.Windows.Forms.Label()
        Me.grdSpecialCharacters = New System.Windows.Forms.DataGridView()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.grdUnicodeMap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdSpecialCharacters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 6
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.btnHelp, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 5, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnZoomIn, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnZoomOut, 2, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(184, 423)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(560, 29)
        Me.TableLayoutPanel1.TabIndex = 6
        '
        'btnHelp
        '
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnHelp.Location = New System.Drawing.Point(3, 3)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(100, 23)
        Me.btnHelp.TabIndex = 7
        Me.btnHelp.Text = "&Help..."
        Me.btnHelp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnHelp.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(341, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(100, 23)
        Me.Cancel_Button.TabIndex = 10
        Me.Cancel_Button.Text = "&Cancel"
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(452, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(100, 23)
        Me.OK_Button.TabIndex = 11
        Me.OK_Button.Text = "&Next >"
        '
        'btnZoomIn
        '
        Me.btnZoomIn.Image = CType(resources.GetObject("btnZoomIn.Image"), System.Drawing.Image)
        Me.btnZoomIn.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnZoomIn.Location = New System.Drawing.Point(109, 3)
        Me.btnZoomIn.Name = "btnZoomIn"
        Me.btnZoomIn.Size = New System.Drawing.Size(100, 23)
        Me.btnZoomIn.TabIndex = 8
        Me.btnZoomIn.Text = "Zoom In"
        Me.btnZoomIn.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnZoomIn.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnZoomIn.UseVisualStyleBackColor = True
        '
        'btnZoomOut
        '
        Me.btnZoomOut.Image = CType(resources.GetObject("btnZoomOut.Image"), System.Drawing.Image)
        Me.btnZoomOut.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnZoomOut.Location = New System.Drawing.Point(215, 3)
        Me.btnZoomOut.Name = "btnZoomOut"
        Me.btnZoomOut.Size = New System.Drawing.Size(100, 23)
        Me.btnZoomOut.TabIndex = 9
        Me.btnZoomOut.Text = "Zoom Out"
        Me.btnZoomOut.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnZoomOut.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnZoomOut.UseVisualStyleBackColor = True
        '
        'btnUnicodeCharacters
        '
        Me.btnUnicodeCharacters.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnUnicodeCharacters.Location = New System.Drawing.Point(595, 51)
        Me.btnUnicodeCharacters.Name = "btnUnicodeCharacters"
        Me.btnUnicodeCharacters.Size = New System.Drawing.Size(139, 23)
        Me.btnUnicodeCharacters.TabIndex = 3
        Me.btnUnicodeCharacters.Text = "Add Unicode Character"
        Me.btnUnicodeCharacters.UseVisualStyleBackColor = True
        '
        'txtSpecialText
        '
        Me.txtSpecialText.Location = New System.Drawing.Point(6, 391)
        Me.txtSpecialText.Name = "txtSpecialText"
        Me.txtSpecialText.Size = New System.Drawing.Size(728, 20)
        Me.txtSpecialText.TabIndex = 5
        '
        'grdUnicodeMap
        '
        Me.grdUnicodeMap.AllowUserToAddRows = False
        Me.grdUnicodeMap.AllowUserToDeleteRows = False
        Me.grdUnicodeMap.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdUnicodeMap.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdUnicodeMap.DefaultCellStyle = DataGridViewCellStyle1
        Me.grdUnicodeMap.Location = New System.Drawing.Point(6, 120)
        Me.grdUnicodeMap.Name = "grdUnicodeMap"
        Me.grdUnicodeMap.ReadOnly = True
        Me.grdUnicodeMap.RowHeadersVisible = False
        Me.grdUnicodeMap.RowTemplate.ReadOnly = True
        Me.grdUnicodeMap.Size = New System.Drawing.Size(728, 250)
        Me.grdUnicodeMap.TabIndex = 4
        '
        'lblUnicodeMap
        '
        Me.lblUnicodeMap.AutoSize = True
        Me.lblUnicodeMap.Location = New System.Drawing.Point(3, 104)
        Me.lblUnicodeMap.Name = "lblUnicodeMap"
        Me.lblUnicodeMap.Size = New System.Drawing.Size(150, 13)
        Me.lblUnicodeMap.TabIndex = 6
        Me.lblUnicodeMap.Text = "Available Unicode Characters:"
        '
        'btnSpecialCharacters
        '
        Me.btnSpecialCharacters.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnSpecialCharacters.Location = New System.Drawing.Point(595, 20)
        Me.btnSpecialCharacters.Name = "btnSpecialCharacters"
        Me.btnSpecialCharacters.Size = New System.Drawing.Size(139, 23)
        Me.btnSpecialCharacters.TabIndex = 2
        Me.btnSpecialCharacters.Text = "Add Special Character"
        Me.btnSpecialCharacters.UseVisualStyleBackColor = True
        '
        'lblSelectedText
        '
        Me.lblSelectedText.AutoSize = True
        Me.lblSelectedText.Location = New System.Drawing.Point(3, 375)
        Me.lblSelectedText.Name = "lblSelectedText"
        Me.lblSelectedText.Size = New System.Drawing.Size(106, 13)
        Me.lblSelectedText.TabIndex = 9
        Me.lblSelectedText.Text = "Selected Characters:"
        '
        'grdSpecialCharacters
        '
        Me.grdSpecialCharacters.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdSpecialCharacters.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdSpecialCharacters.Location = New System.Drawing.Point(6, 12)
        Me.grdSpecialCharacters.Name = "grdSpecialCharacters"
        Me.grdSpecialCharacters.Size = New System.Drawing.Size(555, 73)
        Me.grdSpecialCharacters.TabIndex = 1
        '
        'frmAddSpecialText
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(754, 464)
        Me.Controls.Add(Me.grdSpecialCharacters)
        Me.Controls.Add(Me.lblSelectedText)
        Me.Controls.Add(Me.btnSpecialCharacters)
        Me.Controls.Add(Me.lblUnicodeMap)
        Me.Controls.Add(Me.grdUnicodeMap)
        Me.Controls.Add(Me.txtSpecialText)
        Me.Controls.Add(Me.btnUnicodeCharacters)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmAddSpecialText"
        Me.ShowInTaskbar = False
        Me.Text = "Add Special Text"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.grdUnicodeMap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdSpecialCharacters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents btnUnicodeCharacters As System.Windows.Forms.Button
    Friend WithEvents txtSpecialText As System.Windows.Forms.TextBox
    Friend WithEvents grdUnicodeMap As System.Windows.Forms.DataGridView
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents lblUnicodeMap As System.Windows.Forms.Label
    Friend WithEvents btnSpecialCharacters As System.Windows.Forms.Button
    Friend WithEvents lblSelectedText As System.Windows.Forms.Label
    Friend WithEvents btnZoomOut As System.Windows.Forms.Button
    Friend WithEvents btnZoomIn As System.Windows.Forms.Button
    Friend WithEvents grdSpecialCharacters As System.Windows.Forms.DataGridView
    Friend WithEvents btnHelp As System.Windows.Forms.Button

End Class
