' Handles the main window's events for a media catalog: the media list, the synopsis picture, the
' edit tabs, the context menus and the toolbar buttons. List items carry their item XML in Tag.
' Handlers read status, type, filename and path from it with XPath to decide which menu entries
' are enabled or visible, and to build folder paths and web addresses. Toolbar and menu actions
' either start background workers for scanning, deleting and moving the workspace, or set
' form-level flags such as Task, ForceReloadInfo, ForceReloadMediaInfo and ProcessAllEpisodes
' before showing a modal dialog that uses them. After most modal dialogs close, LoadInfos runs
' again so the detail view matches the changed data.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Gives the list keyboard focus when the pointer enters it, except while ManualEdit is True,
    ''' so the list does not take focus during a manual edit.
    ''' </summary>
    Private Sub ListViewMedias_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewMedias.MouseEnter
        Try
            If ManualEdit = False Then
                ListViewMedias.Focus()
                ' SelectedItems(0) throws when nothing is selected; the Catch below then ends the
                ' handler quietly, after the list has already been focused.
                ListViewMedias.SelectedItems(0).Focused = True
            End If
        Catch exc As Exception
        End Try
    End Sub

    Private Sub ListViewMedias_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewMedias.SelectedIndexChanged
        ' While NoStatusUpdate is True, selection changes are ignored entirely: no button refresh,
        ' no info reload and no status update.
        If NoStatusUpdate = False Then
            DisplayProcessButton()
            ' Any selection change ends manual edit mode, which also lets MouseEnter take focus
            ' again.
            ManualEdit = False
            If ListViewMedias.SelectedItems.Count = 1 Then
                ' Details reload only for a single selection that differs from CurrentIndex. For
                ' example, with CurrentIndex 3, clicking item 3 again does nothing, while clicking
                ' item 5 sets CurrentIndex to 5 and calls LoadInfos. A multiple selection leaves
                ' CurrentIndex as it was.
                If CurrentIndex <> ListViewMedias.SelectedItems(0).Index Then
                    CurrentIndex = ListViewMedias.SelectedItems(0).Index
                    LoadInfos()
                End If
            End If
            UpdateStatus()
        End If
    End Sub


    ''' <summary>
    ''' A new picture asked for while one loads cancels that load; under Mono the new one is
    ''' refused until then (the setters that follow the list's selection catch that), so it is
    ''' loaded when the cancelled load ends.
    ''' </summary>
    Private Sub PictureSynopsis_LoadCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles PictureSynopsis.LoadCompleted
        ' LoadAsync without an argument loads from ImageLocation, so the picture loaded is
        ' whatever location is set when the cancelled load ends.
        If e.Cancelled Then PictureSynopsis.LoadAsync()
    End Sub

    Private Sub PictureSynopsis_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureSynopsis.DoubleClick
        ImageForm.PicturePreview.ImageLocation = PictureSynopsis.ImageLocation
        ImageForm.Width = Screen.FromControl(Me).Bounds.Width - 64
        ' Both sizes come from the screen width. On a 1920-pixel-wide screen, Width is 1856 and
        ' Height is 1856 / 1.72 ≈ 1079.07, stored as 1079.
        ImageForm.Height = (Screen.FromControl(Me).Bounds.Width - 64) / 1.72
        ImageForm.Cursor = System.Windows.Forms.Cursors.AppStarting
        ImageForm.ShowDialog()
    End Sub

    Private Sub TabControlEdit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControlEdit.SelectedIndexChanged
        ' Images are loaded on a tab switch only when a media is selected.
        If ListViewMedias.SelectedItems.Count > 0 Then
            If TabControlEdit.SelectedTab Is PosterTab Then
                ' A panel with fewer than two controls is taken as not yet filled; a panel holding
                ' two or more keeps its images and no thread starts.
                If PanelCovers.Controls.Count < 2 Then
                    ' Any running image load is stopped first, so that LoadImagesThread refers to
                    ' a single loader at a time.
                    StopImageLoading()
                    LoadImagesThread = New Threading.Thread(AddressOf LoadCovers)
                    ' A background thread does not keep the process alive when the window closes.
                    LoadImagesThread.IsBackground = True
                    LoadImagesThread.Start()
                End If
            ElseIf TabControlEdit.SelectedTab Is FanartTab And PanelFanarts.Controls.Count < 2 Then
                StopImageLoading()
                LoadImagesThread = New Threading.Thread(AddressOf LoadFanarts)
                LoadImagesThread.IsBackground = True
                LoadImagesThread.Start()
            End If
        End If
    End Sub

    Private Sub MenuProcess_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MenuProcess.Opening
        ' Entries are addressed by position: items 3 and 4 are hidden for movies and shown for
        ' series, so reordering the menu changes which entries this affects.
        If My.Settings.Type = SettingsType.Movies Then
            MenuProcess.Items(3).Visible = False
            MenuProcess.Items(4).Visible = False
        Else
            MenuProcess.Items(3).Visible = True
            MenuProcess.Items(4).Visible = True
        End If
        ' More than one selected item allows reload only; no selection disables both entries; a
        ' single item is decided by its status below.
        If ListViewMedias.SelectedItems.Count > 1 Then
            ItemProcessChange.Enabled = False
            ItemProcessReload.Enabled = True
        ElseIf ListViewMedias.SelectedItems.Count = 0 Then
            ItemProcessChange.Enabled = False
            ItemProcessReload.Enabled = False
        Else
            Dim ItemNode As Xml.XmlNode = ListViewMedias.SelectedItems(0).Tag
            ' A Processing item can be neither changed nor reloaded, a ToBeRevised item can be
            ' changed but not reloaded, and any other status allows both.
            If Not ItemNode.SelectSingleNode("//item/status").InnerText = MediaStatus.Processing Then
                ItemProcessChange.Enabled = True
                If ItemNode.SelectSingleNode("//item/status").InnerText = MediaStatus.ToBeRevised Then
                    ItemProcessReload.Enabled = False
                Else
                    ItemProcessReload.Enabled = True
                End If
            Else
                ItemProcessChange.Enabled = False
                ItemProcessReload.Enabled = False
            End If
        End If
    End Sub

    Private Sub MenuMedia_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MenuMedia.Opening
        ' With nothing selected, SelectedItems(0) throws before the count is checked, and the
        ' Catch disables the whole menu.
        Try
            ' Re-enabled first, because an earlier opening with an empty selection may have left
            ' the menu disabled.
            MenuMedia.Enabled = True
            Dim SelectedItemNode As Xml.XmlNode = ListViewMedias.SelectedItems(0).Tag
            Select Case ListViewMedias.SelectedItems.Count
                Case 1
                    ' The status text is compared numerically with 2 through VB conversion; only
                    ' values below 2 enable the sagas entry.
                    If SelectedItemNode.SelectSingleNode("//item/status").InnerText < 2 Then
                        ItemSagas.Enabled = True
                    Else
                        ItemSagas.Enabled = False
                    End If
                    ItemDataFolder.Enabled = True
                    ItemMediaFolder.Enabled = True
                    ItemDelete.Enabled = True
                    If Not SelectedItemNode.SelectSingleNode("//item/status").InnerText = MediaStatus.Processing Then
                        ItemChange.Enabled = True
                        ItemReload.Enabled = True
                    Else
                        ItemChange.Enabled = False
                        ItemReload.Enabled = False
                    End If
                    ' Movies show the sagas, selections, manual edit and TMDB entries; series hide
                    ' them and show the TVDB entry instead.
                    Select Case SelectedItemNode.SelectSingleNode("//item/type").InnerText
                        Case SettingsType.Movies
                            ItemSagas.Visible = True
                            ItemSelections.Visible = True
                            MenuMediaSeparator3.Visible = True
                            ItemManualEdit.Visible = True
                            ItemTMDB.Visible = True
                            ItemTVDB.Visible = False
                            If SelectedItemNode.SelectSingleNode("//item/status").InnerText < 2 Then
                                ItemTMDB.Enabled = True
                                ItemToggleCheckState.Enabled = True
                            Else
                                ItemTMDB.Enabled = False
                                ItemToggleCheckState.Enabled = False
                            End If
                            ' Manual edit is offered only for a single movie whose status is
                            ' ToBeRevised.
                            If SelectedItemNode.SelectSingleNode("//item/status").InnerText = MediaStatus.ToBeRevised Then
                                ItemManualEdit.Enabled = True
                            Else
                                ItemManualEdit.Enabled = False
                            End If
                        Case SettingsType.Series
                            ItemSagas.Visible = False
                            ItemSelections.Visible = False
                            MenuMediaSeparator3.Visible = False
                            ItemManualEdit.Visible = False
                            ItemTMDB.Visible = False
                            ItemTVDB.Visible = True
                            If SelectedItemNode.SelectSingleNode("//item/status").InnerText < 2 Then
                                ItemTVDB.Enabled = True
                                ItemToggleCheckState.Enabled = True
                            Else
                                ItemTVDB.Enabled = False
                                ItemToggleCheckState.Enabled = False
                            End If
                    End Select
                ' Reached only with two or more items, since an empty selection has already
                ' thrown. Per-item actions are disabled, while reload, delete and check-state
                ' toggling stay enabled.
                Case Else
                    ItemSagas.Enabled = False
                    ItemManualEdit.Enabled = False
                    ItemDataFolder.Enabled = False
                    ItemMediaFolder.Enabled = False
                    ItemChange.Enabled = False
                    ItemReload.Enabled = True
                    ItemDelete.Enabled = True
                    ItemToggleCheckState.Enabled = True
                    ItemTMDB.Enabled = False
                    ItemTVDB.Enabled = False
                    ' Visibility follows the type of the first selected item only.
                    Select Case SelectedItemNode.SelectSingleNode("//item/type").InnerText
                        Case SettingsType.Movies
                            ItemSagas.Visible = True
                            ItemSelections.Visible = True
                            MenuMediaSeparator3.Visible = True
                            ItemManualEdit.Visible = True
                            ItemTMDB.Visible = True
                            ItemTVDB.Visible = False
                        Case SettingsType.Series
                            ItemSagas.Visible = False
                            ItemSelections.Visible = False
                            MenuMediaSeparator3.Visible = False
                            ItemManualEdit.Visible = False
                            ItemTMDB.Visible = False
                            ItemTVDB.Visible = True
                    End Select
            End Select
        Catch exc As Exception
            MenuMedia.Enabled = False
        End Try
    End Sub

    Private Sub ContextMenuDataFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemDataFolder.Click
        Dim path As String
        ' Uses the first selected item; the opening handler disables this entry unless exactly one
        ' item is selected.
        Dim ItemNode As Xml.XmlNode = ListViewMedias.SelectedItems(0).Tag
        ' Each media has its own data folder at Workspace\data\<filename>. The folder is quoted, so
        ' that it arrives whole, spaces and "\" kept.
        path = My.Settings.Workspace & "\data\" & ItemNode.SelectSingleNode("//item/filename").InnerText
        Process.Start("explorer.exe", """" & path & """")
    End Sub

    Private Sub ContextMenuMediaFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemMediaFolder.Click
        Dim path As String
        Dim ItemNode As Xml.XmlNode = ListViewMedias.SelectedItems(0).Tag
        ' When folder is "yes", the filename is appended to path with exactly one backslash, e.g.
        ' "D:\Movies\" and "Alien" give "D:\Movies\Alien"; otherwise path is opened as it stands.
        If ItemNode.SelectSingleNode("//item/folder").InnerText = "yes" Then
            path = ItemNode.SelectSingleNode("//item/path").InnerText.TrimEnd("\") & "\" & ItemNode.SelectSingleNode("//item/filename").InnerText
        Else
            path = ItemNode.SelectSingleNode("//item/path").InnerText
        End If
        Process.Start("explorer.exe", """" & path & """")
    End Sub

    Private Sub OpenTMDb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemTMDB.Click
        Try
            ' Opens the stored info URL with the system's default handler. No selection, a missing
            ' node or a failed launch all end silently in the Catch.
            Process.Start(ListViewMedias.SelectedItems(0).Tag.SelectSingleNode("//info/url").InnerText)
        Catch exc As Exception
        End Try
    End Sub

    Private Sub OpenTVDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemTVDB.Click
        Try
            ' The series page address is built from the stored info id.
            Process.Start("http://thetvdb.com/?tab=series&id=" & ListViewMedias.SelectedItems(0).Tag.SelectSingleNode("//info/id").InnerText)
        Catch exc As Exception
        End Try
    End Sub

    Private Sub ContextMenuChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemChange.Click
        ' Forwards to the process menu entry so both menus run the same handler.
        ItemProcessChange.PerformClick()
    End Sub

    Private Sub ContextMenuReload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemReload.Click
        ItemProcessReload.PerformClick()
    End Sub

    Private Sub ContextMenuReloadMedia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemReloadMedia.Click
        ItemProcessReloadMedia.PerformClick()
    End Sub


    Private Sub ContextMenuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemDelete.Click
        ' Controls are disabled and pending poster and fanart downloads are cancelled before the
        ' deletion worker starts.
        DeactivateControls()
        ListViewMedias.BeginUpdate()
        PosterDownload.CancelAsync()
        FanartDownload.CancelAsync()
        ' SelectedMedias is rebuilt from the current selection: each item's node together with its
        ' filename, for bgwDeleteMedias to work through.
        SelectedMedias.Clear()
        For Each Item As ListViewItem In ListViewMedias.SelectedItems
            SelectedMedias.Add(Item.Tag, Item.Tag.SelectSingleNode("//item/filename").InnerText)
            ' Keeps the window responsive while a long selection is copied.
            Application.DoEvents()
        Next
        RightStatusLabel.Text = GetString("143") & "..."
        bgwDeleteMedias.RunWorkerAsync()
    End Sub

    Private Sub ContextMenuCheckState_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemToggleCheckState.Click
        ' Flips Checked and NotChecked for every selected item; other statuses are left unchanged.
        Dim XNode As Xml.XmlElement
        Dim XML As New Xml.XmlDocument
        For Each Item As ListViewItem In ListViewMedias.SelectedItems
            XNode = Item.Tag
            Select Case XNode.SelectSingleNode("//item/status").InnerText
                Case MediaStatus.Checked
                    XNode.SelectSingleNode("//item/status").InnerText = MediaStatus.NotChecked
                Case MediaStatus.NotChecked
                    XNode.SelectSingleNode("//item/status").InnerText = MediaStatus.Checked
            End Select
            ' Only items whose resulting status is below 2 are written back, each to
            ' Workspace\data\<filename>\data.xml.
            If XNode.SelectSingleNode("//item/status").InnerText < 2 Then
                Item.Tag = XNode
                ' The node's OuterXml is loaded into a fresh document with a UTF-8 declaration, so
                ' the saved file holds just this item.
                XML.LoadXml("<?xml version='1.0' encoding='utf-8'?>" & XNode.OuterXml)
                XML.Save(My.Settings.Workspace & "\data\" & XML.SelectSingleNode("//filename").InnerText & "\data.xml")
            End If
        Next
        ' The list is redrawn once, after all items have been handled.
        RefreshMediaList(False)
    End Sub

    Private Sub ContextMenuSearchGoogle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemSearchGoogle.Click
        Dim Name As String
        Name = ListViewMedias.SelectedItems(0).Text
        Try
            ' Strips the extension from the item text, e.g. "Alien.1979.mkv" becomes "Alien.1979".
            ' Without a dot, LastIndexOf returns -1, Substring throws, and the whole name is kept.
            Name = Name.Substring(0, Name.LastIndexOf("."))
        Catch exc As Exception
        End Try
        ' EscapeDataString encodes spaces, "&" and similar characters, so the name arrives as one
        ' query value.
        Process.Start("http://www.google.com/images?q=" & Uri.EscapeDataString(Name))
    End Sub

    Private Sub ContextMenuAddImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemAddImage.Click
        Dim PictureBox As PictureBox
        ' Sender is the menu item, Owner its context menu, and SourceControl the control the menu
        ' was opened on.
        Dim ParentControl As Control = sender.Owner.SourceControl

        Dim ParentPanel As Panel
        ' When the menu was opened on a picture, the picture's parent panel is used; otherwise the
        ' control itself is taken as the panel.
        If TypeOf (ParentControl) Is PictureBox Then
            ParentPanel = ParentControl.Parent
        Else
            ParentPanel = ParentControl
        End If
        If OpenImageDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Outside the fanart panel, the image is added as a banner only when the template
            ' defines a TV banner and the current media is a series. Otherwise it is added as a
            ' cover.
            If ParentPanel Is PanelFanarts Then
            ElseIf (Not CurrentTemplate.Xml.SelectSingleNode("//template/tv/banner") Is Nothing) And CurrentMedia.SelectSingleNode("//item/type").InnerText = SettingsType.Series Then
                PictureBox = New PictureBox
                ' Banners are 300 by 55. The Tag keeps the chosen file path, and the new picture
                ' gets this same menu so further images can be added from it.
                PictureBox.Size = New Size(300, 55)
                PictureBox.Image = Image.FromFile(OpenImageDialog.FileName)
                PictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                PictureBox.SizeMode = PictureBoxSizeMode.StretchImage
                PictureBox.Tag = OpenImageDialog.FileName

                PictureBox.ContextMenuStrip = MenuAddImage
                AddBannerPicture(PictureBox)
                ParentPanel.ScrollControlIntoView(PictureBox)
                ' The new banner is selected at once by calling the selection handler directly.
                SelectBanner(PictureBox, EventArgs.Empty)
            Else
                PictureBox = New PictureBox
                ' Covers are 126 by 168 and, like banners, keep their file path in Tag and are
                ' selected right away.
                PictureBox.Size = New Size(126, 168)
                PictureBox.Image = Image.FromFile(OpenImageDialog.FileName)
                PictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                PictureBox.SizeMode = PictureBoxSizeMode.StretchImage
                PictureBox.Tag = OpenImageDialog.FileName

                PictureBox.ContextMenuStrip = MenuAddImage
                AddCoverPicture(PictureBox)
                ParentPanel.ScrollControlIntoView(PictureBox)
                SelectCover(PictureBox, EventArgs.Empty)
            End If
            ' For the fanart panel, a fanart picture is created and selected instead.
            If ParentPanel Is PanelFanarts Then
                PictureBox = New PictureBox
                ' Fanarts are 300 by 168. The first If leaves the fanart panel untouched, so only
                ' this branch adds to it.
                PictureBox.Size = New Size(300, 168)
                PictureBox.Image = Image.FromFile(OpenImageDialog.FileName)
                PictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                PictureBox.SizeMode = PictureBoxSizeMode.StretchImage
                PictureBox.Tag = OpenImageDialog.FileName

                PictureBox.ContextMenuStrip = MenuAddImage
                AddFanartPicture(PictureBox)
                ParentPanel.ScrollControlIntoView(PictureBox)
                SelectFanart(PictureBox, EventArgs.Empty)
            End If
        End If
    End Sub

    Private Sub SplitButtonSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SplitButtonSetup.Click
        SetupForm.ShowDialog()
        ' After setup closes, an existing new workspace folder is moved in the background;
        ' otherwise a changed media folder triggers a full rescan; otherwise only the panel for
        ' the current type and the details are redrawn.
        If Not NewWorkspace = "" And IO.Directory.Exists(NewWorkspace) Then
            DeactivateControls()
            RightStatusLabel.Text = GetString("30") & "..."
            LeftStatusLabel.Text = ""
            bgwMoveWorkspace.RunWorkerAsync()
        ElseIf FolderChanged = True Then
            SplitButtonRefresh.PerformClick()
        Else
            If My.Settings.Type = SettingsType.Movies Then
                DisplayMoviePanel()
            Else
                DisplaySeriesPanel()
            End If
            If ListViewMedias.SelectedItems.Count = 1 Then
                LoadInfos()
            End If
            UpdateStatus()
        End If
    End Sub

    Private Sub SplitButtonProcess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SplitButtonProcess.Click
        ' When the button shows the text of string 60, ApplyChanges runs before processing starts.
        If SplitButtonProcess.Text = GetString("60") Then
            ApplyChanges()
        End If
        ' A plain process run forces no reloads and does not process all episodes; these flags
        ' must be set before LoadMediasToProcess and the dialog.
        ForceReloadInfo = False
        ForceReloadMediaInfo = False
        ProcessAllEpisodes = False
        LoadMediasToProcess()
        ProcessForm.ProgressBarProcess.Value = 0
        ProcessForm.ButtonProcessCancel.Visible = True
        ProcessForm.ButtonProcessClose.Visible = False
        ProcessForm.LabelCurrentItem.Text = ""
        ProcessForm.LabelCurrentTask.Text = ""
        ProcessForm.ListViewErrors.Items.Clear()
        ' The dialog is reset on every run: progress cleared, cancel shown, close hidden, errors
        ' emptied and height set back to 238.
        ProcessForm.Height = 238
        Task = Tasks.Process
        ' ShowDialog is modal, so the details and the button are refreshed only after processing
        ' ends.
        ProcessForm.ShowDialog()
        If ListViewMedias.SelectedItems.Count = 1 Then
            LoadInfos()
        End If
        DisplayProcessButton()
    End Sub

    Private Sub ButtonMenuChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemProcessChange.Click
        ' The wait cursor stays on for the whole change dialog session and is restored after it
        ' closes.
        Cursor = Cursors.WaitCursor
        LoadMediasToProcess()
        ChangeForm.TextBoxManualSearch.Text = ""
        ' The search box starts empty, so the search button starts disabled.
        ChangeForm.ButtonSearch.Enabled = False
        ChangeForm.ShowDialog()
        LoadInfos()
        Cursor = Cursors.Default
    End Sub

    Private Sub ButtonMenuReload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemProcessReload.Click
        ' Forces the info to be fetched again without reloading media info.
        ForceReloadInfo = True
        ForceReloadMediaInfo = False
        ProcessAllEpisodes = False
        LoadMediasToProcess()
        ProcessForm.ProgressBarProcess.Value = 0
        ProcessForm.ButtonProcessCancel.Visible = True
        ProcessForm.ButtonProcessClose.Visible = False
        ProcessForm.LabelCurrentItem.Text = ""
        ProcessForm.LabelCurrentTask.Text = ""
        ProcessForm.ListViewErrors.Items.Clear()
        ProcessForm.Height = 238
        ProcessForm.Text = GetString("11")
        Task = Tasks.Process
        ProcessForm.ShowDialog()
        LoadInfos()
    End Sub

    Private Sub ItemProcessReloadMedia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemProcessReloadMedia.Click
        ' Reloads media info only, for all episodes, while keeping the stored info.
        ForceReloadInfo = False
        ForceReloadMediaInfo = True
        ProcessAllEpisodes = True
        LoadMediasToProcess()
        ProcessForm.ProgressBarProcess.Value = 0
        ProcessForm.ButtonProcessCancel.Visible = True
        ProcessForm.ButtonProcessClose.Visible = False
        ProcessForm.LabelCurrentItem.Text = ""
        ProcessForm.LabelCurrentTask.Text = ""
        ProcessForm.ListViewErrors.Items.Clear()
        ProcessForm.Height = 238
        ProcessForm.Text = GetString("11")
        Task = Tasks.Process
        ProcessForm.ShowDialog()
        LoadInfos()
    End Sub

    Private Sub SplitButtonExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SplitButtonExport.Click
        ' Export stops with an error message when the export folder does not exist.
        If IO.Directory.Exists(My.Settings.ExportPath) = False Then
            MessageBox.Show(GetString("125") & " !", GetString("126") & " !", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ProcessForm.ProgressBarProcess.Value = 0
        ' Among these handlers, only export sets the progress bar style.
        ProcessForm.ProgressBarProcess.Style = ProgressBarStyle.Continuous
        ProcessForm.ButtonProcessCancel.Visible = True
        ProcessForm.ButtonProcessClose.Visible = False
        ProcessForm.LabelCurrentItem.Text = ""
        ProcessForm.LabelCurrentTask.Text = ""
        ProcessForm.ListViewErrors.Items.Clear()
        ProcessForm.Height = 238
        Task = Tasks.Export
        ProcessForm.ShowDialog()
    End Sub

    Private Sub SplitButtonRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SplitButtonRefresh.Click
        DeactivateControls()
        ListViewMedias.Items.Clear()
        ' Pointing the synopsis picture at "none" clears the old picture; errors from that are
        ' ignored.
        Try : PictureSynopsis.ImageLocation = "none" : Catch ex As Exception : End Try
        RightStatusLabel.Text = GetString("72") & "..."
        LeftStatusLabel.Text = ""
        ' The scan worker refills the list that was just cleared.
        bgwScanMedias.RunWorkerAsync()
    End Sub


    Private Sub SplitButtonType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SplitButtonType.Click
        ' The type button toggles by clicking the other type's menu item, so each switch runs in
        ' one handler.
        If My.Settings.Type = SettingsType.Movies Then
            ItemSeries.PerformClick()
        Else
            ItemMovies.PerformClick()
        End If
    End Sub

    Private Sub ButtonMenuMovies_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemMovies.Click
        ' Choosing the type already shown does nothing.
        If My.Settings.Type = SettingsType.Series Then
            ' Image loading is stopped and the image panels are cleared before the type changes,
            ' so images from the previous type do not remain.
            StopImageLoading()
            ClearImagePanels()
            My.Settings.Type = SettingsType.Movies
            SplitButtonType.Text = ItemMovies.Text
            SplitButtonType.Image = My.Resources.film
            DisplayMoviePanel()
            RefreshMediaList(True)
        End If
    End Sub

    Private Sub ButtonMenuSeries_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemSeries.Click
        If My.Settings.Type = SettingsType.Movies Then
            StopImageLoading()
            ClearImagePanels()
            My.Settings.Type = SettingsType.Series
            SplitButtonType.Text = ItemSeries.Text
            SplitButtonType.Image = My.Resources.television
            DisplaySeriesPanel()
            ' Status filters above 4 are reset to 0 (all) when switching to series, e.g. status 5
            ' becomes 0 and the status button shows the All text.
            If My.Settings.Status > 4 Then
                My.Settings.Status = 0
                SplitButtonStatus.Text = ItemAll.Text
            End If
            RefreshMediaList(True)
        End If
    End Sub

    Private Sub SplitButtonStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SplitButtonStatus.Click
        ' Re-applies the saved filter: values 1 to 4 click their own items, and any other value,
        ' including 0 and values above 4, clicks All.
        Select Case My.Settings.Status
            Case 1
                ItemChecked.PerformClick()
            Case 2
                ItemNotChecked.PerformClick()
            Case 3
                ItemMissing.PerformClick()
            Case 4
                ItemNotProcessed.PerformClick()
            Case Else
                ItemAll.PerformClick()
        End Select
    End Sub

End Class
