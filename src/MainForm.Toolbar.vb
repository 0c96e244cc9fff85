' Handles the main form's toolbar and menu events: status filters, configuration jobs, help and
' donation links, edit-field change notices, remote playback commands, the genre picker and the
' saga menus. A filter choice stores a status code in My.Settings.Status, clears the image panels
' and rebuilds the media list. Every edit field in the Informations region calls
' DisplayApplyButton. Playback buttons put a URL into the shared DuneCommand field and then start
' bgwDuneIP, after checking that the worker is not busy. Saga actions change XmlGroups and save it
' as groups.xml in the workspace folder.
Imports System.IO
Imports System.Xml
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Toolbar"

    ''' <summary>
    ''' Status codes used by the filters: 0 all, 1 checked, 2 not checked, 3 missing, 4 not
    ''' processed. Saga filtering sets 5 and genre filtering sets 7. Re-picking the active filter
    ''' does nothing, so the list is not rebuilt for no reason.
    ''' </summary>
    Private Sub ButtonMenuAll_Click(sender As System.Object, e As System.EventArgs) Handles ItemAll.Click

        ' Each status handler follows the same order: stop image loading, clear the panels, store
        ' the code, set the split button's caption, then rebuild the list with
        ' RefreshMediaList(True).
        If My.Settings.Status <> 0 Then
            StopImageLoading()
            ClearImagePanels()
            My.Settings.Status = 0
            SplitButtonStatus.Text = ItemAll.Text
            RefreshMediaList(True)
        End If

    End Sub

    ''' <summary>
    ''' Status code 1, with the same steps as ButtonMenuAll_Click.
    ''' </summary>
    Private Sub ButtonMenuChecked_Click(sender As System.Object, e As System.EventArgs) Handles ItemChecked.Click

        If My.Settings.Status <> 1 Then
            StopImageLoading()
            ClearImagePanels()
            My.Settings.Status = 1
            SplitButtonStatus.Text = ItemChecked.Text
            RefreshMediaList(True)
        End If

    End Sub

    ''' <summary>
    ''' Status code 2, with the same steps as ButtonMenuAll_Click.
    ''' </summary>
    Private Sub ButtonMenuNotChecked_Click(sender As System.Object, e As System.EventArgs) Handles ItemNotChecked.Click

        If My.Settings.Status <> 2 Then
            StopImageLoading()
            ClearImagePanels()
            My.Settings.Status = 2
            SplitButtonStatus.Text = ItemNotChecked.Text
            RefreshMediaList(True)
        End If

    End Sub

    ''' <summary>
    ''' Status code 3, with the same steps as ButtonMenuAll_Click.
    ''' </summary>
    Private Sub ButtonMenuMissing_Click(sender As System.Object, e As System.EventArgs) Handles ItemMissing.Click

        If My.Settings.Status <> 3 Then
            StopImageLoading()
            ClearImagePanels()
            My.Settings.Status = 3
            SplitButtonStatus.Text = ItemMissing.Text
            RefreshMediaList(True)
        End If

    End Sub

    ''' <summary>
    ''' Status code 4, with the same steps as ButtonMenuAll_Click.
    ''' </summary>
    Private Sub ButtonMenuNotProcessed_Click(sender As System.Object, e As System.EventArgs) Handles ItemNotProcessed.Click

        If My.Settings.Status <> 4 Then
            StopImageLoading()
            ClearImagePanels()
            My.Settings.Status = 4
            SplitButtonStatus.Text = ItemNotProcessed.Text
            RefreshMediaList(True)
        End If

    End Sub

#Region "Configuration"

    Private Sub ResetInterface_Click(sender As System.Object, e As System.EventArgs) Handles ItemResetInterface.Click

        ' Controls are deactivated before the background reset starts, and nothing in this handler
        ' turns them back on.
        DeactivateControls()
        bgwResetInterface.RunWorkerAsync()

    End Sub

    Private Sub FlushCache_Click(sender As System.Object, e As System.EventArgs) Handles ItemFlushCache.Click

        ' Unlike the interface reset, the cache flush first halts image loading, then disables the
        ' controls and runs on bgwFlushCache.
        StopImageLoading()
        DeactivateControls()
        bgwFlushCache.RunWorkerAsync()

    End Sub

#End Region

#Region "Help"

    Private Sub ButtonMenuAbout_Click(sender As System.Object, e As System.EventArgs) Handles ItemAbout.Click

        ' Shows the default FormAbout instance modally; SplitButtonAbout_Click opens the same
        ' dialog.
        FormAbout.ShowDialog()

    End Sub

    Private Sub ButtonMenuDonate_Click(sender As System.Object, e As System.EventArgs) Handles ItemDonate.Click

        ' Opens the currency menu at the mouse position, dropping below and to the left of the
        ' cursor.
        MenuCurrency.Show(MousePosition, ToolStripDropDownDirection.BelowLeft)

    End Sub

    Private Sub SplitButtonAbout_Click(sender As System.Object, e As System.EventArgs) Handles SplitButtonAbout.Click

        FormAbout.ShowDialog()

    End Sub

#End Region

#Region "Currency"

    Private Sub EUR_Click(sender As System.Object, e As System.EventArgs) Handles ItemEUR.Click

        ' When GetString("0") equals "fr", the euro donation page opens with the FR locale
        ' parameter; any other value uses GB. The currency stays EUR in both cases.
        If GetString("0") = "fr" Then
            Process.Start("https://www.paypal.com/cgi-bin/webscr?cmd=_donations&business=donations%40mail%2eexample&lc=FR&item_name=yaDIS&currency_code=EUR&bn=PP%2dDonationsBF%3abtn_donateCC_LG%2egif%3aNonHosted")
        Else
            Process.Start("https://www.paypal.com/cgi-bin/webscr?cmd=_donations&business=donations%40mail%2eexample&lc=GB&item_name=yaDIS&currency_code=EUR&bn=PP%2dDonationsBF%3abtn_donateCC_LG%2egif%3aNonHosted")
        End If

    End Sub

    ''' <summary>
    ''' Opens the donation page with the US locale and USD currency.
    ''' </summary>
    Private Sub USD_Click(sender As System.Object, e As System.EventArgs) Handles ItemUSD.Click

        Process.Start("https://www.paypal.com/cgi-bin/webscr?cmd=_donations&business=donations%40mail%2eexample&lc=US&item_name=yaDIS&currency_code=USD&bn=PP%2dDonationsBF%3abtn_donateCC_LG%2egif%3aNonHosted")

    End Sub

    ''' <summary>
    ''' Opens the donation page with the GB locale and GBP currency.
    ''' </summary>
    Private Sub GBP_Click(sender As System.Object, e As System.EventArgs) Handles ItemGBP.Click

        Process.Start("https://www.paypal.com/cgi-bin/webscr?cmd=_donations&business=donations%40mail%2eexample&lc=GB&item_name=yaDIS&currency_code=GBP&bn=PP%2dDonationsBF%3abtn_donateCC_LG%2egif%3aNonHosted")

    End Sub

#End Region

#End Region

#Region "Informations"

#Region "Details"

    ''' <summary>
    ''' Each details field forwards its change to DisplayApplyButton, so an edit in any of these
    ''' fields can update the Apply button.
    ''' </summary>
    Private Sub TextBoxTitle_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxTitle.TextChanged

        DisplayApplyButton()

    End Sub

    Private Sub TextBoxOriginalTitle_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxOriginalTitle.TextChanged

        DisplayApplyButton()

    End Sub

    Private Sub TextBoxSortTitle_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxSortTitle.TextChanged

        DisplayApplyButton()

    End Sub

    Private Sub TextBoxYear_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxYear.TextChanged

        DisplayApplyButton()

    End Sub

    Private Sub TextBoxDuration_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxDuration.TextChanged

        DisplayApplyButton()

    End Sub

    Private Sub TextBoxRating_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxRating.TextChanged

        DisplayApplyButton()

    End Sub

    Private Sub TextBoxCountries_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxCountries.TextChanged

        DisplayApplyButton()

    End Sub

    Private Sub TextBoxCertification_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxCertification.TextChanged

        DisplayApplyButton()

    End Sub

    Private Sub TextBoxDirector_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxDirector.TextChanged

        DisplayApplyButton()

    End Sub

    Private Sub TextBoxCast_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxCast.TextChanged

        DisplayApplyButton()

    End Sub

    Private Sub TextBoxSynopsis_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxSynopsis.TextChanged

        DisplayApplyButton()

    End Sub

#End Region

#Region "Video"

    ''' <summary>
    ''' The codec box reacts only to SelectedIndexChanged, so it takes picks from its list, not
    ''' typed text.
    ''' </summary>
    Private Sub ComboBoxVideoCodec_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxVideoCodec.SelectedIndexChanged

        DisplayApplyButton()

    End Sub

    Private Sub ComboBoxResolution_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxResolution.SelectedIndexChanged

        DisplayApplyButton()

    End Sub

    ''' <summary>
    ''' Resolution, frame rate, aspect and channels handle both SelectedIndexChanged and
    ''' TextChanged, so both a picked item and a typed value reach DisplayApplyButton.
    ''' </summary>
    Private Sub ComboBoxResolution_TextChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxResolution.TextChanged

        DisplayApplyButton()

    End Sub

    Private Sub ComboBoxFrameRate_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxFrameRate.SelectedIndexChanged

        DisplayApplyButton()

    End Sub

    Private Sub ComboBoxFrameRate_TextChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxFrameRate.TextChanged

        DisplayApplyButton()

    End Sub

    Private Sub ComboBoxAspect_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxAspect.SelectedIndexChanged

        DisplayApplyButton()

    End Sub

    Private Sub ComboBoxAspect_TextChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxAspect.TextChanged

        DisplayApplyButton()

    End Sub

#End Region

#Region "Audio"

    ''' <summary>
    ''' Format, audio codec and case react only to SelectedIndexChanged.
    ''' </summary>
    Private Sub ComboBoxFormat_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxFormat.SelectedIndexChanged

        DisplayApplyButton()

    End Sub

    Private Sub ComboBoxAudioCodec_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxAudioCodec.SelectedIndexChanged

        DisplayApplyButton()

    End Sub

    Private Sub ComboBoxChannels_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxChannels.SelectedIndexChanged

        DisplayApplyButton()

    End Sub

    Private Sub ComboBoxChannels_TextChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxChannels.TextChanged

        DisplayApplyButton()

    End Sub

    Private Sub TextBoxAudioLanguage_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxAudioLanguage.TextChanged

        DisplayApplyButton()

    End Sub

