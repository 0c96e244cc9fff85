' Handles the main window's events and writes edits back to each media item's XML record.
' ApplyChanges takes the XmlElement stored in the selected list item's Tag and loads a copy into a
' new document. It overwrites that copy's fields from the edit controls, stores it back in the Tag
' (movies are also saved to data.xml), and starts async image downloads from the first tagged
' panel in the cover and fanart strips. DisplayMoviePanel and DisplaySeriesPanel rearrange the
' edit tabs and controls; MediaPage, captured in MainForm_Load, lets the movie layout re-insert
' the tab the series layout removes. ClearImagePanels leaves each image strip holding only a
' hidden placeholder, and SyncWorkspace mirrors one directory tree into another.
Imports System.IO
Imports System.Xml
Imports System.Web
Imports System.Text
Imports System.ComponentModel

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Requires exactly one selected list item whose Tag is an XmlElement with item/filename and
    ''' item/type children. Edits go into a copy, so the Tag keeps its old node until the copy
    ''' replaces it.
    ''' </summary>
    Private Sub ApplyChanges()
        Dim mediaNode As Xml.XmlElement
        Dim datafile As New XmlDocument
        Dim suppfile As New XmlDocument
        Dim item As XmlNode
        Dim Directors, Actors, Countries, Genres, Studios As String
        Dim listNode As Xml.XmlNode
        Dim filepath As String

        mediaNode = ListViewMedias.SelectedItems(0).Tag
        ' Prepending a declaration and reparsing OuterXml gives an independent document, so
        ' changes made below stay off the original node.
        datafile.LoadXml("<?xml version='1.0' encoding='utf-8'?>" & mediaNode.OuterXml)
        ' The media's folder is workspace\data\<filename>; data.xml and the downloaded images are
        ' written inside it.
        filepath = My.Settings.Workspace & "\data\" & mediaNode.SelectSingleNode("//item/filename").InnerText

        Select Case mediaNode.SelectSingleNode("//item/type").InnerText
            Case MediaType.Movie

                ' The skeleton holds every info child that the movie branch writes, so the
                ' SelectSingleNode calls below find targets instead of returning Nothing.
                If ManualEdit Then
                    'Create details elements if they don't exist
                    suppfile.LoadXml("<info><id></id><imdb></imdb><url></url><trailer></trailer><title></title><original_title></original_title><sort_title></sort_title><tagline></tagline><plot></plot><year></year><runtime></runtime><certification></certification><rating></rating><genres></genres><studios></studios><countries></countries><actors></actors><directors></directors><images></images></info>")
                    datafile.DocumentElement.AppendChild(datafile.ImportNode(suppfile.DocumentElement, True))
                End If

                If datafile.SelectSingleNode("//info") IsNot Nothing Then

                    'Update index
                    Cursor = Cursors.WaitCursor
                    ' The item's current node goes to the index removal before any field changes,
                    ' while it still carries the old values.
                    ProcessForm.RemoveFromIndex(mediaNode)
                    Cursor = Cursors.Default

                    'Save file information
                    If TextBoxSortTitle.Text = "" Then TextBoxSortTitle.Text = TextBoxTitle.Text
                    datafile.SelectSingleNode("//info/title").InnerText = TextBoxTitle.Text
                    datafile.SelectSingleNode("//info/original_title").InnerText = TextBoxOriginalTitle.Text
                    datafile.SelectSingleNode("//info/sort_title").InnerText = TextBoxSortTitle.Text
                    datafile.SelectSingleNode("//info/year").InnerText = TextBoxYear.Text
                    datafile.SelectSingleNode("//info/runtime").InnerText = TextBoxDuration.Text
                    datafile.SelectSingleNode("//info/rating").InnerText = TextBoxRating.Text
                    datafile.SelectSingleNode("//info/certification").InnerText = TextBoxCertification.Text

                    ' Each list field is rebuilt from scratch: RemoveAll drops the old children,
                    ' then the text is split on commas and trimmed. For example, "A, B,C" gives
                    ' three actor elements A, B and C. An empty textbox still yields one empty
                    ' element, because Split of an empty string returns one empty string.
                    listNode = datafile.SelectSingleNode("//info/actors")
                    listNode.RemoveAll()
                    For Each Actors In Split(TextBoxCast.Text, ",")
                        item = datafile.CreateNode(XmlNodeType.Element, "actor", "")
                        item.InnerText = Actors.Trim
                        listNode.AppendChild(item)
                    Next

                    listNode = datafile.SelectSingleNode("//info/directors")
                    listNode.RemoveAll()
                    For Each Directors In Split(TextBoxDirector.Text, ",")
                        item = datafile.CreateNode(XmlNodeType.Element, "director", "")
                        item.InnerText = Directors.Trim
                        listNode.AppendChild(item)
                    Next

                    listNode = datafile.SelectSingleNode("//info/countries")
                    listNode.RemoveAll()
                    For Each Countries In Split(TextBoxCountries.Text, ",")
                        item = datafile.CreateNode(XmlNodeType.Element, "country", "")
                        item.InnerText = Countries.Trim
                        listNode.AppendChild(item)
                    Next

                    listNode = datafile.SelectSingleNode("//info/genres")
                    listNode.RemoveAll()
                    For Each Genres In Split(TextBoxGenres.Text, ",")
                        item = datafile.CreateNode(XmlNodeType.Element, "genre", "")
                        item.InnerText = Genres.Trim
                        listNode.AppendChild(item)
                    Next

                    listNode = datafile.SelectSingleNode("//info/studios")
                    listNode.RemoveAll()
                    For Each Studios In Split(TextBoxStudio.Text, ",")
                        item = datafile.CreateNode(XmlNodeType.Element, "studio", "")
                        item.InnerText = Studios.Trim
                        listNode.AppendChild(item)
                    Next

                    datafile.SelectSingleNode("//info/tagline").InnerText = TextBoxTagLine.Text
                    datafile.SelectSingleNode("//info/plot").InnerText = TextBoxSynopsis.Text

                    ' If the record has no mediainfo section, the first lookup returns Nothing and
                    ' the exception is swallowed. Fields assigned before a failing lookup keep
                    ' their new values and the rest are skipped.
                    Try
                        datafile.SelectSingleNode("//mediainfo/video/codec").InnerText = ComboBoxVideoCodec.Text
                        datafile.SelectSingleNode("//mediainfo/video/resolution").InnerText = ComboBoxResolution.Text
                        datafile.SelectSingleNode("//mediainfo/video/framerate").InnerText = ComboBoxFrameRate.Text
                        datafile.SelectSingleNode("//mediainfo/video/aspectratio").InnerText = ComboBoxAspect.Text
                        datafile.SelectSingleNode("//mediainfo/format").InnerText = ComboBoxFormat.Text
                        datafile.SelectSingleNode("//mediainfo/source").InnerText = ComboBoxCase.Text
                        datafile.SelectSingleNode("//mediainfo/audio/codec").InnerText = ComboBoxAudioCodec.Text
                        datafile.SelectSingleNode("//mediainfo/audio/channels").InnerText = ComboBoxChannels.Text
                        ' Only comma-plus-space separators become pipes: "English, French" is
                        ' stored as "English|French", while "English,French" is stored unchanged.
                        datafile.SelectSingleNode("//mediainfo/audio/languages").InnerText = TextBoxAudioLanguage.Text.Replace(", ", "|")
                        datafile.SelectSingleNode("//mediainfo/subtitles/languages").InnerText = TextBoxTextLanguage.Text.Replace(", ", "|")
                    Catch ex As Exception

                    End Try

                    ' Only the movie branch writes the file; the TV branch below updates just the
                    ' Tag.
                    datafile.Save(filepath & "\data.xml")

                    'Add updated informations to listview item
                    ListViewMedias.SelectedItems(0).Tag = datafile.DocumentElement

                End If

                'Download poster
                For Each ctrl As Object In PanelCovers.Controls
                    ' Only the first Panel whose Tag holds a URL is downloaded. The placeholder
                    ' panel from ClearImagePanels has no Tag, so it is skipped.
                    If TypeOf ctrl Is Panel And ctrl.Tag IsNot Nothing Then
                        ' The download runs asynchronously, so this method returns before
                        ' poster.jpg exists, and any completion handling belongs to
                        ' PosterDownload's events.
                        PosterDownload.DownloadFileAsync(New Uri(ctrl.Tag), filepath & "\poster.jpg")
                        Exit For
                    End If
                Next

            Case MediaType.TVShow

                ' Testing mediaNode here is equivalent to testing datafile, because datafile was
                ' parsed from mediaNode and no skeleton is added in this branch.
                If mediaNode.SelectSingleNode("//info") IsNot Nothing Then

                    'Save file information
                    datafile.SelectSingleNode("//info/title").InnerText = TextBoxTitle.Text
                    datafile.SelectSingleNode("//info/year").InnerText = TextBoxYear.Text
                    datafile.SelectSingleNode("//info/rating").InnerText = TextBoxRating.Text
                    ' For TV shows the studio textbox holds the network, matching the label change
                    ' in DisplaySeriesPanel.
                    datafile.SelectSingleNode("//info/network").InnerText = TextBoxStudio.Text
                    datafile.SelectSingleNode("//info/plot").InnerText = TextBoxSynopsis.Text

                    listNode = datafile.SelectSingleNode("//info/actors")
                    listNode.RemoveAll()
                    For Each Actors In Split(TextBoxCast.Text, ",")
                        item = datafile.CreateNode(XmlNodeType.Element, "actor", "")
                        item.InnerText = Actors.Trim
                        listNode.AppendChild(item)
                    Next

                    listNode = datafile.SelectSingleNode("//info/genres")
                    listNode.RemoveAll()
                    For Each Genres In Split(TextBoxGenres.Text, ",")
                        item = datafile.CreateNode(XmlNodeType.Element, "genre", "")
                        item.InnerText = Genres.Trim
                        listNode.AppendChild(item)
                    Next

                    'Add updated informations to listview item
                    ListViewMedias.SelectedItems(0).Tag = datafile.DocumentElement

                End If

                'Download poster
                For Each ctrl As Object In PanelCovers.Controls
                    If TypeOf ctrl Is Panel And ctrl.Tag IsNot Nothing Then
                        ' Templates that define tv/banner get the chosen image saved as
                        ' banner.jpg, and all other templates save it as poster.jpg. The same test
                        ' drives the tab caption and placeholder size elsewhere in this form.
                        If CurrentTemplate.Xml.SelectSingleNode("//template/tv/banner") IsNot Nothing Then
                            PosterDownload.DownloadFileAsync(New Uri(ctrl.Tag), filepath & "\banner.jpg")
                        Else
                            PosterDownload.DownloadFileAsync(New Uri(ctrl.Tag), filepath & "\poster.jpg")
                        End If
                        Exit For
                    End If
                Next

        End Select

        'Download fanart
        For Each ctrl As Object In PanelFanarts.Controls
            ' Fanart is handled after the Select, so it runs for both media types and even when no
            ' info section was edited.
            If TypeOf ctrl Is Panel And ctrl.Tag IsNot Nothing Then
                FanartDownload.DownloadFileAsync(New Uri(ctrl.Tag), filepath & "\fanart.jpg")
                Exit For
            End If
        Next

    End Sub

    Private Sub DisplayMoviePanel()
        ' Selecting the first tab first keeps the visible page from being the one that is inserted
        ' or removed below.
        TabControlEdit.SelectedTab = TabControlEdit.TabPages(0)

        'Add Media tabpage to the media selection
        If TabControlEdit.TabPages(1).Text <> GetString("16") Then
            TabControlEdit.TabPages.Insert(1, MediaPage)
        End If

        'Set original tabs names
        TabControlEdit.TabPages(0).Text = GetString("15") 'MOVIE
        ' After the insertion the mediainfo page sits at index 2, which is why index 2 is renamed
        ' here rather than index 1.
        TabControlEdit.TabPages(2).Text = GetString("17") 'MEDIAINFO

        'Movie only boxes
        LabelOriginalTitle.Visible = True
        TextBoxOriginalTitle.Visible = True
        LabelSortTitle.Visible = True
        TextBoxSortTitle.Visible = True
        LabelDuration.Visible = True
        TextBoxDuration.Visible = True
        LabelCountry.Visible = True
        TextBoxCountries.Visible = True
        LabelCertification.Visible = True
        TextBoxCertification.Visible = True
        LabelDirector.Visible = True
        TextBoxDirector.Visible = True
        LabelTagLine.Visible = True
        TextBoxTagLine.Visible = True

        'Set labels caption and position
        LabelStudio.Text = GetString("112") & ":" 'STUDIOS
        ' These pixel positions and widths are the movie layout; DisplaySeriesPanel sets the TV
        ' counterparts, so a layout change must be kept consistent in both methods.
        LabelCast.Left = 413
        TextBoxCast.Left = 416
        TextBoxCast.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        TextBoxCast.Width = TextBoxSynopsis.Width
        LabelYear.Left = 413
        TextBoxYear.Left = 416
        LabelDuration.Left = 475
        TextBoxDuration.Left = 478
        LabelRating.Left = 537
        TextBoxRating.Left = 540
        TextBoxTitle.Width = 200
        LabelSynopsis.Top = 87
        TextBoxSynopsis.Top = 103
        TextBoxSynopsis.Height = 107

        ' The case selector is shown only when the UseCase setting is on, and only the movie
        ' layout evaluates it.
        If My.Settings.UseCase Then
            LabelCase.Visible = True
            ComboBoxCase.Visible = True
        Else
            LabelCase.Visible = False
            ComboBoxCase.Visible = False
        End If

    End Sub

    Private Sub DisplaySeriesPanel()
        TabControlEdit.SelectedTab = TabControlEdit.TabPages(0)

        'Remove Media tab page if it's in our way
        If TabControlEdit.TabPages(1).Text = GetString("16") Then
            ' With the Media page removed, the former mediainfo page moves to index 1, and that
            ' index is renamed below.
            TabControlEdit.TabPages.RemoveAt(1)
        End If

        'Set original tabs name
        TabControlEdit.TabPages(0).Text = GetString("21") 'TVSHOW

        ' The caption depends on whether the template defines a TV banner, using the same check as
        ' ApplyChanges and ClearImagePanels.
        If CurrentTemplate.Xml.SelectSingleNode("//template/tv/banner") IsNot Nothing Then
            TabControlEdit.TabPages(1).Text = GetString("14")
        Else
            TabControlEdit.TabPages(1).Text = GetString("17")
        End If

        'Movie only boxes
        LabelOriginalTitle.Visible = False
        TextBoxOriginalTitle.Visible = False
        LabelSortTitle.Visible = False
        TextBoxSortTitle.Visible = False
        LabelDuration.Visible = False
        TextBoxDuration.Visible = False
        LabelCountry.Visible = False
        TextBoxCountries.Visible = False
        LabelCertification.Visible = False
        TextBoxCertification.Visible = False
        LabelDirector.Visible = False
        TextBoxDirector.Visible = False
        LabelTagLine.Visible = False
        TextBoxTagLine.Visible = False

        'Set labels caption and position
        LabelStudio.Text = GetString("29") & ":" 'NETWORK
        ' Cast moves to the left column with a fixed width and no right anchor, and Synopsis moves
        ' up into the space freed by the hidden movie-only fields.
        LabelCast.Left = 1
        TextBoxCast.Left = 4
        TextBoxCast.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        TextBoxCast.Width = 406
        LabelYear.Left = 289
        TextBoxYear.Left = 292
        LabelRating.Left = 351
        TextBoxRating.Left = 354
        TextBoxTitle.Width = 282
        LabelSynopsis.Top = 3
        TextBoxSynopsis.Top = 19
        TextBoxSynopsis.Height = 149

    End Sub

    Private Sub ClearImagePanels()
        Dim ctrl As Panel
        Dim pict As PictureBox

        ' Controls are removed from index 0 until none remain, because removing items while
        ' iterating the collection with For Each would disturb the enumeration. PictureBox images
        ' are cleared before removal.
        While PanelCovers.Controls.Count > 0
            If TypeOf PanelCovers.Controls(0) Is PictureBox Then
                pict = PanelCovers.Controls(0)
                pict.Image = Nothing
            End If
            PanelCovers.Controls.RemoveAt(0)
        End While

        'Create a dummy panel
        ctrl = New Panel
        ctrl.BackColor = Color.FromArgb(50, 150, 255)
        ctrl.Visible = False
        If My.Settings.Type = SettingsType.Movies Then
            ctrl.Size = New Size(138, 180)
        Else
            If CurrentTemplate.Xml.SelectSingleNode("//template/tv/banner") IsNot Nothing Then
                ctrl.Size = New Size(312, 67)
            Else
                ctrl.Size = New Size(138, 180)
            End If
        End If
        PanelCovers.Controls.Add(ctrl)

        While PanelFanarts.Controls.Count > 0
            If TypeOf PanelFanarts.Controls(0) Is PictureBox Then
                pict = PanelFanarts.Controls(0)
                pict.Image = Nothing
            End If
            PanelFanarts.Controls.RemoveAt(0)
        End While

        'Create a dummy panel
        ctrl = New Panel
        ctrl.BackColor = Color.FromArgb(50, 150, 255)
        ctrl.Size = New Size(312, 180)
        ctrl.Visible = False
        PanelFanarts.Controls.Add(ctrl)

    End Sub

    ''' <summary>
    ''' Makes dstDir match srcDir recursively: it copies files that are missing or differ in write
    ''' time, recurses into subfolders, and deletes destination entries that have no source
    ''' counterpart.
    ''' </summary>
    Private Sub SyncWorkspace(ByVal srcDir As DirectoryInfo, ByVal dstDir As DirectoryInfo)
        Dim dstByName As IDictionary, fsi As FileSystemInfo, fsidst As FileSystemInfo, de As DictionaryEntry
        Dim fi As FileInfo, di2 As DirectoryInfo, dstPath As String
        Dim destinationFileExists As Boolean, contentMismatch As Boolean
        Dim difference As Integer

        dstPath = dstDir.FullName

        If Not dstDir.Exists Then dstDir.Create()

        Dim srcSubs As FileSystemInfo() = srcDir.GetFileSystemInfos()
        Dim dstSubs As FileSystemInfo() = dstDir.GetFileSystemInfos()

        ' Destination entries are indexed by name. Each name matched by a source entry is removed,
        ' so whatever remains after the loop exists only in the destination.
        dstByName = New Specialized.HybridDictionary()

        For Each fsi In dstSubs
            dstByName(fsi.Name) = fsi
        Next fsi

        For Each fsi In srcSubs
            If TypeOf fsi Is FileInfo Then
                destinationFileExists = False
                contentMismatch = False
                fsidst = Nothing
                If dstByName.Contains(fsi.Name) Then
                    destinationFileExists = True
                    fsidst = DirectCast(dstByName(fsi.Name), FileSystemInfo)
                    ' The gap in UTC write times is truncated to whole seconds, and any nonzero
                    ' result counts as changed, whichever side is newer. For example, a 0.6 s gap
                    ' gives 0 and no copy, while a 1.4 s gap gives 1 and the file is copied.
                    difference = Fix(fsidst.LastWriteTimeUtc.Subtract(fsi.LastWriteTimeUtc).TotalSeconds)
                    If difference <> 0 Then contentMismatch = True
                    dstByName.Remove(fsi.Name)
                End If

                If Not destinationFileExists Or contentMismatch Then
                    Try
                        ' A read-only destination file has its flag cleared first, so the
                        ' overwriting CopyTo can replace it. Copy failures are swallowed and the
                        ' file is simply left as it was.
                        If destinationFileExists AndAlso (fsidst.Attributes And FileAttributes.ReadOnly) <> 0 Then
                            fsidst.Attributes = fsidst.Attributes And (Not FileAttributes.ReadOnly)
                        End If
                        DirectCast(fsi, FileInfo).CopyTo(dstPath & "\" & fsi.Name, True)
                    Catch ex As Exception
                    End Try
                End If
            ElseIf TypeOf fsi Is DirectoryInfo Then
                ' Subfolders recurse unconditionally and are then dropped from the name table, so
                ' they survive the deletion pass.
                SyncWorkspace(DirectCast(fsi, DirectoryInfo), New DirectoryInfo(dstPath & "\" & fsi.Name))
                dstByName.Remove(fsi.Name)
            End If
        Next fsi

        ' Delete the cache files/folders for the deleted files/folders...
        For Each de In dstByName
            If TypeOf de.Value Is FileInfo Then
                fi = DirectCast(de.Value, FileInfo)
                Try
                    If (fi.Attributes And FileAttributes.ReadOnly) <> 0 Then
                        fi.Attributes = fi.Attributes And (Not FileAttributes.ReadOnly)
                    End If
                    fi.Delete()
                Catch ex As Exception
                End Try
            ElseIf TypeOf de.Value Is DirectoryInfo Then
                di2 = DirectCast(de.Value, DirectoryInfo)
                If di2.Exists Then Directory.Delete(di2.FullName, True)
            End If
        Next de

    End Sub

#Region "Form Handles"

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Languages are loaded first because GetString is used for the upgrade message just below.
        LoadLanguages()

        'Check if settings needs to be updated
        If My.Settings.Version <> Application.ProductVersion Then
            My.Settings.Upgrade()
            If My.Settings.Version <> "" AndAlso New Version(My.Settings.Version) < New Version("2.1.8") Then
                MessageBox.Show(GetString("188"), GetString("187"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                My.Settings.DoReset = 1
            End If
            My.Settings.Version = Application.ProductVersion
        End If

        'Reset status to none if needed
        If CDbl(My.Settings.Status) > 4 Then My.Settings.Status = 0
        'Fix broken categories setting string if needed
        If Len(My.Settings.Categories) = 11 Then My.Settings.Categories = My.Settings.Categories.Substring(1)

        'Insert standard media panel
        MediaPage = TabControlEdit.TabPages(1)
        'Change the language used to display caption
        ApplyLanguage()
        'Load template profiles selection
        LoadTemplates()
        'Load program settings
        LoadSettings()
        'Load fonts
        LoadFonts()

        ' The "none" location is used throughout this form whenever no preview should be shown.
        PictureSynopsis.ImageLocation = "none"
        AlignToolBarButtons()

    End Sub

    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' When MovieDB is 1, SetupForm's background worker is started with the user and password
        ' currently typed on that form.
        If My.Settings.MovieDB = 1 Then
            SetupForm.bgwGetCredits.RunWorkerAsync({SetupForm.TextBoxUser.Text, SetupForm.TextBoxPassword.Text})
        End If

        'Set edit detail page disposition
        If My.Settings.Type = SettingsType.Movies Then
            DisplayMoviePanel()
        Else
            DisplaySeriesPanel()
        End If

        'Do a medias refresh
        SplitButtonRefresh.PerformClick()

    End Sub

    ''' <summary>
    ''' Fits the largest 1.78:1 box inside PanelSynopsis and centers it. For a 400x150 panel, the
    ''' ratio is 2.67, so the width becomes 267 and the horizontal margin 66.5, which CInt rounds to
    ''' 66. For a 300x300 panel, the height becomes 169 and the vertical margin 65.5, which rounds
    ''' to 66.
    ''' </summary>
    Private Sub MainForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Dim pictH As Integer
        Dim ratio As Double
        Dim sideH As Integer
        Dim sideV As Integer
        Dim pictW As Integer

        sideH = 0 : sideV = 0
        pictW = PanelSynopsis.Width
        pictH = PanelSynopsis.Height
        ' Both operands are Integers, but / gives a Double. A zero height therefore gives Infinity
        ' (or NaN at 0x0) instead of an exception, and both cases end with a zero-sized picture.
        ratio = pictW / pictH

        If ratio > 1.78 Then
            pictW = pictH * 1.78
            sideH = (PanelSynopsis.Width - pictW) / 2
        Else
            pictH = pictW / 1.78
            sideV = (PanelSynopsis.Height - pictH) / 2
        End If

        PictureSynopsis.Width = pictW
        PictureSynopsis.Height = pictH
        ' The picture is offset one pixel up and left of the computed margin.
        PictureSynopsis.Location = New Point(sideH - 1, sideV - 1)

    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Closing is cancelled while any of these workers is busy, but the window settings below
        ' are still saved on every attempt.
        If bgwMoveWorkspace.IsBusy Or bgwDeleteMedias.IsBusy Or bgwDuneIP.IsBusy Then e.Cancel = True

        'Save windows form settings
        If Me.WindowState = FormWindowState.Maximized Then
            My.Settings.FormMaximized = True
        Else
            My.Settings.FormMaximized = False
            My.Settings.FormWidth = Me.Width
            My.Settings.FormHeight = Me.Height
        End If
        My.Settings.Save()

    End Sub

#End Region

#Region "Listview Handles"

    Public Sub ListViewMedias_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewMedias.MouseDown

        ' When the process button shows the caption for resource string 60, a click on the list
        ' first asks for confirmation and, on Yes, clicks the process button.
        If SplitButtonProcess.Text = GetString("60") Then
            If MessageBox.Show(GetString("177") & " ?", GetString("139") & " !", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                SplitButtonProcess.PerformClick()
            End If
        End If

    End Sub

    Private Sub ListViewMedias_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListViewMedias.KeyDown

        Dim item As ListViewItem

        ' The test requires Control to be the only modifier, so Ctrl+Shift+A does nothing. Any
        ' other modifier state falls to the else branch, where F5 refreshes.
        If Control.ModifierKeys = Keys.Control Then
            If e.KeyCode = Keys.A Then
                For Each item In ListViewMedias.Items
                    item.Selected = True
                Next
            End If
            If e.KeyCode = Keys.D Then
                For Each item In ListViewMedias.Items
                    item.Selected = False
                Next
            End If
        Else
            If e.KeyCode = Keys.F5 Then
                SplitButtonRefresh.PerformClick()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets the edit controls, process button and preview from the selection. ListViewMedias_KeyUp
    ''' repeats this logic, so changes here must be mirrored there.
    ''' </summary>
    Public Sub ListViewMedias_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewMedias.MouseUp

        Dim mediaNode As Xml.XmlElement
        Dim item As ListViewItem

        ' Selection changes are ignored while medias are being deleted, so a handled item's Tag is
        ' not read mid-delete.
        If bgwDeleteMedias.IsBusy Then Exit Sub

        'Check how many medias are selected
        If ListViewMedias.SelectedItems.Count = 0 Then
            'If noone selected
            DisableEdit()
            Try : PictureSynopsis.ImageLocation = "none" : Catch ex As Exception : End Try
            SplitButtonProcess.Enabled = False
            Exit Sub
        ElseIf ListViewMedias.SelectedItems.Count > 1 Then
            'If more than 1 media selected
            DisableEdit()
            Try : PictureSynopsis.ImageLocation = "none" : Catch ex As Exception : End Try
            ' Several selected items can still be processed together, but only a single item can
            ' be edited.
            SplitButtonProcess.Enabled = True
            Exit Sub
        End If

        item = ListViewMedias.SelectedItems(0)
        mediaNode = item.Tag

        'Check current media status
        Select Case item.StateImageIndex
            Case ProcessStatus.ReadyToCreate
                'If media are ready to be created
                DisableEdit()
                SplitButtonProcess.Enabled = False
                ' A missing filename node or path error just leaves the preview unchanged, because
                ' the Try swallows it.
                Try : PictureSynopsis.ImageLocation = NativePath(My.Settings.Workspace & "\data\" & mediaNode.SelectSingleNode("//item/filename").InnerText & "\preview.jpg") : Catch ex As Exception : End Try
            Case ProcessStatus.NoInformation
                'If media data not found
                DisableEdit()
                Try : PictureSynopsis.ImageLocation = "none" : Catch ex As Exception : End Try
                SplitButtonProcess.Enabled = True
            Case Else
                'For all the good datas, enable edit controls
                EnableEdit()
                SplitButtonProcess.Enabled = True
                Try : PictureSynopsis.ImageLocation = NativePath(My.Settings.Workspace & "\data\" & mediaNode.SelectSingleNode("//item/filename").InnerText & "\preview.jpg") : Catch ex As Exception : End Try
        End Select

    End Sub

    ''' <summary>
    ''' Uses the same logic as ListViewMedias_MouseUp, so keyboard navigation updates the edit panel
    ''' and preview exactly as a click does.
    ''' </summary>
    Private Sub ListViewMedias_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListViewMedias.KeyUp

        Dim mediaNode As Xml.XmlElement
        Dim item As ListViewItem

        'Check how many medias are selected
        If bgwDeleteMedias.IsBusy Then Exit Sub
        If ListViewMedias.SelectedItems.Count = 0 Then
            'If noone selected
            DisableEdit()
            Try : PictureSynopsis.ImageLocation = "none" : Catch ex As Exception : End Try
            SplitButtonProcess.Enabled = False
            Exit Sub
        ElseIf ListViewMedias.SelectedItems.Count > 1 Then
            'If more than 1 media selected
            DisableEdit()
            Try : PictureSynopsis.ImageLocation = "none" : Catch ex As Exception : End Try
            SplitButtonProcess.Enabled = True
            Exit Sub
        End If

        item = ListViewMedias.SelectedItems(0)
        mediaNode = item.Tag

        'Check current media status
        Select Case item.StateImageIndex
            Case ProcessStatus.ReadyToCreate
                'If media are ready to be created
                DisableEdit()
                SplitButtonProcess.Enabled = False
                ' Items ready to be created show their preview but cannot be edited or processed
                ' from here.
                Try : PictureSynopsis.ImageLocation = NativePath(My.Settings.Workspace & "\data\" & mediaNode.SelectSingleNode("//item/filename").InnerText & "\preview.jpg") : Catch ex As Exception : End Try
            Case ProcessStatus.NoInformation
                'If media data not found
                DisableEdit()
                Try : PictureSynopsis.ImageLocation = "none" : Catch ex As Exception : End Try
                SplitButtonProcess.Enabled = True
            Case Else
                'For all the good datas, enable edit controls
                EnableEdit()
                SplitButtonProcess.Enabled = True
                ' Editable items load preview.jpg from their workspace data folder, and any
                ' failure is ignored.
                Try : PictureSynopsis.ImageLocation = NativePath(My.Settings.Workspace & "\data\" & mediaNode.SelectSingleNode("//item/filename").InnerText & "\preview.jpg") : Catch ex As Exception : End Try
        End Select

    End Sub

#End Region

End Class
