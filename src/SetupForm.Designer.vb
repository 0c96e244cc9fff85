Partial Class SetupForm
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim ListViewGroup3 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("ListViewGroup", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup4 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("ListViewGroup", System.Windows.Forms.HorizontalAlignment.Left)
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetupForm))
        Me.ButtonSetupOK = New System.Windows.Forms.Button()
        Me.RadioButtonJPG = New System.Windows.Forms.RadioButton()
        Me.RadioButtonAAI = New System.Windows.Forms.RadioButton()
        Me.GroupBoxImageFormat = New System.Windows.Forms.GroupBox()
        Me.LabelQuality = New System.Windows.Forms.Label()
        Me.TextBoxQuality = New System.Windows.Forms.TextBox()
        Me.GroupBoxInterfaceOptions = New System.Windows.Forms.GroupBox()
        Me.CheckBoxSelectionBox = New System.Windows.Forms.CheckBox()
        Me.CheckBoxScrollbar = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCases = New System.Windows.Forms.CheckBox()
        Me.LabelRecentlyAdded = New System.Windows.Forms.Label()
        Me.GroupBoxCategories = New System.Windows.Forms.GroupBox()
        Me.ListViewCategories = New System.Windows.Forms.ListView()
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TextBoxLastDays = New System.Windows.Forms.TextBox()
        Me.LabelLastDays = New System.Windows.Forms.Label()
        Me.ComboBoxTemplate = New System.Windows.Forms.ComboBox()
        Me.TabInterface = New System.Windows.Forms.TabPage()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBoxRecents = New System.Windows.Forms.GroupBox()
        Me.LabelRecentSorting = New System.Windows.Forms.Label()
        Me.CheckBoxActivateRecent = New System.Windows.Forms.CheckBox()
        Me.ComboBoxRecentSorting = New System.Windows.Forms.ComboBox()
        Me.GroupBoxShortcuts = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ListBoxShortcuts = New System.Windows.Forms.ListBox()
        Me.GroupBoxNewShortcut = New System.Windows.Forms.GroupBox()
        Me.LabelShortcutPath = New System.Windows.Forms.Label()
        Me.LabelShortcutType = New System.Windows.Forms.Label()
        Me.ComboBoxShortcutType = New System.Windows.Forms.ComboBox()
        Me.TextBoxShortcutPath = New System.Windows.Forms.TextBox()
        Me.ButtonAddShortcut = New System.Windows.Forms.Button()
        Me.LabelShortcutGenre = New System.Windows.Forms.Label()
        Me.LabelShortcutName = New System.Windows.Forms.Label()
        Me.LabelShortcutSelection = New System.Windows.Forms.Label()
        Me.ComboBoxSelectionList = New System.Windows.Forms.ComboBox()
        Me.ComboBoxGenreList = New System.Windows.Forms.ComboBox()
        Me.TextBoxShortcutName = New System.Windows.Forms.TextBox()
        Me.GroupBoxMedOptions = New System.Windows.Forms.GroupBox()
        Me.ComboBoxSynopsisRes = New System.Windows.Forms.ComboBox()
        Me.LabelSynopsisRes = New System.Windows.Forms.Label()
        Me.LabelPosterRes = New System.Windows.Forms.Label()
        Me.ComboBoxPosterRes = New System.Windows.Forms.ComboBox()
        Me.GroupBoxTemplate = New System.Windows.Forms.GroupBox()
        Me.PictureTemplatePreview = New System.Windows.Forms.PictureBox()
        Me.LabelTemplateAuthor = New System.Windows.Forms.Label()
        Me.GroupBoxSelection = New System.Windows.Forms.GroupBox()
        Me.ListViewSelections = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ListViewMediaFolders = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TabFolders = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ButtonAddFolder = New System.Windows.Forms.Button()
        Me.ButtonDeleteFolder = New System.Windows.Forms.Button()
        Me.ButtonEditFolder = New System.Windows.Forms.Button()
        Me.TabControlSetup = New System.Windows.Forms.TabControl()
        Me.TabGeneral = New System.Windows.Forms.TabPage()
        Me.ComboBoxAutoSelection = New System.Windows.Forms.ComboBox()
        Me.CheckBoxAutoSelection = New System.Windows.Forms.CheckBox()
        Me.TextBoxArticles = New System.Windows.Forms.TextBox()
        Me.CheckBoxIgnoreArticles = New System.Windows.Forms.CheckBox()
        Me.LabelCertification = New System.Windows.Forms.Label()
        Me.LabelDatabase = New System.Windows.Forms.Label()
        Me.ComboBoxCertification = New System.Windows.Forms.ComboBox()
        Me.ComboBoxDatabase = New System.Windows.Forms.ComboBox()
        Me.CheckBoxBasicMode = New System.Windows.Forms.CheckBox()
        Me.ComboBoxMode = New System.Windows.Forms.ComboBox()
        Me.LabelMode = New System.Windows.Forms.Label()
        Me.LabelLanguage = New System.Windows.Forms.Label()
        Me.ComboBoxLanguage = New System.Windows.Forms.ComboBox()
        Me.ButtonInterface = New System.Windows.Forms.Button()
        Me.TextBoxWorkspace = New System.Windows.Forms.TextBox()
        Me.LabelInterface = New System.Windows.Forms.Label()
        Me.LabelWorkspace = New System.Windows.Forms.Label()
        Me.TextBoxInterface = New System.Windows.Forms.TextBox()
        Me.ButtonWorkspace = New System.Windows.Forms.Button()
        Me.GroupBoxCP = New System.Windows.Forms.GroupBox()
        Me.LabelCredits = New System.Windows.Forms.Label()
        Me.LabelUser = New System.Windows.Forms.Label()
        Me.LinkLabelRegister = New System.Windows.Forms.LinkLabel()
        Me.TextBoxPassword = New System.Windows.Forms.TextBox()
        Me.LinkLabelSubscribe = New System.Windows.Forms.LinkLabel()
        Me.TextBoxUser = New System.Windows.Forms.TextBox()
        Me.LabelPassword = New System.Windows.Forms.Label()
        Me.ButtonTestCP = New System.Windows.Forms.Button()
        Me.LabelTestCP = New System.Windows.Forms.Label()
        Me.TabRemote = New System.Windows.Forms.TabPage()
        Me.PanelTest = New System.Windows.Forms.Panel()
        Me.LabelIP = New System.Windows.Forms.Label()
        Me.LabelTest = New System.Windows.Forms.Label()
        Me.TextBoxIP = New System.Windows.Forms.TextBox()
        Me.ButtonTest = New System.Windows.Forms.Button()
        Me.GroupBoxInfo = New System.Windows.Forms.GroupBox()
        Me.LabelInformation = New System.Windows.Forms.Label()
        Me.CheckBoxRemote = New System.Windows.Forms.CheckBox()
        Me.ButtonSetupCancel = New System.Windows.Forms.Button()
        Me.bgwTest = New System.ComponentModel.BackgroundWorker()
        Me.bgwGetCredits = New System.ComponentModel.BackgroundWorker()
        Me.GroupBoxImageFormat.SuspendLayout()
        Me.GroupBoxInterfaceOptions.SuspendLayout()
        Me.GroupBoxCategories.SuspendLayout()
        Me.TabInterface.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBoxRecents.SuspendLayout()
        Me.GroupBoxShortcuts.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBoxNewShortcut.SuspendLayout()
        Me.GroupBoxMedOptions.SuspendLayout()
        Me.GroupBoxTemplate.SuspendLayout()
        CType(Me.PictureTemplatePreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxSelection.SuspendLayout()
        Me.TabFolders.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabControlSetup.SuspendLayout()
        Me.TabGeneral.SuspendLayout()
        Me.GroupBoxCP.SuspendLayout()
        Me.TabRemote.SuspendLayout()
        Me.PanelTest.SuspendLayout()
        Me.GroupBoxInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonSetupOK
        '
        Me.ButtonSetupOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonSetupOK.Location = New System.Drawing.Point(406, 507)
        Me.ButtonSetupOK.Name = "ButtonSetupOK"
        Me.ButtonSetupOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonSetupOK.TabIndex = 1
        Me.ButtonSetupOK.Text = "_OK"
        Me.ButtonSetupOK.UseVisualStyleBackColor = True
        '
        'RadioButtonJPG
        '
        Me.RadioButtonJPG.AutoSize = True
        Me.RadioButtonJPG.Location = New System.Drawing.Point(100, 20)
        Me.RadioButtonJPG.Name = "RadioButtonJPG"
        Me.RadioButtonJPG.Size = New System.Drawing.Size(45, 17)
        Me.RadioButtonJPG.TabIndex = 1
        Me.RadioButtonJPG.Text = "JPG"
        Me.RadioButtonJPG.UseVisualStyleBackColor = True
        '
        'RadioButtonAAI
        '
        Me.RadioButtonAAI.AutoSize = True
        Me.RadioButtonAAI.Checked = True
        Me.RadioButtonAAI.Location = New System.Drawing.Point(26, 20)
        Me.RadioButtonAAI.Name = "RadioButtonAAI"
        Me.RadioButtonAAI.Size = New System.Drawing.Size(42, 17)
        Me.RadioButtonAAI.TabIndex = 0
        Me.RadioButtonAAI.TabStop = True
        Me.RadioButtonAAI.Text = "AAI"
        Me.RadioButtonAAI.UseVisualStyleBackColor = True
        '
        'GroupBoxImageFormat
        '
        Me.GroupBoxImageFormat.Controls.Add(Me.LabelQuality)
        Me.GroupBoxImageFormat.Controls.Add(Me.TextBoxQuality)
        Me.GroupBoxImageFormat.Controls.Add(Me.RadioButtonJPG)
        Me.GroupBoxImageFormat.Controls.Add(Me.RadioButtonAAI)
        Me.GroupBoxImageFormat.Location = New System.Drawing.Point(0, 238)
        Me.GroupBoxImageFormat.Name = "GroupBoxImageFormat"
        Me.GroupBoxImageFormat.Size = New System.Drawing.Size(440, 48)
        Me.GroupBoxImageFormat.TabIndex = 3
        Me.GroupBoxImageFormat.TabStop = False
        Me.GroupBoxImageFormat.Text = "_Format des synopsis"
        '
        'LabelQuality
        '
        Me.LabelQuality.AutoEllipsis = True
        Me.LabelQuality.Location = New System.Drawing.Point(164, 22)
        Me.LabelQuality.Name = "LabelQuality"
        Me.LabelQuality.Size = New System.Drawing.Size(130, 15)
        Me.LabelQuality.TabIndex = 41
        Me.LabelQuality.Text = "_Qualité (%):"
        Me.LabelQuality.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxQuality
        '
        Me.TextBoxQuality.Location = New System.Drawing.Point(300, 19)
        Me.TextBoxQuality.MaxLength = 3
        Me.TextBoxQuality.Name = "TextBoxQuality"
        Me.TextBoxQuality.Size = New System.Drawing.Size(48, 23)
        Me.TextBoxQuality.TabIndex = 2
        '
        'GroupBoxInterfaceOptions
        '
        Me.GroupBoxInterfaceOptions.Controls.Add(Me.CheckBoxSelectionBox)
        Me.GroupBoxInterfaceOptions.Controls.Add(Me.CheckBoxScrollbar)
        Me.GroupBoxInterfaceOptions.Controls.Add(Me.CheckBoxCases)
        Me.GroupBoxInterfaceOptions.Location = New System.Drawing.Point(0, 132)
        Me.GroupBoxInterfaceOptions.Name = "GroupBoxInterfaceOptions"
        Me.GroupBoxInterfaceOptions.Size = New System.Drawing.Size(440, 100)
        Me.GroupBoxInterfaceOptions.TabIndex = 1
        Me.GroupBoxInterfaceOptions.TabStop = False
        Me.GroupBoxInterfaceOptions.Text = "_Options"
        '
        'CheckBoxSelectionBox
        '
        Me.CheckBoxSelectionBox.AutoSize = True
        Me.CheckBoxSelectionBox.Location = New System.Drawing.Point(11, 46)
        Me.CheckBoxSelectionBox.Name = "CheckBoxSelectionBox"
        Me.CheckBoxSelectionBox.Size = New System.Drawing.Size(139, 17)
        Me.CheckBoxSelectionBox.TabIndex = 1
        Me.CheckBoxSelectionBox.Text = "_Inclure le menu ""TNT"""
        Me.CheckBoxSelectionBox.UseVisualStyleBackColor = True
        '
        'CheckBoxScrollbar
        '
        Me.CheckBoxScrollbar.AutoSize = True
        Me.CheckBoxScrollbar.Location = New System.Drawing.Point(11, 70)
        Me.CheckBoxScrollbar.Name = "CheckBoxScrollbar"
        Me.CheckBoxScrollbar.Size = New System.Drawing.Size(143, 17)
        Me.CheckBoxScrollbar.TabIndex = 2
        Me.CheckBoxScrollbar.Text = "_Inclure le menu ""Outils"""
        Me.CheckBoxScrollbar.UseVisualStyleBackColor = True
        '
        'CheckBoxCases
        '
        Me.CheckBoxCases.AutoSize = True
        Me.CheckBoxCases.Location = New System.Drawing.Point(11, 22)
        Me.CheckBoxCases.Name = "CheckBoxCases"
        Me.CheckBoxCases.Size = New System.Drawing.Size(184, 17)
        Me.CheckBoxCases.TabIndex = 0
        Me.CheckBoxCases.Text = "_Utiliser des boîtiers pour les films"
        Me.CheckBoxCases.UseVisualStyleBackColor = True
        '
        'LabelRecentlyAdded
        '
        Me.LabelRecentlyAdded.AutoEllipsis = True
        Me.LabelRecentlyAdded.Enabled = False
        Me.LabelRecentlyAdded.Location = New System.Drawing.Point(86, 23)
        Me.LabelRecentlyAdded.Name = "LabelRecentlyAdded"
        Me.LabelRecentlyAdded.Size = New System.Drawing.Size(130, 15)
        Me.LabelRecentlyAdded.TabIndex = 33
        Me.LabelRecentlyAdded.Text = "_Période:"
        Me.LabelRecentlyAdded.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBoxCategories
        '
        Me.GroupBoxCategories.Controls.Add(Me.ListViewCategories)
        Me.GroupBoxCategories.Location = New System.Drawing.Point(0, 480)
        Me.GroupBoxCategories.Name = "GroupBoxCategories"
        Me.GroupBoxCategories.Size = New System.Drawing.Size(440, 90)
        Me.GroupBoxCategories.TabIndex = 6
        Me.GroupBoxCategories.TabStop = False
        Me.GroupBoxCategories.Text = "_Catégories"
        '
        'ListViewCategories
        '
        Me.ListViewCategories.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewCategories.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListViewCategories.CheckBoxes = True
        Me.ListViewCategories.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4})
        Me.ListViewCategories.FullRowSelect = True
        Me.ListViewCategories.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListViewCategories.HideSelection = False
        Me.ListViewCategories.LabelWrap = False
        Me.ListViewCategories.Location = New System.Drawing.Point(10, 20)
        Me.ListViewCategories.MultiSelect = False
        Me.ListViewCategories.Name = "ListViewCategories"
        Me.ListViewCategories.Size = New System.Drawing.Size(420, 64)
        Me.ListViewCategories.TabIndex = 0
        Me.ListViewCategories.TileSize = New System.Drawing.Size(1, 1)
        Me.ListViewCategories.UseCompatibleStateImageBehavior = False
        Me.ListViewCategories.View = System.Windows.Forms.View.SmallIcon
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Genres"
        Me.ColumnHeader4.Width = 120
        '
        'TextBoxLastDays
        '
        Me.TextBoxLastDays.Enabled = False
        Me.TextBoxLastDays.Location = New System.Drawing.Point(217, 20)
        Me.TextBoxLastDays.Name = "TextBoxLastDays"
        Me.TextBoxLastDays.Size = New System.Drawing.Size(24, 23)
        Me.TextBoxLastDays.TabIndex = 1
        Me.TextBoxLastDays.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelLastDays
        '
        Me.LabelLastDays.AutoSize = True
        Me.LabelLastDays.Enabled = False
        Me.LabelLastDays.Location = New System.Drawing.Point(247, 23)
        Me.LabelLastDays.Name = "LabelLastDays"
        Me.LabelLastDays.Size = New System.Drawing.Size(83, 15)
        Me.LabelLastDays.TabIndex = 34
        Me.LabelLastDays.Text = "_derniers jours"
        '
        'ComboBoxTemplate
        '
        Me.ComboBoxTemplate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxTemplate.FormattingEnabled = True
        Me.ComboBoxTemplate.Location = New System.Drawing.Point(11, 23)
        Me.ComboBoxTemplate.Name = "ComboBoxTemplate"
        Me.ComboBoxTemplate.Size = New System.Drawing.Size(171, 23)
        Me.ComboBoxTemplate.TabIndex = 0
        '
        'TabInterface
        '
        Me.TabInterface.Controls.Add(Me.Panel1)
        Me.TabInterface.Location = New System.Drawing.Point(4, 24)
        Me.TabInterface.Name = "TabInterface"
        Me.TabInterface.Padding = New System.Windows.Forms.Padding(3)
        Me.TabInterface.Size = New System.Drawing.Size(542, 454)
        Me.TabInterface.TabIndex = 2
        Me.TabInterface.Text = "_Interface"
        Me.TabInterface.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.Add(Me.GroupBoxRecents)
        Me.Panel1.Controls.Add(Me.GroupBoxImageFormat)
        Me.Panel1.Controls.Add(Me.GroupBoxShortcuts)
        Me.Panel1.Controls.Add(Me.GroupBoxMedOptions)
        Me.Panel1.Controls.Add(Me.GroupBoxTemplate)
        Me.Panel1.Controls.Add(Me.GroupBoxCategories)
        Me.Panel1.Controls.Add(Me.GroupBoxSelection)
        Me.Panel1.Controls.Add(Me.GroupBoxInterfaceOptions)
        Me.Panel1.Location = New System.Drawing.Point(6, 9)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(530, 438)
        Me.Panel1.TabIndex = 46
        '
        'GroupBoxRecents
        '
        Me.GroupBoxRecents.Controls.Add(Me.LabelRecentSorting)
        Me.GroupBoxRecents.Controls.Add(Me.CheckBoxActivateRecent)
        Me.GroupBoxRecents.Controls.Add(Me.TextBoxLastDays)
        Me.GroupBoxRecents.Controls.Add(Me.ComboBoxRecentSorting)
        Me.GroupBoxRecents.Controls.Add(Me.LabelLastDays)
        Me.GroupBoxRecents.Controls.Add(Me.LabelRecentlyAdded)
        Me.GroupBoxRecents.Location = New System.Drawing.Point(0, 388)
        Me.GroupBoxRecents.Name = "GroupBoxRecents"
        Me.GroupBoxRecents.Size = New System.Drawing.Size(440, 86)
        Me.GroupBoxRecents.TabIndex = 5
        Me.GroupBoxRecents.TabStop = False
        Me.GroupBoxRecents.Text = "_Ajouts récents"
        '
        'LabelRecentSorting
        '
        Me.LabelRecentSorting.AutoEllipsis = True
        Me.LabelRecentSorting.Enabled = False
        Me.LabelRecentSorting.Location = New System.Drawing.Point(86, 55)
        Me.LabelRecentSorting.Name = "LabelRecentSorting"
        Me.LabelRecentSorting.Size = New System.Drawing.Size(130, 15)
        Me.LabelRecentSorting.TabIndex = 42
        Me.LabelRecentSorting.Text = "_Tri:"
        Me.LabelRecentSorting.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'CheckBoxActivateRecent
        '
        Me.CheckBoxActivateRecent.AutoSize = True
        Me.CheckBoxActivateRecent.Location = New System.Drawing.Point(11, 22)
        Me.CheckBoxActivateRecent.Name = "CheckBoxActivateRecent"
        Me.CheckBoxActivateRecent.Size = New System.Drawing.Size(65, 17)
        Me.CheckBoxActivateRecent.TabIndex = 0
        Me.CheckBoxActivateRecent.Text = "_Activer"
        Me.CheckBoxActivateRecent.UseVisualStyleBackColor = True
        '
        'ComboBoxRecentSorting
        '
        Me.ComboBoxRecentSorting.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxRecentSorting.Enabled = False
        Me.ComboBoxRecentSorting.FormattingEnabled = True
        Me.ComboBoxRecentSorting.Location = New System.Drawing.Point(217, 51)
        Me.ComboBoxRecentSorting.Name = "ComboBoxRecentSorting"
        Me.ComboBoxRecentSorting.Size = New System.Drawing.Size(112, 23)
        Me.ComboBoxRecentSorting.TabIndex = 2
        '
        'GroupBoxShortcuts
        '
        Me.GroupBoxShortcuts.Controls.Add(Me.GroupBox2)
        Me.GroupBoxShortcuts.Controls.Add(Me.GroupBoxNewShortcut)
        Me.GroupBoxShortcuts.Location = New System.Drawing.Point(0, 576)
        Me.GroupBoxShortcuts.Name = "GroupBoxShortcuts"
        Me.GroupBoxShortcuts.Size = New System.Drawing.Size(440, 185)
        Me.GroupBoxShortcuts.TabIndex = 7
        Me.GroupBoxShortcuts.TabStop = False
        Me.GroupBoxShortcuts.Text = "_Raccourcis du menu principal"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ListBoxShortcuts)
        Me.GroupBox2.Location = New System.Drawing.Point(10, 18)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(158, 156)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        '
        'ListBoxShortcuts
        '
        Me.ListBoxShortcuts.AllowDrop = True
        Me.ListBoxShortcuts.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListBoxShortcuts.FormattingEnabled = True
        Me.ListBoxShortcuts.ItemHeight = 15
        Me.ListBoxShortcuts.Location = New System.Drawing.Point(4, 12)
        Me.ListBoxShortcuts.Name = "ListBoxShortcuts"
        Me.ListBoxShortcuts.Size = New System.Drawing.Size(150, 135)
        Me.ListBoxShortcuts.TabIndex = 40
        '
        'GroupBoxNewShortcut
        '
        Me.GroupBoxNewShortcut.Controls.Add(Me.LabelShortcutPath)
        Me.GroupBoxNewShortcut.Controls.Add(Me.LabelShortcutType)
        Me.GroupBoxNewShortcut.Controls.Add(Me.ComboBoxShortcutType)
        Me.GroupBoxNewShortcut.Controls.Add(Me.TextBoxShortcutPath)
        Me.GroupBoxNewShortcut.Controls.Add(Me.ButtonAddShortcut)
        Me.GroupBoxNewShortcut.Controls.Add(Me.LabelShortcutGenre)
        Me.GroupBoxNewShortcut.Controls.Add(Me.LabelShortcutName)
        Me.GroupBoxNewShortcut.Controls.Add(Me.LabelShortcutSelection)
        Me.GroupBoxNewShortcut.Controls.Add(Me.ComboBoxSelectionList)
        Me.GroupBoxNewShortcut.Controls.Add(Me.ComboBoxGenreList)
        Me.GroupBoxNewShortcut.Controls.Add(Me.TextBoxShortcutName)
        Me.GroupBoxNewShortcut.Location = New System.Drawing.Point(177, 18)
        Me.GroupBoxNewShortcut.Name = "GroupBoxNewShortcut"
        Me.GroupBoxNewShortcut.Size = New System.Drawing.Size(252, 156)
        Me.GroupBoxNewShortcut.TabIndex = 1
        Me.GroupBoxNewShortcut.TabStop = False
        Me.GroupBoxNewShortcut.Text = "_Nouveau raccourci"
        '
        'LabelShortcutPath
        '
        Me.LabelShortcutPath.Location = New System.Drawing.Point(6, 91)
        Me.LabelShortcutPath.Name = "LabelShortcutPath"
        Me.LabelShortcutPath.Size = New System.Drawing.Size(89, 15)
        Me.LabelShortcutPath.TabIndex = 50
        Me.LabelShortcutPath.Text = "_Chemin:"
        Me.LabelShortcutPath.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelShortcutType
        '
        Me.LabelShortcutType.Location = New System.Drawing.Point(6, 34)
        Me.LabelShortcutType.Name = "LabelShortcutType"
        Me.LabelShortcutType.Size = New System.Drawing.Size(89, 15)
        Me.LabelShortcutType.TabIndex = 48
        Me.LabelShortcutType.Text = "_Type:"
        Me.LabelShortcutType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ComboBoxShortcutType
        '
        Me.ComboBoxShortcutType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxShortcutType.FormattingEnabled = True
        Me.ComboBoxShortcutType.Location = New System.Drawing.Point(96, 30)
        Me.ComboBoxShortcutType.Name = "ComboBoxShortcutType"
        Me.ComboBoxShortcutType.Size = New System.Drawing.Size(121, 23)
        Me.ComboBoxShortcutType.TabIndex = 0
        '
        'TextBoxShortcutPath
        '
        Me.TextBoxShortcutPath.Location = New System.Drawing.Point(96, 88)
        Me.TextBoxShortcutPath.Name = "TextBoxShortcutPath"
        Me.TextBoxShortcutPath.Size = New System.Drawing.Size(145, 23)
        Me.TextBoxShortcutPath.TabIndex = 3
        '
        'ButtonAddShortcut
        '
        Me.ButtonAddShortcut.Image = My.Resources.Resources.add
        Me.ButtonAddShortcut.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonAddShortcut.Location = New System.Drawing.Point(96, 117)
        Me.ButtonAddShortcut.Name = "ButtonAddShortcut"
        Me.ButtonAddShortcut.Size = New System.Drawing.Size(121, 23)
        Me.ButtonAddShortcut.TabIndex = 4
        Me.ButtonAddShortcut.Text = "_Ajouter"
        Me.ButtonAddShortcut.UseVisualStyleBackColor = True
        '
        'LabelShortcutGenre
        '
        Me.LabelShortcutGenre.Location = New System.Drawing.Point(6, 62)
        Me.LabelShortcutGenre.Name = "LabelShortcutGenre"
        Me.LabelShortcutGenre.Size = New System.Drawing.Size(89, 15)
        Me.LabelShortcutGenre.TabIndex = 49
        Me.LabelShortcutGenre.Text = "_Genre:"
        Me.LabelShortcutGenre.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelShortcutName
        '
        Me.LabelShortcutName.Location = New System.Drawing.Point(6, 62)
        Me.LabelShortcutName.Name = "LabelShortcutName"
        Me.LabelShortcutName.Size = New System.Drawing.Size(89, 15)
        Me.LabelShortcutName.TabIndex = 51
        Me.LabelShortcutName.Text = "_Nom:"
        Me.LabelShortcutName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelShortcutSelection
        '
        Me.LabelShortcutSelection.Location = New System.Drawing.Point(6, 62)
        Me.LabelShortcutSelection.Name = "LabelShortcutSelection"
        Me.LabelShortcutSelection.Size = New System.Drawing.Size(89, 15)
        Me.LabelShortcutSelection.TabIndex = 53
        Me.LabelShortcutSelection.Text = "_Sélection:"
        Me.LabelShortcutSelection.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ComboBoxSelectionList
        '
        Me.ComboBoxSelectionList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSelectionList.FormattingEnabled = True
        Me.ComboBoxSelectionList.Location = New System.Drawing.Point(96, 59)
        Me.ComboBoxSelectionList.Name = "ComboBoxSelectionList"
        Me.ComboBoxSelectionList.Size = New System.Drawing.Size(121, 23)
        Me.ComboBoxSelectionList.Sorted = True
        Me.ComboBoxSelectionList.TabIndex = 52
        '
        'ComboBoxGenreList
        '
        Me.ComboBoxGenreList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxGenreList.FormattingEnabled = True
        Me.ComboBoxGenreList.Location = New System.Drawing.Point(96, 59)
        Me.ComboBoxGenreList.Name = "ComboBoxGenreList"
        Me.ComboBoxGenreList.Size = New System.Drawing.Size(121, 23)
        Me.ComboBoxGenreList.Sorted = True
        Me.ComboBoxGenreList.TabIndex = 1
        '
        'TextBoxShortcutName
        '
        Me.TextBoxShortcutName.Location = New System.Drawing.Point(96, 59)
        Me.TextBoxShortcutName.Name = "TextBoxShortcutName"
        Me.TextBoxShortcutName.Size = New System.Drawing.Size(145, 23)
        Me.TextBoxShortcutName.TabIndex = 2
        '
        'GroupBoxMedOptions
        '
        Me.GroupBoxMedOptions.Controls.Add(Me.ComboBoxSynopsisRes)
        Me.GroupBoxMedOptions.Controls.Add(Me.LabelSynopsisRes)
        Me.GroupBoxMedOptions.Controls.Add(Me.LabelPosterRes)
        Me.GroupBoxMedOptions.Controls.Add(Me.ComboBoxPosterRes)
        Me.GroupBoxMedOptions.Location = New System.Drawing.Point(0, 132)
        Me.GroupBoxMedOptions.Name = "GroupBoxMedOptions"
        Me.GroupBoxMedOptions.Size = New System.Drawing.Size(440, 86)
        Me.GroupBoxMedOptions.TabIndex = 2
        Me.GroupBoxMedOptions.TabStop = False
        Me.GroupBoxMedOptions.Text = "_Options"
        '
        'ComboBoxSynopsisRes
        '
        Me.ComboBoxSynopsisRes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSynopsisRes.FormattingEnabled = True
        Me.ComboBoxSynopsisRes.Items.AddRange(New Object() {"1280x720", "1920x1080"})
        Me.ComboBoxSynopsisRes.Location = New System.Drawing.Point(150, 50)
        Me.ComboBoxSynopsisRes.Name = "ComboBoxSynopsisRes"
        Me.ComboBoxSynopsisRes.Size = New System.Drawing.Size(80, 23)
        Me.ComboBoxSynopsisRes.TabIndex = 1
        '
        'LabelSynopsisRes
        '
        Me.LabelSynopsisRes.Location = New System.Drawing.Point(6, 53)
        Me.LabelSynopsisRes.Name = "LabelSynopsisRes"
        Me.LabelSynopsisRes.Size = New System.Drawing.Size(143, 15)
        Me.LabelSynopsisRes.TabIndex = 22
        Me.LabelSynopsisRes.Text = "_Résolution des synopsis:"
        Me.LabelSynopsisRes.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPosterRes
        '
        Me.LabelPosterRes.Location = New System.Drawing.Point(6, 24)
        Me.LabelPosterRes.Name = "LabelPosterRes"
        Me.LabelPosterRes.Size = New System.Drawing.Size(143, 15)
        Me.LabelPosterRes.TabIndex = 20
        Me.LabelPosterRes.Text = "_Résolution des jaquettes:"
        Me.LabelPosterRes.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ComboBoxPosterRes
        '
        Me.ComboBoxPosterRes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxPosterRes.FormattingEnabled = True
        Me.ComboBoxPosterRes.Items.AddRange(New Object() {"156x232", "269x400"})
        Me.ComboBoxPosterRes.Location = New System.Drawing.Point(150, 21)
        Me.ComboBoxPosterRes.Name = "ComboBoxPosterRes"
        Me.ComboBoxPosterRes.Size = New System.Drawing.Size(80, 23)
        Me.ComboBoxPosterRes.TabIndex = 0
        '
        'GroupBoxTemplate
        '
        Me.GroupBoxTemplate.Controls.Add(Me.ComboBoxTemplate)
        Me.GroupBoxTemplate.Controls.Add(Me.PictureTemplatePreview)
        Me.GroupBoxTemplate.Controls.Add(Me.LabelTemplateAuthor)
        Me.GroupBoxTemplate.Location = New System.Drawing.Point(0, 0)
        Me.GroupBoxTemplate.Name = "GroupBoxTemplate"
        Me.GroupBoxTemplate.Size = New System.Drawing.Size(440, 126)
        Me.GroupBoxTemplate.TabIndex = 0
        Me.GroupBoxTemplate.TabStop = False
        Me.GroupBoxTemplate.Text = "_Thème"
        '
        'PictureTemplatePreview
        '
        Me.PictureTemplatePreview.BackColor = System.Drawing.Color.Transparent
        Me.PictureTemplatePreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureTemplatePreview.Location = New System.Drawing.Point(192, 22)
        Me.PictureTemplatePreview.Name = "PictureTemplatePreview"
        Me.PictureTemplatePreview.Size = New System.Drawing.Size(160, 90)
        Me.PictureTemplatePreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureTemplatePreview.TabIndex = 6
        Me.PictureTemplatePreview.TabStop = False
        '
        'LabelTemplateAuthor
        '
        Me.LabelTemplateAuthor.Location = New System.Drawing.Point(11, 82)
        Me.LabelTemplateAuthor.Name = "LabelTemplateAuthor"
        Me.LabelTemplateAuthor.Size = New System.Drawing.Size(171, 30)
        Me.LabelTemplateAuthor.TabIndex = 10
        Me.LabelTemplateAuthor.Text = "Auteur: ValriLia" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Version 1.1"
        Me.LabelTemplateAuthor.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'GroupBoxSelection
        '
        Me.GroupBoxSelection.Controls.Add(Me.ListViewSelections)
        Me.GroupBoxSelection.Location = New System.Drawing.Point(0, 292)
        Me.GroupBoxSelection.Name = "GroupBoxSelection"
        Me.GroupBoxSelection.Size = New System.Drawing.Size(440, 90)
        Me.GroupBoxSelection.TabIndex = 4
        Me.GroupBoxSelection.TabStop = False
        Me.GroupBoxSelection.Text = "_Sélection"
        '
        'ListViewSelections
        '
        Me.ListViewSelections.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewSelections.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListViewSelections.CheckBoxes = True
        Me.ListViewSelections.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3})
        Me.ListViewSelections.FullRowSelect = True
        Me.ListViewSelections.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListViewSelections.HideSelection = False
        Me.ListViewSelections.LabelWrap = False
        Me.ListViewSelections.Location = New System.Drawing.Point(10, 20)
        Me.ListViewSelections.MultiSelect = False
        Me.ListViewSelections.Name = "ListViewSelections"
        Me.ListViewSelections.Size = New System.Drawing.Size(420, 64)
        Me.ListViewSelections.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListViewSelections.TabIndex = 1
        Me.ListViewSelections.TileSize = New System.Drawing.Size(1, 1)
        Me.ListViewSelections.UseCompatibleStateImageBehavior = False
        Me.ListViewSelections.View = System.Windows.Forms.View.SmallIcon
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Genres"
        Me.ColumnHeader3.Width = 120
        '
        'ListViewMediaFolders
        '
        Me.ListViewMediaFolders.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListViewMediaFolders.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListViewMediaFolders.FullRowSelect = True
        ListViewGroup3.Header = "ListViewGroup"
        ListViewGroup3.Name = "ListViewGroup1"
        ListViewGroup4.Header = "ListViewGroup"
        ListViewGroup4.Name = "ListViewGroup2"
        Me.ListViewMediaFolders.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup3, ListViewGroup4})
        Me.ListViewMediaFolders.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListViewMediaFolders.HideSelection = False
        Me.ListViewMediaFolders.Location = New System.Drawing.Point(6, 18)
        Me.ListViewMediaFolders.MultiSelect = False
        Me.ListViewMediaFolders.Name = "ListViewMediaFolders"
        Me.ListViewMediaFolders.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ListViewMediaFolders.Size = New System.Drawing.Size(414, 414)
        Me.ListViewMediaFolders.TabIndex = 0
        Me.ListViewMediaFolders.TileSize = New System.Drawing.Size(368, 33)
        Me.ListViewMediaFolders.UseCompatibleStateImageBehavior = False
        Me.ListViewMediaFolders.View = System.Windows.Forms.View.Tile
        '
        'TabFolders
        '
        Me.TabFolders.Controls.Add(Me.GroupBox1)
        Me.TabFolders.Controls.Add(Me.ButtonAddFolder)
        Me.TabFolders.Controls.Add(Me.ButtonDeleteFolder)
        Me.TabFolders.Controls.Add(Me.ButtonEditFolder)
        Me.TabFolders.Location = New System.Drawing.Point(4, 24)
        Me.TabFolders.Name = "TabFolders"
        Me.TabFolders.Padding = New System.Windows.Forms.Padding(3)
        Me.TabFolders.Size = New System.Drawing.Size(542, 454)
        Me.TabFolders.TabIndex = 3
        Me.TabFolders.Text = "_Dossiers"
        Me.TabFolders.UseVisualStyleBackColor = True
        Me.TabFolders.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ListViewMediaFolders)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(426, 442)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        '
        'ButtonAddFolder
        '
        Me.ButtonAddFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonAddFolder.Image = CType(resources.GetObject("ButtonAddFolder.Image"), System.Drawing.Image)
        Me.ButtonAddFolder.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonAddFolder.Location = New System.Drawing.Point(438, 14)
        Me.ButtonAddFolder.Name = "ButtonAddFolder"
        Me.ButtonAddFolder.Size = New System.Drawing.Size(98, 23)
        Me.ButtonAddFolder.TabIndex = 1
        Me.ButtonAddFolder.Text = "_Ajouter"
        Me.ButtonAddFolder.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonAddFolder.UseVisualStyleBackColor = True
        '
        'ButtonDeleteFolder
        '
        Me.ButtonDeleteFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonDeleteFolder.Image = CType(resources.GetObject("ButtonDeleteFolder.Image"), System.Drawing.Image)
        Me.ButtonDeleteFolder.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonDeleteFolder.Location = New System.Drawing.Point(438, 72)
        Me.ButtonDeleteFolder.Name = "ButtonDeleteFolder"
        Me.ButtonDeleteFolder.Size = New System.Drawing.Size(98, 23)
        Me.ButtonDeleteFolder.TabIndex = 3
        Me.ButtonDeleteFolder.Text = "_Supprimer"
        Me.ButtonDeleteFolder.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonDeleteFolder.UseVisualStyleBackColor = True
        '
        'ButtonEditFolder
        '
        Me.ButtonEditFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonEditFolder.Image = CType(resources.GetObject("ButtonEditFolder.Image"), System.Drawing.Image)
        Me.ButtonEditFolder.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonEditFolder.Location = New System.Drawing.Point(438, 43)
        Me.ButtonEditFolder.Name = "ButtonEditFolder"
        Me.ButtonEditFolder.Size = New System.Drawing.Size(98, 23)
        Me.ButtonEditFolder.TabIndex = 2
        Me.ButtonEditFolder.Text = "_Editer"
        Me.ButtonEditFolder.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonEditFolder.UseVisualStyleBackColor = True
        '
        'TabControlSetup
        '
        Me.TabControlSetup.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControlSetup.Controls.Add(Me.TabGeneral)
        Me.TabControlSetup.Controls.Add(Me.TabFolders)
        Me.TabControlSetup.Controls.Add(Me.TabInterface)
        Me.TabControlSetup.Controls.Add(Me.TabRemote)
        Me.TabControlSetup.HotTrack = True
        Me.TabControlSetup.Location = New System.Drawing.Point(12, 12)
        Me.TabControlSetup.Name = "TabControlSetup"
        Me.TabControlSetup.SelectedIndex = 0
        Me.TabControlSetup.Size = New System.Drawing.Size(550, 482)
        Me.TabControlSetup.TabIndex = 0
        '
        'TabGeneral
        '
        Me.TabGeneral.Controls.Add(Me.ComboBoxAutoSelection)
        Me.TabGeneral.Controls.Add(Me.CheckBoxAutoSelection)
        Me.TabGeneral.Controls.Add(Me.TextBoxArticles)
        Me.TabGeneral.Controls.Add(Me.CheckBoxIgnoreArticles)
        Me.TabGeneral.Controls.Add(Me.LabelCertification)
        Me.TabGeneral.Controls.Add(Me.LabelDatabase)
        Me.TabGeneral.Controls.Add(Me.ComboBoxCertification)
        Me.TabGeneral.Controls.Add(Me.ComboBoxDatabase)
        Me.TabGeneral.Controls.Add(Me.CheckBoxBasicMode)
        Me.TabGeneral.Controls.Add(Me.ComboBoxMode)
        Me.TabGeneral.Controls.Add(Me.LabelMode)
        Me.TabGeneral.Controls.Add(Me.LabelLanguage)
        Me.TabGeneral.Controls.Add(Me.ComboBoxLanguage)
        Me.TabGeneral.Controls.Add(Me.ButtonInterface)
        Me.TabGeneral.Controls.Add(Me.TextBoxWorkspace)
        Me.TabGeneral.Controls.Add(Me.LabelInterface)
        Me.TabGeneral.Controls.Add(Me.LabelWorkspace)
        Me.TabGeneral.Controls.Add(Me.TextBoxInterface)
        Me.TabGeneral.Controls.Add(Me.ButtonWorkspace)
        Me.TabGeneral.Controls.Add(Me.GroupBoxCP)
        Me.TabGeneral.Location = New System.Drawing.Point(4, 24)
        Me.TabGeneral.Name = "TabGeneral"
        Me.TabGeneral.Size = New System.Drawing.Size(542, 454)
        Me.TabGeneral.TabIndex = 6
        Me.TabGeneral.Text = "_Général"
        Me.TabGeneral.UseVisualStyleBackColor = True
        '
        'ComboBoxAutoSelection
        '
        Me.ComboBoxAutoSelection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxAutoSelection.FormattingEnabled = True
        Me.ComboBoxAutoSelection.Location = New System.Drawing.Point(373, 169)
        Me.ComboBoxAutoSelection.Name = "ComboBoxAutoSelection"
        Me.ComboBoxAutoSelection.Size = New System.Drawing.Size(158, 23)
        Me.ComboBoxAutoSelection.Sorted = True
        Me.ComboBoxAutoSelection.TabIndex = 55
        '
        'CheckBoxAutoSelection
        '
        Me.CheckBoxAutoSelection.AutoSize = True
        Me.CheckBoxAutoSelection.Location = New System.Drawing.Point(7, 171)
        Me.CheckBoxAutoSelection.Name = "CheckBoxAutoSelection"
        Me.CheckBoxAutoSelection.Size = New System.Drawing.Size(351, 19)
        Me.CheckBoxAutoSelection.TabIndex = 54
        Me.CheckBoxAutoSelection.Text = "_Ajouter automatiquement les nouveaux films à une sélection"
        Me.CheckBoxAutoSelection.UseVisualStyleBackColor = True
        '
        'TextBoxArticles
        '
        Me.TextBoxArticles.Location = New System.Drawing.Point(373, 201)
        Me.TextBoxArticles.Name = "TextBoxArticles"
        Me.TextBoxArticles.Size = New System.Drawing.Size(158, 23)
        Me.TextBoxArticles.TabIndex = 52
        '
        'CheckBoxIgnoreArticles
        '
        Me.CheckBoxIgnoreArticles.AutoSize = True
        Me.CheckBoxIgnoreArticles.Location = New System.Drawing.Point(7, 203)
        Me.CheckBoxIgnoreArticles.Name = "CheckBoxIgnoreArticles"
        Me.CheckBoxIgnoreArticles.Size = New System.Drawing.Size(230, 19)
        Me.CheckBoxIgnoreArticles.TabIndex = 49
        Me.CheckBoxIgnoreArticles.Text = "_Ignorer les articles pour le tri des films"
        Me.CheckBoxIgnoreArticles.UseVisualStyleBackColor = True
        '
        'LabelCertification
        '
        Me.LabelCertification.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelCertification.AutoSize = True
        Me.LabelCertification.Location = New System.Drawing.Point(141, 232)
        Me.LabelCertification.Name = "LabelCertification"
        Me.LabelCertification.Size = New System.Drawing.Size(80, 15)
        Me.LabelCertification.TabIndex = 38
        Me.LabelCertification.Text = "_Certification:"
        Me.LabelCertification.Visible = False
        '
        'LabelDatabase
        '
        Me.LabelDatabase.AutoSize = True
        Me.LabelDatabase.Location = New System.Drawing.Point(4, 231)
        Me.LabelDatabase.Name = "LabelDatabase"
        Me.LabelDatabase.Size = New System.Drawing.Size(111, 15)
        Me.LabelDatabase.TabIndex = 47
        Me.LabelDatabase.Text = "_Données des films:"
        '
        'ComboBoxCertification
        '
        Me.ComboBoxCertification.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxCertification.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxCertification.FormattingEnabled = True
        Me.ComboBoxCertification.Items.AddRange(New Object() {"BBFC (UK)", "MPAA (US)"})
        Me.ComboBoxCertification.Location = New System.Drawing.Point(144, 247)
        Me.ComboBoxCertification.Name = "ComboBoxCertification"
        Me.ComboBoxCertification.Size = New System.Drawing.Size(128, 23)
        Me.ComboBoxCertification.TabIndex = 0
        Me.ComboBoxCertification.Visible = False
        '
        'ComboBoxDatabase
        '
        Me.ComboBoxDatabase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxDatabase.FormattingEnabled = True
        Me.ComboBoxDatabase.Items.AddRange(New Object() {"TMDb", "Ciné-Passion"})
        Me.ComboBoxDatabase.Location = New System.Drawing.Point(7, 247)
        Me.ComboBoxDatabase.Name = "ComboBoxDatabase"
        Me.ComboBoxDatabase.Size = New System.Drawing.Size(128, 23)
        Me.ComboBoxDatabase.TabIndex = 6
        '
        'CheckBoxBasicMode
        '
        Me.CheckBoxBasicMode.AutoSize = True
        Me.CheckBoxBasicMode.Location = New System.Drawing.Point(282, 34)
        Me.CheckBoxBasicMode.Name = "CheckBoxBasicMode"
        Me.CheckBoxBasicMode.Size = New System.Drawing.Size(106, 19)
        Me.CheckBoxBasicMode.TabIndex = 2
        Me.CheckBoxBasicMode.Text = "_Mode basique"
        Me.CheckBoxBasicMode.UseVisualStyleBackColor = True
        '
        'ComboBoxMode
        '
        Me.ComboBoxMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxMode.FormattingEnabled = True
        Me.ComboBoxMode.Items.AddRange(New Object() {"Dune", "Mede8er", "TViX (6500/7000)", "TViX (6600/N1/S1)"})
        Me.ComboBoxMode.Location = New System.Drawing.Point(144, 31)
        Me.ComboBoxMode.Name = "ComboBoxMode"
        Me.ComboBoxMode.Size = New System.Drawing.Size(124, 23)
        Me.ComboBoxMode.TabIndex = 1
        '
        'LabelMode
        '
        Me.LabelMode.AutoSize = True
        Me.LabelMode.Location = New System.Drawing.Point(142, 14)
        Me.LabelMode.Name = "LabelMode"
        Me.LabelMode.Size = New System.Drawing.Size(46, 15)
        Me.LabelMode.TabIndex = 18
        Me.LabelMode.Text = "_Mode:"
        '
        'LabelLanguage
        '
        Me.LabelLanguage.AutoSize = True
        Me.LabelLanguage.Location = New System.Drawing.Point(4, 14)
        Me.LabelLanguage.Name = "LabelLanguage"
        Me.LabelLanguage.Size = New System.Drawing.Size(54, 15)
        Me.LabelLanguage.TabIndex = 1
        Me.LabelLanguage.Text = "_Langue:"
        '
        'ComboBoxLanguage
        '
        Me.ComboBoxLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLanguage.FormattingEnabled = True
        Me.ComboBoxLanguage.Location = New System.Drawing.Point(6, 31)
        Me.ComboBoxLanguage.Name = "ComboBoxLanguage"
        Me.ComboBoxLanguage.Size = New System.Drawing.Size(124, 23)
        Me.ComboBoxLanguage.TabIndex = 0
        '
        'ButtonInterface
        '
        Me.ButtonInterface.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonInterface.Image = CType(resources.GetObject("ButtonInterface.Image"), System.Drawing.Image)
        Me.ButtonInterface.Location = New System.Drawing.Point(508, 134)
        Me.ButtonInterface.Name = "ButtonInterface"
        Me.ButtonInterface.Size = New System.Drawing.Size(23, 23)
        Me.ButtonInterface.TabIndex = 4
        Me.ButtonInterface.UseVisualStyleBackColor = True
        '
        'TextBoxWorkspace
        '
        Me.TextBoxWorkspace.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxWorkspace.Location = New System.Drawing.Point(6, 87)
        Me.TextBoxWorkspace.Name = "TextBoxWorkspace"
        Me.TextBoxWorkspace.Size = New System.Drawing.Size(496, 23)
        Me.TextBoxWorkspace.TabIndex = 3
        Me.TextBoxWorkspace.TabStop = False
        '
        'LabelInterface
        '
        Me.LabelInterface.AutoSize = True
        Me.LabelInterface.Location = New System.Drawing.Point(4, 118)
        Me.LabelInterface.Name = "LabelInterface"
        Me.LabelInterface.Size = New System.Drawing.Size(190, 15)
        Me.LabelInterface.TabIndex = 16
        Me.LabelInterface.Text = "_Emplacement de l'interface Dune:"
        '
        'LabelWorkspace
        '
        Me.LabelWorkspace.AutoSize = True
        Me.LabelWorkspace.Location = New System.Drawing.Point(4, 70)
        Me.LabelWorkspace.Name = "LabelWorkspace"
        Me.LabelWorkspace.Size = New System.Drawing.Size(102, 15)
        Me.LabelWorkspace.TabIndex = 4
        Me.LabelWorkspace.Text = "_Espace de travail:"
        '
        'TextBoxInterface
        '
        Me.TextBoxInterface.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxInterface.Location = New System.Drawing.Point(6, 135)
        Me.TextBoxInterface.Name = "TextBoxInterface"
        Me.TextBoxInterface.Size = New System.Drawing.Size(496, 23)
        Me.TextBoxInterface.TabIndex = 4
        Me.TextBoxInterface.TabStop = False
        '
        'ButtonWorkspace
        '
        Me.ButtonWorkspace.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonWorkspace.Image = CType(resources.GetObject("ButtonWorkspace.Image"), System.Drawing.Image)
        Me.ButtonWorkspace.Location = New System.Drawing.Point(508, 86)
        Me.ButtonWorkspace.Name = "ButtonWorkspace"
        Me.ButtonWorkspace.Size = New System.Drawing.Size(23, 23)
        Me.ButtonWorkspace.TabIndex = 3
        Me.ButtonWorkspace.UseVisualStyleBackColor = True
        '
        'GroupBoxCP
        '
        Me.GroupBoxCP.Controls.Add(Me.LabelCredits)
        Me.GroupBoxCP.Controls.Add(Me.LabelUser)
        Me.GroupBoxCP.Controls.Add(Me.LinkLabelRegister)
        Me.GroupBoxCP.Controls.Add(Me.TextBoxPassword)
        Me.GroupBoxCP.Controls.Add(Me.LinkLabelSubscribe)
        Me.GroupBoxCP.Controls.Add(Me.TextBoxUser)
        Me.GroupBoxCP.Controls.Add(Me.LabelPassword)
        Me.GroupBoxCP.Controls.Add(Me.ButtonTestCP)
        Me.GroupBoxCP.Controls.Add(Me.LabelTestCP)
        Me.GroupBoxCP.Location = New System.Drawing.Point(7, 284)
        Me.GroupBoxCP.Name = "GroupBoxCP"
        Me.GroupBoxCP.Size = New System.Drawing.Size(526, 120)
        Me.GroupBoxCP.TabIndex = 48
        Me.GroupBoxCP.TabStop = False
        Me.GroupBoxCP.Text = "Ciné-Passion"
        '
        'LabelCredits
        '
        Me.LabelCredits.AutoSize = True
        Me.LabelCredits.Location = New System.Drawing.Point(150, 84)
        Me.LabelCredits.Name = "LabelCredits"
        Me.LabelCredits.Size = New System.Drawing.Size(0, 15)
        Me.LabelCredits.TabIndex = 51
        '
        'LabelUser
        '
        Me.LabelUser.AutoSize = True
        Me.LabelUser.Location = New System.Drawing.Point(6, 23)
        Me.LabelUser.Name = "LabelUser"
        Me.LabelUser.Size = New System.Drawing.Size(68, 15)
        Me.LabelUser.TabIndex = 47
        Me.LabelUser.Text = "_Utilisateur:"
        '
        'LinkLabelRegister
        '
        Me.LinkLabelRegister.Location = New System.Drawing.Point(322, 42)
        Me.LinkLabelRegister.Name = "LinkLabelRegister"
        Me.LinkLabelRegister.Size = New System.Drawing.Size(197, 15)
        Me.LinkLabelRegister.TabIndex = 3
        Me.LinkLabelRegister.TabStop = True
        Me.LinkLabelRegister.Text = "_S'inscrire"
        Me.LinkLabelRegister.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxPassword
        '
        Me.TextBoxPassword.Location = New System.Drawing.Point(9, 81)
        Me.TextBoxPassword.Name = "TextBoxPassword"
        Me.TextBoxPassword.Size = New System.Drawing.Size(128, 23)
        Me.TextBoxPassword.TabIndex = 1
        Me.TextBoxPassword.UseSystemPasswordChar = True
        '
        'LinkLabelSubscribe
        '
        Me.LinkLabelSubscribe.Location = New System.Drawing.Point(319, 84)
        Me.LinkLabelSubscribe.Name = "LinkLabelSubscribe"
        Me.LinkLabelSubscribe.Size = New System.Drawing.Size(200, 15)
        Me.LinkLabelSubscribe.TabIndex = 4
        Me.LinkLabelSubscribe.TabStop = True
        Me.LinkLabelSubscribe.Text = "_S'abonner pour obtenir des crédits"
        Me.LinkLabelSubscribe.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxUser
        '
        Me.TextBoxUser.Location = New System.Drawing.Point(9, 39)
        Me.TextBoxUser.Name = "TextBoxUser"
        Me.TextBoxUser.Size = New System.Drawing.Size(128, 23)
        Me.TextBoxUser.TabIndex = 0
        '
        'LabelPassword
        '
        Me.LabelPassword.AutoSize = True
        Me.LabelPassword.Location = New System.Drawing.Point(6, 65)
        Me.LabelPassword.Name = "LabelPassword"
        Me.LabelPassword.Size = New System.Drawing.Size(85, 15)
        Me.LabelPassword.TabIndex = 48
        Me.LabelPassword.Text = "_Mot de passe:"
        '
        'ButtonTestCP
        '
        Me.ButtonTestCP.Location = New System.Drawing.Point(151, 38)
        Me.ButtonTestCP.Name = "ButtonTestCP"
        Me.ButtonTestCP.Size = New System.Drawing.Size(75, 23)
        Me.ButtonTestCP.TabIndex = 2
        Me.ButtonTestCP.Text = "_Tester"
        Me.ButtonTestCP.UseVisualStyleBackColor = True
        '
        'LabelTestCP
        '
        Me.LabelTestCP.AutoSize = True
        Me.LabelTestCP.Location = New System.Drawing.Point(232, 42)
        Me.LabelTestCP.Name = "LabelTestCP"
        Me.LabelTestCP.Size = New System.Drawing.Size(0, 15)
        Me.LabelTestCP.TabIndex = 43
        '
        'TabRemote
        '
        Me.TabRemote.Controls.Add(Me.PanelTest)
        Me.TabRemote.Controls.Add(Me.GroupBoxInfo)
        Me.TabRemote.Controls.Add(Me.CheckBoxRemote)
        Me.TabRemote.Location = New System.Drawing.Point(4, 24)
        Me.TabRemote.Name = "TabRemote"
        Me.TabRemote.Padding = New System.Windows.Forms.Padding(3)
        Me.TabRemote.Size = New System.Drawing.Size(542, 454)
        Me.TabRemote.TabIndex = 4
        Me.TabRemote.Text = "Télécommande"
        Me.TabRemote.UseVisualStyleBackColor = True
        '
        'PanelTest
        '
        Me.PanelTest.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelTest.Controls.Add(Me.LabelIP)
        Me.PanelTest.Controls.Add(Me.LabelTest)
        Me.PanelTest.Controls.Add(Me.TextBoxIP)
        Me.PanelTest.Controls.Add(Me.ButtonTest)
        Me.PanelTest.Location = New System.Drawing.Point(7, 39)
        Me.PanelTest.Name = "PanelTest"
        Me.PanelTest.Size = New System.Drawing.Size(293, 48)
        Me.PanelTest.TabIndex = 1
        '
        'LabelIP
        '
        Me.LabelIP.AutoSize = True
        Me.LabelIP.Location = New System.Drawing.Point(3, 0)
        Me.LabelIP.Name = "LabelIP"
        Me.LabelIP.Size = New System.Drawing.Size(69, 15)
        Me.LabelIP.TabIndex = 2
        Me.LabelIP.Text = "_Adresse IP:"
        '
        'LabelTest
        '
        Me.LabelTest.AutoSize = True
        Me.LabelTest.Location = New System.Drawing.Point(201, 20)
        Me.LabelTest.Name = "LabelTest"
        Me.LabelTest.Size = New System.Drawing.Size(0, 15)
        Me.LabelTest.TabIndex = 5
        '
        'TextBoxIP
        '
        Me.TextBoxIP.Location = New System.Drawing.Point(6, 16)
        Me.TextBoxIP.Name = "TextBoxIP"
        Me.TextBoxIP.Size = New System.Drawing.Size(100, 23)
        Me.TextBoxIP.TabIndex = 0
        '
        'ButtonTest
        '
        Me.ButtonTest.Location = New System.Drawing.Point(120, 15)
        Me.ButtonTest.Name = "ButtonTest"
        Me.ButtonTest.Size = New System.Drawing.Size(75, 24)
        Me.ButtonTest.TabIndex = 1
        Me.ButtonTest.Text = "_Tester"
        Me.ButtonTest.UseVisualStyleBackColor = True
        '
        'GroupBoxInfo
        '
        Me.GroupBoxInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxInfo.Controls.Add(Me.LabelInformation)
        Me.GroupBoxInfo.Location = New System.Drawing.Point(11, 93)
        Me.GroupBoxInfo.Name = "GroupBoxInfo"
        Me.GroupBoxInfo.Size = New System.Drawing.Size(518, 78)
        Me.GroupBoxInfo.TabIndex = 2
        Me.GroupBoxInfo.TabStop = False
        Me.GroupBoxInfo.Text = "_Information"
        '
        'LabelInformation
        '
        Me.LabelInformation.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelInformation.Location = New System.Drawing.Point(6, 19)
        Me.LabelInformation.Name = "LabelInformation"
        Me.LabelInformation.Size = New System.Drawing.Size(506, 48)
        Me.LabelInformation.TabIndex = 0
        Me.LabelInformation.Text = "_Pour que la télécommande fonctionne, votre platine Dune doit avoir un firmware c" & _
            "ompatible. De plus, votre ordinateur doit être en mesure de communiquer avec la " & _
            "platine sur votre réseau local."
        '
        'CheckBoxRemote
        '
        Me.CheckBoxRemote.AutoSize = True
        Me.CheckBoxRemote.Location = New System.Drawing.Point(11, 14)
        Me.CheckBoxRemote.Name = "CheckBoxRemote"
        Me.CheckBoxRemote.Size = New System.Drawing.Size(148, 17)
        Me.CheckBoxRemote.TabIndex = 0
        Me.CheckBoxRemote.Text = "_Activer la télécommande"
        Me.CheckBoxRemote.UseVisualStyleBackColor = True
        '
        'ButtonSetupCancel
        '
        Me.ButtonSetupCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonSetupCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonSetupCancel.Location = New System.Drawing.Point(487, 507)
        Me.ButtonSetupCancel.Name = "ButtonSetupCancel"
        Me.ButtonSetupCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonSetupCancel.TabIndex = 2
        Me.ButtonSetupCancel.Text = "_Annuler"
        Me.ButtonSetupCancel.UseVisualStyleBackColor = True
        '
        'SetupForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(574, 542)
        Me.Controls.Add(Me.ButtonSetupCancel)
        Me.Controls.Add(Me.ButtonSetupOK)
        Me.Controls.Add(Me.TabControlSetup)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SetupForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "_Configuration"
        Me.GroupBoxImageFormat.ResumeLayout(False)
        Me.GroupBoxImageFormat.PerformLayout()
        Me.GroupBoxInterfaceOptions.ResumeLayout(False)
        Me.GroupBoxInterfaceOptions.PerformLayout()
        Me.GroupBoxCategories.ResumeLayout(False)
        Me.TabInterface.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.GroupBoxRecents.ResumeLayout(False)
        Me.GroupBoxRecents.PerformLayout()
        Me.GroupBoxShortcuts.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBoxNewShortcut.ResumeLayout(False)
        Me.GroupBoxNewShortcut.PerformLayout()
        Me.GroupBoxMedOptions.ResumeLayout(False)
        Me.GroupBoxTemplate.ResumeLayout(False)
        CType(Me.PictureTemplatePreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxSelection.ResumeLayout(False)
        Me.TabFolders.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TabControlSetup.ResumeLayout(False)
        Me.TabGeneral.ResumeLayout(False)
        Me.TabGeneral.PerformLayout()
        Me.GroupBoxCP.ResumeLayout(False)
        Me.GroupBoxCP.PerformLayout()
        Me.TabRemote.ResumeLayout(False)
        Me.TabRemote.PerformLayout()
        Me.PanelTest.ResumeLayout(False)
        Me.PanelTest.PerformLayout()
        Me.GroupBoxInfo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
