Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.ImageListMediaIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.LeftStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.PanelSynopsis = New System.Windows.Forms.Panel()
        Me.PictureSynopsis = New System.Windows.Forms.PictureBox()
        Me.LabelGenres = New System.Windows.Forms.Label()
        Me.ListViewMedias = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.MenuMedia = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ItemDataFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemMediaFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemTMDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemTVDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuMediaSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemManualEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemChange = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemReload = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuMediaSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemSagas = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSagas = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TextBoxNewSaga = New System.Windows.Forms.ToolStripTextBox()
        Me.ItemAllSagas = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSagasSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemSelections = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSelections = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TextBoxNewSelection = New System.Windows.Forms.ToolStripTextBox()
        Me.ItemAllSelections = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSelectionsSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuMediaSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemToggleCheckState = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemSagaList = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemSelectionList = New System.Windows.Forms.ToolStripMenuItem()
        Me.FanartTab = New System.Windows.Forms.TabPage()
        Me.PanelFanarts = New System.Windows.Forms.Panel()
        Me.MenuAddImage = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ItemAddImage = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemSearchGoogle = New System.Windows.Forms.ToolStripMenuItem()
        Me.PosterTab = New System.Windows.Forms.TabPage()
        Me.PanelCovers = New System.Windows.Forms.Panel()
        Me.MovieTab = New System.Windows.Forms.TabPage()
        Me.LabelSortTitle = New System.Windows.Forms.Label()
        Me.TextBoxSortTitle = New System.Windows.Forms.TextBox()
        Me.ButtonGenres = New System.Windows.Forms.Button()
        Me.TextBoxCast = New System.Windows.Forms.TextBox()
        Me.LabelCast = New System.Windows.Forms.Label()
        Me.TextBoxTagLine = New System.Windows.Forms.TextBox()
        Me.TextBoxCertification = New System.Windows.Forms.TextBox()
        Me.LabelCertification = New System.Windows.Forms.Label()
        Me.TextBoxCountries = New System.Windows.Forms.TextBox()
        Me.LabelCountry = New System.Windows.Forms.Label()
        Me.TextBoxDirector = New System.Windows.Forms.TextBox()
        Me.LabelDirector = New System.Windows.Forms.Label()
        Me.LabelTagLine = New System.Windows.Forms.Label()
        Me.TextBoxStudio = New System.Windows.Forms.TextBox()
        Me.LabelStudio = New System.Windows.Forms.Label()
        Me.TextBoxGenres = New System.Windows.Forms.TextBox()
        Me.LabelSynopsis = New System.Windows.Forms.Label()
        Me.TextBoxSynopsis = New System.Windows.Forms.TextBox()
        Me.TextBoxTitle = New System.Windows.Forms.TextBox()
        Me.TextBoxOriginalTitle = New System.Windows.Forms.TextBox()
        Me.TextBoxYear = New System.Windows.Forms.TextBox()
        Me.TextBoxRating = New System.Windows.Forms.TextBox()
        Me.TextBoxDuration = New System.Windows.Forms.TextBox()
        Me.LabelRating = New System.Windows.Forms.Label()
        Me.LabelDuration = New System.Windows.Forms.Label()
        Me.LabelYear = New System.Windows.Forms.Label()
        Me.LabelOriginalTitle = New System.Windows.Forms.Label()
        Me.LabelTitle = New System.Windows.Forms.Label()
        Me.TabControlEdit = New System.Windows.Forms.TabControl()
        Me.MediaTab = New System.Windows.Forms.TabPage()
        Me.LabelCase = New System.Windows.Forms.Label()
        Me.ComboBoxCase = New System.Windows.Forms.ComboBox()
        Me.GroupBoxTextStream = New System.Windows.Forms.GroupBox()
        Me.TextBoxTextLanguage = New System.Windows.Forms.TextBox()
        Me.LabelTextLanguage = New System.Windows.Forms.Label()
        Me.GroupBoxAudioStream = New System.Windows.Forms.GroupBox()
        Me.ComboBoxChannels = New System.Windows.Forms.ComboBox()
        Me.ComboBoxAudioCodec = New System.Windows.Forms.ComboBox()
        Me.LabelAudioCodec = New System.Windows.Forms.Label()
        Me.LabelChannels = New System.Windows.Forms.Label()
        Me.TextBoxAudioLanguage = New System.Windows.Forms.TextBox()
        Me.LabelAudioLanguage = New System.Windows.Forms.Label()
        Me.GroupBoxVideoStream = New System.Windows.Forms.GroupBox()
        Me.ComboBoxVideoCodec = New System.Windows.Forms.ComboBox()
        Me.ComboBoxResolution = New System.Windows.Forms.ComboBox()
        Me.ComboBoxFormat = New System.Windows.Forms.ComboBox()
        Me.LabelFormat = New System.Windows.Forms.Label()
        Me.ComboBoxAspect = New System.Windows.Forms.ComboBox()
        Me.LabelVideoCodec = New System.Windows.Forms.Label()
        Me.LabelAspect = New System.Windows.Forms.Label()
        Me.ComboBoxFrameRate = New System.Windows.Forms.ComboBox()
        Me.LabelFrameRate = New System.Windows.Forms.Label()
        Me.LabelResolution = New System.Windows.Forms.Label()
        Me.bgwScanMedias = New System.ComponentModel.BackgroundWorker()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.RightStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.OpenImageDialog = New System.Windows.Forms.OpenFileDialog()
        Me.bgwMoveWorkspace = New System.ComponentModel.BackgroundWorker()
        Me.ToolTipType = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTipStatus = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTipRefresh = New System.Windows.Forms.ToolTip(Me.components)
        Me.MenuCurrency = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ItemEUR = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemUSD = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemGBP = New System.Windows.Forms.ToolStripMenuItem()
        Me.bgwDeleteMedias = New System.ComponentModel.BackgroundWorker()
        Me.bgwDuneIP = New System.ComponentModel.BackgroundWorker()
        Me.GroupBoxRemote = New System.Windows.Forms.GroupBox()
        Me.ButtonSlow = New System.Windows.Forms.Button()
        Me.ButtonFF = New System.Windows.Forms.Button()
        Me.ButtonREW = New System.Windows.Forms.Button()
        Me.ButtonPrev = New System.Windows.Forms.Button()
        Me.ButtonNext = New System.Windows.Forms.Button()
        Me.ButtonStop = New System.Windows.Forms.Button()
        Me.ButtonPause = New System.Windows.Forms.Button()
        Me.ButtonPower = New System.Windows.Forms.Button()
        Me.ButtonPlay = New System.Windows.Forms.Button()
        Me.ToolTipProcess = New System.Windows.Forms.ToolTip(Me.components)
        Me.MenuTools = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ItemResetInterface = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemFlushCache = New System.Windows.Forms.ToolStripMenuItem()
        Me.bgwFlushCache = New System.ComponentModel.BackgroundWorker()
        Me.MenuStatus = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ItemAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemChecked = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemNotChecked = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemMissing = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemNotProcessed = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStatusSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemGenreList = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuGenres = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuType = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ItemMovies = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemSeries = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuProcess = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ItemProcessChange = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemProcessReload = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemProcessReloadMedia = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuProcessSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.ItemProcessAllEpisodes = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTipSetup = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTipExport = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTipAdvanced = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTipAbout = New System.Windows.Forms.ToolTip(Me.components)
        Me.MenuAbout = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ItemDonate = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTipApply = New System.Windows.Forms.ToolTip(Me.components)
        Me.bgwResetInterface = New System.ComponentModel.BackgroundWorker()
        Me.SplitButtonTools = New wyDay.Controls.SplitButton()
        Me.SplitButtonStatus = New wyDay.Controls.SplitButton()
        Me.SplitButtonSetup = New wyDay.Controls.SplitButton()
        Me.SplitButtonExport = New wyDay.Controls.SplitButton()
        Me.SplitButtonType = New wyDay.Controls.SplitButton()
        Me.SplitButtonProcess = New wyDay.Controls.SplitButton()
        Me.SplitButtonAbout = New wyDay.Controls.SplitButton()
        Me.SplitButtonRefresh = New wyDay.Controls.SplitButton()
        Me.MenuSaga = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuEditSaga = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDeleteSaga = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSelection = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuDeleteSelection = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckBoxInvertFilter = New System.Windows.Forms.CheckBox()
        Me.ItemReloadMedia = New System.Windows.Forms.ToolStripMenuItem()
        Me.PanelSynopsis.SuspendLayout()
        CType(Me.PictureSynopsis, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuMedia.SuspendLayout()
        Me.MenuSagas.SuspendLayout()
        Me.MenuSelections.SuspendLayout()
        Me.FanartTab.SuspendLayout()
        Me.MenuAddImage.SuspendLayout()
        Me.PosterTab.SuspendLayout()
        Me.MovieTab.SuspendLayout()
        Me.TabControlEdit.SuspendLayout()
        Me.MediaTab.SuspendLayout()
        Me.GroupBoxTextStream.SuspendLayout()
        Me.GroupBoxAudioStream.SuspendLayout()
        Me.GroupBoxVideoStream.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.MenuCurrency.SuspendLayout()
        Me.GroupBoxRemote.SuspendLayout()
        Me.MenuTools.SuspendLayout()
        Me.MenuStatus.SuspendLayout()
        Me.MenuType.SuspendLayout()
        Me.MenuProcess.SuspendLayout()
        Me.MenuAbout.SuspendLayout()
        Me.MenuSaga.SuspendLayout()
        Me.MenuSelection.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageListMediaIcons
        '
        Me.ImageListMediaIcons.ImageStream = CType(resources.GetObject("ImageListMediaIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListMediaIcons.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListMediaIcons.Images.SetKeyName(0, "accept_green.png")
        Me.ImageListMediaIcons.Images.SetKeyName(1, "accept_blue.png")
        Me.ImageListMediaIcons.Images.SetKeyName(2, "question_orange.png")
        Me.ImageListMediaIcons.Images.SetKeyName(3, "stop_round.png")
        '
        'LeftStatusLabel
        '
        Me.LeftStatusLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.LeftStatusLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LeftStatusLabel.Name = "LeftStatusLabel"
        Me.LeftStatusLabel.Size = New System.Drawing.Size(456, 17)
        Me.LeftStatusLabel.Spring = True
        Me.LeftStatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripProgressBar
        '
        Me.ToolStripProgressBar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripProgressBar.Margin = New System.Windows.Forms.Padding(1, 3, 8, 3)
        Me.ToolStripProgressBar.MarqueeAnimationSpeed = 20
        Me.ToolStripProgressBar.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.ToolStripProgressBar.Name = "ToolStripProgressBar"
        Me.ToolStripProgressBar.Size = New System.Drawing.Size(100, 16)
        Me.ToolStripProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ToolStripProgressBar.Visible = False
        '
        'PanelSynopsis
        '
        Me.PanelSynopsis.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelSynopsis.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.PanelSynopsis.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelSynopsis.Controls.Add(Me.PictureSynopsis)
        Me.PanelSynopsis.Location = New System.Drawing.Point(270, 51)
        Me.PanelSynopsis.Name = "PanelSynopsis"
        Me.PanelSynopsis.Size = New System.Drawing.Size(649, 365)
        Me.PanelSynopsis.TabIndex = 0
        '
        'PictureSynopsis
        '
        Me.PictureSynopsis.BackColor = System.Drawing.Color.Transparent
        Me.PictureSynopsis.ErrorImage = Global.yaDIS.My.Resources.Resources.delete_image
        Me.PictureSynopsis.InitialImage = Global.yaDIS.My.Resources.Resources.download_image
        Me.PictureSynopsis.Location = New System.Drawing.Point(35, 12)
        Me.PictureSynopsis.Name = "PictureSynopsis"
        Me.PictureSynopsis.Size = New System.Drawing.Size(272, 127)
        Me.PictureSynopsis.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureSynopsis.TabIndex = 8
        Me.PictureSynopsis.TabStop = False
        '
        'LabelGenres
        '
        Me.LabelGenres.AutoSize = True
        Me.LabelGenres.Location = New System.Drawing.Point(1, 87)
        Me.LabelGenres.Name = "LabelGenres"
        Me.LabelGenres.Size = New System.Drawing.Size(51, 15)
        Me.LabelGenres.TabIndex = 0
        Me.LabelGenres.Text = "_Genres:"
        '
        'ListViewMedias
        '
        Me.ListViewMedias.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListViewMedias.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.ListViewMedias.ContextMenuStrip = Me.MenuMedia
        Me.ListViewMedias.FullRowSelect = True
        Me.ListViewMedias.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListViewMedias.HideSelection = False
        Me.ListViewMedias.LabelWrap = False
        Me.ListViewMedias.Location = New System.Drawing.Point(8, 51)
        Me.ListViewMedias.Name = "ListViewMedias"
        Me.ListViewMedias.ShowItemToolTips = True
        Me.ListViewMedias.Size = New System.Drawing.Size(254, 312)
        Me.ListViewMedias.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListViewMedias.StateImageList = Me.ImageListMediaIcons
        Me.ListViewMedias.TabIndex = 8
        Me.ListViewMedias.UseCompatibleStateImageBehavior = False
        Me.ListViewMedias.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Width = 224
        '
        'MenuMedia
        '
        Me.MenuMedia.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ItemDataFolder, Me.ItemMediaFolder, Me.ItemTMDB, Me.ItemTVDB, Me.MenuMediaSeparator1, Me.ItemManualEdit, Me.ItemChange, Me.ItemReload, Me.ItemReloadMedia, Me.ItemDelete, Me.MenuMediaSeparator2, Me.ItemSagas, Me.ItemSelections, Me.MenuMediaSeparator3, Me.ItemToggleCheckState})
        Me.MenuMedia.Name = "MenuMedia"
        Me.MenuMedia.Size = New System.Drawing.Size(282, 308)
        '
        'ItemDataFolder
        '
        Me.ItemDataFolder.Image = Global.yaDIS.My.Resources.Resources.folder
        Me.ItemDataFolder.Name = "ItemDataFolder"
        Me.ItemDataFolder.Size = New System.Drawing.Size(281, 22)
        Me.ItemDataFolder.Text = "_Ouvrir le dossier des données"
        '
        'ItemMediaFolder
        '
        Me.ItemMediaFolder.Image = Global.yaDIS.My.Resources.Resources.folder
        Me.ItemMediaFolder.Name = "ItemMediaFolder"
        Me.ItemMediaFolder.Size = New System.Drawing.Size(281, 22)
        Me.ItemMediaFolder.Text = "_Ouvrir le dossier du média"
        '
        'ItemTMDB
        '
        Me.ItemTMDB.Image = Global.yaDIS.My.Resources.Resources.info
        Me.ItemTMDB.Name = "ItemTMDB"
        Me.ItemTMDB.Size = New System.Drawing.Size(281, 22)
        Me.ItemTMDB.Text = "_Ouvrir la fiche du film sur TMDb"
        '
        'ItemTVDB
        '
        Me.ItemTVDB.Image = Global.yaDIS.My.Resources.Resources.info
        Me.ItemTVDB.Name = "ItemTVDB"
        Me.ItemTVDB.Size = New System.Drawing.Size(281, 22)
        Me.ItemTVDB.Text = "_Ouvrir la fiche de la série sur TVDB"
        '
        'MenuMediaSeparator1
        '
        Me.MenuMediaSeparator1.Name = "MenuMediaSeparator1"
        Me.MenuMediaSeparator1.Size = New System.Drawing.Size(278, 6)
        '
        'ItemManualEdit
        '
        Me.ItemManualEdit.Image = Global.yaDIS.My.Resources.Resources.edit
        Me.ItemManualEdit.Name = "ItemManualEdit"
        Me.ItemManualEdit.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.M), System.Windows.Forms.Keys)
        Me.ItemManualEdit.Size = New System.Drawing.Size(281, 22)
        Me.ItemManualEdit.Text = "_Création manuelle"
        '
        'ItemChange
        '
        Me.ItemChange.Image = CType(resources.GetObject("ItemChange.Image"), System.Drawing.Image)
        Me.ItemChange.Name = "ItemChange"
        Me.ItemChange.Size = New System.Drawing.Size(281, 22)
        Me.ItemChange.Text = "_Changer"
        '
        'ItemReload
        '
        Me.ItemReload.Image = Global.yaDIS.My.Resources.Resources.download_database
        Me.ItemReload.Name = "ItemReload"
        Me.ItemReload.Size = New System.Drawing.Size(281, 22)
        Me.ItemReload.Text = "_Mettre à jour les informations"
        '
        'ItemDelete
        '
        Me.ItemDelete.Image = Global.yaDIS.My.Resources.Resources.delete
        Me.ItemDelete.Name = "ItemDelete"
        Me.ItemDelete.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.ItemDelete.Size = New System.Drawing.Size(281, 22)
        Me.ItemDelete.Text = "_Supprimer"
        '
        'MenuMediaSeparator2
        '
        Me.MenuMediaSeparator2.Name = "MenuMediaSeparator2"
        Me.MenuMediaSeparator2.Size = New System.Drawing.Size(278, 6)
        '
        'ItemSagas
        '
        Me.ItemSagas.DropDown = Me.MenuSagas
        Me.ItemSagas.Name = "ItemSagas"
        Me.ItemSagas.Size = New System.Drawing.Size(281, 22)
        Me.ItemSagas.Text = "_Sagas"
        '
        'MenuSagas
        '
        Me.MenuSagas.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TextBoxNewSaga, Me.ItemAllSagas, Me.MenuSagasSeparator})
        Me.MenuSagas.Name = "MenuSagas"
        Me.MenuSagas.OwnerItem = Me.ItemSagaList
        Me.MenuSagas.ShowCheckMargin = True
        Me.MenuSagas.ShowImageMargin = False
        Me.MenuSagas.Size = New System.Drawing.Size(189, 57)
        '
        'TextBoxNewSaga
        '
        Me.TextBoxNewSaga.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxNewSaga.Name = "TextBoxNewSaga"
        Me.TextBoxNewSaga.Size = New System.Drawing.Size(128, 23)
        Me.TextBoxNewSaga.ToolTipText = "_Nouvelle saga"
        '
        'ItemAllSagas
        '
        Me.ItemAllSagas.Name = "ItemAllSagas"
        Me.ItemAllSagas.Size = New System.Drawing.Size(188, 22)
        Me.ItemAllSagas.Text = "_Toutes"
        '
        'MenuSagasSeparator
        '
        Me.MenuSagasSeparator.Name = "MenuSagasSeparator"
        Me.MenuSagasSeparator.Size = New System.Drawing.Size(185, 6)
        '
        'ItemSelections
        '
        Me.ItemSelections.DropDown = Me.MenuSelections
        Me.ItemSelections.Name = "ItemSelections"
        Me.ItemSelections.Size = New System.Drawing.Size(281, 22)
        Me.ItemSelections.Text = "_Sélections"
        '
        'MenuSelections
        '
        Me.MenuSelections.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TextBoxNewSelection, Me.ItemAllSelections, Me.MenuSelectionsSeparator})
        Me.MenuSelections.Name = "MenuSelection"
        Me.MenuSelections.OwnerItem = Me.ItemSelectionList
        Me.MenuSelections.ShowImageMargin = False
        Me.MenuSelections.Size = New System.Drawing.Size(164, 57)
        '
        'TextBoxNewSelection
        '
        Me.TextBoxNewSelection.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxNewSelection.Name = "TextBoxNewSelection"
        Me.TextBoxNewSelection.Size = New System.Drawing.Size(128, 23)
        Me.TextBoxNewSelection.ToolTipText = "_Nouvelle sélection"
        '
        'ItemAllSelections
        '
        Me.ItemAllSelections.Name = "ItemAllSelections"
        Me.ItemAllSelections.Size = New System.Drawing.Size(163, 22)
        Me.ItemAllSelections.Text = "_Toutes"
        '
        'MenuSelectionsSeparator
        '
        Me.MenuSelectionsSeparator.Name = "MenuSelectionsSeparator"
        Me.MenuSelectionsSeparator.Size = New System.Drawing.Size(160, 6)
        '
        'MenuMediaSeparator3
        '
        Me.MenuMediaSeparator3.Name = "MenuMediaSeparator3"
        Me.MenuMediaSeparator3.Size = New System.Drawing.Size(278, 6)
        '
        'ItemToggleCheckState
        '
        Me.ItemToggleCheckState.Image = Global.yaDIS.My.Resources.Resources.accept
        Me.ItemToggleCheckState.Name = "ItemToggleCheckState"
        Me.ItemToggleCheckState.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        Me.ItemToggleCheckState.Size = New System.Drawing.Size(281, 22)
        Me.ItemToggleCheckState.Text = "_Basculer l'état de vérification"
        '
        'ItemSagaList
        '
        Me.ItemSagaList.DropDown = Me.MenuSagas
        Me.ItemSagaList.Name = "ItemSagaList"
        Me.ItemSagaList.Size = New System.Drawing.Size(183, 22)
        Me.ItemSagaList.Text = "_Sagas"
        '
        'ItemSelectionList
        '
        Me.ItemSelectionList.DropDown = Me.MenuSelections
        Me.ItemSelectionList.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ItemSelectionList.Name = "ItemSelectionList"
        Me.ItemSelectionList.Size = New System.Drawing.Size(183, 22)
        Me.ItemSelectionList.Text = "_Sélections"
        '
        'FanartTab
        '
        Me.FanartTab.Controls.Add(Me.PanelFanarts)
        Me.FanartTab.Location = New System.Drawing.Point(4, 22)
        Me.FanartTab.Name = "FanartTab"
        Me.FanartTab.Padding = New System.Windows.Forms.Padding(3)
        Me.FanartTab.Size = New System.Drawing.Size(905, 216)
        Me.FanartTab.TabIndex = 4
        Me.FanartTab.Text = "_Fanart"
        Me.FanartTab.UseVisualStyleBackColor = True
        '
        'PanelFanarts
        '
        Me.PanelFanarts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelFanarts.AutoScroll = True
        Me.PanelFanarts.BackColor = System.Drawing.Color.Transparent
        Me.PanelFanarts.ContextMenuStrip = Me.MenuAddImage
        Me.PanelFanarts.Location = New System.Drawing.Point(6, 2)
        Me.PanelFanarts.Name = "PanelFanarts"
        Me.PanelFanarts.Size = New System.Drawing.Size(890, 208)
        Me.PanelFanarts.TabIndex = 18
        '
        'MenuAddImage
        '
        Me.MenuAddImage.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MenuAddImage.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ItemAddImage, Me.ItemSearchGoogle})
        Me.MenuAddImage.Name = "MenuImage"
        Me.MenuAddImage.Size = New System.Drawing.Size(258, 48)
        '
        'ItemAddImage
        '
        Me.ItemAddImage.Image = Global.yaDIS.My.Resources.Resources.add_image
        Me.ItemAddImage.Name = "ItemAddImage"
        Me.ItemAddImage.Size = New System.Drawing.Size(257, 22)
        Me.ItemAddImage.Text = "_Ajouter une image"
        '
        'ItemSearchGoogle
        '
        Me.ItemSearchGoogle.Image = Global.yaDIS.My.Resources.Resources.search_image
        Me.ItemSearchGoogle.Name = "ItemSearchGoogle"
        Me.ItemSearchGoogle.Size = New System.Drawing.Size(257, 22)
        Me.ItemSearchGoogle.Text = "_Rechercher une image sur Google"
        '
        'PosterTab
        '
        Me.PosterTab.Controls.Add(Me.PanelCovers)
        Me.PosterTab.Location = New System.Drawing.Point(4, 22)
        Me.PosterTab.Name = "PosterTab"
        Me.PosterTab.Padding = New System.Windows.Forms.Padding(3)
        Me.PosterTab.Size = New System.Drawing.Size(905, 216)
        Me.PosterTab.TabIndex = 3
        Me.PosterTab.Text = "_Jaquette"
        Me.PosterTab.UseVisualStyleBackColor = True
        '
        'PanelCovers
        '
        Me.PanelCovers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelCovers.AutoScroll = True
        Me.PanelCovers.BackColor = System.Drawing.Color.Transparent
        Me.PanelCovers.ContextMenuStrip = Me.MenuAddImage
        Me.PanelCovers.Location = New System.Drawing.Point(6, 2)
        Me.PanelCovers.Name = "PanelCovers"
        Me.PanelCovers.Size = New System.Drawing.Size(890, 208)
        Me.PanelCovers.TabIndex = 17
        '
        'MovieTab
        '
        Me.MovieTab.Controls.Add(Me.LabelSortTitle)
        Me.MovieTab.Controls.Add(Me.TextBoxSortTitle)
        Me.MovieTab.Controls.Add(Me.ButtonGenres)
        Me.MovieTab.Controls.Add(Me.TextBoxCast)
        Me.MovieTab.Controls.Add(Me.LabelCast)
        Me.MovieTab.Controls.Add(Me.TextBoxTagLine)
        Me.MovieTab.Controls.Add(Me.TextBoxCertification)
        Me.MovieTab.Controls.Add(Me.LabelCertification)
        Me.MovieTab.Controls.Add(Me.TextBoxCountries)
        Me.MovieTab.Controls.Add(Me.LabelCountry)
        Me.MovieTab.Controls.Add(Me.TextBoxDirector)
        Me.MovieTab.Controls.Add(Me.LabelDirector)
        Me.MovieTab.Controls.Add(Me.LabelTagLine)
        Me.MovieTab.Controls.Add(Me.TextBoxStudio)
        Me.MovieTab.Controls.Add(Me.LabelStudio)
        Me.MovieTab.Controls.Add(Me.TextBoxGenres)
        Me.MovieTab.Controls.Add(Me.LabelGenres)
        Me.MovieTab.Controls.Add(Me.LabelSynopsis)
        Me.MovieTab.Controls.Add(Me.TextBoxSynopsis)
        Me.MovieTab.Controls.Add(Me.TextBoxTitle)
        Me.MovieTab.Controls.Add(Me.TextBoxOriginalTitle)
        Me.MovieTab.Controls.Add(Me.TextBoxYear)
        Me.MovieTab.Controls.Add(Me.TextBoxRating)
        Me.MovieTab.Controls.Add(Me.TextBoxDuration)
        Me.MovieTab.Controls.Add(Me.LabelRating)
        Me.MovieTab.Controls.Add(Me.LabelDuration)
        Me.MovieTab.Controls.Add(Me.LabelYear)
        Me.MovieTab.Controls.Add(Me.LabelOriginalTitle)
        Me.MovieTab.Controls.Add(Me.LabelTitle)
        Me.MovieTab.Location = New System.Drawing.Point(4, 24)
        Me.MovieTab.Name = "MovieTab"
        Me.MovieTab.Padding = New System.Windows.Forms.Padding(3)
        Me.MovieTab.Size = New System.Drawing.Size(905, 214)
        Me.MovieTab.TabIndex = 0
        Me.MovieTab.Text = "_Film"
        Me.MovieTab.UseVisualStyleBackColor = True
        '
        'LabelSortTitle
        '
        Me.LabelSortTitle.AutoSize = True
        Me.LabelSortTitle.Location = New System.Drawing.Point(1, 45)
        Me.LabelSortTitle.Name = "LabelSortTitle"
        Me.LabelSortTitle.Size = New System.Drawing.Size(69, 15)
        Me.LabelSortTitle.TabIndex = 39
        Me.LabelSortTitle.Text = "_Titre de tri:"
        '
        'TextBoxSortTitle
        '
        Me.TextBoxSortTitle.Location = New System.Drawing.Point(4, 61)
        Me.TextBoxSortTitle.Name = "TextBoxSortTitle"
        Me.TextBoxSortTitle.Size = New System.Drawing.Size(200, 23)
        Me.TextBoxSortTitle.TabIndex = 7
        '
        'ButtonGenres
        '
        Me.ButtonGenres.Image = Global.yaDIS.My.Resources.Resources.accept_database
        Me.ButtonGenres.Location = New System.Drawing.Point(387, 103)
        Me.ButtonGenres.Name = "ButtonGenres"
        Me.ButtonGenres.Size = New System.Drawing.Size(23, 23)
        Me.ButtonGenres.TabIndex = 37
        Me.ButtonGenres.TabStop = False
        Me.ButtonGenres.UseVisualStyleBackColor = True
        '
        'TextBoxCast
        '
        Me.TextBoxCast.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxCast.Location = New System.Drawing.Point(416, 61)
        Me.TextBoxCast.Name = "TextBoxCast"
        Me.TextBoxCast.Size = New System.Drawing.Size(483, 23)
        Me.TextBoxCast.TabIndex = 9
        '
        'LabelCast
        '
        Me.LabelCast.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelCast.AutoSize = True
        Me.LabelCast.Location = New System.Drawing.Point(413, 45)
        Me.LabelCast.Name = "LabelCast"
        Me.LabelCast.Size = New System.Drawing.Size(55, 15)
        Me.LabelCast.TabIndex = 0
        Me.LabelCast.Text = "_Acteurs:"
        '
        'TextBoxTagLine
        '
        Me.TextBoxTagLine.Location = New System.Drawing.Point(4, 187)
        Me.TextBoxTagLine.Name = "TextBoxTagLine"
        Me.TextBoxTagLine.Size = New System.Drawing.Size(406, 23)
        Me.TextBoxTagLine.TabIndex = 12
        '
        'TextBoxCertification
        '
        Me.TextBoxCertification.Location = New System.Drawing.Point(698, 19)
        Me.TextBoxCertification.Name = "TextBoxCertification"
        Me.TextBoxCertification.Size = New System.Drawing.Size(90, 23)
        Me.TextBoxCertification.TabIndex = 6
        '
        'LabelCertification
        '
        Me.LabelCertification.AutoSize = True
        Me.LabelCertification.Location = New System.Drawing.Point(695, 3)
        Me.LabelCertification.Name = "LabelCertification"
        Me.LabelCertification.Size = New System.Drawing.Size(85, 15)
        Me.LabelCertification.TabIndex = 16
        Me.LabelCertification.Text = "_Classification:"
        '
        'TextBoxCountries
        '
        Me.TextBoxCountries.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TextBoxCountries.Location = New System.Drawing.Point(602, 19)
        Me.TextBoxCountries.Name = "TextBoxCountries"
        Me.TextBoxCountries.Size = New System.Drawing.Size(90, 23)
        Me.TextBoxCountries.TabIndex = 5
        '
        'LabelCountry
        '
        Me.LabelCountry.AutoSize = True
        Me.LabelCountry.Location = New System.Drawing.Point(599, 3)
        Me.LabelCountry.Name = "LabelCountry"
        Me.LabelCountry.Size = New System.Drawing.Size(39, 15)
        Me.LabelCountry.TabIndex = 15
        Me.LabelCountry.Text = "_Pays:"
        '
        'TextBoxDirector
        '
        Me.TextBoxDirector.Location = New System.Drawing.Point(210, 61)
        Me.TextBoxDirector.Name = "TextBoxDirector"
        Me.TextBoxDirector.Size = New System.Drawing.Size(200, 23)
        Me.TextBoxDirector.TabIndex = 8
        '
        'LabelDirector
        '
        Me.LabelDirector.AutoSize = True
        Me.LabelDirector.Location = New System.Drawing.Point(207, 45)
        Me.LabelDirector.Name = "LabelDirector"
        Me.LabelDirector.Size = New System.Drawing.Size(77, 15)
        Me.LabelDirector.TabIndex = 0
        Me.LabelDirector.Text = "_Réalisateurs:"
        '
        'LabelTagLine
        '
        Me.LabelTagLine.AutoSize = True
        Me.LabelTagLine.Location = New System.Drawing.Point(1, 171)
        Me.LabelTagLine.Name = "LabelTagLine"
        Me.LabelTagLine.Size = New System.Drawing.Size(65, 15)
        Me.LabelTagLine.TabIndex = 36
        Me.LabelTagLine.Text = "_Accroche:"
        '
        'TextBoxStudio
        '
        Me.TextBoxStudio.Location = New System.Drawing.Point(4, 145)
        Me.TextBoxStudio.Name = "TextBoxStudio"
        Me.TextBoxStudio.Size = New System.Drawing.Size(406, 23)
        Me.TextBoxStudio.TabIndex = 11
        '
        'LabelStudio
        '
        Me.LabelStudio.AutoSize = True
        Me.LabelStudio.Location = New System.Drawing.Point(1, 129)
        Me.LabelStudio.Name = "LabelStudio"
        Me.LabelStudio.Size = New System.Drawing.Size(54, 15)
        Me.LabelStudio.TabIndex = 34
        Me.LabelStudio.Text = "_Studios:"
        '
        'TextBoxGenres
        '
        Me.TextBoxGenres.Location = New System.Drawing.Point(4, 103)
        Me.TextBoxGenres.Name = "TextBoxGenres"
        Me.TextBoxGenres.Size = New System.Drawing.Size(377, 23)
        Me.TextBoxGenres.TabIndex = 10
        '
        'LabelSynopsis
        '
        Me.LabelSynopsis.AutoSize = True
        Me.LabelSynopsis.Location = New System.Drawing.Point(413, 87)
        Me.LabelSynopsis.Name = "LabelSynopsis"
        Me.LabelSynopsis.Size = New System.Drawing.Size(61, 15)
        Me.LabelSynopsis.TabIndex = 30
        Me.LabelSynopsis.Text = "_Synopsis:"
        '
        'TextBoxSynopsis
        '
        Me.TextBoxSynopsis.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSynopsis.Location = New System.Drawing.Point(416, 103)
        Me.TextBoxSynopsis.Multiline = True
        Me.TextBoxSynopsis.Name = "TextBoxSynopsis"
        Me.TextBoxSynopsis.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxSynopsis.Size = New System.Drawing.Size(483, 107)
        Me.TextBoxSynopsis.TabIndex = 13
        '
        'TextBoxTitle
        '
        Me.TextBoxTitle.Location = New System.Drawing.Point(4, 19)
        Me.TextBoxTitle.Name = "TextBoxTitle"
        Me.TextBoxTitle.Size = New System.Drawing.Size(200, 23)
        Me.TextBoxTitle.TabIndex = 0
        '
        'TextBoxOriginalTitle
        '
        Me.TextBoxOriginalTitle.Location = New System.Drawing.Point(210, 19)
        Me.TextBoxOriginalTitle.Name = "TextBoxOriginalTitle"
        Me.TextBoxOriginalTitle.Size = New System.Drawing.Size(200, 23)
        Me.TextBoxOriginalTitle.TabIndex = 1
        '
        'TextBoxYear
        '
        Me.TextBoxYear.Location = New System.Drawing.Point(416, 19)
        Me.TextBoxYear.MaxLength = 4
        Me.TextBoxYear.Name = "TextBoxYear"
        Me.TextBoxYear.Size = New System.Drawing.Size(56, 23)
        Me.TextBoxYear.TabIndex = 2
        '
        'TextBoxRating
        '
        Me.TextBoxRating.Location = New System.Drawing.Point(540, 19)
        Me.TextBoxRating.MaxLength = 3
        Me.TextBoxRating.Name = "TextBoxRating"
        Me.TextBoxRating.Size = New System.Drawing.Size(56, 23)
        Me.TextBoxRating.TabIndex = 4
        '
        'TextBoxDuration
        '
        Me.TextBoxDuration.Location = New System.Drawing.Point(478, 19)
        Me.TextBoxDuration.MaxLength = 3
        Me.TextBoxDuration.Name = "TextBoxDuration"
        Me.TextBoxDuration.Size = New System.Drawing.Size(56, 23)
        Me.TextBoxDuration.TabIndex = 3
        '
        'LabelRating
        '
        Me.LabelRating.AutoSize = True
        Me.LabelRating.Location = New System.Drawing.Point(537, 3)
        Me.LabelRating.Name = "LabelRating"
        Me.LabelRating.Size = New System.Drawing.Size(41, 15)
        Me.LabelRating.TabIndex = 0
        Me.LabelRating.Text = "_Note:"
        '
        'LabelDuration
        '
        Me.LabelDuration.AutoSize = True
        Me.LabelDuration.Location = New System.Drawing.Point(475, 3)
        Me.LabelDuration.Name = "LabelDuration"
        Me.LabelDuration.Size = New System.Drawing.Size(46, 15)
        Me.LabelDuration.TabIndex = 0
        Me.LabelDuration.Text = "_Durée:"
        '
        'LabelYear
        '
        Me.LabelYear.AutoSize = True
        Me.LabelYear.Location = New System.Drawing.Point(413, 3)
        Me.LabelYear.Name = "LabelYear"
        Me.LabelYear.Size = New System.Drawing.Size(49, 15)
        Me.LabelYear.TabIndex = 0
        Me.LabelYear.Text = "_Année:"
        '
        'LabelOriginalTitle
        '
        Me.LabelOriginalTitle.AutoSize = True
        Me.LabelOriginalTitle.Location = New System.Drawing.Point(207, 3)
        Me.LabelOriginalTitle.Name = "LabelOriginalTitle"
        Me.LabelOriginalTitle.Size = New System.Drawing.Size(82, 15)
        Me.LabelOriginalTitle.TabIndex = 0
        Me.LabelOriginalTitle.Text = "_Titre original:"
        '
        'LabelTitle
        '
        Me.LabelTitle.AutoSize = True
        Me.LabelTitle.Location = New System.Drawing.Point(1, 3)
        Me.LabelTitle.Name = "LabelTitle"
        Me.LabelTitle.Size = New System.Drawing.Size(39, 15)
        Me.LabelTitle.TabIndex = 0
        Me.LabelTitle.Text = "_Titre:"
        '
        'TabControlEdit
        '
        Me.TabControlEdit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControlEdit.Controls.Add(Me.MovieTab)
        Me.TabControlEdit.Controls.Add(Me.MediaTab)
        Me.TabControlEdit.Controls.Add(Me.PosterTab)
        Me.TabControlEdit.Controls.Add(Me.FanartTab)
        Me.TabControlEdit.Enabled = False
        Me.TabControlEdit.HotTrack = True
        Me.TabControlEdit.Location = New System.Drawing.Point(8, 422)
        Me.TabControlEdit.Name = "TabControlEdit"
        Me.TabControlEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TabControlEdit.SelectedIndex = 0
        Me.TabControlEdit.Size = New System.Drawing.Size(913, 242)
        Me.TabControlEdit.TabIndex = 10
        '
        'MediaTab
        '
        Me.MediaTab.Controls.Add(Me.LabelCase)
        Me.MediaTab.Controls.Add(Me.ComboBoxCase)
        Me.MediaTab.Controls.Add(Me.GroupBoxTextStream)
        Me.MediaTab.Controls.Add(Me.GroupBoxAudioStream)
        Me.MediaTab.Controls.Add(Me.GroupBoxVideoStream)
        Me.MediaTab.Location = New System.Drawing.Point(4, 22)
        Me.MediaTab.Name = "MediaTab"
        Me.MediaTab.Padding = New System.Windows.Forms.Padding(3)
        Me.MediaTab.Size = New System.Drawing.Size(905, 216)
        Me.MediaTab.TabIndex = 5
        Me.MediaTab.Text = "_Média"
        Me.MediaTab.UseVisualStyleBackColor = True
        '
        'LabelCase
        '
        Me.LabelCase.AutoSize = True
        Me.LabelCase.Location = New System.Drawing.Point(480, 13)
        Me.LabelCase.Name = "LabelCase"
        Me.LabelCase.Size = New System.Drawing.Size(49, 15)
        Me.LabelCase.TabIndex = 16
        Me.LabelCase.Text = "_Boîtier:"
        '
        'ComboBoxCase
        '
        Me.ComboBoxCase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxCase.FormattingEnabled = True
        Me.ComboBoxCase.Items.AddRange(New Object() {"Blu-ray", "Blu-ray 3D", "DivX", "DVD", "HD-DVD", "HDTV", "Matroska"})
        Me.ComboBoxCase.Location = New System.Drawing.Point(483, 29)
        Me.ComboBoxCase.Name = "ComboBoxCase"
        Me.ComboBoxCase.Size = New System.Drawing.Size(100, 23)
        Me.ComboBoxCase.TabIndex = 3
        '
        'GroupBoxTextStream
        '
        Me.GroupBoxTextStream.Controls.Add(Me.TextBoxTextLanguage)
        Me.GroupBoxTextStream.Controls.Add(Me.LabelTextLanguage)
        Me.GroupBoxTextStream.Location = New System.Drawing.Point(243, 143)
        Me.GroupBoxTextStream.Name = "GroupBoxTextStream"
        Me.GroupBoxTextStream.Size = New System.Drawing.Size(226, 64)
        Me.GroupBoxTextStream.TabIndex = 2
        Me.GroupBoxTextStream.TabStop = False
        Me.GroupBoxTextStream.Text = "_Sous-titres"
        '
        'TextBoxTextLanguage
        '
        Me.TextBoxTextLanguage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxTextLanguage.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TextBoxTextLanguage.Location = New System.Drawing.Point(110, 26)
        Me.TextBoxTextLanguage.MaxLength = 0
        Me.TextBoxTextLanguage.Name = "TextBoxTextLanguage"
        Me.TextBoxTextLanguage.Size = New System.Drawing.Size(100, 23)
        Me.TextBoxTextLanguage.TabIndex = 0
        '
        'LabelTextLanguage
        '
        Me.LabelTextLanguage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTextLanguage.Location = New System.Drawing.Point(0, 25)
        Me.LabelTextLanguage.Name = "LabelTextLanguage"
        Me.LabelTextLanguage.Size = New System.Drawing.Size(104, 23)
        Me.LabelTextLanguage.TabIndex = 0
        Me.LabelTextLanguage.Text = "_Langues:"
        Me.LabelTextLanguage.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBoxAudioStream
        '
        Me.GroupBoxAudioStream.Controls.Add(Me.ComboBoxChannels)
        Me.GroupBoxAudioStream.Controls.Add(Me.ComboBoxAudioCodec)
        Me.GroupBoxAudioStream.Controls.Add(Me.LabelAudioCodec)
        Me.GroupBoxAudioStream.Controls.Add(Me.LabelChannels)
        Me.GroupBoxAudioStream.Controls.Add(Me.TextBoxAudioLanguage)
        Me.GroupBoxAudioStream.Controls.Add(Me.LabelAudioLanguage)
        Me.GroupBoxAudioStream.Location = New System.Drawing.Point(243, 7)
        Me.GroupBoxAudioStream.Name = "GroupBoxAudioStream"
        Me.GroupBoxAudioStream.Size = New System.Drawing.Size(226, 131)
        Me.GroupBoxAudioStream.TabIndex = 1
        Me.GroupBoxAudioStream.TabStop = False
        Me.GroupBoxAudioStream.Text = "_Audio"
        '
        'ComboBoxChannels
        '
        Me.ComboBoxChannels.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxChannels.Items.AddRange(New Object() {"1.0", "2.0", "2.1", "5.0", "5.1", "6.1", "7.1"})
        Me.ComboBoxChannels.Location = New System.Drawing.Point(110, 57)
        Me.ComboBoxChannels.MaxLength = 3
        Me.ComboBoxChannels.Name = "ComboBoxChannels"
        Me.ComboBoxChannels.Size = New System.Drawing.Size(56, 23)
        Me.ComboBoxChannels.TabIndex = 1
        '
        'ComboBoxAudioCodec
        '
        Me.ComboBoxAudioCodec.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxAudioCodec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxAudioCodec.FormattingEnabled = True
        Me.ComboBoxAudioCodec.Items.AddRange(New Object() {"AAC", "AC3", "AC3+", "DTS", "DTS-HD", "DTS-HD HRA", "DTS-HD MA", "FLAC", "MP3", "PCM", "TrueHD", "Vorbis", "WMA"})
        Me.ComboBoxAudioCodec.Location = New System.Drawing.Point(110, 22)
        Me.ComboBoxAudioCodec.Name = "ComboBoxAudioCodec"
        Me.ComboBoxAudioCodec.Size = New System.Drawing.Size(100, 23)
        Me.ComboBoxAudioCodec.TabIndex = 0
        '
        'LabelAudioCodec
        '
        Me.LabelAudioCodec.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelAudioCodec.Location = New System.Drawing.Point(0, 22)
        Me.LabelAudioCodec.Name = "LabelAudioCodec"
        Me.LabelAudioCodec.Size = New System.Drawing.Size(104, 23)
        Me.LabelAudioCodec.TabIndex = 0
        Me.LabelAudioCodec.Text = "_Codec:"
        Me.LabelAudioCodec.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelChannels
        '
        Me.LabelChannels.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelChannels.Location = New System.Drawing.Point(0, 56)
        Me.LabelChannels.Name = "LabelChannels"
        Me.LabelChannels.Size = New System.Drawing.Size(104, 23)
        Me.LabelChannels.TabIndex = 3
        Me.LabelChannels.Text = "_Canaux:"
        Me.LabelChannels.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBoxAudioLanguage
        '
        Me.TextBoxAudioLanguage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxAudioLanguage.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TextBoxAudioLanguage.Location = New System.Drawing.Point(110, 93)
        Me.TextBoxAudioLanguage.MaxLength = 0
        Me.TextBoxAudioLanguage.Name = "TextBoxAudioLanguage"
        Me.TextBoxAudioLanguage.Size = New System.Drawing.Size(100, 23)
        Me.TextBoxAudioLanguage.TabIndex = 2
        '
        'LabelAudioLanguage
        '
        Me.LabelAudioLanguage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelAudioLanguage.Location = New System.Drawing.Point(0, 92)
        Me.LabelAudioLanguage.Name = "LabelAudioLanguage"
        Me.LabelAudioLanguage.Size = New System.Drawing.Size(104, 23)
        Me.LabelAudioLanguage.TabIndex = 5
        Me.LabelAudioLanguage.Text = "_Langues:"
        Me.LabelAudioLanguage.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBoxVideoStream
        '
        Me.GroupBoxVideoStream.Controls.Add(Me.ComboBoxVideoCodec)
        Me.GroupBoxVideoStream.Controls.Add(Me.ComboBoxResolution)
        Me.GroupBoxVideoStream.Controls.Add(Me.ComboBoxFormat)
        Me.GroupBoxVideoStream.Controls.Add(Me.LabelFormat)
        Me.GroupBoxVideoStream.Controls.Add(Me.ComboBoxAspect)
        Me.GroupBoxVideoStream.Controls.Add(Me.LabelVideoCodec)
        Me.GroupBoxVideoStream.Controls.Add(Me.LabelAspect)
        Me.GroupBoxVideoStream.Controls.Add(Me.ComboBoxFrameRate)
        Me.GroupBoxVideoStream.Controls.Add(Me.LabelFrameRate)
        Me.GroupBoxVideoStream.Controls.Add(Me.LabelResolution)
        Me.GroupBoxVideoStream.Location = New System.Drawing.Point(6, 7)
        Me.GroupBoxVideoStream.Name = "GroupBoxVideoStream"
        Me.GroupBoxVideoStream.Size = New System.Drawing.Size(226, 200)
        Me.GroupBoxVideoStream.TabIndex = 0
        Me.GroupBoxVideoStream.TabStop = False
        Me.GroupBoxVideoStream.Text = "_Vidéo"
        '
        'ComboBoxVideoCodec
        '
        Me.ComboBoxVideoCodec.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxVideoCodec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxVideoCodec.FormattingEnabled = True
        Me.ComboBoxVideoCodec.Items.AddRange(New Object() {"3IVX", "AVC", "DivX", "H.264", "MPEG-1", "MPEG-2", "MPEG-4", "Ogg", "QuickTime", "RealVideo", "VC-1", "WMV", "XviD"})
        Me.ComboBoxVideoCodec.Location = New System.Drawing.Point(110, 22)
        Me.ComboBoxVideoCodec.Name = "ComboBoxVideoCodec"
        Me.ComboBoxVideoCodec.Size = New System.Drawing.Size(100, 23)
        Me.ComboBoxVideoCodec.TabIndex = 0
        '
        'ComboBoxResolution
        '
        Me.ComboBoxResolution.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxResolution.Items.AddRange(New Object() {"480i", "480p", "576i", "576p", "720p", "1080i", "1080p"})
        Me.ComboBoxResolution.Location = New System.Drawing.Point(110, 58)
        Me.ComboBoxResolution.Name = "ComboBoxResolution"
        Me.ComboBoxResolution.Size = New System.Drawing.Size(56, 23)
        Me.ComboBoxResolution.TabIndex = 1
        '
        'ComboBoxFormat
        '
        Me.ComboBoxFormat.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxFormat.FormattingEnabled = True
        Me.ComboBoxFormat.Items.AddRange(New Object() {"AVI", "Blu-ray", "BDAV", "DVD", "Matroska", "MP4", "MPEG-PS", "MPEG-TS", "Ogg", "QuickTime", "Windows Media"})
        Me.ComboBoxFormat.Location = New System.Drawing.Point(110, 165)
        Me.ComboBoxFormat.Name = "ComboBoxFormat"
        Me.ComboBoxFormat.Size = New System.Drawing.Size(100, 23)
        Me.ComboBoxFormat.TabIndex = 4
        '
        'LabelFormat
        '
        Me.LabelFormat.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelFormat.Location = New System.Drawing.Point(0, 165)
        Me.LabelFormat.Name = "LabelFormat"
        Me.LabelFormat.Size = New System.Drawing.Size(104, 23)
        Me.LabelFormat.TabIndex = 14
        Me.LabelFormat.Text = "_Format:"
        Me.LabelFormat.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ComboBoxAspect
        '
        Me.ComboBoxAspect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxAspect.Items.AddRange(New Object() {"4:3", "16:9", "1.25:1", "1.33:1", "1.66:1", "1.78:1", "1.85:1", "2.20:1", "2.35:1", "2.39:1", "2.40:1", "2.55:1", "2.76:1"})
        Me.ComboBoxAspect.Location = New System.Drawing.Point(110, 130)
        Me.ComboBoxAspect.Name = "ComboBoxAspect"
        Me.ComboBoxAspect.Size = New System.Drawing.Size(56, 23)
        Me.ComboBoxAspect.TabIndex = 3
        '
        'LabelVideoCodec
        '
        Me.LabelVideoCodec.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelVideoCodec.Location = New System.Drawing.Point(0, 22)
        Me.LabelVideoCodec.Name = "LabelVideoCodec"
        Me.LabelVideoCodec.Size = New System.Drawing.Size(104, 23)
        Me.LabelVideoCodec.TabIndex = 0
        Me.LabelVideoCodec.Text = "_Codec:"
        Me.LabelVideoCodec.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelAspect
        '
        Me.LabelAspect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelAspect.Location = New System.Drawing.Point(0, 129)
        Me.LabelAspect.Name = "LabelAspect"
        Me.LabelAspect.Size = New System.Drawing.Size(104, 23)
        Me.LabelAspect.TabIndex = 8
        Me.LabelAspect.Text = "_Aspect:"
        Me.LabelAspect.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ComboBoxFrameRate
        '
        Me.ComboBoxFrameRate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxFrameRate.Items.AddRange(New Object() {"23.976", "24", "25", "29.97", "30", "50", "59.94", "60"})
        Me.ComboBoxFrameRate.Location = New System.Drawing.Point(110, 94)
        Me.ComboBoxFrameRate.Name = "ComboBoxFrameRate"
        Me.ComboBoxFrameRate.Size = New System.Drawing.Size(56, 23)
        Me.ComboBoxFrameRate.TabIndex = 2
        '
        'LabelFrameRate
        '
        Me.LabelFrameRate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelFrameRate.Location = New System.Drawing.Point(0, 93)
        Me.LabelFrameRate.Name = "LabelFrameRate"
        Me.LabelFrameRate.Size = New System.Drawing.Size(104, 23)
        Me.LabelFrameRate.TabIndex = 6
        Me.LabelFrameRate.Text = "_Images/s:"
        Me.LabelFrameRate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelResolution
        '
        Me.LabelResolution.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelResolution.Location = New System.Drawing.Point(0, 57)
        Me.LabelResolution.Name = "LabelResolution"
        Me.LabelResolution.Size = New System.Drawing.Size(104, 23)
        Me.LabelResolution.TabIndex = 5
        Me.LabelResolution.Text = "_Résolution:"
        Me.LabelResolution.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LeftStatusLabel, Me.RightStatusLabel, Me.ToolStripProgressBar})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 671)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.StatusStrip.Size = New System.Drawing.Size(927, 22)
        Me.StatusStrip.TabIndex = 0
        Me.StatusStrip.Text = "StatusStrip"
        '
        'RightStatusLabel
        '
        Me.RightStatusLabel.Name = "RightStatusLabel"
        Me.RightStatusLabel.Size = New System.Drawing.Size(456, 17)
        Me.RightStatusLabel.Spring = True
        Me.RightStatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OpenImageDialog
        '
        Me.OpenImageDialog.Filter = "Images JPEG|*.jpg;*.jpeg"
        Me.OpenImageDialog.Title = "Choisir une image locale"
        '
        'MenuCurrency
        '
        Me.MenuCurrency.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ItemEUR, Me.ItemUSD, Me.ItemGBP})
        Me.MenuCurrency.Name = "MenuCurrency"
        Me.MenuCurrency.Size = New System.Drawing.Size(97, 70)
        '
        'ItemEUR
        '
        Me.ItemEUR.Image = Global.yaDIS.My.Resources.Resources.euro_currency_sign
        Me.ItemEUR.Name = "ItemEUR"
        Me.ItemEUR.Size = New System.Drawing.Size(96, 22)
        Me.ItemEUR.Text = "EUR"
        '
        'ItemUSD
        '
        Me.ItemUSD.Image = Global.yaDIS.My.Resources.Resources.dollar_currency_sign
        Me.ItemUSD.Name = "ItemUSD"
        Me.ItemUSD.Size = New System.Drawing.Size(96, 22)
        Me.ItemUSD.Text = "USD"
        '
        'ItemGBP
        '
        Me.ItemGBP.Image = Global.yaDIS.My.Resources.Resources.sterling_pound_currency_sign
        Me.ItemGBP.Name = "ItemGBP"
        Me.ItemGBP.Size = New System.Drawing.Size(96, 22)
        Me.ItemGBP.Text = "GBP"
        '
        'bgwDuneIP
        '
        Me.bgwDuneIP.WorkerSupportsCancellation = True
        '
        'GroupBoxRemote
        '
        Me.GroupBoxRemote.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxRemote.Controls.Add(Me.ButtonSlow)
        Me.GroupBoxRemote.Controls.Add(Me.ButtonFF)
        Me.GroupBoxRemote.Controls.Add(Me.ButtonREW)
        Me.GroupBoxRemote.Controls.Add(Me.ButtonPrev)
        Me.GroupBoxRemote.Controls.Add(Me.ButtonNext)
        Me.GroupBoxRemote.Controls.Add(Me.ButtonStop)
        Me.GroupBoxRemote.Controls.Add(Me.ButtonPause)
        Me.GroupBoxRemote.Controls.Add(Me.ButtonPower)
        Me.GroupBoxRemote.Controls.Add(Me.ButtonPlay)
        Me.GroupBoxRemote.Location = New System.Drawing.Point(8, 369)
        Me.GroupBoxRemote.Name = "GroupBoxRemote"
        Me.GroupBoxRemote.Size = New System.Drawing.Size(254, 48)
        Me.GroupBoxRemote.TabIndex = 16
        Me.GroupBoxRemote.TabStop = False
        Me.GroupBoxRemote.Text = "_Télécommande Dune"
        '
        'ButtonSlow
        '
        Me.ButtonSlow.Image = CType(resources.GetObject("ButtonSlow.Image"), System.Drawing.Image)
        Me.ButtonSlow.Location = New System.Drawing.Point(172, 18)
        Me.ButtonSlow.Name = "ButtonSlow"
        Me.ButtonSlow.Size = New System.Drawing.Size(24, 24)
        Me.ButtonSlow.TabIndex = 15
        Me.ButtonSlow.TabStop = False
        Me.ButtonSlow.UseVisualStyleBackColor = True
        '
        'ButtonFF
        '
        Me.ButtonFF.Image = Global.yaDIS.My.Resources.Resources.ff
        Me.ButtonFF.Location = New System.Drawing.Point(224, 18)
        Me.ButtonFF.Name = "ButtonFF"
        Me.ButtonFF.Size = New System.Drawing.Size(24, 24)
        Me.ButtonFF.TabIndex = 17
        Me.ButtonFF.TabStop = False
        Me.ButtonFF.UseVisualStyleBackColor = True
        '
        'ButtonREW
        '
        Me.ButtonREW.Image = Global.yaDIS.My.Resources.Resources.rew
        Me.ButtonREW.Location = New System.Drawing.Point(198, 18)
        Me.ButtonREW.Name = "ButtonREW"
        Me.ButtonREW.Size = New System.Drawing.Size(24, 24)
        Me.ButtonREW.TabIndex = 16
        Me.ButtonREW.TabStop = False
        Me.ButtonREW.UseVisualStyleBackColor = True
        '
        'ButtonPrev
        '
        Me.ButtonPrev.Image = CType(resources.GetObject("ButtonPrev.Image"), System.Drawing.Image)
        Me.ButtonPrev.Location = New System.Drawing.Point(94, 18)
        Me.ButtonPrev.Name = "ButtonPrev"
        Me.ButtonPrev.Size = New System.Drawing.Size(24, 24)
        Me.ButtonPrev.TabIndex = 12
        Me.ButtonPrev.TabStop = False
        Me.ButtonPrev.UseVisualStyleBackColor = True
        '
        'ButtonNext
        '
        Me.ButtonNext.Image = CType(resources.GetObject("ButtonNext.Image"), System.Drawing.Image)
        Me.ButtonNext.Location = New System.Drawing.Point(120, 18)
        Me.ButtonNext.Name = "ButtonNext"
        Me.ButtonNext.Size = New System.Drawing.Size(24, 24)
        Me.ButtonNext.TabIndex = 13
        Me.ButtonNext.TabStop = False
        Me.ButtonNext.UseVisualStyleBackColor = True
        '
        'ButtonStop
        '
        Me.ButtonStop.Image = CType(resources.GetObject("ButtonStop.Image"), System.Drawing.Image)
        Me.ButtonStop.Location = New System.Drawing.Point(146, 18)
        Me.ButtonStop.Name = "ButtonStop"
        Me.ButtonStop.Size = New System.Drawing.Size(24, 24)
        Me.ButtonStop.TabIndex = 14
        Me.ButtonStop.TabStop = False
        Me.ButtonStop.UseVisualStyleBackColor = True
        '
        'ButtonPause
        '
        Me.ButtonPause.Image = CType(resources.GetObject("ButtonPause.Image"), System.Drawing.Image)
        Me.ButtonPause.Location = New System.Drawing.Point(68, 18)
        Me.ButtonPause.Name = "ButtonPause"
        Me.ButtonPause.Size = New System.Drawing.Size(24, 24)
        Me.ButtonPause.TabIndex = 11
        Me.ButtonPause.TabStop = False
        Me.ButtonPause.UseVisualStyleBackColor = True
        '
        'ButtonPower
        '
        Me.ButtonPower.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonPower.Image = Global.yaDIS.My.Resources.Resources.power
        Me.ButtonPower.Location = New System.Drawing.Point(6, 18)
        Me.ButtonPower.Name = "ButtonPower"
        Me.ButtonPower.Size = New System.Drawing.Size(24, 24)
        Me.ButtonPower.TabIndex = 9
        Me.ButtonPower.TabStop = False
        Me.ButtonPower.UseVisualStyleBackColor = True
        '
        'ButtonPlay
        '
        Me.ButtonPlay.Image = CType(resources.GetObject("ButtonPlay.Image"), System.Drawing.Image)
        Me.ButtonPlay.Location = New System.Drawing.Point(42, 18)
        Me.ButtonPlay.Name = "ButtonPlay"
        Me.ButtonPlay.Size = New System.Drawing.Size(24, 24)
        Me.ButtonPlay.TabIndex = 10
        Me.ButtonPlay.TabStop = False
        Me.ButtonPlay.UseVisualStyleBackColor = True
        '
        'MenuTools
        '
        Me.MenuTools.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ItemResetInterface, Me.ItemFlushCache})
        Me.MenuTools.Name = "MenuTools"
        Me.MenuTools.Size = New System.Drawing.Size(226, 48)
        '
        'ItemResetInterface
        '
        Me.ItemResetInterface.Image = Global.yaDIS.My.Resources.Resources.recycle
        Me.ItemResetInterface.Name = "ItemResetInterface"
        Me.ItemResetInterface.Size = New System.Drawing.Size(225, 22)
        Me.ItemResetInterface.Text = "_Réinitialiser l'interface Dune"
        '
        'ItemFlushCache
        '
        Me.ItemFlushCache.Image = Global.yaDIS.My.Resources.Resources.delete_image_small
        Me.ItemFlushCache.Name = "ItemFlushCache"
        Me.ItemFlushCache.Size = New System.Drawing.Size(225, 22)
        Me.ItemFlushCache.Text = "_Vider le cache"
        '
        'MenuStatus
        '
        Me.MenuStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ItemAll, Me.ItemChecked, Me.ItemNotChecked, Me.ItemMissing, Me.ItemNotProcessed, Me.MenuStatusSeparator, Me.ItemSagaList, Me.ItemSelectionList, Me.ItemGenreList})
        Me.MenuStatus.Name = "MenuFilter"
        Me.MenuStatus.Size = New System.Drawing.Size(184, 186)
        '
        'ItemAll
        '
        Me.ItemAll.Name = "ItemAll"
        Me.ItemAll.Size = New System.Drawing.Size(183, 22)
        Me.ItemAll.Text = "ToolStripMenuItem1"
        '
        'ItemChecked
        '
        Me.ItemChecked.Image = Global.yaDIS.My.Resources.Resources.accept_green
        Me.ItemChecked.Name = "ItemChecked"
        Me.ItemChecked.Size = New System.Drawing.Size(183, 22)
        Me.ItemChecked.Text = "ToolStripMenuItem2"
        '
        'ItemNotChecked
        '
        Me.ItemNotChecked.Image = Global.yaDIS.My.Resources.Resources.accept_blue
        Me.ItemNotChecked.Name = "ItemNotChecked"
        Me.ItemNotChecked.Size = New System.Drawing.Size(183, 22)
        Me.ItemNotChecked.Text = "ToolStripMenuItem3"
        '
        'ItemMissing
        '
        Me.ItemMissing.Image = Global.yaDIS.My.Resources.Resources.question_orange
        Me.ItemMissing.Name = "ItemMissing"
        Me.ItemMissing.Size = New System.Drawing.Size(183, 22)
        Me.ItemMissing.Text = "ToolStripMenuItem4"
        '
        'ItemNotProcessed
        '
        Me.ItemNotProcessed.Image = Global.yaDIS.My.Resources.Resources.stop_round
        Me.ItemNotProcessed.Name = "ItemNotProcessed"
        Me.ItemNotProcessed.Size = New System.Drawing.Size(183, 22)
        Me.ItemNotProcessed.Text = "ToolStripMenuItem5"
        '
        'MenuStatusSeparator
        '
        Me.MenuStatusSeparator.Name = "MenuStatusSeparator"
        Me.MenuStatusSeparator.Size = New System.Drawing.Size(180, 6)
        '
        'ItemGenreList
        '
        Me.ItemGenreList.DropDown = Me.MenuGenres
        Me.ItemGenreList.Name = "ItemGenreList"
        Me.ItemGenreList.Size = New System.Drawing.Size(183, 22)
        Me.ItemGenreList.Text = "_Genres"
        '
        'MenuGenres
        '
        Me.MenuGenres.AutoClose = False
        Me.MenuGenres.Name = "ContextMenuGenres"
        Me.MenuGenres.OwnerItem = Me.ItemGenreList
        Me.MenuGenres.ShowCheckMargin = True
        Me.MenuGenres.ShowImageMargin = False
        Me.MenuGenres.Size = New System.Drawing.Size(61, 4)
        '
        'MenuType
        '
        Me.MenuType.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ItemMovies, Me.ItemSeries})
        Me.MenuType.Name = "MenuType"
        Me.MenuType.Size = New System.Drawing.Size(127, 48)
        '
        'ItemMovies
        '
        Me.ItemMovies.Image = Global.yaDIS.My.Resources.Resources.film_small
        Me.ItemMovies.Name = "ItemMovies"
        Me.ItemMovies.Size = New System.Drawing.Size(126, 22)
        Me.ItemMovies.Text = "_Films"
        '
        'ItemSeries
        '
        Me.ItemSeries.Image = Global.yaDIS.My.Resources.Resources.television_small
        Me.ItemSeries.Name = "ItemSeries"
        Me.ItemSeries.Size = New System.Drawing.Size(126, 22)
        Me.ItemSeries.Text = "_Séries TV"
        '
        'MenuProcess
        '
        Me.MenuProcess.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ItemProcessChange, Me.ItemProcessReload, Me.ItemProcessReloadMedia, Me.MenuProcessSeparator, Me.ItemProcessAllEpisodes})
        Me.MenuProcess.Name = "MenuProcess"
        Me.MenuProcess.Size = New System.Drawing.Size(282, 98)
        '
        'ItemProcessChange
        '
        Me.ItemProcessChange.Image = Global.yaDIS.My.Resources.Resources.search_database
        Me.ItemProcessChange.Name = "ItemProcessChange"
        Me.ItemProcessChange.Size = New System.Drawing.Size(281, 22)
        Me.ItemProcessChange.Text = "_Changer de titre"
        '
        'ItemProcessReload
        '
        Me.ItemProcessReload.Image = Global.yaDIS.My.Resources.Resources.download_database
        Me.ItemProcessReload.Name = "ItemProcessReload"
        Me.ItemProcessReload.Size = New System.Drawing.Size(281, 22)
        Me.ItemProcessReload.Text = "_Recharger les informations"
        '
        'ItemProcessReloadMedia
        '
        Me.ItemProcessReloadMedia.Image = Global.yaDIS.My.Resources.Resources.download_database
        Me.ItemProcessReloadMedia.Name = "ItemProcessReloadMedia"
        Me.ItemProcessReloadMedia.Size = New System.Drawing.Size(281, 22)
        Me.ItemProcessReloadMedia.Text = "_Recharger les informations techniques"
        '
        'MenuProcessSeparator
        '
        Me.MenuProcessSeparator.Name = "MenuProcessSeparator"
        Me.MenuProcessSeparator.Size = New System.Drawing.Size(278, 6)
        '
        'ItemProcessAllEpisodes
        '
        Me.ItemProcessAllEpisodes.Image = Global.yaDIS.My.Resources.Resources.process
        Me.ItemProcessAllEpisodes.Name = "ItemProcessAllEpisodes"
        Me.ItemProcessAllEpisodes.Size = New System.Drawing.Size(281, 22)
        Me.ItemProcessAllEpisodes.Text = "_Traiter tous les épisodes"
        '
        'MenuAbout
        '
        Me.MenuAbout.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ItemDonate, Me.ItemAbout})
        Me.MenuAbout.Name = "MenuAbout"
        Me.MenuAbout.Size = New System.Drawing.Size(174, 48)
        '
        'ItemDonate
        '
        Me.ItemDonate.Image = Global.yaDIS.My.Resources.Resources.red_heart
        Me.ItemDonate.Name = "ItemDonate"
        Me.ItemDonate.Size = New System.Drawing.Size(173, 22)
        Me.ItemDonate.Text = "_Faire un don"
        '
        'ItemAbout
        '
        Me.ItemAbout.Image = Global.yaDIS.My.Resources.Resources.info
        Me.ItemAbout.Name = "ItemAbout"
        Me.ItemAbout.Size = New System.Drawing.Size(173, 22)
        Me.ItemAbout.Text = "_a propos de yaDIS"
        '
        'SplitButtonTools
        '
        Me.SplitButtonTools.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitButtonTools.AutoSize = True
        Me.SplitButtonTools.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SplitButtonTools.ContextMenuStrip = Me.MenuTools
        Me.SplitButtonTools.Image = Global.yaDIS.My.Resources.Resources.computer_process
        Me.SplitButtonTools.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SplitButtonTools.Location = New System.Drawing.Point(801, 4)
        Me.SplitButtonTools.Name = "SplitButtonTools"
        Me.SplitButtonTools.Size = New System.Drawing.Size(56, 38)
        Me.SplitButtonTools.SplitMenuStrip = Me.MenuTools
        Me.SplitButtonTools.TabIndex = 6
        Me.SplitButtonTools.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SplitButtonTools.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.SplitButtonTools.UseVisualStyleBackColor = True
        '
        'SplitButtonStatus
        '
        Me.SplitButtonStatus.AutoSize = True
        Me.SplitButtonStatus.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SplitButtonStatus.ContextMenuStrip = Me.MenuStatus
        Me.SplitButtonStatus.Image = Global.yaDIS.My.Resources.Resources.tag_green
        Me.SplitButtonStatus.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SplitButtonStatus.Location = New System.Drawing.Point(381, 4)
        Me.SplitButtonStatus.Name = "SplitButtonStatus"
        Me.SplitButtonStatus.Size = New System.Drawing.Size(73, 38)
        Me.SplitButtonStatus.SplitMenuStrip = Me.MenuStatus
        Me.SplitButtonStatus.TabIndex = 5
        Me.SplitButtonStatus.Text = "F"
        Me.SplitButtonStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SplitButtonStatus.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.SplitButtonStatus.UseVisualStyleBackColor = True
        '
        'SplitButtonSetup
        '
        Me.SplitButtonSetup.AutoSize = True
        Me.SplitButtonSetup.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SplitButtonSetup.Image = Global.yaDIS.My.Resources.Resources.tools
        Me.SplitButtonSetup.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SplitButtonSetup.Location = New System.Drawing.Point(8, 4)
        Me.SplitButtonSetup.Name = "SplitButtonSetup"
        Me.SplitButtonSetup.Size = New System.Drawing.Size(57, 38)
        Me.SplitButtonSetup.TabIndex = 0
        Me.SplitButtonSetup.Text = "A"
        Me.SplitButtonSetup.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SplitButtonSetup.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.SplitButtonSetup.UseVisualStyleBackColor = True
        '
        'SplitButtonExport
        '
        Me.SplitButtonExport.AutoSize = True
        Me.SplitButtonExport.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SplitButtonExport.Image = Global.yaDIS.My.Resources.Resources.download_to_computer
        Me.SplitButtonExport.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SplitButtonExport.Location = New System.Drawing.Point(169, 4)
        Me.SplitButtonExport.Name = "SplitButtonExport"
        Me.SplitButtonExport.Size = New System.Drawing.Size(57, 38)
        Me.SplitButtonExport.TabIndex = 2
        Me.SplitButtonExport.Text = "C"
        Me.SplitButtonExport.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SplitButtonExport.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.SplitButtonExport.UseVisualStyleBackColor = True
        '
        'SplitButtonType
        '
        Me.SplitButtonType.AutoSize = True
        Me.SplitButtonType.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SplitButtonType.ContextMenuStrip = Me.MenuType
        Me.SplitButtonType.Image = Global.yaDIS.My.Resources.Resources.film
        Me.SplitButtonType.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SplitButtonType.Location = New System.Drawing.Point(301, 4)
        Me.SplitButtonType.Name = "SplitButtonType"
        Me.SplitButtonType.Size = New System.Drawing.Size(73, 38)
        Me.SplitButtonType.SplitMenuStrip = Me.MenuType
        Me.SplitButtonType.TabIndex = 4
        Me.SplitButtonType.Text = "E"
        Me.SplitButtonType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SplitButtonType.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.SplitButtonType.UseVisualStyleBackColor = True
        '
        'SplitButtonProcess
        '
        Me.SplitButtonProcess.AutoSize = True
        Me.SplitButtonProcess.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SplitButtonProcess.ContextMenuStrip = Me.MenuProcess
        Me.SplitButtonProcess.Image = Global.yaDIS.My.Resources.Resources.process
        Me.SplitButtonProcess.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SplitButtonProcess.Location = New System.Drawing.Point(89, 4)
        Me.SplitButtonProcess.Name = "SplitButtonProcess"
        Me.SplitButtonProcess.Size = New System.Drawing.Size(74, 38)
        Me.SplitButtonProcess.SplitMenuStrip = Me.MenuProcess
        Me.SplitButtonProcess.TabIndex = 1
        Me.SplitButtonProcess.Text = "B"
        Me.SplitButtonProcess.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SplitButtonProcess.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.SplitButtonProcess.UseVisualStyleBackColor = True
        '
        'SplitButtonAbout
        '
        Me.SplitButtonAbout.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitButtonAbout.AutoSize = True
        Me.SplitButtonAbout.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SplitButtonAbout.ContextMenuStrip = Me.MenuAbout
        Me.SplitButtonAbout.Image = Global.yaDIS.My.Resources.Resources.info_big
        Me.SplitButtonAbout.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SplitButtonAbout.Location = New System.Drawing.Point(863, 4)
        Me.SplitButtonAbout.Name = "SplitButtonAbout"
        Me.SplitButtonAbout.Size = New System.Drawing.Size(56, 38)
        Me.SplitButtonAbout.SplitMenuStrip = Me.MenuAbout
        Me.SplitButtonAbout.TabIndex = 7
        Me.SplitButtonAbout.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SplitButtonAbout.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.SplitButtonAbout.UseVisualStyleBackColor = True
        '
        'SplitButtonRefresh
        '
        Me.SplitButtonRefresh.AutoSize = True
        Me.SplitButtonRefresh.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SplitButtonRefresh.Image = Global.yaDIS.My.Resources.Resources.refresh
        Me.SplitButtonRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SplitButtonRefresh.Location = New System.Drawing.Point(238, 4)
        Me.SplitButtonRefresh.Name = "SplitButtonRefresh"
        Me.SplitButtonRefresh.Size = New System.Drawing.Size(57, 38)
        Me.SplitButtonRefresh.TabIndex = 3
        Me.SplitButtonRefresh.Text = "D"
        Me.SplitButtonRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SplitButtonRefresh.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.SplitButtonRefresh.UseVisualStyleBackColor = True
        '
        'MenuSaga
        '
        Me.MenuSaga.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuEditSaga, Me.MenuDeleteSaga})
        Me.MenuSaga.Name = "MenuSaga"
        Me.MenuSaga.Size = New System.Drawing.Size(135, 48)
        '
        'MenuEditSaga
        '
        Me.MenuEditSaga.Image = Global.yaDIS.My.Resources.Resources.edit
        Me.MenuEditSaga.Name = "MenuEditSaga"
        Me.MenuEditSaga.Size = New System.Drawing.Size(134, 22)
        Me.MenuEditSaga.Text = "_Editer"
        '
        'MenuDeleteSaga
        '
        Me.MenuDeleteSaga.Image = Global.yaDIS.My.Resources.Resources.delete
        Me.MenuDeleteSaga.Name = "MenuDeleteSaga"
        Me.MenuDeleteSaga.Size = New System.Drawing.Size(134, 22)
        Me.MenuDeleteSaga.Text = "_Supprimer"
        '
        'MenuSelection
        '
        Me.MenuSelection.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuDeleteSelection})
        Me.MenuSelection.Name = "MenuSelection"
        Me.MenuSelection.Size = New System.Drawing.Size(135, 26)
        '
        'MenuDeleteSelection
        '
        Me.MenuDeleteSelection.Image = Global.yaDIS.My.Resources.Resources.delete
        Me.MenuDeleteSelection.Name = "MenuDeleteSelection"
        Me.MenuDeleteSelection.Size = New System.Drawing.Size(134, 22)
        Me.MenuDeleteSelection.Text = "_Supprimer"
        '
        'CheckBoxInvertFilter
        '
        Me.CheckBoxInvertFilter.AutoSize = True
        Me.CheckBoxInvertFilter.Location = New System.Drawing.Point(631, 15)
        Me.CheckBoxInvertFilter.Name = "CheckBoxInvertFilter"
        Me.CheckBoxInvertFilter.Size = New System.Drawing.Size(111, 19)
        Me.CheckBoxInvertFilter.TabIndex = 17
        Me.CheckBoxInvertFilter.Text = "_Inverser le filtre"
        Me.CheckBoxInvertFilter.UseVisualStyleBackColor = True
        '
        'ItemReloadMedia
        '
        Me.ItemReloadMedia.Name = "ItemReloadMedia"
        Me.ItemReloadMedia.Size = New System.Drawing.Size(281, 22)
        Me.ItemReloadMedia.Text = "_Recharger les informations techniques"
        '
        'MainForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(927, 693)
        Me.Controls.Add(Me.SplitButtonTools)
        Me.Controls.Add(Me.SplitButtonStatus)
        Me.Controls.Add(Me.TabControlEdit)
        Me.Controls.Add(Me.PanelSynopsis)
        Me.Controls.Add(Me.SplitButtonSetup)
        Me.Controls.Add(Me.GroupBoxRemote)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.SplitButtonExport)
        Me.Controls.Add(Me.SplitButtonType)
        Me.Controls.Add(Me.SplitButtonProcess)
        Me.Controls.Add(Me.SplitButtonAbout)
        Me.Controls.Add(Me.SplitButtonRefresh)
        Me.Controls.Add(Me.ListViewMedias)
        Me.Controls.Add(Me.CheckBoxInvertFilter)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(943, 731)
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "yaDIS"
        Me.PanelSynopsis.ResumeLayout(False)
        CType(Me.PictureSynopsis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuMedia.ResumeLayout(False)
        Me.MenuSagas.ResumeLayout(False)
        Me.MenuSagas.PerformLayout()
        Me.MenuSelections.ResumeLayout(False)
        Me.MenuSelections.PerformLayout()
        Me.FanartTab.ResumeLayout(False)
        Me.MenuAddImage.ResumeLayout(False)
        Me.PosterTab.ResumeLayout(False)
        Me.MovieTab.ResumeLayout(False)
        Me.MovieTab.PerformLayout()
        Me.TabControlEdit.ResumeLayout(False)
        Me.MediaTab.ResumeLayout(False)
        Me.MediaTab.PerformLayout()
        Me.GroupBoxTextStream.ResumeLayout(False)
        Me.GroupBoxTextStream.PerformLayout()
        Me.GroupBoxAudioStream.ResumeLayout(False)
        Me.GroupBoxAudioStream.PerformLayout()
        Me.GroupBoxVideoStream.ResumeLayout(False)
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.MenuCurrency.ResumeLayout(False)
        Me.GroupBoxRemote.ResumeLayout(False)
        Me.MenuTools.ResumeLayout(False)
        Me.MenuStatus.ResumeLayout(False)
        Me.MenuType.ResumeLayout(False)
        Me.MenuProcess.ResumeLayout(False)
        Me.MenuAbout.ResumeLayout(False)
        Me.MenuSaga.ResumeLayout(False)
        Me.MenuSelection.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
