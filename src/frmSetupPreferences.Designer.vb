<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetupPreferences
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetupPreferences))
        Me.btnClose = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tabSearchPreferences = New System.Windows.Forms.TabPage
        Me.chkUseMultipleThread = New System.Windows.Forms.CheckBox
        Me.numMaxQuerySuggestionsToDisplay = New System.Windows.Forms.NumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.chkInsensitive = New System.Windows.Forms.CheckBox
        Me.chkIncludeTables = New System.Windows.Forms.CheckBox
        Me.btnSaveSearchPreferences = New System.Windows.Forms.Button
        Me.chkIncludeViews = New System.Windows.Forms.CheckBox
        Me.tabNoiseWordsAndEndings = New System.Windows.Forms.TabPage
        Me.chkValidateWordEndings = New System.Windows.Forms.CheckBox
        Me.chkValidateNoiseWords = New System.Windows.Forms.CheckBox
        Me.btnAddWordEnding = New System.Windows.Forms.Button
        Me.btnDeleteWordEnding = New System.Windows.Forms.Button
        Me.grdWordEnding = New System.Windows.Forms.DataGridView
        Me.btnAddNoiseWord = New System.Windows.Forms.Button
        Me.btnDeleteNoiseWord = New System.Windows.Forms.Button
        Me.grdNoiseWords = New System.Windows.Forms.DataGridView
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnHelp = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.tabSearchPreferences.SuspendLayout()
        CType(Me.numMaxQuerySuggestionsToDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabNoiseWordsAndEndings.SuspendLayout()
        CType(Me.grdWordEnding, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdNoiseWords, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(630, 426)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(104, 23)
        Me.btnClose.TabIndex = 81
        Me.btnClose.Text = "&Close"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabSearchPreferences)
        Me.TabControl1.Controls.Add(Me.tabNoiseWordsAndEndings)
        Me.TabControl1.Location = New System.Drawing.Point(9, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(729, 398)
        Me.TabControl1.TabIndex = 1
        '
        'tabSearchPreferences
        '
        Me.tabSearchPreferences.Controls.Add(Me.chkUseMultipleThread)
        Me.tabSearchPreferences.Controls.Add(Me.numMaxQuerySuggestionsToDisplay)
        Me.tabSearchPreferences.Controls.Add(Me.Label6)
        Me.tabSearchPreferences.Controls.Add(Me.chkInsensitive)
        Me.tabSearchPreferences.Controls.Add(Me.chkIncludeTables)
        Me.tabSearchPreferences.Controls.Add(Me.btnSaveSearchPreferences)
        Me.tabSearchPreferences.Controls.Add(Me.chkIncludeViews)
        Me.tabSearchPreferences.Location = New System.Drawing.Point(4, 22)
        Me.tabSearchPreferences.Name = "tabSearchPreferences"
        Me.tabSearchPreferences.Size = New System.Drawing.Size(721, 372)
        Me.tabSearchPreferences.TabIndex = 2
        Me.tabSearchPreferences.Text = "Default Search Options"
        Me.tabSearchPreferences.UseVisualStyleBackColor = True
        '
        'chkUseMultipleThread
        '
        Me.chkUseMultipleThread.AutoSize = True
        Me.chkUseMultipleThread.Location = New System.Drawing.Point(241, 119)
        Me.chkUseMultipleThread.Name = "chkUseMultipleThread"
        Me.chkUseMultipleThread.Size = New System.Drawing.Size(342, 17)
        Me.chkUseMultipleThread.TabIndex = 9
        Me.chkUseMultipleThread.Text = "Allow multiple queries to run at the same time (performance booster)"
        Me.chkUseMultipleThread.UseVisualStyleBackColor = True
        '
        'numMaxQuerySuggestionsToDisplay
        '
        Me.numMaxQuerySuggestionsToDisplay.Location = New System.Drawing.Point(241, 19)
        Me.numMaxQuerySuggestionsToDisplay.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.numMaxQuerySuggestionsToDisplay.Name = "numMaxQuerySuggestionsToDisplay"
        Me.numMaxQuerySuggestionsToDisplay.Size = New System.Drawing.Size(177, 20)
        Me.numMaxQuerySuggestionsToDisplay.TabIndex = 4
        Me.numMaxQuerySuggestionsToDisplay.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(21, 21)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(208, 13)
        Me.Label6.TabIndex = 30
        Me.Label6.Text = "Maximum search suggestions shown in list:"
        '
        'chkInsensitive
        '
        Me.chkInsensitive.AutoSize = True
        Me.chkInsensitive.Location = New System.Drawing.Point(241, 96)
        Me.chkInsensitive.Name = "chkInsensitive"
        Me.chkInsensitive.Size = New System.Drawing.Size(359, 17)
        Me.chkInsensitive.TabIndex = 7
        Me.chkInsensitive.Text = "Perform case insensitive searches (Enabling this slows down searches)"
        Me.chkInsensitive.UseVisualStyleBackColor = True
        '
        'chkIncludeTables
        '
        Me.chkIncludeTables.AutoSize = True
        Me.chkIncludeTables.Location = New System.Drawing.Point(241, 73)
        Me.chkIncludeTables.Name = "chkIncludeTables"
        Me.chkIncludeTables.Size = New System.Drawing.Size(181, 17)
        Me.chkIncludeTables.TabIndex = 6
        Me.chkIncludeTables.Text = "Search through database Tables"
        Me.chkIncludeTables.UseVisualStyleBackColor = True
        '
        'btnSaveSearchPreferences
        '
        Me.btnSaveSearchPreferences.Location = New System.Drawing.Point(565, 334)
        Me.btnSaveSearchPreferences.Name = "btnSaveSearchPreferences"
        Me.btnSaveSearchPreferences.Size = New System.Drawing.Size(134, 23)
        Me.btnSaveSearchPreferences.TabIndex = 10
        Me.btnSaveSearchPreferences.Text = "Save Default Settings"
        Me.btnSaveSearchPreferences.UseVisualStyleBackColor = True
        '
        'chkIncludeViews
        '
        Me.chkIncludeViews.AutoSize = True
        Me.chkIncludeViews.Location = New System.Drawing.Point(241, 50)
        Me.chkIncludeViews.Name = "chkIncludeViews"
        Me.chkIncludeViews.Size = New System.Drawing.Size(177, 17)
        Me.chkIncludeViews.TabIndex = 5
        Me.chkIncludeViews.Text = "Search through database Views"
        Me.chkIncludeViews.UseVisualStyleBackColor = True
        '
        'tabNoiseWordsAndEndings
        '
        Me.tabNoiseWordsAndEndings.Controls.Add(Me.chkValidateWordEndings)
        Me.tabNoiseWordsAndEndings.Controls.Add(Me.chkValidateNoiseWords)
        Me.tabNoiseWordsAndEndings.Controls.Add(Me.btnAddWordEnding)
        Me.tabNoiseWordsAndEndings.Controls.Add(Me.btnDeleteWordEnding)
        Me.tabNoiseWordsAndEndings.Controls.Add(Me.grdWordEnding)
        Me.tabNoiseWordsAndEndings.Controls.Add(Me.btnAddNoiseWord)
        Me.tabNoiseWordsAndEndings.Controls.Add(Me.btnDeleteNoiseWord)
        Me.tabNoiseWordsAndEndings.Controls.Add(Me.grdNoiseWords)
        Me.tabNoiseWordsAndEndings.Location = New System.Drawing.Point(4, 22)
        Me.tabNoiseWordsAndEndings.Name = "tabNoiseWordsAndEndings"
        Me.tabNoiseWordsAndEndings.Padding = New System.Windows.Forms.Padding(3)
        Me.tabNoiseWordsAndEndings.Size = New System.Drawing.Size(721, 372)
        Me.tabNoiseWordsAndEndings.TabIndex = 1
        Me.tabNoiseWordsAndEndings.Text = "Manage Noise Words and Word Endings"
        Me.tabNoiseWordsAndEndings.UseVisualStyleBackColor = True
        '
        'chkValidateWordEndings
        '
        Me.chkValidateWordEndings.AutoSize = True
        Me.chkValidateWordEndings.Location = New System.Drawing.Point(377, 347)
        Me.chkValidateWordEndings.Name = "chkValidateWordEndings"
        Me.chkValidateWordEndings.Size = New System.Drawing.Size(247, 17)
        Me.chkValidateWordEndings.TabIndex = 18
        Me.chkValidateWordEndings.Text = "Validate word endings before running searches"
        Me.chkValidateWordEndings.UseVisualStyleBackColor = True
        '
        'chkValidateNoiseWords
        '
        Me.chkValidateNoiseWords.AutoSize = True
        Me.chkValidateNoiseWords.Location = New System.Drawing.Point(10, 347)
        Me.chkValidateNoiseWords.Name = "chkValidateNoiseWords"
        Me.chkValidateNoiseWords.Size = New System.Drawing.Size(240, 17)
        Me.chkValidateNoiseWords.TabIndex = 14
        Me.chkValidateNoiseWords.Text = "Validate noise words before running searches"
        Me.chkValidateNoiseWords.UseVisualStyleBackColor = True
        '
        'btnAddWordEnding
        '
        Me.btnAddWordEnding.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnAddWordEnding.Location = New System.Drawing.Point(377, 304)
        Me.btnAddWordEnding.Name = "btnAddWordEnding"
        Me.btnAddWordEnding.Size = New System.Drawing.Size(125, 23)
        Me.btnAddWordEnding.TabIndex = 16
        Me.btnAddWordEnding.Text = "Add Word &Ending..."
        Me.btnAddWordEnding.UseVisualStyleBackColor = True
        '
        'btnDeleteWordEnding
        '
        Me.btnDeleteWordEnding.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnDeleteWordEnding.Location = New System.Drawing.Point(508, 304)
        Me.btnDeleteWordEnding.Name = "btnDeleteWordEnding"
        Me.btnDeleteWordEnding.Size = New System.Drawing.Size(168, 23)
        Me.btnDeleteWordEnding.TabIndex = 17
        Me.btnDeleteWordEnding.Text = "Delete &Selected Word Ending(s)"
        Me.btnDeleteWordEnding.UseVisualStyleBackColor = True
        '
        'grdWordEnding
        '
        Me.grdWordEnding.AllowUserToAddRows = False
        Me.grdWordEnding.AllowUserToDeleteRows = False
        Me.grdWordEnding.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdWordEnding.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdWordEnding.Location = New System.Drawing.Point(377, 28)
        Me.grdWordEnding.Name = "grdWordEnding"
        Me.grdWordEnding.ReadOnly = True
        Me.grdWordEnding.RowHeadersVisible = False
        Me.grdWordEnding.RowTemplate.ReadOnly = True
        Me.grdWordEnding.Size = New System.Drawing.Size(334, 270)
        Me.grdWordEnding.TabIndex = 15
        '
        'btnAddNoiseWord
        '
        Me.btnAddNoiseWord.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnAddNoiseWord.Location = New System.Drawing.Point(10, 304)
        Me.btnAddNoiseWord.Name = "btnAddNoiseWord"
        Me.btnAddNoiseWord.Size = New System.Drawing.Size(125, 23)
        Me.btnAddNoiseWord.TabIndex = 12
        Me.btnAddNoiseWord.Text = "Add &Noise Word..."
        Me.btnAddNoiseWord.UseVisualStyleBackColor = True
        '
        'btnDeleteNoiseWord
        '
        Me.btnDeleteNoiseWord.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnDeleteNoiseWord.Location = New System.Drawing.Point(141, 304)
        Me.btnDeleteNoiseWord.Name = "btnDeleteNoiseWord"
        Me.btnDeleteNoiseWord.Size = New System.Drawing.Size(165, 23)
        Me.btnDeleteNoiseWord.TabIndex = 13
        Me.btnDeleteNoiseWord.Text = "&Delete Selected Noise Word(s)"
        Me.btnDeleteNoiseWord.UseVisualStyleBackColor = True
        '
        'grdNoiseWords
        '
        Me.grdNoiseWords.AllowUserToAddRows = False
        Me.grdNoiseWords.AllowUserToDeleteRows = False
        Me.grdNoiseWords.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdNoiseWords.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdNoiseWords.Location = New System.Drawing.Point(10, 28)
        Me.grdNoiseWords.Name = "grdNoiseWords"
        Me.grdNoiseWords.ReadOnly = True
        Me.grdNoiseWords.RowHeadersVisible = False
        Me.grdNoiseWords.RowTemplate.ReadOnly = True
        Me.grdNoiseWords.Size = New System.Drawing.Size(334, 270)
        Me.grdNoiseWords.TabIndex = 11
        '
        'btnHelp
        '
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnHelp.Location = New System.Drawing.Point(503, 426)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(104, 23)
        Me.btnHelp.TabIndex = 80
        Me.btnHelp.Text = "&Help..."
        Me.btnHelp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnHelp.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'frmSetupPreferences
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(754, 464)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSetupPreferences"
        Me.Text = "Options for SQL Server"
        Me.TabControl1.ResumeLayout(False)
        Me.tabSearchPreferences.ResumeLayout(False)
        Me.tabSearchPreferences.PerformLayout()
        CType(Me.numMaxQuerySuggestionsToDisplay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabNoiseWordsAndEndings.ResumeLayout(False)
        Me.tabNoiseWordsAndEndings.PerformLayout()
        CType(Me.grdWordEnding, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdNoiseWords, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabNoiseWordsAndEndings As System.Windows.Forms.TabPage
    Friend WithEvents tabSearchPreferences As System.Windows.Forms.TabPage
    Friend WithEvents chkValidateWordEndings As System.Windows.Forms.CheckBox
    Friend WithEvents chkValidateNoiseWords As System.Windows.Forms.CheckBox
    Friend WithEvents btnAddWordEnding As System.Windows.Forms.Button
    Friend WithEvents btnDeleteWordEnding As System.Windows.Forms.Button
    Friend WithEvents grdWordEnding As System.Windows.Forms.DataGridView
    Friend WithEvents btnAddNoiseWord As System.Windows.Forms.Button
    Friend WithEvents btnDeleteNoiseWord As System.Windows.Forms.Button
    Friend WithEvents grdNoiseWords As System.Windows.Forms.DataGridView
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents chkIncludeViews As System.Windows.Forms.CheckBox
    Friend WithEvents btnSaveSearchPreferences As System.Windows.Forms.Button
    Friend WithEvents chkIncludeTables As System.Windows.Forms.CheckBox
    Friend WithEvents chkInsensitive As System.Windows.Forms.CheckBox
    Friend WithEvents numMaxQuerySuggestionsToDisplay As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents chkUseMultipleThread As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnHelp As System.Windows.Forms.Button
End Class
