Partial Class FrmSearchDefinition
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSearchDefinition))
        Me.grpSearchFor = New System.Windows.Forms.GroupBox()
        Me.pickerScheduleDate = New System.Windows.Forms.DateTimePicker()
        Me.pickerScheduleTime = New System.Windows.Forms.DateTimePicker()
        Me.numMaxSearchQuantity = New System.Windows.Forms.NumericUpDown()
        Me.chkSchedule = New System.Windows.Forms.CheckBox()
        Me.cmbMaxSearchUnit = New System.Windows.Forms.ComboBox()
        Me.chkCaseInsensitive = New System.Windows.Forms.CheckBox()
        Me.chkMaxSearch = New System.Windows.Forms.CheckBox()
        Me.chkIncludeViews = New System.Windows.Forms.CheckBox()
        Me.chkIncludeTables = New System.Windows.Forms.CheckBox()
        Me.NumToNumber = New System.Windows.Forms.NumericUpDown()
        Me.NumFromNumber = New System.Windows.Forms.NumericUpDown()
        Me.lstSuggestions = New System.Windows.Forms.ListBox()
        Me.btnSuggestions = New System.Windows.Forms.Button()
        Me.txtText = New System.Windows.Forms.TextBox()
        Me.pickToDate2 = New System.Windows.Forms.DateTimePicker()
        Me.pickFromDate2 = New System.Windows.Forms.DateTimePicker()
        Me.pickToDate1 = New System.Windows.Forms.DateTimePicker()
        Me.pickFromDate1 = New System.Windows.Forms.DateTimePicker()
        Me.lblDate1And = New System.Windows.Forms.Label()
        Me.rdoSearchDates = New System.Windows.Forms.RadioButton()
        Me.rdoSearchNumbers = New System.Windows.Forms.RadioButton()
        Me.rdoSearchText = New System.Windows.Forms.RadioButton()
        Me.btnSpecialText = New System.Windows.Forms.Button()
        Me.lblDate2And = New System.Windows.Forms.Label()
        Me.lblNumberAnd = New System.Windows.Forms.Label()
        Me.chkDateFilter = New System.Windows.Forms.CheckBox()
        Me.cboWordSearch = New System.Windows.Forms.ComboBox()
        Me.lblSearchName = New System.Windows.Forms.Label()
        Me.txtSearchName = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnSpellCheck = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnEditTables = New System.Windows.Forms.Button()
        Me.radioAllTables = New System.Windows.Forms.RadioButton()
        Me.radioSomeTables = New System.Windows.Forms.RadioButton()
        Me.grpTables = New System.Windows.Forms.GroupBox()
        Me.lblTablesCount = New System.Windows.Forms.Label()
        Me.grdTables = New System.Windows.Forms.DataGridView()
        Me.btnEditDatabases = New System.Windows.Forms.Button()
        Me.grpDatabase = New System.Windows.Forms.GroupBox()
        Me.lstDatabases = New System.Windows.Forms.ListBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.grpSearchFor.SuspendLayout()
        CType(Me.numMaxSearchQuantity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumToNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumFromNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.grpTables.SuspendLayout()
        CType(Me.grdTables, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDatabase.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpSearchFor
        '
        Me.grpSearchFor.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.grpSearchFor.Controls.Add(Me.pickerScheduleDate)
        Me.grpSearchFor.Controls.Add(Me.pickerScheduleTime)
        Me.grpSearchFor.Controls.Add(Me.numMaxSearchQuantity)
        Me.grpSearchFor.Controls.Add(Me.chkSchedule)
        Me.grpSearchFor.Controls.Add(Me.cmbMaxSearchUnit)
        Me.grpSearchFor.Controls.Add(Me.chkCaseInsensitive)
        Me.grpSearchFor.Controls.Add(Me.chkMaxSearch)
        Me.grpSearchFor.Controls.Add(Me.chkIncludeViews)
        Me.grpSearchFor.Controls.Add(Me.chkIncludeTables)
        Me.grpSearchFor.Controls.Add(Me.NumToNumber)
        Me.grpSearchFor.Controls.Add(Me.NumFromNumber)
        Me.grpSearchFor.Controls.Add(Me.lstSuggestions)
        Me.grpSearchFor.Controls.Add(Me.btnSuggestions)
        Me.grpSearchFor.Controls.Add(Me.txtText)
        Me.grpSearchFor.Controls.Add(Me.pickToDate2)
        Me.grpSearchFor.Controls.Add(Me.pickFromDate2)
        Me.grpSearchFor.Controls.Add(Me.pickToDate1)
        Me.grpSearchFor.Controls.Add(Me.pickFromDate1)
        Me.grpSearchFor.Controls.Add(Me.lblDate1And)
        Me.grpSearchFor.Controls.Add(Me.rdoSearchDates)
        Me.grpSearchFor.Controls.Add(Me.rdoSearchNumbers)
        Me.grpSearchFor.Controls.Add(Me.rdoSearchText)
        Me.grpSearchFor.Controls.Add(Me.btnSpecialText)
        Me.grpSearchFor.Controls.Add(Me.lblDate2And)
        Me.grpSearchFor.Controls.Add(Me.lblNumberAnd)
        Me.grpSearchFor.Controls.Add(Me.chkDateFilter)
        Me.grpSearchFor.Controls.Add(Me.cboWordSearch)
        Me.grpSearchFor.Location = New System.Drawing.Point(3, 28)
        Me.grpSearchFor.Name = "grpSearchFor"
        Me.grpSearchFor.Size = New System.Drawing.Size(746, 185)
        Me.grpSearchFor.TabIndex = 2
        Me.grpSearchFor.TabStop = False
        '
        'pickerScheduleDate
        '
        Me.pickerScheduleDate.Enabled = False
        Me.pickerScheduleDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.pickerScheduleDate.Location = New System.Drawing.Point(542, 157)
        Me.pickerScheduleDate.MaxDate = New Date(2079, 6, 6, 0, 0, 0, 0)
        Me.pickerScheduleDate.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.pickerScheduleDate.Name = "pickerScheduleDate"
        Me.pickerScheduleDate.Size = New System.Drawing.Size(102, 20)
        Me.pickerScheduleDate.TabIndex = 25
        '
        'pickerScheduleTime
        '
        Me.pickerScheduleTime.Enabled = False
        Me.pickerScheduleTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.pickerScheduleTime.Location = New System.Drawing.Point(650, 157)
        Me.pickerScheduleTime.Name = "pickerScheduleTime"
        Me.pickerScheduleTime.ShowUpDown = True
        Me.pickerScheduleTime.Size = New System.Drawing.Size(93, 20)
        Me.pickerScheduleTime.TabIndex = 26
        '
        'numMaxSearchQuantity
        '
        Me.numMaxSearchQuantity.Enabled = False
        Me.numMaxSearchQuantity.Location = New System.Drawing.Point(544, 132)
        Me.numMaxSearchQuantity.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numMaxSearchQuantity.Name = "numMaxSearchQuantity"
        Me.numMaxSearchQuantity.Size = New System.Drawing.Size(100, 20)
        Me.numMaxSearchQuantity.TabIndex = 22
        '
        'chkSchedule
        '
        Me.chkSchedule.AutoSize = True
        Me.chkSchedule.Location = New System.Drawing.Point(389, 157)
        Me.chkSchedule.Name = "chkSchedule"
        Me.chkSchedule.Size = New System.Drawing.Size(116, 17)
        Me.chkSchedule.TabIndex = 24
        Me.chkSchedule.Text = "Schedule to run at:"
        Me.chkSchedule.UseVisualStyleBackColor = True
        '
        'cmbMaxSearchUnit
        '
        Me.cmbMaxSearchUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMaxSearchUnit.Enabled = False
        Me.cmbMaxSearchUnit.FormattingEnabled = True
        Me.cmbMaxSearchUnit.Items.AddRange(New Object() {"minutes", "hours", "seconds"})
        Me.cmbMaxSearchUnit.Location = New System.Drawing.Point(650, 132)
        Me.cmbMaxSearchUnit.Name = "cmbMaxSearchUnit"
        Me.cmbMaxSearchUnit.Size = New System.Drawing.Size(93, 21)
        Me.cmbMaxSearchUnit.TabIndex = 23
        '
        'chkCaseInsensitive
        '
        Me.chkCaseInsensitive.AutoSize = True
        Me.chkCaseInsensitive.Location = New System.Drawing.Point(145, 134)
        Me.chkCaseInsensitive.Name = "chkCaseInsensitive"
        Me.chkCaseInsensitive.Size = New System.Drawing.Size(173, 17)
        Me.chkCaseInsensitive.TabIndex = 20
        Me.chkCaseInsensitive.Text = "Case Insensitive (slows search)"
        Me.chkCaseInsensitive.UseVisualStyleBackColor = True
        '
        'chkMaxSearch
        '
        Me.chkMaxSearch.AutoSize = True
        Me.chkMaxSearch.Location = New System.Drawing.Point(389, 136)
        Me.chkMaxSearch.Name = "chkMaxSearch"
        Me.chkMaxSearch.Size = New System.Drawing.Size(152, 17)
        Me.chkMaxSearch.TabIndex = 21
        Me.chkMaxSearch.Text = "Do not search longer than:"
        Me.chkMaxSearch.UseVisualStyleBackColor = True
        '
        'chkIncludeViews
        '
        Me.chkIncludeViews.AutoSize = True
        Me.chkIncludeViews.Location = New System.Drawing.Point(9, 157)
        Me.chkIncludeViews.Name = "chkIncludeViews"
        Me.chkIncludeViews.Size = New System.Drawing.Size(130, 17)
        Me.chkIncludeViews.TabIndex = 19
        Me.chkIncludeViews.Text = "Search through Views"
        Me.chkIncludeViews.UseVisualStyleBackColor = True
        '
        'chkIncludeTables
        '
        Me.chkIncludeTables.AutoSize = True
        Me.chkIncludeTables.Location = New System.Drawing.Point(9, 134)
        Me.chkIncludeTables.Name = "chkIncludeTables"
        Me.chkIncludeTables.Size = New System.Drawing.Size(134, 17)
        Me.chkIncludeTables.TabIndex = 18
        Me.chkIncludeTables.Text = "Search through Tables"
        Me.chkIncludeTables.UseVisualStyleBackColor = True
        '
        'NumToNumber
        '
        Me.NumToNumber.Location = New System.Drawing.Point(544, 42)
        Me.NumToNumber.Maximum = New Decimal(New Integer() {-1, -1, -1, 0})
        Me.NumToNumber.Minimum = New Decimal(New Integer() {-1, -1, -1, -2147483648})
        Me.NumToNumber.Name = "NumToNumber"
        Me.NumToNumber.Size = New System.Drawing.Size(195, 20)
        Me.NumToNumber.TabIndex = 11
        '
        'NumFromNumber
        '
        Me.NumFromNumber.Location = New System.Drawing.Point(315, 42)
        Me.NumFromNumber.Maximum = New Decimal(New Integer() {-1879048193, 1291644760, 500259692, 0})
        Me.NumFromNumber.Minimum = New Decimal(New Integer() {-1879048193, 1291644760, 500259692, -2147483648})
        Me.NumFromNumber.Name = "NumFromNumber"
        Me.NumFromNumber.Size = New System.Drawing.Size(195, 20)
        Me.NumFromNumber.TabIndex = 10
        '
        'lstSuggestions
        '
        Me.lstSuggestions.FormattingEnabled = True
        Me.lstSuggestions.Location = New System.Drawing.Point(113, -38)
        Me.lstSuggestions.Name = "lstSuggestions"
        Me.lstSuggestions.Size = New System.Drawing.Size(190, 134)
        Me.lstSuggestions.TabIndex = 6
        Me.lstSuggestions.Visible = False
        '
        'btnSuggestions
        '
        Me.btnSuggestions.Location = New System.Drawing.Point(626, 14)
        Me.btnSuggestions.Name = "btnSuggestions"
        Me.btnSuggestions.Size = New System.Drawing.Size(117, 23)
        Me.btnSuggestions.TabIndex = 8
        Me.btnSuggestions.Text = "Collect Suggestions..."
        Me.btnSuggestions.UseVisualStyleBackColor = True
        Me.btnSuggestions.Visible = False
        '
        'txtText
        '
        Me.txtText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtText.Location = New System.Drawing.Point(314, 16)
        Me.txtText.MaxLength = 3990
        Me.txtText.Name = "txtText"
        Me.txtText.Size = New System.Drawing.Size(195, 20)
        Me.txtText.TabIndex = 5
        '
        'pickToDate2
        '
        Me.pickToDate2.CustomFormat = "MMMM d yyyy hh:mm tt"
        Me.pickToDate2.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.pickToDate2.Location = New System.Drawing.Point(545, 90)
        Me.pickToDate2.Name = "pickToDate2"
        Me.pickToDate2.Size = New System.Drawing.Size(195, 20)
        Me.pickToDate2.TabIndex = 17
        '
        'pickFromDate2
        '
        Me.pickFromDate2.CustomFormat = "MMMM d yyyy hh:mm tt"
        Me.pickFromDate2.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.pickFromDate2.Location = New System.Drawing.Point(314, 90)
        Me.pickFromDate2.Name = "pickFromDate2"
        Me.pickFromDate2.Size = New System.Drawing.Size(195, 20)
        Me.pickFromDate2.TabIndex = 16
        '
        'pickToDate1
        '
        Me.pickToDate1.CustomFormat = "MMMM d yyyy hh:mm tt"
        Me.pickToDate1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.pickToDate1.Location = New System.Drawing.Point(545, 67)
        Me.pickToDate1.Name = "pickToDate1"
        Me.pickToDate1.Size = New System.Drawing.Size(195, 20)
        Me.pickToDate1.TabIndex = 14
        '
        'pickFromDate1
        '
        Me.pickFromDate1.CustomFormat = "MMMM d yyyy hh:mm tt"
        Me.pickFromDate1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.pickFromDate1.Location = New System.Drawing.Point(314, 66)
        Me.pickFromDate1.Name = "pickFromDate1"
        Me.pickFromDate1.Size = New System.Drawing.Size(195, 20)
        Me.pickFromDate1.TabIndex = 13
        '
        'lblDate1And
        '
        Me.lblDate1And.AutoSize = True
        Me.lblDate1And.Location = New System.Drawing.Point(515, 73)
        Me.lblDate1And.Name = "lblDate1And"
        Me.lblDate1And.Size = New System.Drawing.Size(26, 13)
        Me.lblDate1And.TabIndex = 68
        Me.lblDate1And.Text = "And"
        '
        'rdoSearchDates
        '
        Me.rdoSearchDates.AutoSize = True
        Me.rdoSearchDates.Location = New System.Drawing.Point(9, 65)
        Me.rdoSearchDates.Name = "rdoSearchDates"
        Me.rdoSearchDates.Size = New System.Drawing.Size(277, 17)
        Me.rdoSearchDates.TabIndex = 12
        Me.rdoSearchDates.TabStop = True
        Me.rdoSearchDates.Text = "Search for date range (within date columns) between:"
        Me.rdoSearchDates.UseVisualStyleBackColor = True
        '
        'rdoSearchNumbers
        '
        Me.rdoSearchNumbers.AutoSize = True
        Me.rdoSearchNumbers.Location = New System.Drawing.Point(9, 42)
        Me.rdoSearchNumbers.Name = "rdoSearchNumbers"
        Me.rdoSearchNumbers.Size = New System.Drawing.Size(309, 17)
        Me.rdoSearchNumbers.TabIndex = 9
        Me.rdoSearchNumbers.Text = "Search for numeric range (within numeric columns) between:"
        Me.rdoSearchNumbers.UseVisualStyleBackColor = True
        '
        'rdoSearchText
        '
        Me.rdoSearchText.AutoSize = True
        Me.rdoSearchText.Location = New System.Drawing.Point(10, 19)
        Me.rdoSearchText.Name = "rdoSearchText"
        Me.rdoSearchText.Size = New System.Drawing.Size(14, 13)
        Me.rdoSearchText.TabIndex = 3
        Me.rdoSearchText.TabStop = True
        Me.rdoSearchText.UseVisualStyleBackColor = True
        '
        'btnSpecialText
        '
        Me.btnSpecialText.Location = New System.Drawing.Point(515, 14)
        Me.btnSpecialText.Name = "btnSpecialText"
        Me.btnSpecialText.Size = New System.Drawing.Size(108, 23)
        Me.btnSpecialText.TabIndex = 7
        Me.btnSpecialText.Text = "&Add Special Text..."
        Me.btnSpecialText.UseVisualStyleBackColor = True
        '
        'lblDate2And
        '
        Me.lblDate2And.AutoSize = True
        Me.lblDate2And.Location = New System.Drawing.Point(515, 95)
        Me.lblDate2And.Name = "lblDate2And"
        Me.lblDate2And.Size = New System.Drawing.Size(26, 13)
        Me.lblDate2And.TabIndex = 60
        Me.lblDate2And.Text = "And"
        '
        'lblNumberAnd
        '
        Me.lblNumberAnd.AutoSize = True
        Me.lblNumberAnd.Location = New System.Drawing.Point(515, 46)
        Me.lblNumberAnd.Name = "lblNumberAnd"
        Me.lblNumberAnd.Size = New System.Drawing.Size(26, 13)
        Me.lblNumberAnd.TabIndex = 57
        Me.lblNumberAnd.Text = "And"
        '
        'chkDateFilter
        '
        Me.chkDateFilter.AutoSize = True
        Me.chkDateFilter.Location = New System.Drawing.Point(9, 88)
        Me.chkDateFilter.Name = "chkDateFilter"
        Me.chkDateFilter.Size = New System.Drawing.Size(289, 17)
        Me.chkDateFilter.TabIndex = 15
        Me.chkDateFilter.Text = "Also, filter on date range (within date columns) between:"
        Me.chkDateFilter.UseVisualStyleBackColor = True
        '
        'cboWordSearch
        '
        Me.cboWordSearch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWordSearch.FormattingEnabled = True
        Me.cboWordSearch.ItemHeight = 13
        Me.cboWordSearch.Items.AddRange(New Object() {"all of these words:", "this exact wording or phrase:", "one or more of these words:", "numbers (within numeric columns) between:", "dates (within date time columns) between:"})
        Me.cboWordSearch.Location = New System.Drawing.Point(30, 16)
        Me.cboWordSearch.Name = "cboWordSearch"
        Me.cboWordSearch.Size = New System.Drawing.Size(262, 21)
        Me.cboWordSearch.TabIndex = 4
        '
        'lblSearchName
        '
        Me.lblSearchName.AutoSize = True
        Me.lblSearchName.Location = New System.Drawing.Point(10, 12)
        Me.lblSearchName.Name = "lblSearchName"
        Me.lblSearchName.Size = New System.Drawing.Size(198, 13)
        Me.lblSearchName.TabIndex = 89
        Me.lblSearchName.Text = "Provide a name for the search (optional):"
        '
        'txtSearchName
        '
        Me.txtSearchName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearchName.Location = New System.Drawing.Point(318, 12)
        Me.txtSearchName.MaxLength = 255
        Me.txtSearchName.Name = "txtSearchName"
        Me.txtSearchName.Size = New System.Drawing.Size(424, 20)
        Me.txtSearchName.TabIndex = 1
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 5
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.btnSearch, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnClose, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnSpellCheck, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnHelp, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(9, 431)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(746, 30)
        Me.TableLayoutPanel1.TabIndex = 35
        '
        'btnSearch
        '
        Me.btnSearch.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnSearch.Image = CType(resources.GetObject("btnSearch.Image"), System.Drawing.Image)
        Me.btnSearch.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSearch.Location = New System.Drawing.Point(587, 3)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(150, 23)
        Me.btnSearch.TabIndex = 39
        Me.btnSearch.Text = "&Search..."
        Me.btnSearch.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSearch.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(431, 3)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(150, 23)
        Me.btnClose.TabIndex = 38
        Me.btnClose.Text = "&Close"
        '
        'btnSpellCheck
        '
        Me.btnSpellCheck.Location = New System.Drawing.Point(179, 3)
        Me.btnSpellCheck.Name = "btnSpellCheck"
        Me.btnSpellCheck.Size = New System.Drawing.Size(246, 23)
        Me.btnSpellCheck.TabIndex = 37
        Me.btnSpellCheck.Text = "&Synonym, Antonym, and Spelling Suggestions..."
        Me.btnSpellCheck.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnHelp.Location = New System.Drawing.Point(3, 3)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(150, 23)
        Me.btnHelp.TabIndex = 36
        Me.btnHelp.Text = "&Help..."
        Me.btnHelp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnHelp.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnEditTables
        '
        Me.btnEditTables.Enabled = False
        Me.btnEditTables.Location = New System.Drawing.Point(283, 37)
        Me.btnEditTables.Name = "btnEditTables"
        Me.btnEditTables.Size = New System.Drawing.Size(147, 23)
        Me.btnEditTables.TabIndex = 33
        Me.btnEditTables.Text = "Select &Tables/Views..."
        Me.btnEditTables.UseVisualStyleBackColor = True
        '
        'radioAllTables
        '
        Me.radioAllTables.AutoSize = True
        Me.radioAllTables.Checked = True
        Me.radioAllTables.Location = New System.Drawing.Point(6, 20)
        Me.radioAllTables.Name = "radioAllTables"
        Me.radioAllTables.Size = New System.Drawing.Size(232, 17)
        Me.radioAllTables.TabIndex = 31
        Me.radioAllTables.TabStop = True
        Me.radioAllTables.Text = "All Tables/Views in the Selected Databases"
        Me.radioAllTables.UseVisualStyleBackColor = True
        '
        'radioSomeTables
        '
        Me.radioSomeTables.AutoSize = True
        Me.radioSomeTables.Location = New System.Drawing.Point(6, 40)
        Me.radioSomeTables.Name = "radioSomeTables"
        Me.radioSomeTables.Size = New System.Drawing.Size(191, 17)
        Me.radioSomeTables.TabIndex = 32
        Me.radioSomeTables.TabStop = True
        Me.radioSomeTables.Text = "A Subset of selected Tables/Views"
        Me.radioSomeTables.UseVisualStyleBackColor = True
        '
        'grpTables
        '
        Me.grpTables.Controls.Add(Me.lblTablesCount)
        Me.grpTables.Controls.Add(Me.grdTables)
        Me.grpTables.Controls.Add(Me.radioSomeTables)
        Me.grpTables.Controls.Add(Me.radioAllTables)
        Me.grpTables.Controls.Add(Me.btnEditTables)
        Me.grpTables.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.grpTables.Location = New System.Drawing.Point(312, 213)
        Me.grpTables.Name = "grpTables"
        Me.grpTables.Size = New System.Drawing.Size(437, 212)
        Me.grpTables.TabIndex = 30
        Me.grpTables.TabStop = False
        Me.grpTables.Text = "Select Tables/Views to Search Through:"
        '
        'lblTablesCount
        '
        Me.lblTablesCount.AutoSize = True
        Me.lblTablesCount.Location = New System.Drawing.Point(198, 42)
        Me.lblTablesCount.Name = "lblTablesCount"
        Me.lblTablesCount.Size = New System.Drawing.Size(48, 13)
        Me.lblTablesCount.TabIndex = 19
        Me.lblTablesCount.Text = "(#####)"
        '
        'grdTables
        '
        Me.grdTables.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdTables.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdTables.Location = New System.Drawing.Point(6, 70)
        Me.grdTables.Name = "grdTables"
        Me.grdTables.Size = New System.Drawing.Size(424, 136)
        Me.grdTables.TabIndex = 34
        '
        'btnEditDatabases
        '
        Me.btnEditDatabases.Location = New System.Drawing.Point(6, 37)
        Me.btnEditDatabases.Name = "btnEditDatabases"
        Me.btnEditDatabases.Size = New System.Drawing.Size(120, 23)
        Me.btnEditDatabases.TabIndex = 28
        Me.btnEditDatabases.Text = "Select &Databases..."
        Me.btnEditDatabases.UseVisualStyleBackColor = True
        '
        'grpDatabase
        '
        Me.grpDatabase.Controls.Add(Me.lstDatabases)
        Me.grpDatabase.Controls.Add(Me.btnEditDatabases)
        Me.grpDatabase.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpDatabase.Location = New System.Drawing.Point(3, 213)
        Me.grpDatabase.Name = "grpDatabase"
        Me.grpDatabase.Size = New System.Drawing.Size(303, 212)
        Me.grpDatabase.TabIndex = 27
        Me.grpDatabase.TabStop = False
        Me.grpDatabase.Text = "Select Databases to Search Through:"
        '
        'lstDatabases
        '
        Me.lstDatabases.FormattingEnabled = True
        Me.lstDatabases.Location = New System.Drawing.Point(10, 71)
        Me.lstDatabases.Name = "lstDatabases"
        Me.lstDatabases.Size = New System.Drawing.Size(282, 134)
        Me.lstDatabases.TabIndex = 29
        '
        'FrmSearchDefinition
        '
        Me.AcceptButton = Me.btnSearch
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(754, 464)
        Me.Controls.Add(Me.lblSearchName)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.txtSearchName)
        Me.Controls.Add(Me.grpSearchFor)
        Me.Controls.Add(Me.grpTables)
        Me.Controls.Add(Me.grpDatabase)
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmSearchDefinition"
        Me.Text = "Search Definition"
        Me.grpSearchFor.ResumeLayout(False)
        Me.grpSearchFor.PerformLayout()
        CType(Me.numMaxSearchQuantity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumToNumber, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumFromNumber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.grpTables.ResumeLayout(False)
        Me.grpTables.PerformLayout()
        CType(Me.grdTables, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDatabase.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
