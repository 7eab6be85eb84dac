<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.MenuStrip = New System.Windows.Forms.MenuStrip
        Me.FileMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuConnectSQL = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuConnectRepository = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuBrowseDatabase = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuNewSearch = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSavedSearches = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewDatabaseProperties = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPermissions = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSearchSuggestions = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuOptions = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDisplayGettingStarted = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuContents = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLatestUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.lblServerName = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblRepositoryDatabase = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblUsername = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblTrial = New System.Windows.Forms.Label
        Me.panGettingStarted = New System.Windows.Forms.Panel
        Me.btnClose = New System.Windows.Forms.Button
        Me.txtWelcome = New System.Windows.Forms.TextBox
        Me.lnkNewSearch = New System.Windows.Forms.LinkLabel
        Me.lblNewSearch = New System.Windows.Forms.Label
        Me.lnkSuggestions = New System.Windows.Forms.LinkLabel
        Me.lblSuggestions = New System.Windows.Forms.Label
        Me.lnkPermissions = New System.Windows.Forms.LinkLabel
        Me.lblPermissions = New System.Windows.Forms.Label
        Me.lnkDatabaseProperties = New System.Windows.Forms.LinkLabel
        Me.lblDatabaseProperties = New System.Windows.Forms.Label
        Me.lnkSaved = New System.Windows.Forms.LinkLabel
        Me.lblSaved = New System.Windows.Forms.Label
        Me.lnkRepository = New System.Windows.Forms.LinkLabel
        Me.lblRepository = New System.Windows.Forms.Label
        Me.lnkBrowse = New System.Windows.Forms.LinkLabel
        Me.lblBrowse = New System.Windows.Forms.Label
        Me.txtNotConnectedToServer = New System.Windows.Forms.TextBox
        Me.lblEnterprisePromo = New System.Windows.Forms.Label
        Me.lblOneYearEnterprise = New System.Windows.Forms.Label
        Me.MenuStrip.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.panGettingStarted.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip
        '
        Me.MenuStrip.ImageScalingSize = New System.Drawing.Size(0, 0)
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileMenu, Me.ViewMenu, Me.HelpMenu})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Size = New System.Drawing.Size(813, 24)
        Me.MenuStrip.Stretch = False
        Me.MenuStrip.TabIndex = 5
        Me.MenuStrip.Text = "MenuStrip"
        '
        'FileMenu
        '
        Me.FileMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuConnectSQL, Me.mnuConnectRepository, Me.ToolStripSeparator4, Me.mnuBrowseDatabase, Me.ToolStripSeparator5, Me.mnuNewSearch, Me.mnuSavedSearches, Me.ToolStripSeparator3, Me.mnuExit})
        Me.FileMenu.ImageTransparentColor = System.Drawing.SystemColors.ActiveBorder
        Me.FileMenu.Name = "FileMenu"
        Me.FileMenu.Size = New System.Drawing.Size(37, 20)
        Me.FileMenu.Text = "&File"
        '
        'mnuConnectSQL
        '
        Me.mnuConnectSQL.Image = CType(resources.GetObject("mnuConnectSQL.Image"), System.Drawing.Image)
        Me.mnuConnectSQL.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuConnectSQL.ImageTransparentColor = System.Drawing.Color.Black
        Me.mnuConnectSQL.Name = "mnuConnectSQL"
        Me.mnuConnectSQL.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.mnuConnectSQL.Size = New System.Drawing.Size(293, 22)
        Me.mnuConnectSQL.Text = "&Connect to SQL Server..."
        '
        'mnuConnectRepository
        '
        Me.mnuConnectRepository.Image = CType(resources.GetObject("mnuConnectRepository.Image"), System.Drawing.Image)
        Me.mnuConnectRepository.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuConnectRepository.ImageTransparentColor = System.Drawing.Color.Black
        Me.mnuConnectRepository.Name = "mnuConnectRepository"
        Me.mnuConnectRepository.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.mnuConnectRepository.Size = New System.Drawing.Size(293, 22)
        Me.mnuConnectRepository.Text = "Connect to &Repository Database..."
        Me.mnuConnectRepository.ToolTipText = "Some features will require connecting to a repository database to manage search i" & _
            "nformation."
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(290, 6)
        '
        'mnuBrowseDatabase
        '
        Me.mnuBrowseDatabase.Image = CType(resources.GetObject("mnuBrowseDatabase.Image"), System.Drawing.Image)
        Me.mnuBrowseDatabase.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuBrowseDatabase.Name = "mnuBrowseDatabase"
        Me.mnuBrowseDatabase.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.B), System.Windows.Forms.Keys)
        Me.mnuBrowseDatabase.Size = New System.Drawing.Size(293, 22)
        Me.mnuBrowseDatabase.Text = "&Browse Database..."
        Me.mnuBrowseDatabase.ToolTipText = "Browse through database tables and views"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(290, 6)
        '
        'mnuNewSearch
        '
        Me.mnuNewSearch.Image = CType(resources.GetObject("mnuNewSearch.Image"), System.Drawing.Image)
        Me.mnuNewSearch.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuNewSearch.Name = "mnuNewSearch"
        Me.mnuNewSearch.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnuNewSearch.Size = New System.Drawing.Size(293, 22)
        Me.mnuNewSearch.Text = "&New Search..."
        Me.mnuNewSearch.ToolTipText = "Setup a new search.  This requires a repository database."
        '
        'mnuSavedSearches
        '
        Me.mnuSavedSearches.Image = CType(resources.GetObject("mnuSavedSearches.Image"), System.Drawing.Image)
        Me.mnuSavedSearches.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuSavedSearches.Name = "mnuSavedSearches"
        Me.mnuSavedSearches.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuSavedSearches.Size = New System.Drawing.Size(293, 22)
        Me.mnuSavedSearches.Text = "Open &Saved Searches..."
        Me.mnuSavedSearches.ToolTipText = "Opens up previously saved searches.  This requires a repository database."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(290, 6)
        '
        'mnuExit
        '
        Me.mnuExit.Image = CType(resources.GetObject("mnuExit.Image"), System.Drawing.Image)
        Me.mnuExit.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(293, 22)
        Me.mnuExit.Text = "E&xit"
        '
        'ViewMenu
        '
        Me.ViewMenu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ViewMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewDatabaseProperties, Me.mnuPermissions, Me.mnuSearchSuggestions, Me.ToolStripSeparator2, Me.mnuOptions, Me.mnuDisplayGettingStarted})
        Me.ViewMenu.Name = "ViewMenu"
        Me.ViewMenu.ShortcutKeys = System.Windows.Forms.Keys.None
        Me.ViewMenu.Size = New System.Drawing.Size(48, 20)
        Me.ViewMenu.Text = "&Tools"
        '
        'mnuViewDatabaseProperties
        '
        Me.mnuViewDatabaseProperties.Image = CType(resources.GetObject("mnuViewDatabaseProperties.Image"), System.Drawing.Image)
        Me.mnuViewDatabaseProperties.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuViewDatabaseProperties.Name = "mnuViewDatabaseProperties"
        Me.mnuViewDatabaseProperties.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        Me.mnuViewDatabaseProperties.Size = New System.Drawing.Size(305, 22)
        Me.mnuViewDatabaseProperties.Text = "View Database &Properties..."
        Me.mnuViewDatabaseProperties.ToolTipText = "Shows some useful database information."
        '
        'mnuPermissions
        '
        Me.mnuPermissions.Image = CType(resources.GetObject("mnuPermissions.Image"), System.Drawing.Image)
        Me.mnuPermissions.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuPermissions.Name = "mnuPermissions"
        Me.mnuPermissions.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.mnuPermissions.Size = New System.Drawing.Size(305, 22)
        Me.mnuPermissions.Text = "&View Database Access Permissions..."
        Me.mnuPermissions.ToolTipText = "Shows what you have access to within each database."
        '
        'mnuSearchSuggestions
        '
        Me.mnuSearchSuggestions.Image = CType(resources.GetObject("mnuSearchSuggestions.Image"), System.Drawing.Image)
        Me.mnuSearchSuggestions.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuSearchSuggestions.Name = "mnuSearchSuggestions"
        Me.mnuSearchSuggestions.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.U), System.Windows.Forms.Keys)
        Me.mnuSearchSuggestions.Size = New System.Drawing.Size(305, 22)
        Me.mnuSearchSuggestions.Text = "Collect Search S&uggestions..."
        Me.mnuSearchSuggestions.ToolTipText = "Need ideas for searching?  This requires a repository database."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(302, 6)
        '
        'mnuOptions
        '
        Me.mnuOptions.Image = CType(resources.GetObject("mnuOptions.Image"), System.Drawing.Image)
        Me.mnuOptions.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuOptions.Name = "mnuOptions"
        Me.mnuOptions.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuOptions.Size = New System.Drawing.Size(305, 22)
        Me.mnuOptions.Text = "&Options..."
        Me.mnuOptions.ToolTipText = "Sets general options and preferences.  This requires a repository database."
        '
        'mnuDisplayGettingStarted
        '
        Me.mnuDisplayGettingStarted.Checked = True
        Me.mnuDisplayGettingStarted.CheckOnClick = True
        Me.mnuDisplayGettingStarted.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuDisplayGettingStarted.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuDisplayGettingStarted.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuDisplayGettingStarted.Name = "mnuDisplayGettingStarted"
        Me.mnuDisplayGettingStarted.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.mnuDisplayGettingStarted.Size = New System.Drawing.Size(305, 22)
        Me.mnuDisplayGettingStarted.Text = "Display &Getting Started"
        Me.mnuDisplayGettingStarted.ToolTipText = "Ideas for getting started"
        '
        'HelpMenu
        '
        Me.HelpMenu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.HelpMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuContents, Me.mnuAbout, Me.mnuLatestUpdate})
        Me.HelpMenu.Name = "HelpMenu"
        Me.HelpMenu.Size = New System.Drawing.Size(44, 20)
        Me.HelpMenu.Text = "&Help"
        '
        'mnuContents
        '
        Me.mnuContents.Image = CType(resources.GetObject("mnuContents.Image"), System.Drawing.Image)
        Me.mnuContents.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuContents.Name = "mnuContents"
        Me.mnuContents.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.mnuContents.Size = New System.Drawing.Size(291, 22)
        Me.mnuContents.Text = "&Contents"
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.mnuAbout.Size = New System.Drawing.Size(291, 22)
        Me.mnuAbout.Text = "&About ..."
        '
        'mnuLatestUpdate
        '
        Me.mnuLatestUpdate.Name = "mnuLatestUpdate"
        Me.mnuLatestUpdate.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.mnuLatestUpdate.Size = New System.Drawing.Size(291, 22)
        Me.mnuLatestUpdate.Text = "Check for Latest &Updates (Online)"
        Me.mnuLatestUpdate.ToolTipText = "Check online for latest application updates"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblServerName, Me.lblRepositoryDatabase, Me.lblUsername})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 439)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(813, 25)
        Me.StatusStrip1.TabIndex = 6
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblServerName
        '
        Me.lblServerName.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lblServerName.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.lblServerName.Image = CType(resources.GetObject("lblServerName.Image"), System.Drawing.Image)
        Me.lblServerName.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.lblServerName.Name = "lblServerName"
        Me.lblServerName.Size = New System.Drawing.Size(86, 20)
        Me.lblServerName.Text = "SQL Server:"
        '
        'lblRepositoryDatabase
        '
        Me.lblRepositoryDatabase.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lblRepositoryDatabase.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.lblRepositoryDatabase.Image = CType(resources.GetObject("lblRepositoryDatabase.Image"), System.Drawing.Image)
        Me.lblRepositoryDatabase.Name = "lblRepositoryDatabase"
        Me.lblRepositoryDatabase.Size = New System.Drawing.Size(137, 20)
        Me.lblRepositoryDatabase.Text = "Repository Database:"
        '
        'lblUsername
        '
        Me.lblUsername.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lblUsername.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.lblUsername.Image = CType(resources.GetObject("lblUsername.Image"), System.Drawing.Image)
        Me.lblUsername.Name = "lblUsername"
        Me.lblUsername.Size = New System.Drawing.Size(83, 20)
        Me.lblUsername.Text = "Username:"
        '
        'lblTrial
        '
        Me.lblTrial.AutoSize = True
        Me.lblTrial.BackColor = System.Drawing.Color.Transparent
        Me.lblTrial.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTrial.ForeColor = System.Drawing.Color.Gold
        Me.lblTrial.Location = New System.Drawing.Point(581, 96)
        Me.lblTrial.Name = "lblTrial"
        Me.lblTrial.Size = New System.Drawing.Size(121, 13)
        Me.lblTrial.TabIndex = 7
        Me.lblTrial.Text = "Trial version expires"
        Me.lblTrial.Visible = False
        '
        'panGettingStarted
        '
        Me.panGettingStarted.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panGettingStarted.Controls.Add(Me.btnClose)
        Me.panGettingStarted.Controls.Add(Me.txtWelcome)
        Me.panGettingStarted.Controls.Add(Me.lnkNewSearch)
        Me.panGettingStarted.Controls.Add(Me.lblNewSearch)
        Me.panGettingStarted.Controls.Add(Me.lnkSuggestions)
        Me.panGettingStarted.Controls.Add(Me.lblSuggestions)
        Me.panGettingStarted.Controls.Add(Me.lnkPermissions)
        Me.panGettingStarted.Controls.Add(Me.lblPermissions)
        Me.panGettingStarted.Controls.Add(Me.lnkDatabaseProperties)
        Me.panGettingStarted.Controls.Add(Me.lblDatabaseProperties)
        Me.panGettingStarted.Controls.Add(Me.lnkSaved)
        Me.panGettingStarted.Controls.Add(Me.lblSaved)
        Me.panGettingStarted.Controls.Add(Me.lnkRepository)
        Me.panGettingStarted.Controls.Add(Me.lblRepository)
        Me.panGettingStarted.Controls.Add(Me.lnkBrowse)
        Me.panGettingStarted.Controls.Add(Me.lblBrowse)
        Me.panGettingStarted.Location = New System.Drawing.Point(108, 111)
        Me.panGettingStarted.Name = "panGettingStarted"
        Me.panGettingStarted.Size = New System.Drawing.Size(477, 263)
        Me.panGettingStarted.TabIndex = 8
        Me.panGettingStarted.Visible = False
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(195, 233)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 23
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'txtWelcome
        '
        Me.txtWelcome.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.txtWelcome.BackColor = System.Drawing.Color.Black
        Me.txtWelcome.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtWelcome.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWelcome.ForeColor = System.Drawing.Color.LightSteelBlue
        Me.txtWelcome.Location = New System.Drawing.Point(0, 0)
        Me.txtWelcome.Multiline = True
        Me.txtWelcome.Name = "txtWelcome"
        Me.txtWelcome.ReadOnly = True
        Me.txtWelcome.Size = New System.Drawing.Size(473, 36)
        Me.txtWelcome.TabIndex = 22
        Me.txtWelcome.TabStop = False
        Me.txtWelcome.Text = "Welcome to SQL Locator.  Here are some ideas to help you get started."
        Me.txtWelcome.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lnkNewSearch
        '
        Me.lnkNewSearch.AutoSize = True
        Me.lnkNewSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkNewSearch.Location = New System.Drawing.Point(28, 39)
        Me.lnkNewSearch.Name = "lnkNewSearch"
        Me.lnkNewSearch.Size = New System.Drawing.Size(95, 13)
        Me.lnkNewSearch.TabIndex = 2
        Me.lnkNewSearch.TabStop = True
        Me.lnkNewSearch.Text = "Start Searching"
        '
        'lblNewSearch
        '
        Me.lblNewSearch.AutoSize = True
        Me.lblNewSearch.Location = New System.Drawing.Point(0, 39)
        Me.lblNewSearch.Name = "lblNewSearch"
        Me.lblNewSearch.Size = New System.Drawing.Size(19, 13)
        Me.lblNewSearch.TabIndex = 1
        Me.lblNewSearch.Text = "1. "
        '
        'lnkSuggestions
        '
        Me.lnkSuggestions.AutoSize = True
        Me.lnkSuggestions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkSuggestions.Location = New System.Drawing.Point(273, 151)
        Me.lnkSuggestions.Name = "lnkSuggestions"
        Me.lnkSuggestions.Size = New System.Drawing.Size(153, 13)
        Me.lnkSuggestions.TabIndex = 10
        Me.lnkSuggestions.TabStop = True
        Me.lnkSuggestions.Text = "Search Suggestions Tool."
        '
        'lblSuggestions
        '
        Me.lblSuggestions.AutoSize = True
        Me.lblSuggestions.Location = New System.Drawing.Point(0, 151)
        Me.lblSuggestions.Name = "lblSuggestions"
        Me.lblSuggestions.Size = New System.Drawing.Size(270, 13)
        Me.lblSuggestions.TabIndex = 9
        Me.lblSuggestions.Text = "5. Want some ideas on what to search for?  Try out the "
        '
        'lnkPermissions
        '
        Me.lnkPermissions.AutoSize = True
        Me.lnkPermissions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkPermissions.Location = New System.Drawing.Point(292, 121)
        Me.lnkPermissions.Name = "lnkPermissions"
        Me.lnkPermissions.Size = New System.Drawing.Size(135, 13)
        Me.lnkPermissions.TabIndex = 8
        Me.lnkPermissions.TabStop = True
        Me.lnkPermissions.Text = "Database Permissions."
        '
        'lblPermissions
        '
        Me.lblPermissions.AutoSize = True
        Me.lblPermissions.Location = New System.Drawing.Point(0, 121)
        Me.lblPermissions.Name = "lblPermissions"
        Me.lblPermissions.Size = New System.Drawing.Size(289, 13)
        Me.lblPermissions.TabIndex = 7
        Me.lblPermissions.Text = "4. Not sure which databases you can search?  Review your"
        '
        'lnkDatabaseProperties
        '
        Me.lnkDatabaseProperties.AutoSize = True
        Me.lnkDatabaseProperties.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkDatabaseProperties.Location = New System.Drawing.Point(317, 92)
        Me.lnkDatabaseProperties.Name = "lnkDatabaseProperties"
        Me.lnkDatabaseProperties.Size = New System.Drawing.Size(126, 13)
        Me.lnkDatabaseProperties.TabIndex = 6
        Me.lnkDatabaseProperties.TabStop = True
        Me.lnkDatabaseProperties.Text = "Database Properties."
        '
        'lblDatabaseProperties
        '
        Me.lblDatabaseProperties.AutoSize = True
        Me.lblDatabaseProperties.Location = New System.Drawing.Point(0, 92)
        Me.lblDatabaseProperties.Name = "lblDatabaseProperties"
        Me.lblDatabaseProperties.Size = New System.Drawing.Size(311, 13)
        Me.lblDatabaseProperties.TabIndex = 5
        Me.lblDatabaseProperties.Text = "3. Databases come in all shapes and sizes.  Review some useful"
        '
        'lnkSaved
        '
        Me.lnkSaved.AutoSize = True
        Me.lnkSaved.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkSaved.Location = New System.Drawing.Point(292, 210)
        Me.lnkSaved.Name = "lnkSaved"
        Me.lnkSaved.Size = New System.Drawing.Size(104, 13)
        Me.lnkSaved.TabIndex = 14
        Me.lnkSaved.TabStop = True
        Me.lnkSaved.Text = "Saved Searches."
        '
        'lblSaved
        '
        Me.lblSaved.AutoSize = True
        Me.lblSaved.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblSaved.Location = New System.Drawing.Point(0, 210)
        Me.lblSaved.Name = "lblSaved"
        Me.lblSaved.Size = New System.Drawing.Size(292, 13)
        Me.lblSaved.TabIndex = 13
        Me.lblSaved.Text = "7. Search results can be reviewed, shared, and edited within"
        '
        'lnkRepository
        '
        Me.lnkRepository.AutoSize = True
        Me.lnkRepository.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkRepository.Location = New System.Drawing.Point(217, 181)
        Me.lnkRepository.Name = "lnkRepository"
        Me.lnkRepository.Size = New System.Drawing.Size(129, 13)
        Me.lnkRepository.TabIndex = 12
        Me.lnkRepository.TabStop = True
        Me.lnkRepository.Text = "Repository Database."
        '
        'lblRepository
        '
        Me.lblRepository.AutoSize = True
        Me.lblRepository.Location = New System.Drawing.Point(0, 181)
        Me.lblRepository.Name = "lblRepository"
        Me.lblRepository.Size = New System.Drawing.Size(158, 13)
        Me.lblRepository.TabIndex = 11
        Me.lblRepository.Text = "6. Persist search results using a "
        '
        'lnkBrowse
        '
        Me.lnkBrowse.AutoSize = True
        Me.lnkBrowse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkBrowse.Location = New System.Drawing.Point(197, 66)
        Me.lnkBrowse.Name = "lnkBrowse"
        Me.lnkBrowse.Size = New System.Drawing.Size(114, 13)
        Me.lnkBrowse.TabIndex = 4
        Me.lnkBrowse.TabStop = True
        Me.lnkBrowse.Text = "Database Browser."
        '
        'lblBrowse
        '
        Me.lblBrowse.AutoSize = True
        Me.lblBrowse.Location = New System.Drawing.Point(0, 66)
        Me.lblBrowse.Name = "lblBrowse"
        Me.lblBrowse.Size = New System.Drawing.Size(191, 13)
        Me.lblBrowse.TabIndex = 3
        Me.lblBrowse.Text = "2. Preview database contents with the "
        '
        'txtNotConnectedToServer
        '
        Me.txtNotConnectedToServer.BackColor = System.Drawing.Color.Black
        Me.txtNotConnectedToServer.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtNotConnectedToServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNotConnectedToServer.ForeColor = System.Drawing.Color.LightSteelBlue
        Me.txtNotConnectedToServer.Location = New System.Drawing.Point(0, 24)
        Me.txtNotConnectedToServer.Multiline = True
        Me.txtNotConnectedToServer.Name = "txtNotConnectedToServer"
        Me.txtNotConnectedToServer.ReadOnly = True
        Me.txtNotConnectedToServer.Size = New System.Drawing.Size(813, 57)
        Me.txtNotConnectedToServer.TabIndex = 17
        Me.txtNotConnectedToServer.TabStop = False
        Me.txtNotConnectedToServer.Text = "To get started, please connect to SQL Server"
        Me.txtNotConnectedToServer.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtNotConnectedToServer.Visible = False
        '
        'lblEnterprisePromo
        '
        Me.lblEnterprisePromo.AutoSize = True
        Me.lblEnterprisePromo.BackColor = System.Drawing.Color.Transparent
        Me.lblEnterprisePromo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEnterprisePromo.ForeColor = System.Drawing.Color.Gold
        Me.lblEnterprisePromo.Location = New System.Drawing.Point(581, 118)
        Me.lblEnterprisePromo.Name = "lblEnterprisePromo"
        Me.lblEnterprisePromo.Size = New System.Drawing.Size(209, 13)
        Me.lblEnterprisePromo.TabIndex = 18
        Me.lblEnterprisePromo.Text = "Enterprise edition promotion expires"
        Me.lblEnterprisePromo.Visible = False
        '
        'lblOneYearEnterprise
        '
        Me.lblOneYearEnterprise.AutoSize = True
        Me.lblOneYearEnterprise.BackColor = System.Drawing.Color.Transparent
        Me.lblOneYearEnterprise.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOneYearEnterprise.ForeColor = System.Drawing.Color.Gold
        Me.lblOneYearEnterprise.Location = New System.Drawing.Point(581, 145)
        Me.lblOneYearEnterprise.Name = "lblOneYearEnterprise"
        Me.lblOneYearEnterprise.Size = New System.Drawing.Size(222, 13)
        Me.lblOneYearEnterprise.TabIndex = 19
        Me.lblOneYearEnterprise.Text = "Enterprise edition subscription expires"
        Me.lblOneYearEnterprise.Visible = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(813, 464)
        Me.Controls.Add(Me.lblOneYearEnterprise)
        Me.Controls.Add(Me.lblEnterprisePromo)
        Me.Controls.Add(Me.txtNotConnectedToServer)
        Me.Controls.Add(Me.panGettingStarted)
        Me.Controls.Add(Me.lblTrial)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip
        Me.Name = "frmMain"
        Me.Text = "Search and Explore SQL Server"
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.panGettingStarted.ResumeLayout(False)
        Me.panGettingStarted.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuContents As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuConnectSQL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuConnectRepository As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents ViewMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPermissions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblServerName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblUsername As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblRepositoryDatabase As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblTrial As System.Windows.Forms.Label
    Friend WithEvents mnuSearchSuggestions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuNewSearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSavedSearches As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuBrowseDatabase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewDatabaseProperties As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents panGettingStarted As System.Windows.Forms.Panel
    Friend WithEvents lblBrowse As System.Windows.Forms.Label
    Friend WithEvents lblRepository As System.Windows.Forms.Label
    Friend WithEvents lnkBrowse As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkSaved As System.Windows.Forms.LinkLabel
    Friend WithEvents lblSaved As System.Windows.Forms.Label
    Friend WithEvents lnkRepository As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkPermissions As System.Windows.Forms.LinkLabel
    Friend WithEvents lblPermissions As System.Windows.Forms.Label
    Friend WithEvents lnkDatabaseProperties As System.Windows.Forms.LinkLabel
    Friend WithEvents lblDatabaseProperties As System.Windows.Forms.Label
    Friend WithEvents lnkSuggestions As System.Windows.Forms.LinkLabel
    Friend WithEvents lblSuggestions As System.Windows.Forms.Label
    Friend WithEvents lnkNewSearch As System.Windows.Forms.LinkLabel
    Friend WithEvents lblNewSearch As System.Windows.Forms.Label
    Friend WithEvents mnuDisplayGettingStarted As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLatestUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtNotConnectedToServer As System.Windows.Forms.TextBox
    Friend WithEvents txtWelcome As System.Windows.Forms.TextBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblEnterprisePromo As System.Windows.Forms.Label
    Friend WithEvents lblOneYearEnterprise As System.Windows.Forms.Label

End Class
