<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSpellCheckAndSynonyms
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSpellCheckAndSynonyms))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblSpellingSuggestions = New System.Windows.Forms.Label
        Me.lblSynonymSuggestions = New System.Windows.Forms.Label
        Me.grdSpellings = New System.Windows.Forms.DataGridView
        Me.grdSynonyms = New System.Windows.Forms.DataGridView
        Me.grdAntonyms = New System.Windows.Forms.DataGridView
        Me.lblAntonymSuggestions = New System.Windows.Forms.Label
        Me.lblSelectedSuggestions = New System.Windows.Forms.Label
        Me.txtSelected = New System.Windows.Forms.TextBox
        Me.btnSpelling = New System.Windows.Forms.Button
        Me.btnSynonym = New System.Windows.Forms.Button
        Me.btnAntonym = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.grdSpellings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdSynonyms, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdAntonyms, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(501, 417)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(104, 23)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "&Cancel"
        '
        'lblSpellingSuggestions
        '
        Me.lblSpellingSuggestions.AutoSize = True
        Me.lblSpellingSuggestions.Location = New System.Drawing.Point(3, 12)
        Me.lblSpellingSuggestions.Name = "lblSpellingSuggestions"
        Me.lblSpellingSuggestions.Size = New System.Drawing.Size(105, 13)
        Me.lblSpellingSuggestions.TabIndex = 4
        Me.lblSpellingSuggestions.Text = "Spelling Suggestions"
        '
        'lblSynonymSuggestions
        '
        Me.lblSynonymSuggestions.AutoSize = True
        Me.lblSynonymSuggestions.Location = New System.Drawing.Point(244, 12)
        Me.lblSynonymSuggestions.Name = "lblSynonymSuggestions"
        Me.lblSynonymSuggestions.Size = New System.Drawing.Size(111, 13)
        Me.lblSynonymSuggestions.TabIndex = 6
        Me.lblSynonymSuggestions.Text = "Synonym Suggestions"
        '
        'grdSpellings
        '
        Me.grdSpellings.AllowUserToAddRows = False
        Me.grdSpellings.AllowUserToDeleteRows = False
        Me.grdSpellings.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdSpellings.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdSpellings.Location = New System.Drawing.Point(6, 28)
        Me.grdSpellings.Name = "grdSpellings"
        Me.grdSpellings.ReadOnly = True
        Me.grdSpellings.RowHeadersVisible = False
        Me.grdSpellings.RowTemplate.ReadOnly = True
        Me.grdSpellings.Size = New System.Drawing.Size(225, 328)
        Me.grdSpellings.TabIndex = 1
        '
        'grdSynonyms
        '
        Me.grdSynonyms.AllowUserToAddRows = False
        Me.grdSynonyms.AllowUserToDeleteRows = False
        Me.grdSynonyms.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdSynonyms.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdSynonyms.Location = New System.Drawing.Point(247, 28)
        Me.grdSynonyms.Name = "grdSynonyms"
        Me.grdSynonyms.ReadOnly = True
        Me.grdSynonyms.RowHeadersVisible = False
        Me.grdSynonyms.RowTemplate.ReadOnly = True
        Me.grdSynonyms.Size = New System.Drawing.Size(225, 328)
        Me.grdSynonyms.TabIndex = 3
        '
        'grdAntonyms
        '
        Me.grdAntonyms.AllowUserToAddRows = False
        Me.grdAntonyms.AllowUserToDeleteRows = False
        Me.grdAntonyms.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdAntonyms.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdAntonyms.Location = New System.Drawing.Point(490, 28)
        Me.grdAntonyms.Name = "grdAntonyms"
        Me.grdAntonyms.ReadOnly = True
        Me.grdAntonyms.RowHeadersVisible = False
        Me.grdAntonyms.RowTemplate.ReadOnly = True
        Me.grdAntonyms.Size = New System.Drawing.Size(225, 328)
        Me.grdAntonyms.TabIndex = 5
        '
        'lblAntonymSuggestions
        '
        Me.lblAntonymSuggestions.AutoSize = True
        Me.lblAntonymSuggestions.Location = New System.Drawing.Point(487, 12)
        Me.lblAntonymSuggestions.Name = "lblAntonymSuggestions"
        Me.lblAntonymSuggestions.Size = New System.Drawing.Size(109, 13)
        Me.lblAntonymSuggestions.TabIndex = 36
        Me.lblAntonymSuggestions.Text = "Antonym Suggestions"
        '
        'lblSelectedSuggestions
        '
        Me.lblSelectedSuggestions.AutoSize = True
        Me.lblSelectedSuggestions.Location = New System.Drawing.Point(1, 417)
        Me.lblSelectedSuggestions.Name = "lblSelectedSuggestions"
        Me.lblSelectedSuggestions.Size = New System.Drawing.Size(113, 13)
        Me.lblSelectedSuggestions.TabIndex = 37
        Me.lblSelectedSuggestions.Text = "Selected Suggestions:"
        '
        'txtSelected
        '
        Me.txtSelected.Location = New System.Drawing.Point(120, 417)
        Me.txtSelected.Name = "txtSelected"
        Me.txtSelected.Size = New System.Drawing.Size(182, 20)
        Me.txtSelected.TabIndex = 7
        '
        'btnSpelling
        '
        Me.btnSpelling.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnSpelling.Location = New System.Drawing.Point(4, 362)
        Me.btnSpelling.Name = "btnSpelling"
        Me.btnSpelling.Size = New System.Drawing.Size(152, 23)
        Me.btnSpelling.TabIndex = 2
        Me.btnSpelling.Text = "Add Spelling Suggestion"
        Me.btnSpelling.UseVisualStyleBackColor = True
        '
        'btnSynonym
        '
        Me.btnSynonym.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnSynonym.Location = New System.Drawing.Point(247, 362)
        Me.btnSynonym.Name = "btnSynonym"
        Me.btnSynonym.Size = New System.Drawing.Size(152, 23)
        Me.btnSynonym.TabIndex = 4
        Me.btnSynonym.Text = "Add Synonym Suggestion"
        Me.btnSynonym.UseVisualStyleBackColor = True
        '
        'btnAntonym
        '
        Me.btnAntonym.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnAntonym.Location = New System.Drawing.Point(490, 362)
        Me.btnAntonym.Name = "btnAntonym"
        Me.btnAntonym.Size = New System.Drawing.Size(152, 23)
        Me.btnAntonym.TabIndex = 6
        Me.btnAntonym.Text = "Add Antonym Suggestion"
        Me.btnAntonym.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOK.Location = New System.Drawing.Point(611, 417)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(104, 23)
        Me.btnOK.TabIndex = 10
        Me.btnOK.Text = "&Next >"
        '
        'frmSpellCheckAndSynonyms
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(732, 464)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnAntonym)
        Me.Controls.Add(Me.btnSynonym)
        Me.Controls.Add(Me.btnSpelling)
        Me.Controls.Add(Me.txtSelected)
        Me.Controls.Add(Me.lblSelectedSuggestions)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblAntonymSuggestions)
        Me.Controls.Add(Me.grdAntonyms)
        Me.Controls.Add(Me.grdSynonyms)
        Me.Controls.Add(Me.grdSpellings)
        Me.Controls.Add(Me.lblSynonymSuggestions)
        Me.Controls.Add(Me.lblSpellingSuggestions)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSpellCheckAndSynonyms"
        Me.ShowInTaskbar = False
        Me.Text = "Spelling, Synonym, and Antonym Suggestions"
        CType(Me.grdSpellings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdSynonyms, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdAntonyms, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblSpellingSuggestions As System.Windows.Forms.Label
    Friend WithEvents lblSynonymSuggestions As System.Windows.Forms.Label
    Friend WithEvents grdSpellings As System.Windows.Forms.DataGridView
    Friend WithEvents grdSynonyms As System.Windows.Forms.DataGridView
    Friend WithEvents grdAntonyms As System.Windows.Forms.DataGridView
    Friend WithEvents lblAntonymSuggestions As System.Windows.Forms.Label
    Friend WithEvents lblSelectedSuggestions As System.Windows.Forms.Label
    Friend WithEvents txtSelected As System.Windows.Forms.TextBox
    Friend WithEvents btnSpelling As System.Windows.Forms.Button
    Friend WithEvents btnSynonym As System.Windows.Forms.Button
    Friend WithEvents btnAntonym As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
