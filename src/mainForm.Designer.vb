Partial Class mainForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSearch = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuValidate = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMLDroid = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHideArchived = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRunUnattended = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFixDB = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCancel = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNew = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuImportFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuImportFolder = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExport = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBackup = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuArchive = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCompact = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPageSetup = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPrint = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPrintPreview = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPreferences = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExitNoSave = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCreateValidation = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRefreshValidation = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuValidateLocations = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMLDroidFilename = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMLDroidRefresh = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWebSite = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuForum = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.lvMovies = New System.Windows.Forms.ListView
        Me.colName = New System.Windows.Forms.ColumnHeader
        Me.cmuMovies = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnuWatched = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuDontWatch = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuWatchSoon = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuNew = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuOpt1 = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuOpt2 = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuOpt3 = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuOpt4 = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuRefresh = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuRefreshFile = New System.Windows.Forms.ToolStripMenuItem
        Me.tabControl = New System.Windows.Forms.TabControl
        Me.tabInfo = New System.Windows.Forms.TabPage
        Me.tabVideo = New System.Windows.Forms.TabPage
        Me.tabChapters = New System.Windows.Forms.TabPage
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbTitle = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.tbFilename = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.tbDuration = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbArtists = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbDate = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.tbRating = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbGenre = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.tbKind = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.tbCNID = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.tbShortDescription = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.tbLongDescription = New System.Windows.Forms.TextBox
        Me.Label41 = New System.Windows.Forms.Label
        Me.cmbHD = New System.Windows.Forms.ComboBox
        Me.pbCover = New System.Windows.Forms.PictureBox
        Me.lblCoverDimensions = New System.Windows.Forms.Label
        Me.btnEnlarge = New System.Windows.Forms.Button
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.tbShow = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.tbSeason = New System.Windows.Forms.TextBox
        Me.lblEpisodes = New System.Windows.Forms.Label
        Me.tbEpisode = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.tbEpisodeID = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.tbTVNetwork = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.tbDirector = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.tbProducer = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.tbScreenWriter = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.tbCast = New System.Windows.Forms.TextBox
        Me.dgvChapters = New System.Windows.Forms.DataGridView
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.lbStatus = New System.Windows.Forms.ListBox
        Me.MenuStrip1.SuspendLayout()
        Me.cmuMovies.SuspendLayout()
        Me.tabControl.SuspendLayout()
        Me.tabInfo.SuspendLayout()
        Me.tabVideo.SuspendLayout()
        Me.tabChapters.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.pbCover, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvChapters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuSearch, Me.mnuValidate, Me.mnuMLDroid, Me.mnuHideArchived, Me.mnuRunUnattended, Me.mnuFixDB, Me.mnuCancel, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1000, 24)
        Me.MenuStrip1.TabIndex = 0
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNew, Me.mnuOpen, Me.mnuSave, Me.mnuImportFile, Me.mnuImportFolder, Me.mnuExport, Me.mnuBackup, Me.mnuArchive, Me.mnuCompact, Me.mnuPageSetup, Me.mnuPrint, Me.mnuPrintPreview, Me.mnuPreferences, Me.mnuExit, Me.mnuExitNoSave})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Text = "&File"
        '
        'mnuNew
        '
        Me.mnuNew.Name = "mnuNew"
        Me.mnuNew.Text = "&New Database..."
        '
        'mnuOpen
        '
        Me.mnuOpen.Name = "mnuOpen"
        Me.mnuOpen.Text = "&Open Database..."
        '
        'mnuSave
        '
        Me.mnuSave.Enabled = False
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.Text = "&Save"
        '
        'mnuImportFile
        '
        Me.mnuImportFile.Enabled = False
        Me.mnuImportFile.Name = "mnuImportFile"
        Me.mnuImportFile.Text = "&Import File(s)..."
        '
        'mnuImportFolder
        '
        Me.mnuImportFolder.Enabled = False
        Me.mnuImportFolder.Name = "mnuImportFolder"
        Me.mnuImportFolder.Text = "Import &Folder..."
        '
        'mnuExport
        '
        Me.mnuExport.Enabled = False
        Me.mnuExport.Name = "mnuExport"
        Me.mnuExport.Text = "&Export..."
        '
        'mnuBackup
        '
        Me.mnuBackup.Enabled = False
        Me.mnuBackup.Name = "mnuBackup"
        Me.mnuBackup.Text = "&Backup..."
        '
        'mnuArchive
        '
        Me.mnuArchive.Enabled = False
        Me.mnuArchive.Name = "mnuArchive"
        Me.mnuArchive.Text = "&Archive..."
        '
        'mnuCompact
        '
        Me.mnuCompact.Enabled = False
        Me.mnuCompact.Name = "mnuCompact"
        Me.mnuCompact.Text = "&Compact"
        '
        'mnuPageSetup
        '
        Me.mnuPageSetup.Name = "mnuPageSetup"
        Me.mnuPageSetup.Text = "Page Set&up..."
        '
        'mnuPrint
        '
        Me.mnuPrint.Enabled = False
        Me.mnuPrint.Name = "mnuPrint"
        Me.mnuPrint.Text = "&Print..."
        '
        'mnuPrintPreview
        '
        Me.mnuPrintPreview.Enabled = False
        Me.mnuPrintPreview.Name = "mnuPrintPreview"
        Me.mnuPrintPreview.Text = "Print Pre&view..."
        '
        'mnuPreferences
        '
        Me.mnuPreferences.Name = "mnuPreferences"
        Me.mnuPreferences.Text = "P&references..."
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Text = "E&xit"
        '
        'mnuExitNoSave
        '
        Me.mnuExitNoSave.Name = "mnuExitNoSave"
        Me.mnuExitNoSave.Text = "Exit &Without Saving"
        '
        'mnuSearch
        '
        Me.mnuSearch.Enabled = False
        Me.mnuSearch.Name = "mnuSearch"
        Me.mnuSearch.Text = "&Search"
        '
        'mnuValidate
        '
        Me.mnuValidate.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCreateValidation, Me.mnuRefreshValidation, Me.mnuValidateLocations})
        Me.mnuValidate.Enabled = False
        Me.mnuValidate.Name = "mnuValidate"
        Me.mnuValidate.Text = "&Validate"
        '
        'mnuCreateValidation
        '
        Me.mnuCreateValidation.Name = "mnuCreateValidation"
        Me.mnuCreateValidation.Text = "&Create Validation File..."
        '
        'mnuRefreshValidation
        '
        Me.mnuRefreshValidation.Name = "mnuRefreshValidation"
        Me.mnuRefreshValidation.Text = "&Refresh From Validation File..."
        '
        'mnuValidateLocations
        '
        Me.mnuValidateLocations.Name = "mnuValidateLocations"
        Me.mnuValidateLocations.Text = "Validate &Locations"
        '
        'mnuMLDroid
        '
        Me.mnuMLDroid.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMLDroidFilename, Me.mnuMLDroidRefresh})
        Me.mnuMLDroid.Enabled = False
        Me.mnuMLDroid.Name = "mnuMLDroid"
        Me.mnuMLDroid.Text = "&MLDroid"
        Me.mnuMLDroid.Visible = False
        '
        'mnuMLDroidFilename
        '
        Me.mnuMLDroidFilename.Name = "mnuMLDroidFilename"
        Me.mnuMLDroidFilename.Text = "Set MLDroid &File..."
        '
        'mnuMLDroidRefresh
        '
        Me.mnuMLDroidRefresh.Name = "mnuMLDroidRefresh"
        Me.mnuMLDroidRefresh.Text = "&Refresh"
        '
        'mnuHideArchived
        '
        Me.mnuHideArchived.Enabled = False
        Me.mnuHideArchived.Name = "mnuHideArchived"
        Me.mnuHideArchived.Text = "Hide Archived!"
        '
        'mnuRunUnattended
        '
        Me.mnuRunUnattended.Name = "mnuRunUnattended"
        Me.mnuRunUnattended.Text = "Run Unattended"
        '
        'mnuFixDB
        '
        Me.mnuFixDB.Name = "mnuFixDB"
        Me.mnuFixDB.Text = "Fix DB"
        '
        'mnuCancel
        '
        Me.mnuCancel.Name = "mnuCancel"
        Me.mnuCancel.Text = "Cancel"
        Me.mnuCancel.Visible = False
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelp, Me.mnuUpdate, Me.mnuWebSite, Me.mnuForum, Me.mnuAbout})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'mnuHelp
        '
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Text = "&Help"
        '
        'mnuUpdate
        '
        Me.mnuUpdate.Name = "mnuUpdate"
        Me.mnuUpdate.Text = "Check for &Updates"
        '
        'mnuWebSite
        '
        Me.mnuWebSite.Name = "mnuWebSite"
        Me.mnuWebSite.Text = "&Web Site"
        '
        'mnuForum
        '
        Me.mnuForum.Name = "mnuForum"
        Me.mnuForum.Text = "&Forum"
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Text = "&About..."
        '
        'lvMovies
        '
        Me.lvMovies.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvMovies.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName})
        Me.lvMovies.ContextMenuStrip = Me.cmuMovies
        Me.lvMovies.FullRowSelect = True
        Me.lvMovies.HideSelection = False
        Me.lvMovies.Location = New System.Drawing.Point(12, 30)
        Me.lvMovies.Name = "lvMovies"
        Me.lvMovies.Size = New System.Drawing.Size(350, 520)
        Me.lvMovies.TabIndex = 1
        Me.lvMovies.UseCompatibleStateImageBehavior = False
        Me.lvMovies.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.Text = "Title"
        Me.colName.Width = 330
        '
        'cmuMovies
        '
        Me.cmuMovies.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnuWatched, Me.cmnuDontWatch, Me.cmnuWatchSoon, Me.cmnuNew, Me.cmnuOpt1, Me.cmnuOpt2, Me.cmnuOpt3, Me.cmnuOpt4, Me.cmnuRefresh, Me.cmnuRefreshFile})
        Me.cmuMovies.Name = "cmuMovies"
        '
        'cmnuWatched
        '
        Me.cmnuWatched.Name = "cmnuWatched"
        Me.cmnuWatched.Text = "Watched"
        '
        'cmnuDontWatch
        '
        Me.cmnuDontWatch.Name = "cmnuDontWatch"
        Me.cmnuDontWatch.Text = "Don't Watch"
        '
        'cmnuWatchSoon
        '
        Me.cmnuWatchSoon.Name = "cmnuWatchSoon"
        Me.cmnuWatchSoon.Text = "Watch Soon"
        '
        'cmnuNew
        '
        Me.cmnuNew.Name = "cmnuNew"
        Me.cmnuNew.Text = "New"
        '
        'cmnuOpt1
        '
        Me.cmnuOpt1.Name = "cmnuOpt1"
        Me.cmnuOpt1.Text = "Opt 1"
        Me.cmnuOpt1.Visible = False
        '
        'cmnuOpt2
        '
        Me.cmnuOpt2.Name = "cmnuOpt2"
        Me.cmnuOpt2.Text = "Opt 2"
        Me.cmnuOpt2.Visible = False
        '
        'cmnuOpt3
        '
        Me.cmnuOpt3.Name = "cmnuOpt3"
        Me.cmnuOpt3.Text = "Opt 3"
        Me.cmnuOpt3.Visible = False
        '
        'cmnuOpt4
        '
        Me.cmnuOpt4.Name = "cmnuOpt4"
        Me.cmnuOpt4.Text = "Opt 4"
        Me.cmnuOpt4.Visible = False
        '
        'cmnuRefresh
        '
        Me.cmnuRefresh.Name = "cmnuRefresh"
        Me.cmnuRefresh.Text = "Refresh"
        '
        'cmnuRefreshFile
        '
        Me.cmnuRefreshFile.Name = "cmnuRefreshFile"
        Me.cmnuRefreshFile.Text = "Refresh From File"
        '
        'tabControl
        '
        Me.tabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabControl.Controls.Add(Me.tabInfo)
        Me.tabControl.Controls.Add(Me.tabVideo)
        Me.tabControl.Controls.Add(Me.tabChapters)
        Me.tabControl.Location = New System.Drawing.Point(370, 30)
        Me.tabControl.Name = "tabControl"
        Me.tabControl.SelectedIndex = 0
        Me.tabControl.Size = New System.Drawing.Size(618, 520)
        Me.tabControl.TabIndex = 2
        '
        'tabInfo
        '
        Me.tabInfo.Controls.Add(Me.Label1)
        Me.tabInfo.Controls.Add(Me.tbTitle)
        Me.tabInfo.Controls.Add(Me.Label19)
        Me.tabInfo.Controls.Add(Me.tbFilename)
        Me.tabInfo.Controls.Add(Me.Label8)
        Me.tabInfo.Controls.Add(Me.tbDuration)
        Me.tabInfo.Controls.Add(Me.Label3)
        Me.tabInfo.Controls.Add(Me.tbArtists)
        Me.tabInfo.Controls.Add(Me.Label2)
        Me.tabInfo.Controls.Add(Me.tbDate)
        Me.tabInfo.Controls.Add(Me.Label5)
        Me.tabInfo.Controls.Add(Me.tbRating)
        Me.tabInfo.Controls.Add(Me.Label4)
        Me.tabInfo.Controls.Add(Me.tbGenre)
        Me.tabInfo.Controls.Add(Me.Label18)
        Me.tabInfo.Controls.Add(Me.tbKind)
        Me.tabInfo.Controls.Add(Me.Label13)
        Me.tabInfo.Controls.Add(Me.tbCNID)
        Me.tabInfo.Controls.Add(Me.Label6)
        Me.tabInfo.Controls.Add(Me.tbShortDescription)
        Me.tabInfo.Controls.Add(Me.Label7)
        Me.tabInfo.Controls.Add(Me.tbLongDescription)
        Me.tabInfo.Controls.Add(Me.Label41)
        Me.tabInfo.Controls.Add(Me.cmbHD)
        Me.tabInfo.Controls.Add(Me.pbCover)
        Me.tabInfo.Controls.Add(Me.lblCoverDimensions)
        Me.tabInfo.Controls.Add(Me.btnEnlarge)
        Me.tabInfo.Location = New System.Drawing.Point(4, 22)
        Me.tabInfo.Name = "tabInfo"
        Me.tabInfo.Size = New System.Drawing.Size(610, 494)
        Me.tabInfo.TabIndex = 0
        Me.tabInfo.Text = "Info"
        Me.tabInfo.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Title"
        '
        'tbTitle
        '
        Me.tbTitle.Location = New System.Drawing.Point(120, 10)
        Me.tbTitle.Name = "tbTitle"
        Me.tbTitle.Size = New System.Drawing.Size(290, 22)
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(8, 41)
        Me.Label19.Name = "Label19"
        Me.Label19.Text = "Filename"
        '
        'tbFilename
        '
        Me.tbFilename.Location = New System.Drawing.Point(120, 38)
        Me.tbFilename.Name = "tbFilename"
        Me.tbFilename.Size = New System.Drawing.Size(290, 22)
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 69)
        Me.Label8.Name = "Label8"
        Me.Label8.Text = "Duration"
        '
        'tbDuration
        '
        Me.tbDuration.Location = New System.Drawing.Point(120, 66)
        Me.tbDuration.Name = "tbDuration"
        Me.tbDuration.Size = New System.Drawing.Size(290, 22)
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 97)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Artists"
        '
        'tbArtists
        '
        Me.tbArtists.Location = New System.Drawing.Point(120, 94)
        Me.tbArtists.Name = "tbArtists"
        Me.tbArtists.Size = New System.Drawing.Size(290, 22)
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 125)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Year"
        '
        'tbDate
        '
        Me.tbDate.Location = New System.Drawing.Point(120, 122)
        Me.tbDate.Name = "tbDate"
        Me.tbDate.Size = New System.Drawing.Size(290, 22)
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 153)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "Rating"
        '
        'tbRating
        '
        Me.tbRating.Location = New System.Drawing.Point(120, 150)
        Me.tbRating.Name = "tbRating"
        Me.tbRating.Size = New System.Drawing.Size(290, 22)
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 181)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "Genre"
        '
        'tbGenre
        '
        Me.tbGenre.Location = New System.Drawing.Point(120, 178)
        Me.tbGenre.Name = "tbGenre"
        Me.tbGenre.Size = New System.Drawing.Size(290, 22)
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(8, 209)
        Me.Label18.Name = "Label18"
        Me.Label18.Text = "Kind"
        '
        'tbKind
        '
        Me.tbKind.Location = New System.Drawing.Point(120, 206)
        Me.tbKind.Name = "tbKind"
        Me.tbKind.Size = New System.Drawing.Size(290, 22)
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(8, 237)
        Me.Label13.Name = "Label13"
        Me.Label13.Text = "CNID"
        '
        'tbCNID
        '
        Me.tbCNID.Location = New System.Drawing.Point(120, 234)
        Me.tbCNID.Name = "tbCNID"
        Me.tbCNID.Size = New System.Drawing.Size(290, 22)
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 293)
        Me.Label6.Name = "Label6"
        Me.Label6.Text = "Short Description"
        '
        'tbShortDescription
        '
        Me.tbShortDescription.Location = New System.Drawing.Point(120, 290)
        Me.tbShortDescription.Multiline = True
        Me.tbShortDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbShortDescription.Name = "tbShortDescription"
        Me.tbShortDescription.Size = New System.Drawing.Size(290, 50)
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 349)
        Me.Label7.Name = "Label7"
        Me.Label7.Text = "Long Description"
        '
        'tbLongDescription
        '
        Me.tbLongDescription.Location = New System.Drawing.Point(120, 346)
        Me.tbLongDescription.Multiline = True
        Me.tbLongDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbLongDescription.Name = "tbLongDescription"
        Me.tbLongDescription.Size = New System.Drawing.Size(290, 120)
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(8, 265)
        Me.Label41.Name = "Label41"
        Me.Label41.Text = "HD"
        '
        'cmbHD
        '
        Me.cmbHD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHD.Items.AddRange(New Object() {"Yes", "No"})
        Me.cmbHD.Location = New System.Drawing.Point(120, 262)
        Me.cmbHD.Name = "cmbHD"
        Me.cmbHD.Size = New System.Drawing.Size(80, 21)
        '
        'pbCover
        '
        Me.pbCover.Location = New System.Drawing.Point(425, 10)
        Me.pbCover.Name = "pbCover"
        Me.pbCover.Size = New System.Drawing.Size(175, 230)
        Me.pbCover.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbCover.TabStop = False
        '
        'lblCoverDimensions
        '
        Me.lblCoverDimensions.AutoSize = True
        Me.lblCoverDimensions.Location = New System.Drawing.Point(425, 245)
        Me.lblCoverDimensions.Name = "lblCoverDimensions"
        '
        'btnEnlarge
        '
        Me.btnEnlarge.Location = New System.Drawing.Point(425, 265)
        Me.btnEnlarge.Name = "btnEnlarge"
        Me.btnEnlarge.Size = New System.Drawing.Size(90, 25)
        Me.btnEnlarge.Text = "Enlarge"
        Me.btnEnlarge.UseVisualStyleBackColor = True
        '
        'tabVideo
        '
        Me.tabVideo.Controls.Add(Me.GroupBox6)
        Me.tabVideo.Controls.Add(Me.Label12)
        Me.tabVideo.Controls.Add(Me.tbDirector)
        Me.tabVideo.Controls.Add(Me.Label11)
        Me.tabVideo.Controls.Add(Me.tbProducer)
        Me.tabVideo.Controls.Add(Me.Label9)
        Me.tabVideo.Controls.Add(Me.tbScreenWriter)
        Me.tabVideo.Controls.Add(Me.Label10)
        Me.tabVideo.Controls.Add(Me.tbCast)
        Me.tabVideo.Location = New System.Drawing.Point(4, 22)
        Me.tabVideo.Name = "tabVideo"
        Me.tabVideo.Size = New System.Drawing.Size(610, 494)
        Me.tabVideo.TabIndex = 1
        Me.tabVideo.Text = "Video"
        Me.tabVideo.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label17)
        Me.GroupBox6.Controls.Add(Me.tbShow)
        Me.GroupBox6.Controls.Add(Me.Label16)
        Me.GroupBox6.Controls.Add(Me.tbSeason)
        Me.GroupBox6.Controls.Add(Me.lblEpisodes)
        Me.GroupBox6.Controls.Add(Me.tbEpisode)
        Me.GroupBox6.Controls.Add(Me.Label15)
        Me.GroupBox6.Controls.Add(Me.tbEpisodeID)
        Me.GroupBox6.Controls.Add(Me.Label14)
        Me.GroupBox6.Controls.Add(Me.tbTVNetwork)
        Me.GroupBox6.Location = New System.Drawing.Point(8, 2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(420, 162)
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "TV"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(8, 25)
        Me.Label17.Name = "Label17"
        Me.Label17.Text = "Show"
        '
        'tbShow
        '
        Me.tbShow.Location = New System.Drawing.Point(120, 22)
        Me.tbShow.Name = "tbShow"
        Me.tbShow.Size = New System.Drawing.Size(290, 22)
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(8, 53)
        Me.Label16.Name = "Label16"
        Me.Label16.Text = "Season"
        '
        'tbSeason
        '
        Me.tbSeason.Location = New System.Drawing.Point(120, 50)
        Me.tbSeason.Name = "tbSeason"
        Me.tbSeason.Size = New System.Drawing.Size(290, 22)
        '
        'lblEpisodes
        '
        Me.lblEpisodes.AutoSize = True
        Me.lblEpisodes.Location = New System.Drawing.Point(8, 81)
        Me.lblEpisodes.Name = "lblEpisodes"
        Me.lblEpisodes.Text = "Episode #"
        '
        'tbEpisode
        '
        Me.tbEpisode.Location = New System.Drawing.Point(120, 78)
        Me.tbEpisode.Name = "tbEpisode"
        Me.tbEpisode.Size = New System.Drawing.Size(290, 22)
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(8, 109)
        Me.Label15.Name = "Label15"
        Me.Label15.Text = "Episode ID"
        '
        'tbEpisodeID
        '
        Me.tbEpisodeID.Location = New System.Drawing.Point(120, 106)
        Me.tbEpisodeID.Name = "tbEpisodeID"
        Me.tbEpisodeID.Size = New System.Drawing.Size(290, 22)
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(8, 137)
        Me.Label14.Name = "Label14"
        Me.Label14.Text = "TV Network"
        '
        'tbTVNetwork
        '
        Me.tbTVNetwork.Location = New System.Drawing.Point(120, 134)
        Me.tbTVNetwork.Name = "tbTVNetwork"
        Me.tbTVNetwork.Size = New System.Drawing.Size(290, 22)
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(8, 173)
        Me.Label12.Name = "Label12"
        Me.Label12.Text = "Director"
        '
        'tbDirector
        '
        Me.tbDirector.Location = New System.Drawing.Point(120, 170)
        Me.tbDirector.Name = "tbDirector"
        Me.tbDirector.Size = New System.Drawing.Size(290, 22)
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(8, 201)
        Me.Label11.Name = "Label11"
        Me.Label11.Text = "Producer"
        '
        'tbProducer
        '
        Me.tbProducer.Location = New System.Drawing.Point(120, 198)
        Me.tbProducer.Name = "tbProducer"
        Me.tbProducer.Size = New System.Drawing.Size(290, 22)
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 229)
        Me.Label9.Name = "Label9"
        Me.Label9.Text = "Screenwriter"
        '
        'tbScreenWriter
        '
        Me.tbScreenWriter.Location = New System.Drawing.Point(120, 226)
        Me.tbScreenWriter.Name = "tbScreenWriter"
        Me.tbScreenWriter.Size = New System.Drawing.Size(290, 22)
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(8, 257)
        Me.Label10.Name = "Label10"
        Me.Label10.Text = "Cast"
        '
        'tbCast
        '
        Me.tbCast.Location = New System.Drawing.Point(120, 254)
        Me.tbCast.Multiline = True
        Me.tbCast.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbCast.Name = "tbCast"
        Me.tbCast.Size = New System.Drawing.Size(290, 120)
        '
        'tabChapters
        '
        Me.tabChapters.Controls.Add(Me.dgvChapters)
        Me.tabChapters.Location = New System.Drawing.Point(4, 22)
        Me.tabChapters.Name = "tabChapters"
        Me.tabChapters.Size = New System.Drawing.Size(610, 494)
        Me.tabChapters.TabIndex = 2
        Me.tabChapters.Text = "Chapters"
        Me.tabChapters.UseVisualStyleBackColor = True
        '
        'dgvChapters
        '
        Me.dgvChapters.AllowUserToAddRows = False
        Me.dgvChapters.AllowUserToDeleteRows = False
        Me.dgvChapters.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3})
        Me.dgvChapters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvChapters.Name = "dgvChapters"
        Me.dgvChapters.ReadOnly = True
        Me.dgvChapters.RowHeadersVisible = False
        '
        'Column1
        '
        Me.Column1.HeaderText = "#"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 40
        '
        'Column2
        '
        Me.Column2.HeaderText = "Title"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 360
        '
        'Column3
        '
        Me.Column3.HeaderText = "Duration"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 120
        '
        'lbStatus
        '
        Me.lbStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbStatus.FormattingEnabled = True
        Me.lbStatus.HorizontalScrollbar = True
        Me.lbStatus.Location = New System.Drawing.Point(12, 558)
        Me.lbStatus.Name = "lbStatus"
        Me.lbStatus.Size = New System.Drawing.Size(976, 108)
        Me.lbStatus.TabIndex = 3
        '
        'mainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1000, 680)
        Me.Controls.Add(Me.lbStatus)
        Me.Controls.Add(Me.tabControl)
        Me.Controls.Add(Me.lvMovies)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "mainForm"
        Me.Text = "MovieLibrary"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.cmuMovies.ResumeLayout(False)
        Me.tabControl.ResumeLayout(False)
        Me.tabInfo.ResumeLayout(False)
        Me.tabInfo.PerformLayout()
        Me.tabVideo.ResumeLayout(False)
        Me.tabVideo.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.tabChapters.ResumeLayout(False)
        CType(Me.pbCover, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvChapters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImportFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExitNoSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lvMovies As System.Windows.Forms.ListView
    Friend WithEvents tabControl As System.Windows.Forms.TabControl
    Friend WithEvents tabInfo As System.Windows.Forms.TabPage
    Friend WithEvents tabVideo As System.Windows.Forms.TabPage
    Friend WithEvents tbRating As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbGenre As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbArtists As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbDate As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbTitle As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblCoverDimensions As System.Windows.Forms.Label
    Friend WithEvents btnEnlarge As System.Windows.Forms.Button
    Friend WithEvents pbCover As System.Windows.Forms.PictureBox
    Friend WithEvents tabChapters As System.Windows.Forms.TabPage
    Friend WithEvents tbLongDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tbShortDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tbKind As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents tbTVNetwork As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents tbEpisode As System.Windows.Forms.TextBox
    Friend WithEvents lblEpisodes As System.Windows.Forms.Label
    Friend WithEvents tbEpisodeID As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents tbSeason As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents tbShow As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents tbScreenWriter As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tbCast As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents tbProducer As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents tbDirector As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents dgvChapters As System.Windows.Forms.DataGridView
    Friend WithEvents mnuSearch As ToolStripMenuItem
    Friend WithEvents mnuSave As ToolStripMenuItem
    Friend WithEvents mnuExport As ToolStripMenuItem
    Friend WithEvents mnuImportFolder As ToolStripMenuItem
    Friend WithEvents cmuMovies As ContextMenuStrip
    Friend WithEvents cmnuWatched As ToolStripMenuItem
    Friend WithEvents cmnuDontWatch As ToolStripMenuItem
    Friend WithEvents cmnuWatchSoon As ToolStripMenuItem
    Friend WithEvents cmnuOpt1 As ToolStripMenuItem
    Friend WithEvents cmnuNew As ToolStripMenuItem
    Friend WithEvents mnuPrint As ToolStripMenuItem
    Friend WithEvents mnuPrintPreview As ToolStripMenuItem


End Class
