' Holds shared state and helper routines for a media catalogue tool. Module-level fields keep the
' loaded language strings, the chosen template, the groups document, the download clients and
' per-run values that other code reads and writes. LoadLanguages, ApplyLanguage, LoadTemplates,
' LoadFonts and LoadSettings each fill state that later calls read, so their order matters:
' GetString needs XmlStrings, LoadFonts needs CurrentTemplate, and LoadSettings copies menu texts
' that ApplyLanguage sets. Scraped movie and series data is mapped into one <info> XML layout; for
' series, file names parsed by GetEpisodes are matched to episode records and ordered with
' SortCollection. GetVideoFiles and GetDunePath turn catalogue items and local or network folders
' into file lists and URL-style paths, while the other helpers read template styling attributes,
' write index, playlist and image files, and copy or count folders.
Imports System.IO
Imports System.Net
Imports System.Xml

Module MainModule

    ''' <summary>
    ''' Set by LoadTemplates, either to the template named in the settings or to the first one
    ''' found. LoadFonts, GetImage and UpdateTVShowXML read its Path or Xml, so it must be set
    ''' before any of them runs.
    ''' </summary>
    Public CurrentTemplate As Template
    ''' <summary>
    ''' The loaded language document. LoadLanguages replaces it with the file whose id 0 entry
    ''' matches the Language setting. Until then it is an empty document, so GetString returns its
    ''' not-found label for every id.
    ''' </summary>
    Public XmlStrings As New XmlDocument
    ''' <summary>
    ''' Holds the workspace groups.xml with its sagas and selections lists. LoadSettings either
    ''' loads it from disk or creates an empty one and saves it.
    ''' </summary>
    Public XmlGroups As New XmlDocument
    ''' <summary>
    ''' The Language whose code matches the setting, which LoadLanguages selects in the setup combo
    ''' box. It stays a blank Language when no file matches.
    ''' </summary>
    Public CurrentLanguage As New Language
    Public Medias As New Collection
    Public SelectedMedias As New Collection
    ''' <summary>
    ''' A WebClient runs only one asynchronous transfer at a time, so UpdateTVShowXML waits until
    ''' IsBusy clears before it starts another download on this client.
    ''' </summary>
    Public PosterDownload As New WebClient
    Public FanartDownload As New WebClient
    Public CurrentMedia As XmlElement
    ''' <summary>
    ''' Declared without New, so a Collection must be assigned here before CreateTVShowXML or
    ''' UpdateTVShowXML runs. Both call Clear on it and then refill it with Episode values sorted by
    ''' Key.
    ''' </summary>
    Public Episodes As Collection
    ''' <summary>
    ''' The file list that CreateTVShowXML and UpdateTVShowXML hand to GetEpisodes. They take it
    ''' from this field rather than from a parameter, so it must be set before either of them is
    ''' called.
    ''' </summary>
    Public VideoFiles As String()
    Public ChangeID As String
    Public ManualEdit As Boolean = False
    ''' <summary>
    ''' Built from the current culture name with useUserOverride False, so it uses the culture's
    ''' stock decimal separator and ignores one customised in the user's regional settings. The XML
    ''' builders rewrite ratings with it; for example, "7.5" becomes "7,5" under a French culture.
    ''' </summary>
    Public NumberFormat As System.Globalization.NumberFormatInfo = New System.Globalization.CultureInfo(System.Globalization.CultureInfo.CurrentCulture.Name, False).NumberFormat
    Public NewWorkspace As String
    ''' <summary>
    ''' Rebuilt by LoadFonts from the template's .ttf files. GetFontIndex and GetFontFamily index
    ''' into its Families.
    ''' </summary>
    Public FontCollection As System.Drawing.Text.PrivateFontCollection

    Public Percentage As Integer
    Public Position As Integer
    Public Task As Integer
    Public CPCredits As Integer
    Public FolderChanged As Boolean
    Public ForceReloadInfo As Boolean
    Public ForceReloadMediaInfo As Boolean
    Public ProcessAllEpisodes As Boolean

    Public LoadedGenres As String
    Public SagaToEdit As String
    Public SelectionToEdit As String
    ''' <summary>
    ''' Both values are written only by EncodeCredentials: the Base64 form of the lowercased user
    ''' name, and the hex SHA-1 of that name followed by the password.
    ''' </summary>
    Public base64_UserName As String
    Public sha1_Password As String

    ''' <summary>
    ''' One episode found in a file name. Because it is a structure, it is copied on assignment and
    ''' when added to a Collection, so changing a loop variable leaves stored values untouched. Key
    ''' is filled later as a zero-padded sort string, and Node points at the matching Episode
    ''' element of the series info file.
    ''' </summary>
    Public Structure Episode
        Public SeasonNumber As Integer
        Public EpisodeNumber As Integer
        Public File As String
        Public Key As String
        Public Node As XmlNode
    End Structure

    ''' <summary>
    ''' Code comes from the language file's id 0 entry and Name from its id 1 entry. ToString
    ''' returns Name, so the combo box shows the readable name.
    ''' </summary>
    Public Class Language
        Public Property Code As String
        Public Property Name As String
        Public Overrides Function ToString() As String
            Return Me.Name
        End Function
    End Class

    ''' <summary>
    ''' Name comes from the name attribute of the template element in template.xml, Xml is that
    ''' whole document, and Path is the template folder that GetImage and LoadFonts search for
    ''' files. ToString supplies the combo box text.
    ''' </summary>
    Public Class Template
        Public Property Name As String
        Public Property Xml As XmlDocument
        Public Property Path As String
        Public Overrides Function ToString() As String
            Return Me.Name
        End Function
    End Class

    ''' <summary>
    ''' ToString returns Name, so list and combo controls show the shortcut's name.
    ''' </summary>
    Public Class Shortcut
        Public Property Path As String
        Public Property Name As String
        Public Property Type As Short
        Public Overrides Function ToString() As String
            Return Me.Name
        End Function
    End Class

    ''' <summary>
    ''' Looks the id up as an id attribute on any element of XmlStrings and returns the text of the
    ''' first match in document order, or the literal "&lt;label not found&gt;" when none matches.
    ''' The id is pasted into the XPath between apostrophes, so an id that contains an apostrophe
    ''' makes the expression invalid and SelectSingleNode throws. Numeric arguments such as 41 +
    ''' CategoryIndex are converted to their digits first.
    ''' </summary>
    Public Function GetString(ByVal StringID As String) As String
        Dim Node As XmlElement = XmlStrings.SelectSingleNode("//*[@id='" & StringID & "']")
        If Node IsNot Nothing Then
            Return Node.InnerText
        End If
        Return "<label not found>"
    End Function

    ''' <summary>
    ''' Reads every .xml file in the languages folder under the current directory and adds one
    ''' Language per file to the setup combo box. The file whose id 0 text equals the Language
    ''' setting becomes XmlStrings. The match uses that id 0 text, while the default-language check
    ''' below tests the file name, so the two only agree when each file is named after its own code.
    ''' Any unreadable file, or one without an id 0 or id 1 entry, aborts the whole load with a
    ''' message and Application.Exit.
    ''' </summary>
    Public Sub LoadLanguages()

        Dim Directory As New DirectoryInfo("languages")
        Dim Language As Language
        Dim Files As FileInfo() = Directory.GetFiles("*.xml")
        Dim XmlDoc As XmlDocument
        Dim File As FileInfo

        Try

            If My.Settings.Language = "" Then
                ' With no saved choice, the first two letters of the UI culture name are tried;
                ' for example, "fr-FR" gives "fr". If languages\fr.xml does not exist, the setting
                ' falls back to "en".
                My.Settings.Language = Globalization.CultureInfo.CurrentUICulture.Name.Substring(0, 2)
                If IO.File.Exists(NativePath("languages\" & My.Settings.Language & ".xml")) = False Then
                    My.Settings.Language = "en"
                End If
            End If

            ' The combo box is appended to without being cleared first, so every call adds the
            ' full list again.
            For Each File In Files
                XmlDoc = New XmlDocument
                Language = New Language
                XmlDoc.Load(File.FullName)
                Language.Code = XmlDoc.SelectSingleNode("//*[@id='0']").InnerText
                Language.Name = XmlDoc.SelectSingleNode("//*[@id='1']").InnerText
                SetupForm.ComboBoxLanguage.Items.Add(Language)
                ' When several files carry the same code, the last one read wins, because each
                ' later match overwrites XmlStrings and CurrentLanguage.
                If My.Settings.Language = Language.Code Then
                    XmlStrings = XmlDoc
                    CurrentLanguage = Language
                End If
            Next
            ' SelectedItem works by reference here: when a file matched, CurrentLanguage is one of
            ' the objects that were just added.
            SetupForm.ComboBoxLanguage.SelectedItem = CurrentLanguage

        Catch ex As Exception
            ' Application.Exit closes the forms but then returns to the caller, which keeps
            ' running with whatever state was loaded up to this point.
            MessageBox.Show("Impossible to load the language files !" & ControlChars.NewLine & "The application will close...", "Error !", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
        End Try

    End Sub

    ''' <summary>
    ''' Copies localized texts from GetString into the captions, tool tips, column headers and list
    ''' items of the main, setup, saga, folder, process, change and about forms, adding ":" after
    ''' field labels. The forms are reached through their default instances. A missing id shows as
    ''' the not-found label rather than failing, but a missing control index throws. Any exception
    ''' ends in a message and Application.Exit.
    ''' </summary>
    Public Sub ApplyLanguage()

        Try

            'Main Form
            MainForm.Text = "yaDIS " & Application.ProductVersion

            'SplitButtons
            MainForm.SplitButtonSetup.Text = GetString("10")
            MainForm.ToolTipSetup.SetToolTip(MainForm.SplitButtonSetup, GetString("132"))
            MainForm.SplitButtonProcess.Text = GetString("11")
            MainForm.ToolTipProcess.SetToolTip(MainForm.SplitButtonProcess, GetString("133"))
            MainForm.SplitButtonExport.Text = GetString("12")
            MainForm.ToolTipExport.SetToolTip(MainForm.SplitButtonExport, GetString("135"))
            MainForm.SplitButtonRefresh.Text = GetString("162")
            MainForm.ToolTipRefresh.SetToolTip(MainForm.SplitButtonRefresh, GetString("137"))
            MainForm.ToolTipType.SetToolTip(MainForm.SplitButtonType, GetString("130"))
            MainForm.ToolTipStatus.SetToolTip(MainForm.SplitButtonStatus, GetString("131"))
            MainForm.ToolTipAdvanced.SetToolTip(MainForm.SplitButtonTools, GetString("136"))
            MainForm.ToolTipAbout.SetToolTip(MainForm.SplitButtonAbout, GetString("138"))

            'Remote Info
            MainForm.GroupBoxRemote.Text = GetString("151")

            'Tabs Titles
            MainForm.MovieTab.Text = GetString("15")
            MainForm.MediaTab.Text = GetString("16")
            MainForm.PosterTab.Text = GetString("17")
            MainForm.FanartTab.Text = GetString("18")

            'Movie Tab Labels
            MainForm.LabelTitle.Text = GetString("22") & ":"
            MainForm.LabelOriginalTitle.Text = GetString("23") & ":"
            MainForm.LabelYear.Text = GetString("24") & ":"
            MainForm.LabelDuration.Text = GetString("25") & ":"
            MainForm.LabelRating.Text = GetString("26") & ":"
            MainForm.LabelCountry.Text = GetString("48") & ":"
            MainForm.LabelCertification.Text = GetString("79") & ":"
            MainForm.LabelGenres.Text = GetString("44") & ":"
            MainForm.LabelDirector.Text = GetString("46") & ":"
            MainForm.LabelCast.Text = GetString("45") & ":"
            MainForm.LabelSynopsis.Text = GetString("32") & ":"
            MainForm.LabelStudio.Text = GetString("112") & ":"
            MainForm.LabelTagLine.Text = GetString("110") & ":"

            'Media Tab Labels
            MainForm.GroupBoxVideoStream.Text = GetString("19")
            MainForm.GroupBoxAudioStream.Text = GetString("20")
            MainForm.GroupBoxTextStream.Text = GetString("28")
            MainForm.LabelVideoCodec.Text = GetString("36") & ":"
            MainForm.LabelResolution.Text = GetString("37") & ":"
            MainForm.LabelFrameRate.Text = GetString("38") & ":"
            MainForm.LabelAspect.Text = GetString("39") & ":"
            MainForm.LabelFormat.Text = GetString("97") & ":"
            MainForm.LabelAudioCodec.Text = GetString("36") & ":"
            MainForm.LabelChannels.Text = GetString("105") & ":"
            MainForm.LabelAudioLanguage.Text = GetString("27") & ":"
            MainForm.LabelTextLanguage.Text = GetString("27") & ":"
            MainForm.LabelCase.Text = GetString("52") & ":"

            'Context Menu Items
            MainForm.ItemProcessChange.Text = GetString("62")
            MainForm.ItemProcessReload.Text = GetString("88")
            MainForm.ItemProcessAllEpisodes.Text = GetString("184")
            MainForm.ItemMovies.Text = GetString("63")
            MainForm.ItemSeries.Text = GetString("64")
            MainForm.ItemAll.Text = GetString("56")
            MainForm.ItemChecked.Text = GetString("85")
            MainForm.ItemNotChecked.Text = GetString("67")
            MainForm.ItemMissing.Text = GetString("68")
            MainForm.ItemNotProcessed.Text = GetString("69")
            MainForm.ItemSagaList.Text = GetString("185")
            MainForm.ItemSelectionList.Text = GetString("59")
            MainForm.ItemGenreList.Text = GetString("44")
            MainForm.ItemResetInterface.Text = GetString("75")
            MainForm.ItemFlushCache.Text = GetString("76")
            MainForm.ItemAbout.Text = GetString("138")
            MainForm.ItemDonate.Text = GetString("13")
            MainForm.ItemDataFolder.Text = GetString("127")
            MainForm.ItemMediaFolder.Text = GetString("128")
            MainForm.ItemTMDB.Text = GetString("164")
            ' Both database menu items take the same id, so they show the same caption.
            MainForm.ItemTVDB.Text = GetString("164")
            MainForm.ItemChange.Text = GetString("62")
            MainForm.ItemReload.Text = GetString("88")
            MainForm.ItemDelete.Text = GetString("61")
            MainForm.ItemToggleCheckState.Text = GetString("129")
            MainForm.ItemAddImage.Text = GetString("83")
            MainForm.ItemSearchGoogle.Text = GetString("150")
            MainForm.ItemManualEdit.Text = GetString("116")

            'ToolTips
            MainForm.TextBoxNewSaga.ToolTipText = GetString("186")
            MainForm.TextBoxNewSelection.ToolTipText = GetString("167")

            'Sagas Handling
            MainForm.ItemSagas.Text = GetString("185")
            MainForm.ItemSelections.Text = GetString("59")
            MainForm.LabelSortTitle.Text = GetString("189") & ":"
            MainForm.MenuEditSaga.Text = GetString("87")
            MainForm.MenuDeleteSaga.Text = GetString("61")

            'Selections Handling
            MainForm.CheckBoxInvertFilter.Text = GetString("33")
            MainForm.MenuDeleteSelection.Text = GetString("61")
            MainForm.ItemAllSagas.Text = GetString("198")
            MainForm.ItemAllSelections.Text = GetString("199")

            'Informations reloading
            MainForm.ItemProcessReloadMedia.Text = GetString("205")
            MainForm.ItemReloadMedia.Text = GetString("205")

            'Setup Form
            SetupForm.Text = GetString("10")
            SetupForm.TabGeneral.Text = GetString("70")
            SetupForm.TabFolders.Text = GetString("84")
            SetupForm.TabInterface.Text = GetString("91")
            SetupForm.TabRemote.Text = GetString("151")

            'Setup Form Labels
            SetupForm.LabelLanguage.Text = GetString("55") & ":"
            SetupForm.LabelMode.Text = GetString("65") & ":"
            SetupForm.CheckBoxBasicMode.Text = GetString("66")
            SetupForm.LabelWorkspace.Text = GetString("80") & ":"
            SetupForm.LabelInterface.Text = GetString("82") & ":"
            SetupForm.ButtonAddFolder.Text = GetString("86")
            SetupForm.ButtonEditFolder.Text = GetString("87")
            SetupForm.ButtonDeleteFolder.Text = GetString("61")
            ' Group 0 takes id 63, as ItemMovies does, and group 1 takes id 64, as ItemSeries
            ' does; ComboBoxFolderType below gets the same pair, so index 0 and index 1 line up
            ' across all three. Both groups must already exist on the list, because they are
            ' addressed by index.
            SetupForm.ListViewMediaFolders.Groups.Item(0).Header = GetString("63")
            SetupForm.ListViewMediaFolders.Groups.Item(1).Header = GetString("64")
            SetupForm.GroupBoxTemplate.Text = GetString("92")
            SetupForm.GroupBoxImageFormat.Text = GetString("94")
            SetupForm.GroupBoxInterfaceOptions.Text = GetString("95")
            SetupForm.GroupBoxMedOptions.Text = GetString("95")
            SetupForm.GroupBoxSelection.Text = GetString("59")
            SetupForm.GroupBoxRecents.Text = GetString("42")
            SetupForm.CheckBoxActivateRecent.Text = GetString("149")
            SetupForm.LabelRecentSorting.Text = GetString("161") & ":"
            ' Clearing before adding keeps a repeated call, such as after a language change, from
            ' duplicating the entries. Clearing also drops any current selection in the combo box.
            SetupForm.ComboBoxRecentSorting.Items.Clear()
            SetupForm.ComboBoxRecentSorting.Items.Add(GetString("165"))
            SetupForm.ComboBoxRecentSorting.Items.Add(GetString("166"))
            SetupForm.GroupBoxShortcuts.Text = GetString("163")
            SetupForm.GroupBoxNewShortcut.Text = GetString("171")
            SetupForm.LabelShortcutType.Text = GetString("147") & ":"
            ' The item order defines which index each shortcut kind has, so these three entries
            ' must stay in this order.
            SetupForm.ComboBoxShortcutType.Items.Clear()
            SetupForm.ComboBoxShortcutType.Items.Add(GetString("41"))
            SetupForm.ComboBoxShortcutType.Items.Add(GetString("172"))
            SetupForm.ComboBoxShortcutType.Items.Add(GetString("173"))
            SetupForm.LabelShortcutGenre.Text = GetString("172") & ":"
            SetupForm.LabelShortcutName.Text = GetString("169") & ":"
            SetupForm.LabelShortcutPath.Text = GetString("54") & ":"
            SetupForm.LabelShortcutSelection.Text = GetString("41") & ":"
            SetupForm.ButtonAddShortcut.Text = GetString("86")
            SetupForm.LabelPosterRes.Text = GetString("57") & ":"
            SetupForm.LabelSynopsisRes.Text = GetString("58") & ":"
            SetupForm.LabelCertification.Text = GetString("79") & ":"
            SetupForm.CheckBoxCases.Text = GetString("99")
            SetupForm.CheckBoxSelectionBox.Text = GetString("118")
            SetupForm.CheckBoxScrollbar.Text = GetString("119")
            SetupForm.LabelRecentlyAdded.Text = GetString("176") & ":"
            SetupForm.LabelLastDays.Text = GetString("98")
            SetupForm.GroupBoxCategories.Text = GetString("170")
            SetupForm.CheckBoxRemote.Text = GetString("152")
            SetupForm.LabelIP.Text = GetString("153") & ":"
            SetupForm.ButtonTest.Text = GetString("154")
            SetupForm.GroupBoxInfo.Text = GetString("155")
            SetupForm.LabelInformation.Text = GetString("156")
            SetupForm.ButtonSetupOK.Text = GetString("89")
            SetupForm.ButtonSetupCancel.Text = GetString("90")
            SetupForm.LabelDatabase.Text = GetString("178") & ":"
            SetupForm.LabelUser.Text = GetString("179") & ":"
            SetupForm.LabelPassword.Text = GetString("180") & ":"
            SetupForm.LinkLabelRegister.Text = GetString("181")
            SetupForm.LinkLabelSubscribe.Text = GetString("182")
            SetupForm.ButtonTestCP.Text = GetString("154")
            SetupForm.CheckBoxIgnoreArticles.Text = GetString("194")
            SetupForm.CheckBoxAutoSelection.Text = GetString("195")
            SetupForm.LabelQuality.Text = GetString("197") & " (%):"

            'SagaForm
            SagaForm.Text = GetString("87")
            SagaForm.LabelName.Text = GetString("192") & ":"
            SagaForm.LabelSortName.Text = GetString("193") & ":"
            SagaForm.LabelMembers.Text = GetString("191") & ":"
            SagaForm.LabelPoster.Text = GetString("17") & ":"
            SagaForm.LabelFanart.Text = GetString("18") & ":"
            SagaForm.ButtonOK.Text = GetString("89")
            SagaForm.ButtonCancel.Text = GetString("90")
            SagaForm.ToolTipImage.SetToolTip(SagaForm.PictureBoxPoster, GetString("196"))
            SagaForm.ToolTipImage.SetToolTip(SagaForm.PictureBoxFanart, GetString("196"))

            'AddFolder Form
            AddFolderForm.LabelFolderType.Text = GetString("147") & ":"
            AddFolderForm.LabelFolder.Text = GetString("53") & ":"
            AddFolderForm.LabelDunePath.Text = GetString("54") & ":"
            AddFolderForm.ButtonFolderOK.Text = GetString("89")
            AddFolderForm.ButtonFolderCancel.Text = GetString("90")
            ' Index 0 is the movies entry and index 1 the series entry, matching the two
            ' ListViewMediaFolders groups above.
            AddFolderForm.ComboBoxFolderType.Items.Clear()
            AddFolderForm.ComboBoxFolderType.Items.Add(GetString("63"))
            AddFolderForm.ComboBoxFolderType.Items.Add(GetString("64"))

            'Process Form
            ProcessForm.ButtonProcessCancel.Text = GetString("35")
            ProcessForm.ButtonProcessClose.Text = GetString("34")
            ' Both error-list columns are addressed by index, so they must already exist on the
            ' list.
            ProcessForm.ListViewErrors.Columns(0).Text = GetString("22")
            ProcessForm.ListViewErrors.Columns(1).Text = GetString("126")

            'Change Form
            ChangeForm.Text = GetString("62")
            ChangeForm.LabelManualSearch.Text = GetString("114") & ":"
            ChangeForm.ButtonCancel.Text = GetString("90")
            ChangeForm.ButtonSelect.Text = GetString("115")

            'About Form
            FormAbout.Text = GetString("138")
            ' The version label puts the assembly's ProductVersion after the localized prefix, as
            ' the main window title does.
            FormAbout.LabelVersion.Text = GetString("144") & " " & Application.ProductVersion
            FormAbout.LabelDB.Text = GetString("145") & ":"
            FormAbout.LabelComponents.Text = GetString("146") & ":"
            FormAbout.LabelThanks.Text = GetString("148") & ":"
            FormAbout.ButtonOK.Text = GetString("89")
            FormAbout.ButtonDonate.Text = GetString("13")

        Catch ex As Exception
            MessageBox.Show("Impossible to apply the current language !" & ControlChars.NewLine & "The application will close...", "Error !", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
        End Try

    End Sub

    ''' <summary>
    ''' Treats each subfolder of the templates folder under the current directory as one template,
    ''' read from its template.xml, and adds each template to the setup combo box. CurrentTemplate
    ''' becomes the template whose name matches the Template setting, ignoring case. If none
    ''' matches, it falls back to the first folder returned by GetDirectories, whose order depends
    ''' on the file system.
    ''' </summary>
    Public Sub LoadTemplates()

        Dim Directory As New DirectoryInfo("templates")
        Dim First As Template
        Dim Templates As DirectoryInfo() = Directory.GetDirectories
        Dim Template As Template
        Dim XmlDoc As XmlDocument
        Dim SubDirectory As DirectoryInfo

        Try
            ' Both start as Nothing, so a second call cannot keep a template chosen by an earlier
            ' run.
            CurrentTemplate = Nothing
            First = Nothing
            For Each SubDirectory In Templates
                XmlDoc = New XmlDocument
                Template = New Template
                ' One folder without a readable template.xml, or whose template element has no
                ' name attribute, throws and ends the entire load in the catch, not just that
                ' folder.
                XmlDoc.Load(SubDirectory.FullName & "\template.xml")
                Template.Name = XmlDoc.SelectSingleNode("//template").Attributes.GetNamedItem("name").Value
                Template.Xml = XmlDoc
                Template.Path = SubDirectory.FullName
                SetupForm.ComboBoxTemplate.Items.Add(Template)
                If First Is Nothing Then
                    First = Template
                End If
                ' Matching ignores case, so "Default" and "default" select the same template. When
                ' two names match, the later folder wins.
                If My.Settings.Template.ToLower = Template.Name.ToLower Then
                    CurrentTemplate = Template
                End If
            Next

            ' With no template folders at all, the same message appears. Application.Exit returns,
            ' so CurrentTemplate stays Nothing for whatever runs next.
            If CurrentTemplate Is Nothing Then
                If First Is Nothing Then
                    MessageBox.Show("Impossible to load the templates !" & ControlChars.NewLine & "The application will close...", "Error !", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Application.Exit()
                Else
                    CurrentTemplate = First
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("Impossible to load the templates !" & ControlChars.NewLine & "The application will close...", "Error !", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
        End Try

    End Sub

    ''' <summary>
    ''' Reads CurrentTemplate.Path, so it must run after LoadTemplates. It replaces FontCollection
    ''' with a new collection holding every .ttf file in the top level of the template folder. With
    ''' no .ttf files the collection has no families, and GetFontFamily then has no entry 0 to
    ''' return.
    ''' </summary>
    Public Sub LoadFonts()

        Dim Directory As New DirectoryInfo(CurrentTemplate.Path)
        Dim Files As FileInfo() = Directory.GetFiles("*.ttf")

        FontCollection = New System.Drawing.Text.PrivateFontCollection
        For Each File As FileInfo In Files
            FontCollection.AddFontFile(File.FullName)
        Next

    End Sub

    ''' <summary>
    ''' Prepares the workspace and restores window and filter state from My.Settings. It reads texts
    ''' that ApplyLanguage put on menu items and compares GetString("0") with "en", so LoadLanguages
    ''' and ApplyLanguage must already have run. Any exception shows a message and calls
    ''' Application.Exit.
    ''' </summary>
    Public Sub LoadSettings()

        Dim TempDoc As XmlDocument
        Dim CategoryIndex As Integer

        Try

            TempDoc = New XmlDocument

            'Sets the default workspace
            If My.Settings.Workspace = "" Then
                ' The default workspace is the workspace folder under the current directory, the
                ' same base under which temp is created below.
                My.Settings.Workspace = Environment.CurrentDirectory & "\workspace"
            End If

            'Create workspace
            Directory.CreateDirectory(My.Settings.Workspace & "\cache")
            Directory.CreateDirectory(My.Settings.Workspace & "\interface")
            Directory.CreateDirectory(My.Settings.Workspace & "\data")
            Directory.CreateDirectory("temp")

            'Check if the workspace exists
            If File.Exists(My.Settings.Workspace & "\folders.xml") = False Then
                TempDoc.LoadXml("<?xml version='1.0' encoding='utf-8'?><folders></folders>")
                TempDoc.Save(My.Settings.Workspace & "\folders.xml")
            End If
            ' groups.xml ends up in the shared XmlGroups either way: freshly created with empty
            ' sagas and selections lists, or loaded from disk. A malformed file throws into the
            ' catch and closes the application.
            If File.Exists(My.Settings.Workspace & "\groups.xml") = False Then
                XmlGroups.LoadXml("<?xml version='1.0' encoding='utf-8'?><groups><sagas></sagas><selections></selections></groups>")
                XmlGroups.Save(My.Settings.Workspace & "\groups.xml")
            Else
                XmlGroups.Load(My.Settings.Workspace & "\groups.xml")
            End If

            'Migrate shortcuts
            MigrateShortcuts()

            MainForm.Width = My.Settings.FormWidth
            MainForm.Height = My.Settings.FormHeight
            ' The window is centred on the screen that holds it. With a 1080-pixel-high screen and
            ' a saved height of 800, Top becomes (1080 - 800) / 2 = 140. The division yields a
            ' Double, which is rounded to an Integer on assignment.
            MainForm.Top = (Screen.FromControl(MainForm).Bounds.Height - MainForm.Height) / 2
            MainForm.Left = (Screen.FromControl(MainForm).Bounds.Width - MainForm.Width) / 2
            ' Maximizing after the size is set keeps the saved normal size and position for when
            ' the window is restored.
            If My.Settings.FormMaximized = True Then
                MainForm.WindowState = FormWindowState.Maximized
            Else
                MainForm.WindowState = FormWindowState.Normal
            End If

            ' Id 0 of the language file holds its code, as LoadLanguages reads it. The
            ' certification choice is shown only for English, the one language in which
            ' GetCertification consults that setting.
            If GetString("0") = "en" Then
                SetupForm.LabelCertification.Visible = True
                SetupForm.ComboBoxCertification.Visible = True
            Else
                SetupForm.LabelCertification.Visible = False
                SetupForm.ComboBoxCertification.Visible = False
            End If

            MainForm.GroupBoxRemote.Visible = My.Settings.UseRemote
            If My.Settings.UseRemote = False Then
                MainForm.ListViewMedias.Height = MainForm.ListViewMedias.Height + 53
                SetupForm.PanelTest.Enabled = False
            End If

            ' Any Type other than Movies is shown as series. The button copies the menu item's
            ' text, which ApplyLanguage has already localized.
            If My.Settings.Type = SettingsType.Movies Then
                MainForm.SplitButtonType.Text = MainForm.ItemMovies.Text
                MainForm.SplitButtonType.Image = My.Resources.film
            Else
                MainForm.SplitButtonType.Text = MainForm.ItemSeries.Text
                MainForm.SplitButtonType.Image = My.Resources.television
            End If

            ' Status values 0 to 5 take their caption from the matching menu item. Any other value
            ' leaves the button's current text unchanged.
            Select Case My.Settings.Status
                Case 0
                    MainForm.SplitButtonStatus.Text = MainForm.ItemAll.Text
                Case 1
                    MainForm.SplitButtonStatus.Text = MainForm.ItemChecked.Text
                Case 2
                    MainForm.SplitButtonStatus.Text = MainForm.ItemNotChecked.Text
                Case 3
                    MainForm.SplitButtonStatus.Text = MainForm.ItemMissing.Text
                Case 4
                    MainForm.SplitButtonStatus.Text = MainForm.ItemNotProcessed.Text
                Case 5
                    MainForm.SplitButtonStatus.Text = MainForm.ItemSelectionList.Text
            End Select

            MainForm.CheckBoxInvertFilter.Checked = My.Settings.InvertFilter

            ' Adds one localized entry for each category after the first. Ids start at 41 + 2 =
            ' 43, so a Length of 5 adds ids 43, 44, 45 and 46, and a Length below 2 adds nothing.
            ' The list is appended to without being cleared first.
            For CategoryIndex = 2 To My.Settings.Categories.Length
                SetupForm.ListViewCategories.Items.Add(GetString(41 + CategoryIndex))
            Next

            MainForm.EnableExportButton()

        Catch ex As Exception
            MessageBox.Show("Impossible to load the settings !" & ControlChars.NewLine & "The application will close...", "Error !", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
        End Try

    End Sub

    Public Function GetDunePath(ByVal Folder As String) As String

        Dim Drive As DriveInfo
        Dim DriveLetter As String
        Dim Expression As Text.RegularExpressions.Regex
        Dim IP As String
        Dim DunePath As String
        Dim Path As String

        Try

            Path = ""
            DunePath = ""

            'Detects drive letters
            If Folder.Substring(0, 2) <> "\\" Then

                ' Drive paths are read as "X:\rest": the first two characters are the drive and
                ' everything from index 3 on is the relative path. For example, "E:\Films\A" gives
                ' "E:" and "Films\A".
                DriveLetter = Folder.Substring(0, 2)
                Path = Folder.Substring(3)
                ' LetterToUNC calls into the Windows networking library, so on other systems it
                ' throws and the catch returns string 31.
                Dim UNC As String = LetterToUNC(DriveLetter)

                If UNC <> "" Then

                    ' A mapped drive is rewritten in UNC form and then handled by the UNC branch
                    ' below. For example, if Z: maps to \\host\share, "Z:\TV\Show" becomes
                    ' "\\host\share\TV\Show".
                    Folder = UNC & "\" & Path

                Else

                    Drive = New DriveInfo(DriveLetter)
                    DunePath = "storage_label://" & Drive.VolumeLabel
                    If Path <> "" Then
                        DunePath &= "/" & Path
                    End If
                End If
            End If

            'Detects UNC
            If Folder.Substring(0, 2) = "\\" Then

                'Checks if it's a folder on Dune
                If UCase(Folder.Substring(2, 4)) <> "DUNE" Then

                    'The folder is not on Dune hard drive
                    Path = Folder.Substring(2)

                    'Gets the hostname
                    Dim Hostname As String = Path.Substring(0, Path.IndexOf("\"))
                    Path = Path.Substring(Path.IndexOf("\") + 1)
                    Dim ShareName As String

                    'Gets the shared folder name
                    If InStr(Path, "\") Then
                        ShareName = Path.Substring(0, Path.IndexOf("\"))
                        Path = Path.Substring(Path.IndexOf("\") + 1)
                    Else
                        ' A UNC path that ends at the share, such as "\\host\share", leaves Path
                        ' empty, so nothing is appended after the share name.
                        ShareName = Path
                        Path = ""
                    End If

                    'Gets IP address
                    ' Only the first address returned by the resolver is used. An unknown host
                    ' throws, and the localized string 31 is returned.
                    IP = Dns.GetHostEntry(Hostname).AddressList(0).ToString()

                    'Create the Dune path
                    DunePath = "smb://" & IP & "/" & ShareName

                Else

                    Dim Volume As String = ""

                    'The folder is on Dune's hard drive, we get the volume UUID
                    Expression = New System.Text.RegularExpressions.Regex("[0-9a-f]{8}_[0-9a-f]{4}_[0-9a-f]{4}_[0-9a-f]{4}_[0-9a-f]{12}")
                    ' Volume ids are searched in the lowercased path in three shapes, tried in
                    ' this order: hex groups of 8-4-4-4-12 joined by underscores, then a run of 16
                    ' hex digits, then two groups of four joined by an underscore. The first match
                    ' of the first shape that is found is used.
                    Dim Matches As System.Text.RegularExpressions.MatchCollection = Expression.Matches(LCase(Folder))

                    If Matches.Count > 0 Then
                        Volume = Matches(0).Value
                    Else
                        Expression = New System.Text.RegularExpressions.Regex("[0-9a-f]{16}")
                        Matches = Expression.Matches(LCase(Folder))
                        If Matches.Count > 0 Then
                            Volume = Matches(0).Value
                        Else
                            Expression = New System.Text.RegularExpressions.Regex("[0-9a-f]{4}_[0-9a-f]{4}")
                            Matches = Expression.Matches(LCase(Folder))
                            If Matches.Count > 0 Then
                                Volume = Matches(0).Value
                            End If
                        End If
                    End If

                    'Creates the Dune path
                    If Volume <> "" Then

                        DunePath = "storage_uuid://" & Volume
                        Try
                            Path = Folder.Substring(Folder.IndexOf(Volume) + Len(Volume) + 1)
                        Catch ex As Exception

                        End Try

                    Else

                        ' With no recognisable volume id, the result is the localized string 31
                        ' itself rather than a storage path.
                        DunePath = GetString("31")

                    End If

                End If

                'Complete the Dune path
                If Path <> "" Then
                    DunePath &= "/" & Path
                End If

            End If

            ' Backslashes from either branch become forward slashes here, so relative parts keep
            ' their folder structure in URL form.
            DunePath = DunePath.Replace("\", "/")

            GetDunePath = DunePath

        Catch ex As Exception
            GetDunePath = GetString("31")
        End Try

    End Function

    ''' <summary>
    ''' Produces a search title from a file or folder name. For a file (Folder False), everything
    ''' from the last dot on is dropped and the remaining dots become spaces, so the name must
    ''' contain a dot or Substring throws. Every bracketed part in (), [] or {} is then removed and
    ''' the result trimmed. For example, "The.Movie.(2010).[720p].mkv" becomes "The Movie (2010)
    ''' [720p]", then "The Movie  [720p]", then "The Movie". Removals in the middle can leave double
    ''' spaces, because only the ends are trimmed.
    ''' </summary>
    Public Function CleanTitle(ByVal Title As String, ByVal Folder As Boolean) As String

        If Folder = False Then
            Title = Title.Substring(0, Title.LastIndexOf(".")).Replace(".", " ")
        End If

        ' Each match is text without parentheses running up to a closing parenthesis, and removal
        ' is a single pass. A nested "(a (b))" therefore loses only "(b)" and leaves "(a )".
        Dim RegEx As New System.Text.RegularExpressions.Regex("\((?>[^()]+\))")
        Dim Match As System.Text.RegularExpressions.Match
        Dim Matches As System.Text.RegularExpressions.MatchCollection = RegEx.Matches(Title)
        For Each Match In Matches
            Title = Title.Replace(Match.Value, "")
        Next

        ' The square- and curly-bracket patterns also exclude only parentheses from their
        ' contents, so they stop at a parenthesis but not at another bracket.
        RegEx = New System.Text.RegularExpressions.Regex("\[(?>[^()]+\])")
        Matches = RegEx.Matches(Title)
        For Each Match In Matches
            Title = Title.Replace(Match.Value, "")
        Next

        RegEx = New System.Text.RegularExpressions.Regex("\{(?>[^()]+\})")
        Matches = RegEx.Matches(Title)
        For Each Match In Matches
            Title = Title.Replace(Match.Value, "")
        Next

        Return Title.Trim

    End Function

    ''' <summary>
    ''' Deletes the files directly inside the temp folder under the current directory, the folder
    ''' LoadSettings creates. Subfolders and their files stay. A file that cannot be deleted throws,
    ''' and the remaining files are left in place.
    ''' </summary>
    Public Sub EmptyTempFolder()

        Dim Directory As New DirectoryInfo("temp")
        Dim Files As FileInfo() = Directory.GetFiles()

        For Each File As FileInfo In Files
            File.Delete()
        Next

    End Sub

    ''' <summary>
    ''' Applies the case mode that GetTextCase reads. "upper" or "lower", in any letter case,
    ''' converts the text. Any other mode, including the empty string GetTextCase returns for a
    ''' missing attribute, leaves the text unchanged.
    ''' </summary>
    Public Function ChangeTextCase(ByVal Text As String, ByVal Mode As String) As String

        Select Case LCase(Mode)
            Case "upper"
                Return UCase(Text)
            Case "lower"
                Return LCase(Text)
            Case Else
                Return Text
        End Select

    End Function

    ''' <summary>
    ''' Sorts a 1-based Collection in place by selection. For each position i, it scans the later
    ''' items for the smallest value of the named member (or the largest, when descending), read
    ''' through CallByName. It then moves that item to position i by removing it and re-adding it
    ''' before index i. Values are compared late-bound with &lt; and &gt;, so strings compare as
    ''' strings, which is why Episode keys are zero-padded. When psKeyPropertyName is given, the
    ''' moved item is re-added under the key read from that member.
    ''' </summary>
    Public Sub SortCollection(ByVal col As Collection, _
     ByVal psSortPropertyName As String, _
     ByVal pbAscending As Boolean, _
     Optional ByVal psKeyPropertyName As String = "")
        ' use reflection on the specified property of the 
        ' items in the collection and sort them

        Dim bSort As Boolean
        Dim i As Integer, j As Integer, lMin As Integer
        Dim item As Object
        Dim vMin As Object, vTest As Object
        Dim bKey As Boolean


        bKey = (psKeyPropertyName <> "")

        ' The bounds follow the 1-based indexing, so with zero or one item the outer loop does not
        ' run.
        For i = 1 To col.Count - 1
            item = col(i)
            ' CallByName resolves the member by name at run time, so a wrong member name fails
            ' only when the sort actually runs.
            vMin = CallByName(item, psSortPropertyName, CallType.Get)
            lMin = i
            For j = i + 1 To col.Count
                item = col(j)
                vTest = CallByName(item, psSortPropertyName, CallType.Get)
                If pbAscending Then
                    bSort = (vTest < vMin)
                Else
                    bSort = (vTest > vMin)
                End If
                If bSort Then
                    vMin = vTest
                    lMin = j
                End If
                item = Nothing
            Next
            ' A move rotates items rather than swapping them. With keys "03", "01", "02", pass i =
            ' 1 finds "01" at position 3 and gives "01", "03", "02"; pass i = 2 then finds "02" at
            ' position 3 and gives "01", "02", "03". Only a strictly smaller (or larger) value
            ' replaces the current pick, so items that compare equal keep their relative order.
            If lMin <> i Then
                ' swap items
                item = col(lMin)
                col.Remove(lMin)
                If bKey Then
                    col.Add(item, CStr(CallByName(item, psKeyPropertyName, CallType.Get)), i)
                Else
                    col.Add(item, , i)
                End If
                item = Nothing
            End If
            item = Nothing
        Next i

    End Sub

    ''' <summary>
    ''' Returns the first installed GDI+ encoder whose MIME type equals the argument exactly, or
    ''' Nothing when none does.
    ''' </summary>
    Private Function GetEncoderInfo(ByVal mimeType As String) As Imaging.ImageCodecInfo

        For Each codec As Imaging.ImageCodecInfo In Imaging.ImageCodecInfo.GetImageEncoders
            If codec.MimeType = mimeType Then Return codec
        Next
        Return Nothing

    End Function

    ''' <summary>
    ''' The file name as this system writes it. Drawing hands file names to native code, where the
    ''' Windows separator "\" is not read as one outside Windows.
    ''' </summary>
    Public Function NativePath(ByVal FileName As String) As String
        ' For example, "languages\en.xml" becomes "languages/en.xml" where the separator is "/",
        ' and is returned unchanged on Windows.
        Return FileName.Replace("\"c, Path.DirectorySeparatorChar)
    End Function

    ''' <summary>
    ''' Writes the image as JPEG through the image/jpeg encoder with a single Quality parameter.
    ''' Compression is that quality value, which GDI+ takes in the range 0 to 100, with higher
    ''' values keeping more detail. The file name goes through NativePath first, so callers may pass
    ''' backslash-separated paths.
    ''' </summary>
    Public Sub SaveJPG(ByVal Image As System.Drawing.Image, ByVal FileName As String, ByVal Compression As Long)

        Dim encoderParameters As System.Drawing.Imaging.EncoderParameters
        encoderParameters = New System.Drawing.Imaging.EncoderParameters(1)
        encoderParameters.Param(0) = New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, Compression)
        Image.Save(NativePath(FileName), GetEncoderInfo("image/jpeg"), encoderParameters)

    End Sub

    ''' <summary>
    ''' The template font family with that name, found as GetFontIndex finds it. Mono's libgdiplus
    ''' draws and measures no text with a private collection's families, so there the installed
    ''' family of the same name is used.
    ''' </summary>
    Public Function GetFontFamily(ByVal FontName As String) As System.Drawing.FontFamily
        ' An unknown name falls back to index 0 through GetFontIndex, so the first template font
        ' is used instead of raising an error.
        Dim Family As System.Drawing.FontFamily = FontCollection.Families(GetFontIndex(FontName))
        If Type.GetType("Mono.Runtime") Is Nothing Then Return Family
        Return New System.Drawing.FontFamily(Family.Name)
    End Function

    ''' <summary>
    ''' Returns the position of the family whose name equals FontName, ignoring case, by scanning
    ''' FontCollection in order. It returns 0 both for the first family and for a name that is not
    ''' found, so callers cannot tell those two cases apart.
    ''' </summary>
    Public Function GetFontIndex(ByVal FontName As String) As Integer

        Dim Index As Integer = 0

        For Each FontFamily As System.Drawing.FontFamily In FontCollection.Families
            If LCase(FontName) = LCase(FontFamily.Name) Then
                Return Index
            End If
            Index += 1
        Next

        Return 0

    End Function

    ''' <summary>
    ''' Builds a StringFormat from a template node's align and valign attributes. Values are
    ''' compared case-sensitively: "right" and "center" map to Far and Center horizontally, "bottom"
    ''' and "center" map to Far and Center vertically, and anything else gives Near. A missing
    ''' attribute makes GetNamedItem return Nothing, so reading Value throws and the catch also
    ''' picks Near. Each axis has its own Try, so one missing attribute does not reset the other.
    ''' </summary>
    Public Function GetTextAlignment(ByVal Node As XmlNode) As Drawing.StringFormat

        Dim Align As String
        Dim StringFormat As New Drawing.StringFormat

        Try

            Align = Node.Attributes.GetNamedItem("align").Value
            Select Case Align
                Case "right"
                    StringFormat.Alignment = Drawing.StringAlignment.Far
                Case "center"
                    StringFormat.Alignment = Drawing.StringAlignment.Center
                Case Else
                    StringFormat.Alignment = Drawing.StringAlignment.Near
            End Select

        Catch ex As Exception
            StringFormat.Alignment = Drawing.StringAlignment.Near
        End Try

        Try

            Align = Node.Attributes.GetNamedItem("valign").Value
            Select Case Align
                Case "bottom"
                    StringFormat.LineAlignment = Drawing.StringAlignment.Far
                Case "center"
                    StringFormat.LineAlignment = Drawing.StringAlignment.Center
                Case Else
                    StringFormat.LineAlignment = Drawing.StringAlignment.Near
            End Select

        Catch ex As Exception
            StringFormat.LineAlignment = Drawing.StringAlignment.Near
        End Try

        Return StringFormat

    End Function

    ''' <summary>
    ''' Returns the node's case attribute as written, or "" when the attribute or the node is
    ''' missing, since either makes the Value read throw. ChangeTextCase interprets the result.
    ''' </summary>
    Public Function GetTextCase(ByVal Node As XmlNode) As String

        Try
            Return Node.Attributes.GetNamedItem("case").Value
        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Combines the "|"-separated words of the style attribute into one FontStyle, trimming each
    ''' word and ignoring case, so "Bold | italic" gives Bold Or Italic. Regular is zero, so unknown
    ''' words add nothing. A missing attribute or node throws into the catch, which returns Regular.
    ''' </summary>
    Public Function GetTextStyle(ByVal Node As XmlNode) As System.Drawing.FontStyle

        ' New on an enum yields its zero value, Regular, as the starting point for the OR
        ' operations.
        Dim Style As New System.Drawing.FontStyle

        Try
            For Each tStyle In Split(Node.Attributes.GetNamedItem("style").Value, "|")
                Select Case LCase(tStyle).Trim
                    Case "bold"
                        Style = Style Or System.Drawing.FontStyle.Bold
                    Case "underline"
                        Style = Style Or System.Drawing.FontStyle.Underline
                    Case "italic"
                        Style = Style Or System.Drawing.FontStyle.Italic
                    Case Else
                        Style = Style Or System.Drawing.FontStyle.Regular
                End Select
            Next
        Catch ex As Exception
            Style = System.Drawing.FontStyle.Regular
        End Try

        Return Style

    End Function

    ''' <summary>
    ''' Writes dune_folder.txt into the given folder in UTF-8, replacing any existing file. It
    ''' writes a fixed header line, then one line for each "|"-separated part of Content; for
    ''' example, "a=1|b=2" gives the header, "a=1" and "b=2". When UseAAI is off, the background.aai
    ''' and background2.aai names in Content are first switched to their .jpg counterparts.
    ''' </summary>
    Public Sub CreateDF(ByVal Path As String, ByVal Content As String)

        If My.Settings.UseAAI = False Then
            Content = Content.Replace("background.aai", "background.jpg").Replace("background2.aai", "background2.jpg")
        End If

        ' A StreamWriter created with Encoding.UTF8 writes a byte order mark at the start of the
        ' new file.
        Dim File As New StreamWriter(Path & "\dune_folder.txt", False, System.Text.Encoding.UTF8)
        ' Lines end in CRLF, as on Windows, where the index readers split them; Mono writes LF.
        File.NewLine = vbCrLf
        File.WriteLine("*** NE PAS SUPPRIMER OU MODIFIER CETTE LIGNE - DO NOT DELETE OR MODIFY THIS LINE ***")
        ' An empty Content still yields one empty line after the header, because Split returns a
        ' single empty element for an empty string.
        For Each tContent As String In Split(Content, "|")
            File.WriteLine(tContent)
        Next
        File.Close()

    End Sub

    ''' <summary>
    ''' Returns the video files for one catalogue item: the file itself, a disc folder, or the
    ''' matching files in the folder (and in its direct subfolders, for series). Returns Nothing
    ''' when nothing matches. File names are joined to the item's path with "\", the separator
    ''' the callers cut them at.
    ''' </summary>
    Public Function GetVideoFiles(ByVal Item As XmlElement) As String()

        Dim Directory As DirectoryInfo
        Dim Directories As DirectoryInfo()
        Dim Files As FileInfo()
        Dim Result As String()
        Dim FullPath As String
        Dim PlayList As StreamWriter
        ' Names are lowercased before the comparison, so ".MKV" files count too. Each file is
        ' added once, at the first extension that matches.
        Dim Extensions As String() = {".iso", ".mkv", ".mk3d", ".ts", ".ps", ".mpg", ".mpeg", ".m2ts", ".mts", ".vob", ".avi", ".mov", ".m4v", ".mp4", ".qt", ".asf", ".wmv", ".divx", ".ogg", ".ogm", ".ogv", ".img"}

        'Check if it's a file or folder
        If File.Exists(Item.SelectSingleNode("//item/path").InnerText.TrimEnd("\") & "\" & Item.SelectSingleNode("//item/filename").InnerText) Then
            ReDim Result(0)
            Result(0) = Item.SelectSingleNode("//item/path").InnerText.TrimEnd("\") & "\" & Item.SelectSingleNode("//item/filename").InnerText
            Return Result
        End If

        'Get media type and full path
        Dim MediaType As String = Item.SelectSingleNode("//item/type").InnerText
        ' FullPath joins path and filename with one backslash after trimming any trailing
        ' backslashes from path; for example, "D:\Movies\" and "Film" give "D:\Movies\Film".
        FullPath = Item.SelectSingleNode("//item/path").InnerText.TrimEnd("\") & "\" & Item.SelectSingleNode("//item/filename").InnerText

        Result = Nothing

        'Handle Blurays, DVDs and Pictures
        If IO.Directory.Exists(FullPath & "\BDMV") Then
            ' A disc structure is returned as the folder itself rather than its files.
            Return {FullPath & "\BDMV"}
        End If

        If IO.Directory.Exists(FullPath & "\VIDEO_TS") Then
            Return {FullPath & "\VIDEO_TS"}
        End If

        ' The lowercase names are checked after the uppercase ones. On a case-insensitive file
        ' system the uppercase checks already match them, so these only matter where names are
        ' case-sensitive.
        If IO.Directory.Exists(FullPath & "\bdmv") Then
            Return {FullPath & "\bdmv"}
        End If

        If IO.Directory.Exists(FullPath & "\video_ts") Then
            Return {FullPath & "\video_ts"}
        End If

        'Handle other files and folders
        Directory = New DirectoryInfo(FullPath)
        ' A path that is neither a file nor a folder skips all scanning and returns Nothing.
        If Directory.Exists Then

            'Search for media files
            Files = Directory.GetFiles()
            For Each FileInfo As FileInfo In Files
                For Each Extension As String In Extensions
                    If LCase(FileInfo.Name).EndsWith(Extension) Then
                        If Result IsNot Nothing Then
                            ReDim Preserve Result(UBound(Result) + 1)
                            Result(UBound(Result)) = FullPath & "\" & FileInfo.Name
                        Else
                            ReDim Result(0)
                            Result(0) = FullPath & "\" & FileInfo.Name
                        End If
                        Exit For
                    End If
                Next Extension
            Next FileInfo

            'Create playlist info file
            If Not Result Is Nothing And MediaType = "0" Then
                If UBound(Result) > 0 Then
                    Array.Sort(Result)
                    PlayList = New StreamWriter(FullPath & "\playlist.m3u", False, System.Text.Encoding.Default)
                    For Each File As String In Result
                        PlayList.WriteLine((File.Replace(FullPath, "")).Trim("\"))
                    Next
                    PlayList.Close()
                End If
            End If

            'Handle Series Season and Complete Series (Only from second level)
            If MediaType = "1" Then
                ' Only the immediate subfolders are scanned, one level deep. Their files are
                ' appended after the top-level ones, unsorted, in the order the directories and
                ' files are enumerated.
                Directories = Directory.GetDirectories
                For Each Subfolder As DirectoryInfo In Directories
                    Directory = New DirectoryInfo(Subfolder.FullName)
                    Files = Directory.GetFiles()
                    For Each FileInfo As FileInfo In Files
                        For Each Extension As String In Extensions
                            ' Here the extension only has to occur somewhere in the lowercased
                            ' name, not at its end as at the top level, so "ep1.mkv.part" is taken
                            ' from a subfolder.
                            If LCase(FileInfo.Name).Contains(Extension) Then
                                If Result IsNot Nothing Then
                                    ReDim Preserve Result(UBound(Result) + 1)
                                    Result(UBound(Result)) = FullPath & "\" & Subfolder.Name & "\" & FileInfo.Name
                                Else
                                    ReDim Result(0)
                                    Result(0) = FullPath & "\" & Subfolder.Name & "\" & FileInfo.Name
                                End If
                                Exit For
                            End If
                        Next Extension
                    Next FileInfo
                Next
            End If

        End If

        Return Result

    End Function

    ''' <summary>
    ''' Parses season and episode numbers out of each lowercased file path and returns one Episode
    ''' per episode found, with Key empty and Node Nothing for the caller to fill in. The patterns
    ''' are tried in a fixed order, and the first one that matches anywhere in the path decides;
    ''' every match of that pattern is used, and a range adds one Episode per number. The whole path
    ''' is searched, so folder names can match as well. A file that throws while being parsed is
    ''' skipped silently. Files must not be Nothing, because the loop over it sits outside the Try.
    ''' </summary>
    Public Function GetEpisodes(ByVal Files As String()) As Collection

        Dim Element As Episode
        Dim Collection As New Collection
        Dim Regexp As Text.RegularExpressions.Regex
        Dim Match As Text.RegularExpressions.Match
        Dim Matches As Text.RegularExpressions.MatchCollection
        Dim Start As Integer
        Dim Finish As Integer

        For Each FileName As String In Files

            Try

                'S01Ex01-ex04
                Regexp = New Text.RegularExpressions.Regex("\d{1,2}x\d{1,3}-\d{1,3}")
                ' In the range form "2x05-07", the season is the text before the x, and the range
                ' runs from after the x to before the dash. Episodes 5, 6 and 7 of season 2 are
                ' added, all pointing at the same file. A range whose end is below its start adds
                ' nothing.
                Matches = Regexp.Matches(LCase(FileName))
                If Matches.Count > 0 Then
                    For Each Match In Matches
                        Element.SeasonNumber = CInt(Match.Value.Substring(0, Match.Value.LastIndexOf("x")))
                        Start = CInt(Match.Value.Substring(Match.Value.LastIndexOf("x") + 1, Match.Value.LastIndexOf("-") - Match.Value.LastIndexOf("x") - 1))
                        Finish = CInt(Match.Value.Substring(Match.Value.LastIndexOf("-") + 1))
                        For index As Integer = Start To Finish
                            Element.EpisodeNumber = index
                            Element.File = FileName
                            Element.Key = ""
                            Element.Node = Nothing
                            Collection.Add(Element)
                        Next
                    Next
                    ' Continue For moves on to the next file, so a file that matched a range
                    ' pattern is not parsed again by the single-episode patterns below, which
                    ' would also match the start of its range.
                    Continue For
                End If

                'S01ES01.ES04
                Regexp = New Text.RegularExpressions.Regex("\d{1,2}e\d{1,3}-\d{1,3}")
                ' Works as above with e as the separator: "1e03-04" gives season 1, episodes 3 and
                ' 4.
                Matches = Regexp.Matches(LCase(FileName))
                If Matches.Count > 0 Then
                    For Each Match In Matches
                        Element.SeasonNumber = CInt(Match.Value.Substring(0, Match.Value.LastIndexOf("e")))
                        Start = CInt(Match.Value.Substring(Match.Value.LastIndexOf("e") + 1, Match.Value.LastIndexOf("-") - Match.Value.LastIndexOf("e") - 1))
                        Finish = CInt(Match.Value.Substring(Match.Value.LastIndexOf("-") + 1))
                        For index As Integer = Start To Finish
                            Element.EpisodeNumber = index
                            Element.File = FileName
                            Element.Key = ""
                            Element.Node = Nothing
                            Collection.Add(Element)
                        Next
                    Next
                    Continue For
                End If

                'S02.ES01-04
                Regexp = New Text.RegularExpressions.Regex("\d{1,2}.e\d{1,3}-\d{1,3}")
                Matches = Regexp.Matches(LCase(FileName))
                If Matches.Count > 0 Then
                    For Each Match In Matches
                        Element.SeasonNumber = CInt(Match.Value.Substring(0, Match.Value.LastIndexOf("e")))
                        Start = CInt(Match.Value.Substring(Match.Value.LastIndexOf("e") + 1, Match.Value.LastIndexOf("-") - Match.Value.LastIndexOf("e") - 1))
                        Finish = CInt(Match.Value.Substring(Match.Value.LastIndexOf("-") + 1))
                        For index As Integer = Start To Finish
                            Element.EpisodeNumber = index
                            Element.File = FileName
                            Element.Key = ""
                            Element.Node = Nothing
                            Collection.Add(Element)
                        Next
                    Next
                    Continue For
                End If

                'S01Ex07
                Regexp = New Text.RegularExpressions.Regex("\d{1,2}x\d{1,3}")
                ' The single form "2x05" gives season 2, episode 5. It is tried only when no range
                ' pattern matched the file.
                Matches = Regexp.Matches(LCase(FileName))
                If Matches.Count > 0 Then
                    For Each Match In Matches
                        Element.SeasonNumber = CInt(Match.Value.Substring(0, Match.Value.LastIndexOf("x")))
                        Element.EpisodeNumber = CInt(Match.Value.Substring(Match.Value.LastIndexOf("x") + 1))
                        Element.File = FileName
                        Element.Key = ""
                        Element.Node = Nothing
                        Collection.Add(Element)
                    Next
                    Continue For
                End If

                'S01E07
                Regexp = New Text.RegularExpressions.Regex("s\d{1,2}e\d{1,3}")
                ' For "s01e07", the season is the text between the s and the e and the episode is
                ' the text after the e, giving season 1, episode 7.
                Matches = Regexp.Matches(LCase(FileName))
                If Matches.Count > 0 Then
                    For Each Match In Matches
                        Element.SeasonNumber = CInt(Match.Value.Substring(Match.Value.LastIndexOf("s") + 1, Match.Value.LastIndexOf("e") - Match.Value.LastIndexOf("s") - 1))
                        Element.EpisodeNumber = CInt(Match.Value.Substring(Match.Value.LastIndexOf("e") + 1))
                        Element.File = FileName
                        Element.Key = ""
                        Element.Node = Nothing
                        Collection.Add(Element)
                    Next
                    Continue For
                End If

                'S01.E07
                Regexp = New Text.RegularExpressions.Regex("s\d{1,2}.e\d{1,3}")
                Matches = Regexp.Matches(LCase(FileName))
                If Matches.Count > 0 Then
                    For Each Match In Matches
                        ' Subtracting 2 instead of 1 excludes the extra character between season
                        ' and e. In "s01.e07" the s is at index 0 and the e at index 4, so the
                        ' season is the 4 - 0 - 2 = 2 characters "01".
                        Element.SeasonNumber = CInt(Match.Value.Substring(Match.Value.LastIndexOf("s") + 1, Match.Value.LastIndexOf("e") - Match.Value.LastIndexOf("s") - 2))
                        Element.EpisodeNumber = CInt(Match.Value.Substring(Match.Value.LastIndexOf("e") + 1))
                        Element.File = FileName
                        Element.Key = ""
                        Element.Node = Nothing
                        Collection.Add(Element)
                    Next
                End If

            Catch ex As Exception

            End Try

        Next

        ' Files that match no pattern add nothing, so the returned collection can be empty.
        Return Collection

    End Function

    ''' <summary>
    ''' Counts DI itself plus, recursively, every subfolder whose name does not start with "_"; an
    ''' underscore folder is skipped together with everything below it. For a folder holding a and
    ''' _b, where a holds c, the result is 1 + (1 + 1) = 3. If listing a folder fails, the count
    ''' gathered so far for that level is kept.
    ''' </summary>
    Public Function CountDirs(ByVal DI As System.IO.DirectoryInfo) As Integer

        Dim Count As Integer = 1

        Try
            Dim DIs As System.IO.DirectoryInfo() = DI.GetDirectories
            For Each tDI As System.IO.DirectoryInfo In DIs
                If tDI.Name.StartsWith("_") = False Then
                    Count += CountDirs(tDI)
                End If
            Next
        Catch ex As Exception

        End Try

        Return Count

    End Function

    ''' <summary>
    ''' Maps one movie document into the shared &lt;info&gt; layout, tagged with source 0. It copies
    ''' the fields one by one, then builds the genre, actor, director, country and studio lists,
    ''' then copies the selected images and any mediainfo block. Nodes read outside a Try (name,
    ''' original_name, overview, runtime, certification, rating, categories, cast and countries)
    ''' must exist, or a NullReferenceException leaves the method. The result is the root of a new
    ''' document, so a caller that places it in another document must import it.
    ''' </summary>
    Public Function CreateMovieXML(ByVal XmlDoc As XmlDocument) As XmlElement

        Dim Node As XmlNode
        Dim Genres As String()
        Dim Xml As New XmlDocument
        Dim Element As XmlElement

        Genres = Nothing

        Xml.LoadXml("<info><source>0</source><id></id><imdb></imdb><url></url><trailer></trailer><title></title><original_title></original_title><sort_title></sort_title><tagline></tagline><plot></plot><year></year><runtime></runtime><certification></certification><rating></rating><genres></genres><studios></studios><countries></countries><actors></actors><directors></directors><images></images></info>")

        Xml.SelectSingleNode("//title").InnerText = XmlDoc.SelectSingleNode("//name").InnerText
        Xml.SelectSingleNode("//original_title").InnerText = XmlDoc.SelectSingleNode("//original_name").InnerText
        ' sort_title is the name with a leading article removed when the IgnoreArticles setting is
        ' on; see RemoveArticle.
        Xml.SelectSingleNode("//sort_title").InnerText = RemoveArticle(XmlDoc.SelectSingleNode("//name").InnerText)
        Xml.SelectSingleNode("//plot").InnerText = XmlDoc.SelectSingleNode("//overview").InnerText
        Xml.SelectSingleNode("//runtime").InnerText = XmlDoc.SelectSingleNode("//runtime").InnerText
        ' Leading dashes are stripped from the certification, so "-12" becomes "12".
        Xml.SelectSingleNode("//certification").InnerText = XmlDoc.SelectSingleNode("//certification").InnerText.TrimStart("-")
        ' Both "." and "," are normalised to the culture's decimal separator, so "7.5" and "7,5"
        ' end up identical.
        Xml.SelectSingleNode("//rating").InnerText = XmlDoc.SelectSingleNode("//rating").InnerText.Replace(".", NumberFormat.NumberDecimalSeparator).Replace(",", NumberFormat.NumberDecimalSeparator)
        Try
            ' year is the first four characters of released. A missing node, or a value shorter
            ' than four characters, throws and leaves year empty.
            Xml.SelectSingleNode("//year").InnerText = XmlDoc.SelectSingleNode("//released").InnerText.Substring(0, 4)
        Catch ex As Exception
            Xml.SelectSingleNode("//year").InnerText = ""
        End Try

        ' These five fields share one Try, so the first missing node stops the rest. For example,
        ' without imdb_id, the url, trailer and tagline fields stay empty even when the source has
        ' them.
        Try
            Xml.SelectSingleNode("//id").InnerText = XmlDoc.SelectSingleNode("//id").InnerText
            Xml.SelectSingleNode("//imdb").InnerText = XmlDoc.SelectSingleNode("//imdb_id").InnerText
            Xml.SelectSingleNode("//url").InnerText = XmlDoc.SelectSingleNode("//url").InnerText
            Xml.SelectSingleNode("//trailer").InnerText = XmlDoc.SelectSingleNode("//trailer").InnerText
            Xml.SelectSingleNode("//tagline").InnerText = XmlDoc.SelectSingleNode("//tagline").InnerText
        Catch ex As Exception

        End Try

        ' Genres come from a "|"-separated genres attribute on categories or, when that attribute
        ' is absent, from the name attribute of every element with type="genre". The same
        ' attribute-or-elements choice is made for actors, directors and countries below.
        If XmlDoc.SelectSingleNode("//categories").Attributes.GetNamedItem("genres") Is Nothing Then

            For Each Node In XmlDoc.SelectNodes("//*[@type='genre']")
                If Genres IsNot Nothing Then
                    ReDim Preserve Genres(UBound(Genres) + 1)
                Else
                    ReDim Genres(0)
                End If
                Genres(UBound(Genres)) = Node.Attributes.GetNamedItem("name").Value
            Next

        Else

            For Each Genre In Split(XmlDoc.SelectSingleNode("//categories").Attributes.GetNamedItem("genres").Value, "|")
                If Genres IsNot Nothing Then
                    ReDim Preserve Genres(UBound(Genres) + 1)
                Else
                    ReDim Genres(0)
                End If
                Genres(UBound(Genres)) = Genre
            Next

        End If

        ' With no genres the array is still Nothing, so Array.Sort throws and the catch leaves
        ' genres empty. Otherwise the genres are sorted before being added.
        Try

            Array.Sort(Genres)
            Node = Xml.SelectSingleNode("//genres")
            For Each Genre In Genres
                Element = Xml.CreateElement("genre")
                Element.InnerText = Genre
                Node.AppendChild(Element)
            Next

        Catch ex As Exception

        End Try

        Node = Xml.SelectSingleNode("//actors")

        If XmlDoc.SelectSingleNode("//cast").Attributes.GetNamedItem("actors") Is Nothing Then

            For Each tNode As XmlNode In XmlDoc.SelectNodes("//*[@job='Actor']")
                ' AppendChild returns the node it appended, so InnerText is set on the new actor
                ' element in the same statement.
                Node.AppendChild(Xml.CreateNode(XmlNodeType.Element, "actor", "")).InnerText = tNode.Attributes.GetNamedItem("name").Value
            Next

        Else

            For Each Actor In Split(XmlDoc.SelectSingleNode("//cast").Attributes.GetNamedItem("actors").Value, "|")
                Node.AppendChild(Xml.CreateNode(XmlNodeType.Element, "actor", "")).InnerText = Actor
            Next

        End If

        Node = Xml.SelectSingleNode("//directors")

        If XmlDoc.SelectSingleNode("//cast").Attributes.GetNamedItem("directors") Is Nothing Then

            For Each tNode As XmlNode In XmlDoc.SelectNodes("//*[@job='Director']")
                Node.AppendChild(Xml.CreateNode(XmlNodeType.Element, "director", "")).InnerText = tNode.Attributes.GetNamedItem("name").Value
            Next

        Else

            For Each Director In Split(XmlDoc.SelectSingleNode("//cast").Attributes.GetNamedItem("directors").Value, "|")
                Node.AppendChild(Xml.CreateNode(XmlNodeType.Element, "director", "")).InnerText = Director
            Next

        End If

        Node = Xml.SelectSingleNode("//countries")

        If XmlDoc.SelectSingleNode("//countries").Attributes.GetNamedItem("codes") Is Nothing Then

            For Each tNode As XmlNode In XmlDoc.SelectNodes("//country")
                Node.AppendChild(Xml.CreateNode(XmlNodeType.Element, "country", "")).InnerText = tNode.Attributes.GetNamedItem("code").Value
            Next

        Else

            For Each Country In Split(XmlDoc.SelectSingleNode("//countries").Attributes.GetNamedItem("codes").Value, "|")
                Node.AppendChild(Xml.CreateNode(XmlNodeType.Element, "country", "")).InnerText = Country
            Next

        End If

        Node = Xml.SelectSingleNode("//studios")

        For Each tNode As XmlNode In XmlDoc.SelectNodes("//studio")
            Node.AppendChild(Xml.CreateNode(XmlNodeType.Element, "studio", "")).InnerText = tNode.Attributes.GetNamedItem("name").Value
        Next

        Node = Xml.SelectSingleNode("//images")

        ' Only poster images of size cover or original, and backdrops of size thumb or original,
        ' are copied (deeply). They are matched by attribute on elements of any name.
        For Each tNode As XmlNode In XmlDoc.SelectNodes("//*[@type='poster' and (@size='cover' or @size='original')]")
            Node.AppendChild(Xml.ImportNode(tNode, True))
        Next

        For Each tNode As XmlNode In XmlDoc.SelectNodes("//*[@type='backdrop' and (@size='thumb' or @size='original')]")
            Node.AppendChild(Xml.ImportNode(tNode, True))
        Next

        ' Normalisation then applies only to elements named image. Width and height are dropped,
        ' cover and thumb both become preview, and backdrop becomes fanart, so this source ends up
        ' with the same poster/fanart and preview/original vocabulary as CreateMovieXML_CP.
        For Each tNode As XmlNode In Xml.SelectNodes("//image")
            tNode.Attributes.RemoveNamedItem("width")
            tNode.Attributes.RemoveNamedItem("height")
            If tNode.Attributes.GetNamedItem("size").Value = "cover" Then tNode.Attributes.GetNamedItem("size").Value = "preview"
            If tNode.Attributes.GetNamedItem("size").Value = "thumb" Then tNode.Attributes.GetNamedItem("size").Value = "preview"
            If tNode.Attributes.GetNamedItem("type").Value = "backdrop" Then tNode.Attributes.GetNamedItem("type").Value = "fanart"
        Next

        ' A mediainfo block in the source is carried over unchanged as the last child of info.
        If XmlDoc.SelectSingleNode("//mediainfo") IsNot Nothing Then
            Xml.DocumentElement.AppendChild(Xml.ImportNode(XmlDoc.SelectSingleNode("//mediainfo"), True))
        End If

        Return Xml.DocumentElement

    End Function

    ''' <summary>
    ''' Builds the same &lt;info&gt; layout as CreateMovieXML, tagged with source 1, from a
    ''' differently shaped document. Titles come from title and originaltitle, the certification is
    ''' chosen by GetCertification for the interface language, and the rating is the one of type
    ''' imdb. Genres, people, countries and studios come from plain element lists. title,
    ''' originaltitle, plot, runtime and year must exist; a missing rating only leaves the rating
    ''' empty.
    ''' </summary>
    Public Function CreateMovieXML_CP(ByVal XmlDoc As XmlDocument) As XmlElement

        Dim Node As XmlNode
        Dim Genres As String()
        Dim Xml As New XmlDocument
        Dim Element As XmlElement

        Genres = Nothing

        Xml.LoadXml("<info><source>1</source><id></id><imdb></imdb><url></url><trailer></trailer><title></title><original_title></original_title><sort_title></sort_title><tagline></tagline><plot></plot><year></year><runtime></runtime><certification></certification><rating></rating><genres></genres><studios></studios><countries></countries><actors></actors><directors></directors><images></images></info>")

        Xml.SelectSingleNode("//title").InnerText = XmlDoc.SelectSingleNode("//title").InnerText
        Xml.SelectSingleNode("//original_title").InnerText = XmlDoc.SelectSingleNode("//originaltitle").InnerText
        Xml.SelectSingleNode("//sort_title").InnerText = RemoveArticle(XmlDoc.SelectSingleNode("//title").InnerText)
        Xml.SelectSingleNode("//plot").InnerText = XmlDoc.SelectSingleNode("//plot").InnerText
        Xml.SelectSingleNode("//runtime").InnerText = XmlDoc.SelectSingleNode("//runtime").InnerText
        Xml.SelectSingleNode("//certification").InnerText = GetCertification(XmlDoc.SelectSingleNode("//certifications"))
        Try
            Xml.SelectSingleNode("//rating").InnerText = XmlDoc.SelectSingleNode("//rating[@type='imdb']").InnerText.Replace(".", NumberFormat.NumberDecimalSeparator).Replace(",", NumberFormat.NumberDecimalSeparator)
        Catch ex As Exception
            Xml.SelectSingleNode("//rating").InnerText = ""
        End Try
        Xml.SelectSingleNode("//year").InnerText = XmlDoc.SelectSingleNode("//year").InnerText

        Try
            Xml.SelectSingleNode("//id").InnerText = XmlDoc.SelectSingleNode("//id").InnerText
            Xml.SelectSingleNode("//imdb").InnerText = XmlDoc.SelectSingleNode("//id_imdb").InnerText
            Xml.SelectSingleNode("//url").InnerText = XmlDoc.SelectSingleNode("//url").InnerText
            Xml.SelectSingleNode("//trailer").InnerText = XmlDoc.SelectSingleNode("//trailer").InnerText
            Xml.SelectSingleNode("//tagline").InnerText = XmlDoc.SelectSingleNode("//tagline").InnerText
        Catch ex As Exception

        End Try

        ' Genre texts are collected and sorted as in CreateMovieXML. With none, the sort throws
        ' and genres stay empty.
        For Each Node In XmlDoc.SelectNodes("//genre")
            If Genres IsNot Nothing Then
                ReDim Preserve Genres(UBound(Genres) + 1)
            Else
                ReDim Genres(0)
            End If
            Genres(UBound(Genres)) = Node.InnerText
        Next

        Try

            Array.Sort(Genres)
            Node = Xml.SelectSingleNode("//genres")
            For Each Genre In Genres
                Element = Xml.CreateElement("genre")
                Element.InnerText = Genre
                Node.AppendChild(Element)
            Next

        Catch ex As Exception

        End Try

        Node = Xml.SelectSingleNode("//actors")
        ' Every person element becomes an actor, taking its name attribute.
        For Each tNode As XmlNode In XmlDoc.SelectNodes("//person")
            Node.AppendChild(Xml.CreateNode(XmlNodeType.Element, "actor", "")).InnerText = tNode.Attributes.GetNamedItem("name").Value
        Next

        Node = Xml.SelectSingleNode("//directors")
        For Each tNode As XmlNode In XmlDoc.SelectNodes("//director")
            ' Director text has "(II)" removed and is trimmed, so "Name (II)" becomes "Name".
            Node.AppendChild(Xml.CreateNode(XmlNodeType.Element, "director", "")).InnerText = tNode.InnerText.Replace("(II)", "").Trim
        Next

        Node = Xml.SelectSingleNode("//countries")
        For Each tNode As XmlNode In XmlDoc.SelectNodes("//country")
            ' Country names are turned into two-letter codes by GetCountryCode. A name it does not
            ' know still adds a country element, but an empty one.
            Node.AppendChild(Xml.CreateNode(XmlNodeType.Element, "country", "")).InnerText = GetCountryCode(tNode.InnerText)
        Next

        Node = Xml.SelectSingleNode("//studios")
        For Each tNode As XmlNode In XmlDoc.SelectNodes("//studio")
            Node.AppendChild(Xml.CreateNode(XmlNodeType.Element, "studio", "")).InnerText = tNode.InnerText
        Next

        Node = Xml.SelectSingleNode("//images")
        ' Here the type values are capitalised (Poster and Fanart), and the preview and original
        ' sizes are kept as they are. Only type is lowercased below, giving poster and fanart as
        ' in CreateMovieXML.
        For Each tNode As XmlNode In XmlDoc.SelectNodes("//*[@type='Poster' and (@size='preview' or @size='original')]")
            Node.AppendChild(Xml.ImportNode(tNode, True))
        Next
        For Each tNode As XmlNode In XmlDoc.SelectNodes("//*[@type='Fanart' and (@size='preview' or @size='original')]")
            Node.AppendChild(Xml.ImportNode(tNode, True))
        Next

        For Each tNode As XmlNode In Xml.SelectNodes("//image")
            tNode.Attributes.RemoveNamedItem("width")
            tNode.Attributes.RemoveNamedItem("height")
            tNode.Attributes.GetNamedItem("type").Value = tNode.Attributes.GetNamedItem("type").Value.ToLower
        Next

        If XmlDoc.SelectSingleNode("//mediainfo") IsNot Nothing Then
            Xml.DocumentElement.AppendChild(Xml.ImportNode(XmlDoc.SelectSingleNode("//mediainfo"), True))
        End If

        Return Xml.DocumentElement

    End Function

    ''' <summary>
    ''' Builds a series &lt;info&gt; document from two files read from disk: one holds the series
    ''' and its Episode records, the other lists BannerPath entries. It then adds one
    ''' &lt;episode&gt; child per episode found in VideoFiles. Parsed episodes are matched to
    ''' Episode records by season and episode number, keyed, collected in the shared Episodes
    ''' collection and sorted by key before being written, so the episode children appear in key
    ''' order. Episodes and VideoFiles must be set before the call, and files with no matching
    ''' record are left out.
    ''' </summary>
    Public Function CreateTVShowXML(ByVal InfoFile As String, ByVal ImageFile As String) As XmlElement

        Dim Node As XmlNode
        Dim Element As XmlElement
        Dim xmlInfo As New XmlDocument
        Dim xmlImage As New XmlDocument
        Dim Xml As New XmlDocument

        xmlInfo.Load(InfoFile)
        xmlImage.Load(ImageFile)

        Xml.LoadXml("<info><id></id><imdb></imdb><title></title><sort_title></sort_title><plot></plot><year></year><rating></rating><genres></genres><network></network><actors></actors><images></images></info>")

        Xml.SelectSingleNode("//id").InnerText = xmlInfo.SelectSingleNode("//id").InnerText
        Xml.SelectSingleNode("//imdb").InnerText = xmlInfo.SelectSingleNode("//IMDB_ID").InnerText
        Xml.SelectSingleNode("//title").InnerText = xmlInfo.SelectSingleNode("//SeriesName").InnerText
        ' sort_title here is the plain series name; RemoveArticle is not applied, unlike in the
        ' movie builders.
        Xml.SelectSingleNode("//sort_title").InnerText = xmlInfo.SelectSingleNode("//SeriesName").InnerText
        Xml.SelectSingleNode("//plot").InnerText = xmlInfo.SelectSingleNode("//Overview").InnerText
        Try
            Xml.SelectSingleNode("//year").InnerText = xmlInfo.SelectSingleNode("//FirstAired").InnerText.Substring(0, 4)
        Catch ex As Exception
            Xml.SelectSingleNode("//year").InnerText = ""
        End Try
        Xml.SelectSingleNode("//rating").InnerText = xmlInfo.SelectSingleNode("//Rating").InnerText.Replace(".", NumberFormat.NumberDecimalSeparator).Replace(",", NumberFormat.NumberDecimalSeparator)

        Node = Xml.SelectSingleNode("//genres")
        ' Genre and actor lists are "|"-separated with empty parts skipped, so "|Drama|Comedy|"
        ' adds two genres.
        For Each Genre In Split(xmlInfo.SelectSingleNode("//Genre").InnerText, "|")
            If Genre <> "" Then
                Element = Xml.CreateElement("genre")
                Element.InnerText = Genre
                Node.AppendChild(Element)
            End If
        Next

        Xml.SelectSingleNode("//network").InnerText = xmlInfo.SelectSingleNode("//Network").InnerText

        Node = Xml.SelectSingleNode("//actors")
        For Each Actor In Split(xmlInfo.SelectSingleNode("//Actors").InnerText, "|")
            If Actor <> "" Then
                Element = Xml.CreateElement("actor")
                Element.InnerText = Actor
                Node.AppendChild(Element)
            End If
        Next

        Node = Xml.SelectSingleNode("//images")

        ' Each BannerPath is classified by substrings of its path: "graphical" gives a banner,
        ' "fanart" a fanart and "posters" a poster. A path can land in more than one list or in
        ' none, and the order follows the image file.
        For Each tNode As XmlNode In xmlImage.SelectNodes("//BannerPath")
            If tNode.InnerText.Contains("graphical") Then
                Element = Xml.CreateElement("banner")
                Element.InnerText = tNode.InnerText
                Node.AppendChild(Element)
            End If
            If tNode.InnerText.Contains("fanart") Then
                Element = Xml.CreateElement("fanart")
                Element.InnerText = tNode.InnerText
                Node.AppendChild(Element)
            End If
            If tNode.InnerText.Contains("posters") Then
                Element = Xml.CreateElement("poster")
                Element.InnerText = tNode.InnerText
                Node.AppendChild(Element)
            End If
        Next

        'Iterate through files and look for Episode information
        Episodes.Clear()
        ' ParsedEpisode is a copy of the stored structure, so the Key and Node set below exist
        ' only on this copy until Episodes.Add stores it. Only the first Episode record with equal
        ' numbers is used, and Val turns an empty number into 0.
        For Each ParsedEpisode In GetEpisodes(VideoFiles)
            For Each tNode As XmlNode In xmlInfo.GetElementsByTagName("Episode")
                If Val(tNode.SelectSingleNode("SeasonNumber").InnerText) = ParsedEpisode.SeasonNumber And Val(tNode.SelectSingleNode("EpisodeNumber").InnerText) = ParsedEpisode.EpisodeNumber Then
                    ' Season 0 records are not ordered by their own season. They are placed among
                    ' the regular episodes through their airsafter_season, airsbefore_season and
                    ' airsbefore_episode elements, which must be present.
                    If ParsedEpisode.SeasonNumber = 0 Then
                        If tNode.SelectSingleNode("airsafter_season").InnerText <> "" Then
                            ' Keys take the form season_position_number, zero-padded so that
                            ' string order matches numeric order. A record with airsafter_season 2
                            ' gives "02_999_EEE", after every regular episode of season 2. One
                            ' with airsbefore_season 3 and airsbefore_episode 1 gives
                            ' "03_000_EEE", before that season's first episode. One airing before
                            ' episode 7 of season 3 gives "03_006_EEE", right after "03_006_000",
                            ' which is regular episode 6.
                            ParsedEpisode.Key = String.Format("{0:00}_999_{1:000}", Val(tNode.SelectSingleNode("airsafter_season").InnerText), ParsedEpisode.EpisodeNumber)
                        ElseIf Val(tNode.SelectSingleNode("airsbefore_episode").InnerText) = 1 Then
                            ParsedEpisode.Key = String.Format("{0:00}_000_{1:000}", Val(tNode.SelectSingleNode("airsbefore_season").InnerText), ParsedEpisode.EpisodeNumber)
                        Else
                            ParsedEpisode.Key = String.Format("{0:00}_{1:000}_{2:000}", Val(tNode.SelectSingleNode("airsbefore_season").InnerText), Val(tNode.SelectSingleNode("airsbefore_episode").InnerText) - 1, ParsedEpisode.EpisodeNumber)
                        End If
                    Else
                        ' A regular episode, such as season 2 episode 5, gets "02_005_000". The
                        ' padding holds for seasons up to 99 and episodes up to 999.
                        ParsedEpisode.Key = String.Format("{0:00}_{1:000}_000", ParsedEpisode.SeasonNumber, ParsedEpisode.EpisodeNumber)
                    End If
                    ParsedEpisode.Node = tNode
                    Episodes.Add(ParsedEpisode)
                    ' Exit For stops at the first matching record, so each parsed episode is added
                    ' at most once.
                    Exit For
                End If
            Next
        Next

        'Sort the collection of episodes
        SortCollection(Episodes, "Key", True)

        'Add info for each episode
        For Each ParsedEpisode As Episode In Episodes
            ' Each episode is filled into a freshly loaded <episode> template and then imported
            ' into Xml, so every episode gets its own copy.
            xmlInfo.LoadXml("<episode season='' episode='' key=''><title></title><plot></plot><aired></aired><rating></rating><director></director><image></image><file></file></episode>")
            Element = xmlInfo.DocumentElement
            Node = ParsedEpisode.Node
            ' The attributes hold the season and episode numbers unpadded and the Key padded, so
            ' season 2 episode 5 has season "2", episode "5" and key "02_005_000". UpdateTVShowXML
            ' builds file and folder names from these values.
            Element.Attributes.GetNamedItem("season").Value = ParsedEpisode.SeasonNumber
            Element.Attributes.GetNamedItem("episode").Value = ParsedEpisode.EpisodeNumber
            Element.Attributes.GetNamedItem("key").Value = ParsedEpisode.Key
            Element.SelectSingleNode("title").InnerText = Node.SelectSingleNode("EpisodeName").InnerText
            Element.SelectSingleNode("plot").InnerText = Node.SelectSingleNode("Overview").InnerText
            Element.SelectSingleNode("aired").InnerText = Node.SelectSingleNode("FirstAired").InnerText
            Element.SelectSingleNode("rating").InnerText = Node.SelectSingleNode("Rating").InnerText
            Element.SelectSingleNode("rating").InnerText = Node.SelectSingleNode("Rating").InnerText
            Element.SelectSingleNode("director").InnerText = Node.SelectSingleNode("Director").InnerText
            Element.SelectSingleNode("image").InnerText = Node.SelectSingleNode("filename").InnerText
            ' file keeps the full path from VideoFiles, which UpdateTVShowXML checks to decide
            ' whether the episode still exists.
            Element.SelectSingleNode("file").InnerText = ParsedEpisode.File
            ' Episodes are appended after the fixed children of info, in sorted key order.
            Xml.SelectSingleNode("//info").AppendChild(Xml.ImportNode(Element, True))
        Next

        Return Xml.DocumentElement

    End Function

    ''' <summary>
    ''' Refreshes an existing series document in place from newly fetched series and image files.
    ''' The image list is rebuilt, and episodes whose file has disappeared are removed together with
    ''' their episode image and interface folder in the workspace. Episodes found in VideoFiles but
    ''' not yet in the document are appended. Finally, if the show's banner or poster is missing
    ''' from its data folder, an asynchronous download of it starts on PosterDownload. Like
    ''' CreateTVShowXML, it needs Episodes and VideoFiles set beforehand.
    ''' </summary>
    Public Sub UpdateTVShowXML(ByRef XmlInfo As XmlDocument, ByVal InfoFile As String, ByVal ImageFile As String)

        Dim Node As XmlNode
        Dim Element As XmlElement
        Dim xmlInfoFile As New XmlDocument
        Dim xmlImage As New XmlDocument
        ' The show's data folder and interface folder are both named after the item's filename
        ' element; the interface entries sit under a fixed 01 subfolder.
        Dim ShowFolder As String = My.Settings.Workspace & "\data\" & XmlInfo.SelectSingleNode("//item/filename").InnerText
        Dim InterfacePath As String = My.Settings.Workspace & "\interface\01\" & XmlInfo.SelectSingleNode("//item/filename").InnerText

        xmlInfoFile.Load(InfoFile)
        xmlImage.Load(ImageFile)

        'Update images
        Node = XmlInfo.SelectSingleNode("//images")
        ' RemoveAll clears the children and attributes of images before the lists are rebuilt with
        ' the same substring rules as in CreateTVShowXML.
        Node.RemoveAll()
        For Each tNode As XmlNode In xmlImage.SelectNodes("//BannerPath")
            If tNode.InnerText.Contains("graphical") Then
                Element = XmlInfo.CreateElement("banner")
                Element.InnerText = tNode.InnerText
                Node.AppendChild(Element)
            End If
            If tNode.InnerText.Contains("fanart") Then
                Element = XmlInfo.CreateElement("fanart")
                Element.InnerText = tNode.InnerText
                Node.AppendChild(Element)
            End If
            If tNode.InnerText.Contains("posters") Then
                Element = XmlInfo.CreateElement("poster")
                Element.InnerText = tNode.InnerText
                Node.AppendChild(Element)
            End If
        Next

        'Remove deleted episodes
        Dim ToRemove As String() = Nothing
        ' Keys are collected first and removed in a second pass, because GetElementsByTagName
        ' returns a live list that would skip nodes if they were removed while it is being
        ' iterated.
        For Each tNode As XmlNode In XmlInfo.GetElementsByTagName("episode")
            If File.Exists(tNode.SelectSingleNode("file").InnerText) = False Then
                If ToRemove IsNot Nothing Then
                    ReDim Preserve ToRemove(UBound(ToRemove) + 1)
                Else
                    ReDim ToRemove(0)
                End If
                ToRemove(UBound(ToRemove)) = tNode.Attributes.GetNamedItem("key").Value
            End If
        Next
        If ToRemove IsNot Nothing Then
            For Each Key As String In ToRemove
                Node = XmlInfo.SelectSingleNode("//episode[@key='" & Key & "']")
                Node.ParentNode.RemoveChild(Node)
                ' For key "02_005_000" with season 2 and episode 5, this deletes "<data
                ' folder>\2x5.jpg" and the folder "<interface folder>\02\02_005_000" with its
                ' contents. File.Delete does nothing when the image is already gone.
                File.Delete(ShowFolder & "\" & Node.Attributes.GetNamedItem("season").Value & "x" & Node.Attributes.GetNamedItem("episode").Value & ".jpg")
                Directory.Delete(InterfacePath & "\" & Node.Attributes.GetNamedItem("key").Value.Substring(0, 2) & "\" & Node.Attributes.GetNamedItem("key").Value, True)
            Next
        End If

        'Iterate through files and look for Episode information
        Episodes.Clear()
        ' Matching and keying repeat those of CreateTVShowXML, so an unchanged file yields the
        ' same key it got when it was first added.
        For Each ParsedEpisode In GetEpisodes(VideoFiles)
            For Each tNode As XmlNode In xmlInfoFile.GetElementsByTagName("Episode")
                If Val(tNode.SelectSingleNode("SeasonNumber").InnerText) = ParsedEpisode.SeasonNumber And Val(tNode.SelectSingleNode("EpisodeNumber").InnerText) = ParsedEpisode.EpisodeNumber Then
                    If ParsedEpisode.SeasonNumber = 0 Then
                        If tNode.SelectSingleNode("airsafter_season").InnerText <> "" Then
                            ParsedEpisode.Key = String.Format("{0:00}_999_{1:000}", Val(tNode.SelectSingleNode("airsafter_season").InnerText), ParsedEpisode.EpisodeNumber)
                        ElseIf Val(tNode.SelectSingleNode("airsbefore_episode").InnerText) = 1 Then
                            ParsedEpisode.Key = String.Format("{0:00}_000_{1:000}", Val(tNode.SelectSingleNode("airsbefore_season").InnerText), ParsedEpisode.EpisodeNumber)
                        Else
                            ParsedEpisode.Key = String.Format("{0:00}_{1:000}_{2:000}", Val(tNode.SelectSingleNode("airsbefore_season").InnerText), Val(tNode.SelectSingleNode("airsbefore_episode").InnerText) - 1, ParsedEpisode.EpisodeNumber)
                        End If
                    Else
                        ParsedEpisode.Key = String.Format("{0:00}_{1:000}_000", ParsedEpisode.SeasonNumber, ParsedEpisode.EpisodeNumber)
                    End If
                    ParsedEpisode.Node = tNode
                    Episodes.Add(ParsedEpisode)
                    Exit For
                End If
            Next
        Next

        'Sort the collection of episodes
        SortCollection(Episodes, "Key", True)

        'Add info for new episodes
        For Each ParsedEpisode As Episode In Episodes
            ' Only keys not already in the document are added, and they are appended at the end.
            ' After an update, the document therefore lists the existing episodes first, then the
            ' new ones in key order.
            If XmlInfo.SelectSingleNode("//episode[@key='" & ParsedEpisode.Key & "']") Is Nothing Then
                xmlInfoFile.LoadXml("<episode season='' episode='' key=''><title></title><plot></plot><aired></aired><rating></rating><director></director><image></image><file></file></episode>")
                Element = xmlInfoFile.DocumentElement
                Node = ParsedEpisode.Node
                Element.Attributes.GetNamedItem("season").Value = ParsedEpisode.SeasonNumber
                Element.Attributes.GetNamedItem("episode").Value = ParsedEpisode.EpisodeNumber
                Element.Attributes.GetNamedItem("key").Value = ParsedEpisode.Key
                Element.SelectSingleNode("title").InnerText = Node.SelectSingleNode("EpisodeName").InnerText
                Element.SelectSingleNode("plot").InnerText = Node.SelectSingleNode("Overview").InnerText
                Element.SelectSingleNode("aired").InnerText = Node.SelectSingleNode("FirstAired").InnerText
                Element.SelectSingleNode("rating").InnerText = Node.SelectSingleNode("Rating").InnerText
                Element.SelectSingleNode("rating").InnerText = Node.SelectSingleNode("Rating").InnerText
                Element.SelectSingleNode("director").InnerText = Node.SelectSingleNode("Director").InnerText
                Element.SelectSingleNode("image").InnerText = Node.SelectSingleNode("filename").InnerText
                Element.SelectSingleNode("file").InnerText = ParsedEpisode.File
                XmlInfo.SelectSingleNode("//info").AppendChild(XmlInfo.ImportNode(Element, True))
            End If
        Next

        ' The template decides which artwork is fetched: a tv/banner element in it asks for
        ' banner.jpg, otherwise poster.jpg is fetched. An existing file is never replaced.
        If CurrentTemplate.Xml.SelectSingleNode("//template/tv/banner") IsNot Nothing Then
            If File.Exists(ShowFolder & "\banner.jpg") = False Then
                Try
                    Node = XmlInfo.SelectSingleNode("//banner")
                    ' A WebClient accepts only one asynchronous call at a time, so this loop
                    ' spins, blocking the calling thread, until any earlier transfer on
                    ' PosterDownload finishes. The download then runs in the background after this
                    ' method returns. The first banner element in the document is used; if there
                    ' is none, the null reference is caught and nothing is fetched.
                    Do
                    Loop While PosterDownload.IsBusy
                    PosterDownload.DownloadFileAsync(New System.Uri("http://www.thetvdb.com/banners/" & Node.InnerText), ShowFolder & "\banner.jpg")
                Catch ex As Exception

                End Try
            End If
        Else
            If File.Exists(ShowFolder & "\poster.jpg") = False Then
                Try
                    Node = XmlInfo.SelectSingleNode("//poster")
                    ' Waits the same way as above, then fetches the first poster element.
                    Do
                    Loop While PosterDownload.IsBusy
                    PosterDownload.DownloadFileAsync(New System.Uri("http://www.thetvdb.com/banners/" & Node.InnerText), ShowFolder & "\poster.jpg")
                Catch ex As Exception

                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Applies an alpha mask. The mask file is drawn stretched to the image size, and each pixel of
    ''' bmImage whose alpha exceeds the mask's alpha at that point takes the mask alpha while
    ''' keeping its colour. Masking only ever lowers opacity: a pixel of alpha 255 under mask alpha
    ''' 128 becomes 128, while mask alpha 255 leaves it unchanged. Any failure, such as a missing
    ''' mask file, is swallowed and leaves bmImage as far as processing had got.
    ''' </summary>
    Public Sub MaskImage(ByVal Mask As String, ByRef bmImage As Bitmap)

        Dim tColor As Color
        Dim mColor As Color
        Dim x, y As Integer
        Dim bmMask As Bitmap
        Dim objGraphic As Drawing.Graphics

        Try

            bmMask = New Bitmap(bmImage.Width, bmImage.Height)
            objGraphic = Drawing.Graphics.FromImage(bmMask)
            objGraphic.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            objGraphic.CompositingQuality = Drawing2D.CompositingQuality.Default
            objGraphic.DrawImage(Drawing.Image.FromFile(NativePath(Mask)), 0, 0, bmImage.Width, bmImage.Height)

            ' GetPixel and SetPixel are called once per pixel, so the cost grows with width times
            ' height.
            For y = 0 To bmImage.Height - 1
                For x = 0 To bmImage.Width - 1
                    tColor = bmImage.GetPixel(x, y)
                    mColor = bmMask.GetPixel(x, y)
                    If mColor.A < tColor.A Then bmImage.SetPixel(x, y, Color.FromArgb(mColor.A, tColor.R, tColor.G, tColor.B))
                Next x
            Next y

            bmMask.Dispose()
            objGraphic.Dispose()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Recursively copies Source into Destination, creating folders as needed. Without Overwrite,
    ''' files already present in the target are kept; with it, they are replaced. A missing Source
    ''' does nothing. An exception stops the remaining files and subfolders at that level, but each
    ''' subfolder is copied in its own call with its own Try, so a failure deeper down does not stop
    ''' its siblings.
    ''' </summary>
    Public Sub CopyDirectory(ByVal Source As String, ByVal Destination As String, Optional ByVal Overwrite As Boolean = False)

        Dim diSource As New DirectoryInfo(Source)
        Dim diTarget As New DirectoryInfo(Destination)

        Try
            If diSource.Exists Then
                If Not diTarget.Exists Then
                    diTarget.Create()
                End If

                For Each fi As FileInfo In diSource.GetFiles
                    If Overwrite Then
                        fi.CopyTo(Path.Combine(diTarget.FullName, fi.Name), True)
                    Else
                        'Copy the file only if it doesn't exist
                        If Not File.Exists(Path.Combine(diTarget.FullName, fi.Name)) Then
                            fi.CopyTo(Path.Combine(diTarget.FullName, fi.Name), False)
                        End If
                    End If
                Next fi

                'Recursion
                For Each di As DirectoryInfo In diSource.GetDirectories
                    CopyDirectory(di.FullName, Path.Combine(diTarget.FullName, di.Name), Overwrite)
                Next di
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Stores its results in the module fields rather than returning them. base64_UserName is the
    ''' Base64 of the UTF-8 lowercased user name; for example, "abc" gives "YWJj". sha1_Password is
    ''' the lowercase hex SHA-1 of the lowercased user name followed by the password exactly as
    ''' typed. Only the password's case matters: "ABC" and "abc" give the same results. The hash is
    ''' 20 bytes, so sha1_Password is always 40 characters.
    ''' </summary>
    Public Sub EncodeCredentials(ByVal CPUser As String, ByVal CPPassword As String)

        Dim SHA1 As New System.Security.Cryptography.SHA1CryptoServiceProvider

        base64_UserName = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(CPUser.ToLower))

        sha1_Password = ""
        For Each HashByte As Byte In SHA1.ComputeHash(System.Text.Encoding.UTF8.GetBytes(CPUser.ToLower & CPPassword))
            sha1_Password += HashByte.ToString("x2")
        Next

    End Sub

    ''' <summary>
    ''' Picks the certification for the interface language, read from id 0. de, es, fr and nl use
    ''' their own country's entry, and en uses UK or USA according to the Certification setting (0
    ''' or 1). Any other language, setting value or missing entry gives "". The "//" expression
    ''' searches the whole document that Node belongs to, not only the part below Node.
    ''' </summary>
    Private Function GetCertification(ByVal Node As XmlNode) As String

        Dim Certification As String = ""

        Try

            Select Case GetString("0")
                Case "de"
                    Certification = Node.SelectSingleNode("//certification[@nation='Germany']").InnerText
                Case "es"
                    Certification = Node.SelectSingleNode("//certification[@nation='Spain']").InnerText
                Case "fr"
                    Certification = Node.SelectSingleNode("//certification[@nation='France']").InnerText
                Case "en"
                    Select Case My.Settings.Certification
                        Case 0
                            Certification = Node.SelectSingleNode("//certification[@nation='UK']").InnerText
                        Case 1
                            Certification = Node.SelectSingleNode("//certification[@nation='USA']").InnerText
                    End Select
                Case "nl"
                    Certification = Node.SelectSingleNode("//certification[@nation='Netherlands']").InnerText
            End Select

        Catch ex As Exception

        End Try

        Return Certification

    End Function

    ''' <summary>
    ''' Maps a lowercased country name, in the French forms listed, to its two-letter code. The
    ''' comparison is exact, accents included, and any other name gives "".
    ''' </summary>
    Private Function GetCountryCode(ByVal Country As String) As String

        Dim Code As String = ""

        Select Case Country.ToLower
            Case "arménie"
                Code = "AM"
            Case "argentine"
                Code = "AR"
            Case "autriche"
                Code = "AT"
            Case "australie"
                Code = "AU"
            Case "azerbaïdjan"
                Code = "AZ"
            Case "bosnie-herzégovine"
                Code = "BA"
            Case "belgique"
                Code = "BE"
            Case "bulgarie"
                Code = "BG"
            Case "brésil"
                Code = "BR"
            Case "canada"
                Code = "CA"
            Case "suisse"
                Code = "CH"
            Case "chili"
                Code = "CL"
            Case "chine"
                Code = "CN"
            Case "colombie"
                Code = "CO"
            Case "république tchèque"
                Code = "CZ"
            Case "allemagne"
                Code = "DE"
            Case "danemark"
                Code = "DK"
            Case "estonie"
                Code = "EE"
            Case "espagne"
                Code = "ES"
            Case "finlande"
                Code = "FI"
            Case "france"
                Code = "FR"
            Case "grande-bretagne"
                Code = "GB"
            Case "géorgie"
                Code = "GE"
            Case "grèce"
                Code = "GR"
            Case "hong-kong"
                Code = "HK"
            Case "croatie"
                Code = "HR"
            Case "hongrie"
                Code = "HU"
            Case "indonésie"
                Code = "ID"
            Case "irlande"
                Code = "IE"
            Case "israël"
                Code = "IL"
            Case "inde"
                Code = "IN"
            Case "iran"
                Code = "IR"
            Case "islande"
                Code = "IS"
            Case "italie"
                Code = "IT"
            Case "japon"
                Code = "JP"
            Case "corée du sud"
                Code = "KR"
            Case "lituanie"
                Code = "LT"
            Case "lettonie"
                Code = "LV"
            Case "macédoine"
                Code = "MK"
            Case "mexique"
                Code = "MX"
            Case "malaisie"
                Code = "MY"
            Case "pays-bas"
                Code = "NL"
            Case "norvège"
                Code = "NO"
            Case "nouvelle-zélande"
                Code = "NZ"
            Case "pérou"
                Code = "PE"
            Case "philippines"
                Code = "PH"
            Case "pologne"
                Code = "PL"
            Case "portugal"
                Code = "PT"
            Case "roumanie"
                Code = "RO"
            Case "serbie"
                Code = "RS"
            Case "russie"
                Code = "RU"
            Case "suède"
                Code = "SE"
            Case "singapour"
                Code = "SG"
            Case "slovénie"
                Code = "SI"
            Case "slovaquie"
                Code = "SK"
            Case "thaïlande"
                Code = "TH"
            Case "turquie"
                Code = "TR"
            Case "taïwan"
                Code = "TW"
            Case "ukraine"
                Code = "UA"
            Case "u.s.a."
                Code = "US"
            Case "vietnam"
                Code = "VN"
        End Select

        Return Code

    End Function

    ''' <summary>
    ''' ANSI entry points of the Windows networking library, which LetterToUNC uses to enumerate
    ''' connected network resources.
    ''' </summary>
    Private Declare Function WNetOpenEnum Lib "mpr.dll" Alias "WNetOpenEnumA" (ByVal dwScope As Integer, ByVal dwType As Integer, ByVal dwUsage As Integer, ByRef lpNetResource As NETRESOURCE, ByRef lphEnum As Integer) As Integer
    Private Declare Function WNetEnumResource Lib "mpr.dll" Alias "WNetEnumResourceA" (ByVal hEnum As Integer, ByRef lpcCount As Integer, ByRef lpBuffer As NETRESOURCE, ByRef lpBufferSize As Integer) As Integer
    Private Declare Function WNetCloseEnum Lib "mpr.dll" (ByVal hEnum As Integer) As Integer
    ''' <summary>
    ''' Enumeration type and scope: resources of any type that are currently connected.
    ''' </summary>
    Private Const RESOURCETYPE_ANY As Short = &H0
    Private Const RESOURCE_CONNECTED As Short = &H1
    ''' <summary>
    ''' Mirrors the native resource record, with its four string fields held as raw addresses in
    ''' Integer fields that LetterToUNC reads with Marshal.PtrToStringAnsi. Each Integer field is 4
    ''' bytes, so Len of this structure is 32.
    ''' </summary>
    Private Structure NETRESOURCE
        Dim dwScope As Integer
        Dim dwType As Integer
        Dim dwDisplayType As Integer
        Dim dwUsage As Integer
        Dim lpLocalName As Integer
        Dim lpRemoteName As Integer
        Dim lpComment As Integer
        Dim lpProvider As Integer
    End Structure

    ''' <summary>
    ''' Returns the remote name of the connected network resource whose local name equals
    ''' DriveLetter, ignoring case; for example, "\\host\share" for "Z:". It returns "" when the
    ''' letter is not a network connection or when the enumeration fails. Only entries that have a
    ''' local name are compared, so DriveLetter must be in the "Z:" form that GetDunePath passes.
    ''' </summary>
    Public Function LetterToUNC(ByRef DriveLetter As String) As String

        Dim NetR(1023) As NETRESOURCE
        Dim x, cb, cEntries As Integer, hEnum As Integer, RemoteName As String
        Dim LocalName As String, rc As Integer
        Dim UNCName As String
        Dim AddrForDeref As IntPtr
        rc = WNetOpenEnum(RESOURCE_CONNECTED, RESOURCETYPE_ANY, 0, NetR(0), hEnum)
        UNCName = ""
        If rc = 0 And hEnum <> 0 Then
            cEntries = 1024
            ' The buffer size is passed in bytes: 32 bytes per record times 1024 records gives
            ' 32768.
            cb = (Len(NetR(0)) * 1024)
            rc = WNetEnumResource(hEnum, cEntries, NetR(0), cb)
            If rc = 0 Then
                For x = 0 To cEntries - 1
                    LocalName = ""
                    If NetR(x).lpLocalName <> 0 Then
                        AddrForDeref = New IntPtr(NetR(x).lpLocalName)
                        LocalName = Runtime.InteropServices.Marshal.PtrToStringAnsi(AddrForDeref)
                    End If
                    If UCase(LocalName) = UCase(DriveLetter) Then
                        RemoteName = ""
                        If NetR(x).lpRemoteName <> 0 Then
                            AddrForDeref = New IntPtr(NetR(x).lpRemoteName)
                            RemoteName = Runtime.InteropServices.Marshal.PtrToStringAnsi(AddrForDeref)
                        End If
                        UNCName = RemoteName
                        Exit For
                    End If
                Next x
            End If
        End If
        rc = WNetCloseEnum(hEnum)
        Return UNCName

    End Function

    ''' <summary>
    ''' Lets a template override a stock image. The file in the template folder is returned when it
    ''' exists; otherwise the same name under the images folder, relative to the current directory,
    ''' is returned. Image may include a subpath, which is joined with a backslash in both cases.
    ''' </summary>
    Public Function GetImage(ByVal Image As String) As String

        If File.Exists(CurrentTemplate.Path & "\" & Image) Then
            Return CurrentTemplate.Path & "\" & Image
        End If

        Return "images\" & Image

    End Function

    ''' <summary>
    ''' When IgnoreArticles is on, strips the first matching leading article in the comma-separated
    ''' Articles setting and capitalises what remains. An article without an apostrophe must be
    ''' followed by a space, so "the" turns "The Matrix" into "Matrix" but leaves "Theory" alone. An
    ''' article with an apostrophe is matched as written, so "l'" turns "l'avion" into "Avion".
    ''' Matching ignores case. With the setting off, or with no match, Title comes back unchanged.
    ''' </summary>
    Public Function RemoveArticle(ByVal Title As String) As String
        If My.Settings.IgnoreArticles = True Then
            For Each Article As String In Split(My.Settings.Articles, ",")
                If Article.Contains("'") = False Then
                    Article = Article & " "
                End If
                Article = Article.ToLower
                Try
                    If Title.ToLower.StartsWith(Article) = True Then
                        Title = Title.Substring(Len(Article))
                        Return Title.Substring(0, 1).ToUpper & Title.Substring(1)
                    End If
                Catch ex As Exception

                End Try
            Next
        End If
        Return Title
    End Function

    ''' <summary>
    ''' Upgrades shortcuts.xml in the workspace. Every shortcut element without a type attribute
    ''' gets type 1 if it has no path attribute and type 2 if it has one, and the file is then saved
    ''' back. Entries that already have a type are untouched, so running this again changes nothing.
    ''' A missing or unreadable file is ignored silently.
    ''' </summary>
    Public Sub MigrateShortcuts()

        Dim Xml As XmlDocument
        Dim Node As XmlNode

        Xml = New XmlDocument
        Try
            Xml.Load(My.Settings.Workspace & "\shortcuts.xml")
            For Each Node In Xml.SelectNodes("//shortcut")
                If Node.Attributes.GetNamedItem("type") Is Nothing Then
                    If Node.Attributes.GetNamedItem("path") Is Nothing Then
                        Node.Attributes.Append(Xml.CreateAttribute("type"))
                        Node.Attributes.GetNamedItem("type").Value = 1
                    Else
                        ' Prepend places the new type attribute before the existing attributes,
                        ' while the Append above puts it last; only the attribute order differs
                        ' between the two cases.
                        Node.Attributes.Prepend(Xml.CreateAttribute("type"))
                        Node.Attributes.GetNamedItem("type").Value = 2
                    End If
                End If
            Next
            Xml.Save(My.Settings.Workspace & "\shortcuts.xml")
        Catch ex As Exception

        End Try

    End Sub

End Module