#End Region

#Region "Subtitles"

    Private Sub TextBoxTextLanguage_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxTextLanguage.TextChanged

        DisplayApplyButton()

    End Sub

#End Region

#Region "Other"

    Private Sub ComboBoxCase_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxCase.SelectedIndexChanged

        DisplayApplyButton()

    End Sub

    Private Sub TextBoxGenres_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxGenres.TextChanged

        DisplayApplyButton()

    End Sub

    Private Sub TextBoxStudios_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxStudio.TextChanged

        DisplayApplyButton()

    End Sub

    Private Sub TextBoxTagLine_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxTagLine.TextChanged

        DisplayApplyButton()

    End Sub

#End Region

#End Region

#Region "Control"

    Private Sub ButtonPower_Click(sender As System.Object, e As System.EventArgs) Handles ButtonPower.Click

        ' RunWorkerAsync raises InvalidOperationException while the worker is busy, so a click
        ' during a running command is ignored.
        If Not bgwDuneIP.IsBusy Then
            Cursor = Cursors.WaitCursor
            ' Sends a fixed remote-control code through the ir_code command. The wait cursor is
            ' set here and is not restored in this handler.
            DuneCommand = "http://" & My.Settings.DuneIP & "/cgi-bin/do?cmd=ir_code&ir_code=BC43BF00"
            bgwDuneIP.RunWorkerAsync()
        End If

    End Sub

    Private Sub ButtonPlay_Click(sender As System.Object, e As System.EventArgs) Handles ButtonPlay.Click

        If Not bgwDuneIP.IsBusy Then
            Dim Command As String = "start_file_playback"

            ' Needs at least one selected media item, because SelectedItems(0) throws
            ' ArgumentOutOfRangeException on an empty selection.
            Dim XmlNodeMedia As XmlNode = CType(ListViewMedias.SelectedItems(0).Tag, XmlNode)
            ' VideoFiles is a shared field; GetVideoFiles fills it from the media element, and
            ' Nothing means no video file was found.
            VideoFiles = GetVideoFiles(CType(XmlNodeMedia, XmlElement))

            Dim MediaLocalUrl As String
            Dim MediaDuneUrl As String

            ' Paths starting with // are evaluated from the root of the document holding
            ' XmlNodeMedia, not relative to it. Type 0 is a film; any other number is treated as
            ' episodes. A non-numeric value makes CDbl throw. With no video file found there is
            ' nothing to play, and the test below skips the rest.
            If VideoFiles Is Nothing Then
            ElseIf CDbl(XmlNodeMedia.SelectSingleNode("//item/type").InnerText) = MediaType.Movie Then
                'Film
                MediaLocalUrl = VideoFiles(0)
                ' Keeps the file name after the last backslash, for example
                ' "D:\Films\Alien\Alien.mkv" gives "Alien.mkv". With no backslash, LastIndexOf
                ' returns -1 and the whole string is kept.
                MediaDuneUrl = MediaLocalUrl.Substring(MediaLocalUrl.LastIndexOf("\") + 1)
            Else
                'Episode(s)
                Episodes = GetEpisodes(VideoFiles)
                ' Strips the item's path and folder name from Episodes(1).File and turns
                ' backslashes into slashes. For example, path "D:\Series\" is trimmed to
                ' "D:\Series", and with filename "Show" the file "D:\Series\Show\S01\E01.mkv"
                ' gives "S01/E01.mkv".
                MediaDuneUrl = Episodes(1).File.Replace(XmlNodeMedia.SelectSingleNode("//item/path").InnerText.TrimEnd("\"c) & "\" & XmlNodeMedia.SelectSingleNode("//item/filename").InnerText & "\", "").Replace("\", "/")

            End If

            If VideoFiles IsNot Nothing Then
                ' The local path chosen above is dropped, and the URL is rebuilt from the
                ' player-side dunepath and the filename. For example, "/media/films" and "Alien"
                ' give "/media/films/Alien".
                MediaLocalUrl = XmlNodeMedia.SelectSingleNode("//item/dunepath").InnerText & "/" & XmlNodeMedia.SelectSingleNode("//item/filename").InnerText
                ' For a folder item, a relative part without BDMV or VIDEO_TS is appended to the
                ' URL; otherwise the folder itself is played with the disc command. If both
                ' markers appear, VIDEO_TS wins because it is tested second.
                If XmlNodeMedia.SelectSingleNode("//item/folder").InnerText = "yes" Then
                    If Not MediaDuneUrl.Contains("BDMV") And Not MediaDuneUrl.Contains("VIDEO_TS") Then
                        MediaLocalUrl = MediaLocalUrl & "/" & MediaDuneUrl
                    Else
                        If MediaDuneUrl.Contains("BDMV") Then
                            Command = "start_bluray_playback"
                        End If
                        If MediaDuneUrl.Contains("VIDEO_TS") Then
                            Command = "start_dvd_playback"
                        End If
                    End If
                End If
                ' An .iso URL picks its command from ComboBoxFormat: "Blu-ray" or "DVD". Any other
                ' format keeps the command chosen so far. This test runs after the folder test and
                ' can override it.
                If MediaLocalUrl.EndsWith(".iso") Then
                    If ComboBoxFormat.Text = "Blu-ray" Then
                        Command = "start_bluray_playback"
                    End If
                    If ComboBoxFormat.Text = "DVD" Then
                        Command = "start_dvd_playback"
                    End If
                End If
                Cursor = Cursors.WaitCursor
                ' Only &, $, ?, [ and ] are percent-encoded, so they cannot split the query
                ' string, and other characters pass through unchanged. For example, "Tom & Jerry"
                ' becomes "Tom %26 Jerry". No replacement adds any of these characters, so the
                ' order of the calls does not change the result.
                MediaLocalUrl = MediaLocalUrl.Replace("&", "%26").Replace("$", "%24").Replace("?", "%3F").Replace("[", "%5B").Replace("]", "%5D")
                ' Every play request also asks the player to restart playback when it finishes.
                DuneCommand = "http://" & My.Settings.DuneIP & "/cgi-bin/do?cmd=" & Command & "&media_url=" & MediaLocalUrl & "&action_on_finish=restart_playback"
                bgwDuneIP.RunWorkerAsync()
            End If

        End If

    End Sub

    Private Sub ButtonStop_Click(sender As System.Object, e As System.EventArgs) Handles ButtonStop.Click

        If Not bgwDuneIP.IsBusy Then
            Cursor = Cursors.WaitCursor
            ' Stop sends two commands in a row: black_screen, then main_screen.
            DuneCommand = "http://" & My.Settings.DuneIP & "/cgi-bin/do?cmd=black_screen"
            bgwDuneIP.RunWorkerAsync()
            ' The second RunWorkerAsync would throw while the first command is still running, so
            ' the loop waits for it. DoEvents keeps the message loop running meanwhile, so the UI
            ' stays responsive and the worker's completion can be handled.
            Do While bgwDuneIP.IsBusy
                Application.DoEvents()
            Loop
            DuneCommand = "http://" & My.Settings.DuneIP & "/cgi-bin/do?cmd=main_screen"
            bgwDuneIP.RunWorkerAsync()
        End If

    End Sub

    Private Sub ButtonPause_Click(sender As System.Object, e As System.EventArgs) Handles ButtonPause.Click

        ' Pause, Prev, Next, Slow, REW and FF work like the power button and differ only in the
        ' fixed ir_code value they send.
        If Not bgwDuneIP.IsBusy Then
            Cursor = Cursors.WaitCursor
            DuneCommand = "http://" & My.Settings.DuneIP & "/cgi-bin/do?cmd=ir_code&ir_code=E11EBF00"
            bgwDuneIP.RunWorkerAsync()
        End If

    End Sub

    Private Sub ButtonPrev_Click(sender As System.Object, e As System.EventArgs) Handles ButtonPrev.Click

        If Not bgwDuneIP.IsBusy Then
            Cursor = Cursors.WaitCursor
            DuneCommand = "http://" & My.Settings.DuneIP & "/cgi-bin/do?cmd=ir_code&ir_code=B649BF00"
            bgwDuneIP.RunWorkerAsync()
        End If

    End Sub

    Private Sub ButtonNext_Click(sender As System.Object, e As System.EventArgs) Handles ButtonNext.Click

        If Not bgwDuneIP.IsBusy Then
            Cursor = Cursors.WaitCursor
            DuneCommand = "http://" & My.Settings.DuneIP & "/cgi-bin/do?cmd=ir_code&ir_code=E21DBF00"
            bgwDuneIP.RunWorkerAsync()
        End If

    End Sub

    Private Sub ButtonSlow_Click(sender As System.Object, e As System.EventArgs) Handles ButtonSlow.Click

        If Not bgwDuneIP.IsBusy Then
            Cursor = Cursors.WaitCursor
            DuneCommand = "http://" & My.Settings.DuneIP & "/cgi-bin/do?cmd=ir_code&ir_code=E51ABF00"
            bgwDuneIP.RunWorkerAsync()
        End If

    End Sub

    Private Sub ButtonREW_Click(sender As System.Object, e As System.EventArgs) Handles ButtonREW.Click

        If Not bgwDuneIP.IsBusy Then
            Cursor = Cursors.WaitCursor
            DuneCommand = "http://" & My.Settings.DuneIP & "/cgi-bin/do?cmd=ir_code&ir_code=E31CBF00"
            bgwDuneIP.RunWorkerAsync()
        End If

    End Sub

    Private Sub ButtonFF_Click(sender As System.Object, e As System.EventArgs) Handles ButtonFF.Click

        If Not bgwDuneIP.IsBusy Then
            Cursor = Cursors.WaitCursor
            DuneCommand = "http://" & My.Settings.DuneIP & "/cgi-bin/do?cmd=ir_code&ir_code=E41BBF00"
            bgwDuneIP.RunWorkerAsync()
        End If

    End Sub

#End Region

#Region "MenuMedia"

    Private Sub MenuStatus_Opening(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles MenuStatus.Opening

        ' Selection and saga entries can appear only for movies, outside basic mode and with
        ' profile 0. Each entry then shows only when XmlGroups holds at least one element of its
        ' kind anywhere in the document.
        If My.Settings.Type = SettingsType.Movies And My.Settings.BasicMode = False And My.Settings.Profile = 0 Then
            If XmlGroups.SelectSingleNode("//selection") IsNot Nothing Then
                ItemSelectionList.Visible = True
            Else
                ItemSelectionList.Visible = False
            End If
            If XmlGroups.SelectSingleNode("//saga") IsNot Nothing Then
                ItemSagaList.Visible = True
            Else
                ItemSagaList.Visible = False
            End If
        Else
            ItemSelectionList.Visible = False
            ItemSagaList.Visible = False
        End If

    End Sub

    Private Sub ContextMenuManualEdit_Click(sender As System.Object, e As System.EventArgs) Handles ItemManualEdit.Click

        ' ManualEdit is set before EnableEdit and DisplayApplyButton run, and the title box then
        ' gets focus so typing can start at once.
        ManualEdit = True
        EnableEdit()
        DisplayApplyButton()
        TextBoxTitle.Focus()

    End Sub

#End Region

#Region "Genres"

    Private Sub ButtonGenres_Click(sender As System.Object, e As System.EventArgs) Handles ButtonGenres.Click

        ' Clearing OwnerItem detaches the menu from any item it last dropped from, so it opens as
        ' a plain popup at the button's corner.
        MenuGenres.OwnerItem = Nothing
        MenuGenres.Show(ButtonGenres, 0, 0)

    End Sub

    Private Sub ContextMenuGenres_Opening(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles MenuGenres.Opening

        ' MenuGenres has two roles. Opened while MenuStatus is showing, it is a filter list that
        ' closes on a click and shows no check margin. Otherwise it is a picker for the current
        ' film's genres that stays open and shows checks.
        If MenuStatus.Visible Then
            MenuGenres.AutoClose = True
            MenuGenres.ShowCheckMargin = False
        Else
            ' Wraps the list in bars so each genre is matched by name between bars. For
            ' example, "Action, Drama" becomes "|Action|Drama|". Only one space after each comma
            ' is removed.
            Dim Genres As String = "|" & TextBoxGenres.Text.Replace(",", "|").Replace("| ", "|") & "|"
            MenuGenres.AutoClose = False
            MenuGenres.ShowCheckMargin = True
            For Each MenuItem As ToolStripMenuItem In MenuGenres.Items
                ' Matching is exact between bars, so the genre "Action" does not check "Action
                ' Comedy". A genre typed with two spaces after its comma keeps one leading space
                ' and is not matched.
                If Genres.Contains("|" & MenuItem.Text & "|") Then
                    MenuItem.Checked = True
                Else
                    MenuItem.Checked = False
                End If
            Next
        End If

    End Sub

    Private Sub MenuGenres_ItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles MenuGenres.ItemClicked

        Dim genreName As String = ""

        ' A click filters only in filter mode. In picker mode this handler does nothing; the
        ' checks are read back in ButtonGenres_KeyDown and ButtonGenres_Leave.
        If MenuGenres.AutoClose Then
            genreName = e.ClickedItem.Text
            StopImageLoading()
            ClearImagePanels()
            ' Status code 7 marks genre filtering, and the caption shows the genre name instead of
            ' a status label.
            My.Settings.Status = 7
            SplitButtonStatus.Text = genreName
            RefreshMediaListGenre(genreName)
        End If

    End Sub

    Private Sub ButtonGenres_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ButtonGenres.KeyDown

        ' Escape and Enter both close the picker and write the checked genres back to the text
        ' box.
        If e.KeyCode = Keys.Escape Or e.KeyCode = Keys.Enter Then
            MenuGenres.Close()
            Dim Genres As String = ""
            For Each MenuItem As ToolStripMenuItem In MenuGenres.Items
                If MenuItem.Checked Then
                    ' Checked genres are joined with ", " and the trailing separator is trimmed,
                    ' so Action and Drama give "Action, Drama", the format
                    ' ContextMenuGenres_Opening parses.
                    Genres &= MenuItem.Text & ", "
                End If
            Next
            Genres = Genres.TrimEnd(","c, " "c)
            ' The box is written only when the text differs, so TextChanged and DisplayApplyButton
            ' fire only on a real change.
            If Genres <> TextBoxGenres.Text Then
                TextBoxGenres.Text = Genres
            End If
        End If

    End Sub

    Private Sub ButtonGenres_Leave(sender As Object, e As System.EventArgs) Handles ButtonGenres.Leave

        ' Does the same write-back as ButtonGenres_KeyDown, with no key test, whenever focus
        ' leaves the button.
        MenuGenres.Close()
        Dim Genres As String = ""
        For Each MenuItem As ToolStripMenuItem In MenuGenres.Items
            If MenuItem.Checked Then
                Genres &= MenuItem.Text & ", "
            End If
        Next
        Genres = Genres.TrimEnd(","c, " "c)
        If Genres <> TextBoxGenres.Text Then
            TextBoxGenres.Text = Genres
        End If

    End Sub

#End Region

#Region "Process"

    Private Sub ItemProcessAllEpisodes_Click(sender As System.Object, e As System.EventArgs) Handles ItemProcessAllEpisodes.Click

        ' When the process button shows GetString("60"), pending edits are applied before
        ' processing starts.
        If SplitButtonProcess.Text = GetString("60") Then
            ApplyChanges()
        End If

        ' Both force-reload flags are cleared and ProcessAllEpisodes is set before
        ' LoadMediasToProcess is called.
        ForceReloadInfo = False
        ForceReloadMediaInfo = False
        ProcessAllEpisodes = True
        LoadMediasToProcess()
        ' The process dialog is reset before Task is set: progress at zero, Cancel shown, Close
        ' hidden, labels and error list emptied, height fixed at 238. ShowDialog then blocks until
        ' the dialog closes.
        ProcessForm.ProgressBarProcess.Value = 0
        ProcessForm.ButtonProcessCancel.Visible = True
        ProcessForm.ButtonProcessClose.Visible = False
        ProcessForm.LabelCurrentItem.Text = ""
        ProcessForm.LabelCurrentTask.Text = ""
        ProcessForm.ListViewErrors.Items.Clear()
        ProcessForm.Height = 238
        Task = Tasks.Process
        ProcessForm.ShowDialog()

        ' After the dialog closes, details are reloaded only for a single selection, and the
        ' process button is then refreshed.
        If ListViewMedias.SelectedItems.Count = 1 Then
            LoadInfos()
        End If
        DisplayProcessButton()

    End Sub

#End Region

#Region "MenuSagas"

    Private Sub MenuSagas_Opening(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles MenuSagas.Opening

        ' MenuSagas drops down from ItemSagas and from ItemSagaList, and Mono closes the menus
        ' through OwnerItem, so it is set to the item that opens it now.
        MenuSagas.OwnerItem = If(MenuStatus.Visible, ItemSagaList, ItemSagas)
        CreateMenuSagas()

    End Sub

    Private Sub CreateMenuSagas()

        Try
            Dim MenuItem As ToolStripMenuItem
            Dim Sagas() As String = Nothing

            ' The first three items of MenuSagas are fixed and kept. All later entries are removed
            ' and rebuilt each time the menu opens.
            Do While MenuSagas.Items.Count > 3
                MenuSagas.Items.RemoveAt(MenuSagas.Items.Count - 1)
            Loop

            ' Sagas grows by one slot per saga element through ReDim Preserve, and stays Nothing
            ' when XmlGroups has no saga.
            For Each XmlNodeSaga As XmlNode In XmlGroups.SelectNodes("//saga")
                If Sagas IsNot Nothing Then
                    ReDim Preserve Sagas(UBound(Sagas) + 1)
                Else
                    ReDim Sagas(0)
                End If
                Sagas(UBound(Sagas)) = XmlNodeSaga.SelectSingleNode("name").InnerText
            Next

            ' With no sagas, Array.Sort receives Nothing and throws ArgumentNullException. The
            ' Catch below then leaves only the fixed items, in the edit-mode layout.
            Array.Sort(Sagas)

            ' In filter mode, item 1 is shown instead of item 0, and each saga entry only filters
            ' the list on MouseDown.
            If MenuStatus.Visible Then
                MenuSagas.ShowCheckMargin = False
                MenuSagas.Items(0).Visible = False
                MenuSagas.Items(1).Visible = True
                For Each Saga As String In Sagas
                    MenuItem = CType(MenuSagas.Items.Add(Saga), ToolStripMenuItem)
                    MenuItem.CheckOnClick = False
                    AddHandler MenuItem.MouseDown, AddressOf Saga_MouseDown
                Next
            Else
                ' In edit mode, each entry drops down the shared MenuSaga and is checked when the
                ' selected film is listed under that saga.
                MenuSagas.ShowCheckMargin = True
                MenuSagas.Items(0).Visible = True
                MenuSagas.Items(1).Visible = False
                For Each Saga As String In Sagas
                    MenuItem = CType(MenuSagas.Items.Add(Saga), ToolStripMenuItem)
                    MenuItem.CheckOnClick = False
                    MenuItem.DropDown = MenuSaga
                    AddHandler MenuItem.MouseDown, AddressOf Saga_MouseDown
                    AddHandler MenuItem.MouseHover, AddressOf Saga_MouseHover
                    ' Finds the first movie element, under any saga, whose text equals the
                    ' selected item's text. The film's saga is then compared by its name child.
                    Dim xmlSaga As XmlNode = XmlGroups.SelectSingleNode("//saga/movie[.=""" & ListViewMedias.SelectedItems(0).Text & """]")
                    If xmlSaga IsNot Nothing Then
                        If xmlSaga.ParentNode.SelectSingleNode("name").InnerText = Saga Then
                            MenuItem.Checked = True
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            MenuSagas.ShowCheckMargin = True
            MenuSagas.Items(0).Visible = True
            MenuSagas.Items(1).Visible = False
        End Try

    End Sub

    Private Sub Saga_MouseHover(sender As ToolStripMenuItem, e As System.EventArgs)

        ' SagaToEdit records the hovered saga's name, and MenuDeleteSaga_Click reads it later.
        SagaToEdit = sender.Text
        ' Every entry shares MenuSaga, so under Mono entering one closes it for the others; it is
        ' shown again here for the hovered entry.
        sender.ShowDropDown()

    End Sub

    Private Sub MenuEditSaga_Click(sender As System.Object, e As System.EventArgs) Handles MenuEditSaga.Click

        SagaForm.ShowDialog()

    End Sub

    Private Sub MenuDeleteSaga_Click(sender As System.Object, e As System.EventArgs) Handles MenuDeleteSaga.Click

        Try
            ' The saga element is found through its name child, removed, and groups.xml is saved.
            ' If no saga has that name, ParentNode on Nothing throws, the empty Catch absorbs it,
            ' and nothing is saved.
            RemoveSaga(XmlGroups.SelectSingleNode("//saga/name[.=""" & SagaToEdit & """]").ParentNode)
            XmlGroups.Save(My.Settings.Workspace & "\groups.xml")
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Saga_MouseDown(sender As ToolStripMenuItem, e As System.Windows.Forms.MouseEventArgs)

        Try
            ' With MenuStatus showing, a press filters by saga. Otherwise it edits the selected
            ' film's membership.
            If MenuStatus.Visible Then
                Dim sagaName As String = sender.Text
                StopImageLoading()
                ClearImagePanels()
                ' Status code 5 marks saga filtering, and the caption shows the saga name.
                My.Settings.Status = 5
                SplitButtonStatus.Text = sagaName
                RefreshMediaListSaga(sagaName)
            Else
                Dim xmlSaga As XmlNode = XmlGroups.SelectSingleNode("//saga/movie[.=""" & ListViewMedias.SelectedItems(0).Text & """]")
                ' A checked entry means the film is already in this saga, so the press removes it.
                ' Otherwise the film is moved when it is in another saga, or added when it is in
                ' none.
                If sender.Checked Then
                    RemoveFromSaga(xmlSaga.ParentNode, xmlSaga)
                Else
                    If xmlSaga IsNot Nothing Then
                        MoveToSaga(XmlGroups.SelectSingleNode("//saga/name[.=""" & sender.Text & """]").ParentNode, xmlSaga)
                    Else
                        AddToSaga(XmlGroups.SelectSingleNode("//saga/name[.=""" & sender.Text & """]").ParentNode, ListViewMedias.SelectedItems(0).Text)
                    End If
                End If
                ' The media menu is closed before groups.xml is saved.
                MenuMedia.Close()
                XmlGroups.Save(My.Settings.Workspace & "\groups.xml")
            End If
        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "NewSaga"

    Private Sub TextBoxNewSaga_Click(sender As Object, e As System.EventArgs) Handles TextBoxNewSaga.Click

        ' Under Mono, Enter on the selected box clicks it instead of reaching KeyDown.
        TextBoxNewSaga_KeyDown(sender, New KeyEventArgs(Keys.Enter))

    End Sub

    Private Sub TextBoxNewSaga_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBoxNewSaga.KeyDown

        Try
            Dim InvalidChr() As String = {"\", "/", ":", "*", "?", """", "<", ">", "|", "&"}

            ' Only Enter with a non-empty name does anything; other keys reach the box normally.
            If e.KeyCode = Keys.Enter AndAlso TextBoxNewSaga.Text <> "" Then
                ' Each string in InvalidChr holds one character, so the loop converts it to Char.
                ' On the first match a warning is shown, and the text stays in the box for
                ' correction.
                For Each INC As Char In InvalidChr
                    If TextBoxNewSaga.Text.Contains(CStr(INC)) Then
                        MessageBox.Show(GetString("190") & ":" & vbNewLine & vbNewLine & "    \ / : * ? "" < > | &", GetString("139") & " !", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                Next
                ' A saga is created only when no saga has this name. A duplicate name just clears
                ' the box, with no message.
                If XmlGroups.SelectSingleNode("//saga/name[.=""" & TextBoxNewSaga.Text & """]") Is Nothing Then
                    CreateSaga(TextBoxNewSaga.Text, ListViewMedias.SelectedItems(0).Text)
                    XmlGroups.Save(My.Settings.Workspace & "\groups.xml")
                    ' SuppressKeyPress stops the Enter from reaching the box. When the call comes
                    ' from TextBoxNewSaga_Click, the KeyEventArgs is discarded afterwards, so this
                    ' has no effect there.
                    e.SuppressKeyPress = True
                    MenuMedia.Close()
                End If
                ' The box is emptied after any valid name, whether or not a saga was created.
                TextBoxNewSaga.Text = ""
            End If

        Catch ex As Exception

        End Try

    End Sub

#End Region

End Class
