' Keeps the main form's toolbar, status bar, genre menu and edit panel in step with the media
' list, whose items carry their XML media nodes in Tag. Long operations are bracketed by
' DeactivateControls, which locks the toolbar and clears the edit panel, and ActivateControls,
' which unlocks it and refreshes the status text. LoadInfos copies the first selected node into
' the edit controls and records it as CurrentMedia. The shared LoadingInfos flag is held True
' while fields are filled or cleared in code, and DisplayApplyButton does nothing while it is set,
' so only user edits switch the process button to its apply label.
Imports System.Xml
Imports System.Xml.XPath
Imports wyDay.Controls
Imports System.Drawing
Imports System.Security.Cryptography
Imports Microsoft.Win32

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Tools"

    ''' <summary>
    ''' Rebuilds the genre drop-down from the genres typed in the edit box plus the genres found in
    ''' media of the current type setting, without duplicates and sorted alphabetically.
    ''' </summary>
    Private Sub CreateMenuGenres()
        Dim GenreItem As ToolStripMenuItem
        Dim ColGenres As String()

        ' The seed turns the edit box text into a pipe-delimited set with pipes at both ends, so
        ' "Action, Drama" becomes "|Action|Drama|" and membership is tested by searching for
        ' "|name|". Only one space after each comma is removed. Any exception, including a
        ' non-numeric type value, hides the genre list item instead of leaving a partial menu.
        Try
            'Récupère tous les genres existants
            LoadedGenres = "|" & TextBoxGenres.Text.Replace(",", "|").Replace("| ", "|") & "|"

            MenuGenres.Items.Clear()

            ' Only media whose type node converts to the numeric type setting contribute. Each
            ' XPath starting with '//' searches the whole document that owns the node. A genre is
            ' appended only when its pipe-bounded form is not already present.
            For Each item As XmlNode In Medias
                If CDbl(item.SelectSingleNode("//item/type").InnerText) = My.Settings.Type Then
                    For Each genre As XmlNode In item.SelectNodes("//genre")
                        If (Not LoadedGenres.Contains("|" + genre.InnerText + "|")) Then
                            LoadedGenres = LoadedGenres + genre.InnerText + "|"
                        End If
                    Next
                End If
            Next

            'On remplis les genres dans la liste
            For Each st As String In Split(LoadedGenres.Trim("|"), "|")
                ' Blank entries are skipped, and the array grows by one slot for each kept genre,
                ' starting from Nothing.
                If st.Trim <> "" Then
                    If ColGenres IsNot Nothing Then
                        ReDim Preserve ColGenres(UBound(ColGenres) + 1)
                    Else
                        ReDim ColGenres(0)
                    End If
                    ColGenres(UBound(ColGenres)) = st
                End If
            Next

            ' When no genre was collected, ColGenres is still Nothing, so Array.Sort throws and
            ' the catch hides the list item.
            Array.Sort(ColGenres)

            For Each colG As String In ColGenres
                ' CheckOnClick lets each genre be ticked on its own straight from the menu.
                GenreItem = MenuGenres.Items.Add(colG)
                GenreItem.CheckOnClick = True
            Next

            ItemGenreList.Visible = True

        Catch ex As Exception
            ItemGenreList.Visible = False
        End Try

    End Sub

    ''' <summary>
    ''' Refills SelectedMedias from the current list selection, keyed by each item's XML node with
    ''' its filename as value. Items whose state image index is 2 are left out.
    ''' </summary>
    Public Sub LoadMediasToProcess()
        SelectedMedias.Clear()
        For Each item As ListViewItem In ListViewMedias.SelectedItems
            If item.StateImageIndex <> 2 Then
                SelectedMedias.Add(item.Tag, item.Tag.SelectSingleNode("//item/filename").InnerText)
            End If
            ' Pumps pending window messages on each item so the form stays responsive over a large
            ' selection.
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Writes the item count, plus the selected count for a multi-selection, into the left status
    ''' label, and a type-specific summary into the right one. Any error is swallowed and leaves the
    ''' labels as far as they had been written.
    ''' </summary>
    Public Sub UpdateStatus()
        Dim EpisodeCount, SeasonCount As Integer
        Dim node As XmlNode
        Dim tmpValue, tmpSeasonCheck As String
        Dim tmpNode As XmlNode
        Dim ex As Exception

        Try

            tmpSeasonCheck = "|"

            ToolStripProgressBar.Visible = False

            If ListViewMedias.Items.Count > 0 Then
                LeftStatusLabel.Text = ListViewMedias.Items.Count & " " & SplitButtonType.Text
                If ListViewMedias.SelectedItems.Count > 1 Then
                    ' The string key is 74 minus the numeric type setting, so a type value of 1
                    ' reads key "73".
                    LeftStatusLabel.Text &= " (" & ListViewMedias.SelectedItems.Count & " " & GetString(CStr(74 - My.Settings.Type)) & ")"
                End If
            Else
                LeftStatusLabel.Text = ""
            End If

            If My.Settings.Type = SettingsType.Series Then
                ' Only a single selected series gets a summary, because the counts come from one
                ' node.
                If ListViewMedias.SelectedItems.Count = 1 Then
                    Try
                        node = CType(ListViewMedias.SelectedItems(0).Tag, XmlNode)
                        ' Collects distinct season numbers in a pipe-bounded string and skips
                        ' values that do not compare above "0" as text. For example, seasons 1, 1,
                        ' 2 and 0 give "|1|2|", so SeasonCount is 2 while EpisodeCount still
                        ' counts all four episodes.
                        For Each tmpNode In node.SelectNodes("//episode")
                            tmpValue = tmpNode.Attributes.GetNamedItem("season").Value
                            If InStr(tmpSeasonCheck, "|" & tmpValue & "|") < 1 And tmpValue > "0" Then
                                tmpSeasonCheck &= tmpValue & "|"
                            End If
                        Next
                        EpisodeCount = node.SelectNodes("//episode").Count
                        ' With no season above zero the trimmed string is empty, Split returns one
                        ' empty element, and SeasonCount reads 1.
                        SeasonCount = tmpSeasonCheck.Trim("|").Split("|").Count
                        RightStatusLabel.Text = node.SelectSingleNode("//info/title").InnerText & ": " & EpisodeCount & " "
                        ' Each count picks one of two localized strings depending on whether it
                        ' exceeds one.
                        If EpisodeCount > 1 Then
                            RightStatusLabel.Text &= GetString("203")
                        Else
                            RightStatusLabel.Text &= GetString("202")
                        End If
                        RightStatusLabel.Text &= " " & GetString("204") & " " & SeasonCount & " "
                        If SeasonCount > 1 Then
                            RightStatusLabel.Text &= GetString("201")
                        Else
                            RightStatusLabel.Text &= GetString("200")
                        End If
                    Catch ex
                        ' A missing season attribute or title node lands here and blanks only the
                        ' right label.
                        RightStatusLabel.Text = ""
                    End Try
                Else
                    RightStatusLabel.Text = ""
                End If
            Else
                ' For movies the right label shows credits only when the MovieDB setting is 1.
                If My.Settings.MovieDB = 1 Then
                    RightStatusLabel.Text = GetString("183") & ": " & CPCredits
                Else
                    RightStatusLabel.Text = ""
                End If
            End If

        Catch ex
        End Try

    End Sub

    ''' <summary>
    ''' Undoes DeactivateControls after a long operation. The export button goes through
    ''' EnableExportButton rather than being enabled outright.
    ''' </summary>
    Private Sub ActivateControls()
        Cursor = Cursors.Default
        SplitButtonTools.Enabled = True
        SplitButtonSetup.Enabled = True
        EnableExportButton()
        SplitButtonRefresh.Enabled = True
        SplitButtonStatus.Enabled = True
        SplitButtonAbout.Enabled = True
        CheckBoxInvertFilter.Enabled = True
        GroupBoxRemote.Enabled = True
        ToolStripProgressBar.Visible = False

        ' A positive profile forces the movie view by clicking its menu item and then locks the
        ' type selector.
        If My.Settings.Profile > 0 Then
            ItemMovies.PerformClick()
            SplitButtonType.Enabled = False
        Else
            SplitButtonType.Enabled = True
        End If

        ' Calls the list's mouse-up handler directly, without a real mouse event, so its logic
        ' reruns for the current list state before the status text is refreshed.
        ListViewMedias_MouseUp(vbNull, EventArgs.Empty)
        UpdateStatus()
    End Sub

    ''' <summary>
    ''' Locks the toolbar for a long operation and shows the progress bar. DisableEdit also clears
    ''' and disables the edit panel, including the remote group.
    ''' </summary>
    Public Sub DeactivateControls()
        Cursor = Cursors.WaitCursor
        SplitButtonTools.Enabled = False
        SplitButtonSetup.Enabled = False
        SplitButtonProcess.Enabled = False
        SplitButtonExport.Enabled = False
        SplitButtonRefresh.Enabled = False
        SplitButtonStatus.Enabled = False
        SplitButtonType.Enabled = False
        SplitButtonAbout.Enabled = False
        CheckBoxInvertFilter.Enabled = False
        ToolStripProgressBar.Visible = True
        DisableEdit()
    End Sub

    ''' <summary>
    ''' Opens the edit tabs. The stream groups and case selector are editable only when ManualEdit
    ''' is False.
    ''' </summary>
    Private Sub EnableEdit()
        TabControlEdit.Enabled = True
        GroupBoxRemote.Enabled = True
        If ManualEdit Then
            DisableEditMedia()
        Else
            EnableEditMedia()
        End If
    End Sub

    Private Sub DisableEdit()
        ' LoadingInfos stays True while fields are cleared so that DisplayApplyButton ignores the
        ' resulting changes. It is reset at the end, which also covers LoadInfos calling this from
        ' its catch.
        LoadingInfos = True
        TabControlEdit.Enabled = False
        TabControlEdit.SelectedTab = MovieTab

        ' Basic Tab
        TextBoxCast.Text = ""
        TextBoxTitle.Text = ""
        TextBoxOriginalTitle.Text = ""
        TextBoxSortTitle.Text = ""
        TextBoxYear.Text = ""
        TextBoxDuration.Text = ""
        TextBoxRating.Text = ""
        TextBoxDirector.Text = ""
        TextBoxSynopsis.Text = ""
        TextBoxCountries.Text = ""
        TextBoxCertification.Text = ""
        TextBoxGenres.Text = ""
        TextBoxTagLine.Text = ""
        TextBoxStudio.Text = ""
        GroupBoxRemote.Enabled = False

        ' Index -1 clears each combo selection rather than picking a default entry.
        ComboBoxVideoCodec.SelectedIndex = -1
        ComboBoxResolution.SelectedIndex = -1
        ComboBoxFrameRate.SelectedIndex = -1
        ComboBoxAspect.SelectedIndex = -1
        ComboBoxFormat.SelectedIndex = -1
        ComboBoxAudioCodec.SelectedIndex = -1
        ComboBoxChannels.SelectedIndex = -1
        ComboBoxCase.SelectedIndex = -1

        TextBoxAudioLanguage.Text = ""
        TextBoxTextLanguage.Text = ""

        LoadingInfos = False
    End Sub

    ''' <summary>
    ''' LoadInfos calls this first, so the technical fields are editable for each newly loaded item.
    ''' </summary>
    Private Sub EnableEditMedia()
        GroupBoxVideoStream.Enabled = True
        GroupBoxAudioStream.Enabled = True
        GroupBoxTextStream.Enabled = True
        LabelCase.Enabled = True
        ComboBoxCase.Enabled = True
    End Sub

    ''' <summary>
    ''' EnableEdit uses this when ManualEdit is True.
    ''' </summary>
    Private Sub DisableEditMedia()
        GroupBoxVideoStream.Enabled = False
        GroupBoxAudioStream.Enabled = False
        GroupBoxTextStream.Enabled = False
        LabelCase.Enabled = False
        ComboBoxCase.Enabled = False
    End Sub

    ''' <summary>
    ''' Export stays disabled for any positive profile, in basic mode with profile 0, or when no
    ''' export path is set. For example, profile 0 with basic mode off and a path set enables it.
    ''' </summary>
    Public Sub EnableExportButton()
        If My.Settings.Profile > 0 Or (My.Settings.BasicMode And My.Settings.Profile = 0) Or My.Settings.ExportPath = "" Then
            SplitButtonExport.Enabled = False
        Else
            SplitButtonExport.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Lays the toolbar out left to right from the setup button, with 4-pixel gaps and 8 pixels
    ''' before the filter check box. It is rerun after the process button's text changes, because
    ''' each later button is placed from the previous one's Right edge.
    ''' </summary>
    Private Sub AlignToolBarButtons()
        SplitButtonProcess.Left = SplitButtonSetup.Right + 4
        SplitButtonExport.Left = SplitButtonProcess.Right + 4
        SplitButtonRefresh.Left = SplitButtonExport.Right + 4
        SplitButtonType.Left = SplitButtonRefresh.Right + 4
        SplitButtonStatus.Left = SplitButtonType.Right + 4
        CheckBoxInvertFilter.Left = SplitButtonStatus.Right + 8
    End Sub

    Private Sub DisplayApplyButton()
        ' Skipped while LoadingInfos is True, so filling or clearing fields in code never switches
        ' the button to its apply label.
        If Not LoadingInfos Then
            SplitButtonProcess.Text = GetString("60")
            ToolTipProcess.SetToolTip(SplitButtonProcess, GetString("134"))
            AlignToolBarButtons()
        End If
    End Sub

    ''' <summary>
    ''' Restores the process label and tooltip with no LoadingInfos check, then realigns the
    ''' toolbar.
    ''' </summary>
    Private Sub DisplayProcessButton()
        SplitButtonProcess.Text = GetString("11")
        ToolTipProcess.SetToolTip(SplitButtonProcess, GetString("133"))
        AlignToolBarButtons()
    End Sub

    ''' <summary>
    ''' Loads the first selected item's node into the edit controls and sets CurrentMedia. If a
    ''' required node is missing, the NullReferenceException reaches the outer catch, which clears
    ''' and disables the whole panel.
    ''' </summary>
    Public Sub LoadInfos()
        Dim newFileName, Station As String
        Dim xmlDOC As New XmlDocument
        Dim ex As Exception

        Try

            EnableEditMedia()

            LoadingInfos = True

            CurrentMedia = CType(ListViewMedias.SelectedItems(0).Tag, XmlElement)
            Dim node As XmlElement = CurrentMedia

            ' Any image loading still running for the previous media is stopped, and the panels
            ' are emptied before the new node is shown.
            StopImageLoading()
            ClearImagePanels()

            ' If an image tab is open, its change handler is invoked directly so it runs for the
            ' new media without a tab switch.
            If TabControlEdit.SelectedTab Is PosterTab Or TabControlEdit.SelectedTab Is FanartTab Then
                TabControlEdit_SelectedIndexChanged(vbNull, EventArgs.Empty)
            End If

            TextBoxCast.Text = ""

            Station = GetString("0")
            If Station <> "fr" And Station <> "en" Then
                Station = "en"
            End If

            newFileName = My.Settings.Workspace & "\data\" & node.SelectSingleNode("//item/filename").InnerText

            ' The node text is compared with the MediaType values by implicit conversion.
            ' Non-numeric text throws, and the outer catch then clears the whole edit panel.
            Select Case node.SelectSingleNode("//item/type").InnerText
                Case MediaType.Movie
                    If node.SelectSingleNode("//info") IsNot Nothing Then
                        TextBoxTitle.Text = node.SelectSingleNode("//info/title").InnerText
                        TextBoxOriginalTitle.Text = node.SelectSingleNode("//info/original_title").InnerText
                        TextBoxSortTitle.Text = node.SelectSingleNode("//info/sort_title").InnerText
                        TextBoxYear.Text = node.SelectSingleNode("//info/year").InnerText
                        TextBoxDuration.Text = node.SelectSingleNode("//info/runtime").InnerText
                        TextBoxRating.Text = node.SelectSingleNode("//info/rating").InnerText
                        TextBoxCertification.Text = node.SelectSingleNode("//info/certification").InnerText

                        TextBoxCast.Text = ""
                        ' List fields are joined with ", " and the trailing separator is trimmed.
                        ' TrimEnd removes any run of trailing commas and spaces, so "A, B, "
                        ' becomes "A, B".
                        For Each actor As XmlNode In node.SelectNodes("//actor")
                            TextBoxCast.Text &= actor.InnerText & ", "
                        Next
                        TextBoxCast.Text = TextBoxCast.Text.TrimEnd(", ".ToCharArray)

                        TextBoxDirector.Text = ""
                        For Each director As XmlNode In node.SelectNodes("//director")
                            TextBoxDirector.Text &= director.InnerText & ", "
                        Next
                        TextBoxDirector.Text = TextBoxDirector.Text.TrimEnd(", ".ToCharArray)

                        TextBoxCountries.Text = ""
                        For Each country As XmlNode In node.SelectNodes("//country")
                            TextBoxCountries.Text &= country.InnerText & ", "
                        Next
                        TextBoxCountries.Text = TextBoxCountries.Text.TrimEnd(", ".ToCharArray)

                        TextBoxGenres.Text = ""
                        For Each genre As XmlNode In node.SelectNodes("//genre")
                            TextBoxGenres.Text &= genre.InnerText & ", "
                        Next
                        TextBoxGenres.Text = TextBoxGenres.Text.TrimEnd(", ".ToCharArray)

                        TextBoxStudio.Text = ""
                        For Each studio As XmlNode In node.SelectNodes("//studio")
                            TextBoxStudio.Text &= studio.InnerText & ", "
                        Next
                        TextBoxStudio.Text = TextBoxStudio.Text.TrimEnd(", ".ToCharArray)

                        TextBoxTagLine.Text = node.SelectSingleNode("//info/tagline").InnerText
                        TextBoxSynopsis.Text = node.SelectSingleNode("//info/plot").InnerText

                        ComboBoxVideoCodec.Text = node.SelectSingleNode("//mediainfo/video/codec").InnerText
                        ComboBoxResolution.Text = node.SelectSingleNode("//mediainfo/video/resolution").InnerText
                        ComboBoxFrameRate.Text = node.SelectSingleNode("//mediainfo/video/framerate").InnerText
                        ComboBoxAspect.Text = node.SelectSingleNode("//mediainfo/video/aspectratio").InnerText
                        ComboBoxFormat.Text = node.SelectSingleNode("//mediainfo/format").InnerText
                        ComboBoxCase.Text = node.SelectSingleNode("//mediainfo/source").InnerText
                        ComboBoxAudioCodec.Text = node.SelectSingleNode("//mediainfo/audio/codec").InnerText
                        ComboBoxChannels.Text = node.SelectSingleNode("//mediainfo/audio/channels").InnerText
                        ' Languages are stored pipe-delimited, so "fre|eng" shows as "fre, eng".
                        TextBoxAudioLanguage.Text = node.SelectSingleNode("//mediainfo/audio/languages").InnerText.Replace("|", ", ")
                        TextBoxTextLanguage.Text = node.SelectSingleNode("//mediainfo/subtitles/languages").InnerText.Replace("|", ", ")
                    Else
                        ' A media node without info clears and disables the panel instead of
                        ' keeping the previous item's values.
                        DisableEdit()
                    End If
                Case MediaType.TVShow
                    If node.SelectSingleNode("//info") IsNot Nothing Then
                        TextBoxTitle.Text = node.SelectSingleNode("//info/title").InnerText

                        ' Year is optional for TV shows: a missing node blanks the box instead of
                        ' aborting the load.
                        Try
                            TextBoxYear.Text = node.SelectSingleNode("//info/year").InnerText
                        Catch ex
                            TextBoxYear.Text = ""
                        End Try

                        TextBoxRating.Text = node.SelectSingleNode("//info/rating").InnerText
                        ' The network is shown in the studio box.
                        TextBoxStudio.Text = node.SelectSingleNode("//info/network").InnerText
                        TextBoxSynopsis.Text = node.SelectSingleNode("//info/plot").InnerText

                        TextBoxGenres.Text = ""
                        For Each genre As XmlNode In node.SelectNodes("//genre")
                            TextBoxGenres.Text &= genre.InnerText & ", "
                        Next
                        TextBoxGenres.Text = TextBoxGenres.Text.TrimEnd(", ".ToCharArray)

                        TextBoxCast.Text = ""
                        For Each itActor As XmlNode In node.SelectNodes("//actor")
                            TextBoxCast.Text &= itActor.InnerText & ", "
                        Next
                        TextBoxCast.Text = TextBoxCast.Text.TrimEnd(", ".ToCharArray)
                    Else
                        DisableEdit()
                    End If
            End Select

            ' Reached only when no exception occurred. Otherwise DisableEdit in the catch resets
            ' the flag.
            LoadingInfos = False

        Catch ex
            DisableEdit()
        End Try
    End Sub

#End Region

End Class
