' Handles the setup dialog's events. OK writes the group check states into groups.xml, builds the
' categories flag string and copies every option control into My.Settings before updating the main
' form. The mode and basic-mode handlers show, hide and move controls to suit the chosen profile,
' then reload the folder list. Folder and shortcut handlers keep their data on list items:
' XmlElement tags filled through AddFolderForm, and Shortcut objects that can be reordered by drag
' and drop. The connectivity and CP handlers start background workers and lock OK and Cancel while
' one runs.
Imports System.IO
Imports System.Xml
Imports System.Drawing.Text

Partial Public Class SetupForm
    Inherits System.Windows.Forms.Form

#Region "General"
    ''' <summary>
    ''' Saves the dialog. The method goes on running after Close, so every value below is still read
    ''' from this form's controls.
    ''' </summary>
    Private Sub ButtonSetupOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSetupOK.Click
        Dim s As String
        Dim node As XmlNode
        'Save other settings
        Me.Close()

        'Save new options
        If CheckBoxBasicMode.Checked <> My.Settings.BasicMode Or ComboBoxMode.SelectedIndex <> My.Settings.Profile Then
            FolderChanged = True
        End If

        'Save groups.xml
        For Each item As ListViewItem In ListViewSelections.Items
            node = CType(item.Tag, XmlNode)
            If item.Checked Then
                node.Attributes.GetNamedItem("enabled").Value = "yes"
            Else
                node.Attributes.GetNamedItem("enabled").Value = "no"
            End If
        Next
        XmlGroups.Save(My.Settings.Workspace & "\groups.xml")

        ' The flag string starts with one digit for the recent-items switch. Each category then
        ' adds one digit.
        If CheckBoxActivateRecent.Checked = True Then
            s = "1"
        Else s = "0"
        End If

        ' The loop runs from 2 to the length of the currently saved string, so item i-2 supplies
        ' character i and the length stays the same. Example: saved "1011" gives i = 2, 3, 4,
        ' which reads items 0, 1 and 2. With recent on and the items checked, unchecked, checked,
        ' the result is "1101".
        For i = 2 To My.Settings.Categories.Length
            If ListViewCategories.Items.Item(i - 2).Checked = True Then
                s = s & "1"
            Else
                s = s & "0"
            End If
        Next

        ' Only this OK path changes CurrentTemplate, and it does so before the fonts are reloaded.
        CurrentTemplate = CType(ComboBoxTemplate.SelectedItem, Template)
        'Load new fonts
        LoadFonts()

        SaveFolders()
        SaveShortcuts()
        ' Categories is overwritten only after the loop above has used the old length.
        My.Settings.Categories = s
        My.Settings.Template = ComboBoxTemplate.SelectedItem.Name
        My.Settings.ExportPath = TextBoxInterface.Text
        My.Settings.Profile = ComboBoxMode.SelectedIndex
        My.Settings.BasicMode = CheckBoxBasicMode.Checked
        My.Settings.UseCase = CheckBoxCases.Checked
        My.Settings.SelectionBox = CheckBoxSelectionBox.Checked
        My.Settings.Scrollbar = CheckBoxScrollbar.Checked
        My.Settings.UseAAI = RadioButtonAAI.Checked
        My.Settings.LastDays = TextBoxLastDays.Text
        My.Settings.Certification = ComboBoxCertification.SelectedIndex
        ' Profile is assigned a second time here with the same index, so the value that is kept is
        ' unchanged.
        My.Settings.Profile = ComboBoxMode.SelectedIndex
        My.Settings.UseRemote = CheckBoxRemote.Checked
        My.Settings.DuneIP = TextBoxIP.Text
        My.Settings.MedPosterRes = ComboBoxPosterRes.SelectedIndex
        My.Settings.MedSynopsisRes = ComboBoxSynopsisRes.SelectedIndex
        My.Settings.RecentSorting = ComboBoxRecentSorting.SelectedIndex
        My.Settings.IgnoreArticles = CheckBoxIgnoreArticles.Checked
        ' Spaces are removed, so "the, a, an" is stored as "the,a,an".
        My.Settings.Articles = TextBoxArticles.Text.Replace(" ", "")
        My.Settings.JPGQuality = TextBoxQuality.Text
        My.Settings.AutoSelect = CheckBoxAutoSelection.Checked
        My.Settings.AutoSelectName = ComboBoxAutoSelection.Text
        My.Settings.MovieDB = ComboBoxDatabase.SelectedIndex
        My.Settings.DBUser = TextBoxUser.Text
        My.Settings.DBPassword = TextBoxPassword.Text

        ' Save persists everything assigned above. The main form's export button is then refreshed
        ' from the new settings.
        My.Settings.Save()
        MainForm.EnableExportButton()

        ' The media list changes height by 53 pixels only when the remote group's visibility
        ' actually flips, so pressing OK again does not shrink or grow it a second time. Example:
        ' the group is hidden and remote is now on, so the height drops by 53 and the group is
        ' shown on the next line.
        If My.Settings.UseRemote = True Then
            If MainForm.GroupBoxRemote.Visible = False Then
                MainForm.ListViewMedias.Height -= 53
            End If
        Else
            If MainForm.GroupBoxRemote.Visible = True Then
                MainForm.ListViewMedias.Height += 53
            End If
        End If
        MainForm.GroupBoxRemote.Visible = My.Settings.UseRemote
    End Sub

    ''' <summary>
    ''' Shows the chosen template's preview (preview.jpg in its folder) and the author and version
    ''' its template.xml gives. Only OK makes it the current template.
    ''' </summary>
    Private Sub ComboBoxTemplate_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxTemplate.SelectedIndexChanged
        Dim Template As Template = ComboBoxTemplate.SelectedItem
        Dim Root As XmlNode = Template.Xml.SelectSingleNode("//template")
        PictureTemplatePreview.ImageLocation = NativePath(Template.Path & "\preview.jpg")
        ' Builds two lines: the author, then the localized string "144" followed by the version
        ' attribute.
        LabelTemplateAuthor.Text = Root.Attributes.GetNamedItem("author").Value & vbCrLf & GetString("144") & " " & Root.Attributes.GetNamedItem("version").Value
    End Sub

    Private Sub ComboBoxLanguage_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxLanguage.SelectedIndexChanged
        'Change language
        If My.Settings.Language <> ComboBoxLanguage.SelectedItem.Code Then
            If MessageBox.Show(GetString("121") & ".", GetString("71"), MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.OK Then
                My.Settings.Language = ComboBoxLanguage.SelectedItem.Code
                My.Settings.Save()
                ' The new language is saved before the restart, so the new process starts with it.
                Application.Restart()
                ' Restart starts the new process while this one still runs, and a single instance
                ' application hands such a start to the running one. Ending here at once leaves the
                ' new process to start alone, and nothing runs on in the closed forms.
                End
            Else
                ' Setting the selection back raises this event again. The comparison above then
                ' skips the prompt as long as CurrentLanguage carries the saved code.
                ComboBoxLanguage.SelectedItem = CurrentLanguage
            End If
        End If
    End Sub

    ''' <summary>
    ''' Index 0 is the full local layout. Any higher index hides export, interface, selection,
    ''' recents, categories and shortcut options and disables the remote test, and only index 1
    ''' shows the media options group.
    ''' </summary>
    Private Sub ComboBoxMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxMode.SelectedIndexChanged
        'Change layout depending on mode (Never / Passion / CP)
        If ComboBoxMode.SelectedIndex > 0 Then 'Passion / Custom profiles
            LabelInterface.Visible = False
            TextBoxInterface.Visible = False
            ButtonInterface.Visible = False
            GroupBoxImageFormat.Visible = False
            CheckBoxRemote.Enabled = False
            LabelIP.Enabled = False
            TextBoxIP.Enabled = False
            ButtonTest.Enabled = False
            LabelTest.Enabled = False
            GroupBoxInfo.Enabled = False
            GroupBoxInterfaceOptions.Visible = False
            CheckBoxBasicMode.Visible = False
            GroupBoxSelection.Visible = False
            GroupBoxRecents.Visible = False
            GroupBoxCategories.Visible = False
            GroupBoxShortcuts.Visible = False
            If ComboBoxMode.SelectedIndex = 1 Then
                GroupBoxMedOptions.Visible = True
            Else
                GroupBoxMedOptions.Visible = False
            End If
            CheckBoxIgnoreArticles.Visible = False
            TextBoxArticles.Visible = False
            CheckBoxAutoSelection.Visible = False
            ComboBoxAutoSelection.Visible = False
            ' These positions are the same compact ones the basic layout uses, moving the
            ' database, certification and CP controls up into the freed space.
            LabelDatabase.Top = 118
            LabelCertification.Top = 118
            ComboBoxDatabase.Top = 134
            ComboBoxCertification.Top = 134
            GroupBoxCP.Top = 171
        Else 'Never
            CheckBoxBasicMode.Visible = True
            CheckBoxRemote.Enabled = True
            LabelIP.Enabled = True
            TextBoxIP.Enabled = True
            ButtonTest.Enabled = True
            LabelTest.Enabled = True
            GroupBoxInfo.Enabled = True
            GroupBoxInterfaceOptions.Visible = True
            GroupBoxMedOptions.Visible = False
            GroupBoxSelection.Visible = True
            GroupBoxRecents.Visible = True
            GroupBoxCategories.Visible = True
            GroupBoxShortcuts.Visible = True
            ' The interface path and image format are shown again only outside basic mode. The
            ' basic-mode handler below then settles the rest of the layout.
            If CheckBoxBasicMode.Checked = False Then
                LabelInterface.Visible = True
                TextBoxInterface.Visible = True
                ButtonInterface.Visible = True
                GroupBoxImageFormat.Visible = True
            End If
            ' Reuses the basic-mode handler to apply the basic or full layout. That handler also
            ' calls LoadFolders, so on this path the folders are loaded twice.
            CheckBoxBasicMode_CheckedChanged(vbNull, EventArgs.Empty)
        End If
        LoadFolders()
    End Sub

    ''' <summary>
    ''' Switches between the full layout and the reduced basic layout. Each Top value differs by 113
    ''' pixels between the two branches (231/118, 247/134, 284/171).
    ''' </summary>
    Private Sub CheckBoxBasicMode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxBasicMode.CheckedChanged
        'Change layout depending on Basic mode checkbox
        If CheckBoxBasicMode.Checked = False Then 'Not basic
            LabelInterface.Visible = True
            TextBoxInterface.Visible = True
            ButtonInterface.Visible = True
            GroupBoxImageFormat.Visible = True
            LabelRecentlyAdded.Visible = True
            LabelLastDays.Visible = True
            TextBoxLastDays.Visible = True
            GroupBoxSelection.Visible = True
            GroupBoxRecents.Visible = True
            GroupBoxCategories.Visible = True
            ListViewCategories.Visible = True
            CheckBoxRemote.Enabled = True
            LabelIP.Enabled = True
            TextBoxIP.Enabled = True
            ButtonTest.Enabled = True
            LabelTest.Enabled = True
            GroupBoxInfo.Enabled = True
            GroupBoxShortcuts.Visible = True
            CheckBoxIgnoreArticles.Visible = True
            CheckBoxAutoSelection.Visible = True
            ' The articles box and the auto-selection combo follow their own check boxes instead
            ' of being forced visible.
            TextBoxArticles.Visible = CheckBoxIgnoreArticles.Checked
            ComboBoxAutoSelection.Visible = CheckBoxAutoSelection.Checked
            LabelDatabase.Top = 231
            LabelCertification.Top = 231
            ComboBoxDatabase.Top = 247
            ComboBoxCertification.Top = 247
            GroupBoxCP.Top = 284
        Else 'Friendly / Basic
            LabelInterface.Visible = False
            TextBoxInterface.Visible = False
            ButtonInterface.Visible = False
            ' The image format group stays visible in basic mode, unlike the interface path
            ' controls.
            GroupBoxImageFormat.Visible = True
            LabelRecentlyAdded.Visible = False
            LabelLastDays.Visible = False
            TextBoxLastDays.Visible = False
            GroupBoxSelection.Visible = False
            GroupBoxRecents.Visible = False
            GroupBoxCategories.Visible = False
            ListViewCategories.Visible = False
            CheckBoxRemote.Enabled = False
            LabelIP.Enabled = False
            TextBoxIP.Enabled = False
            ButtonTest.Enabled = False
            LabelTest.Enabled = False
            GroupBoxInfo.Enabled = False
            GroupBoxShortcuts.Visible = False
            CheckBoxIgnoreArticles.Visible = False
            TextBoxArticles.Visible = False
            CheckBoxAutoSelection.Visible = False
            ComboBoxAutoSelection.Visible = False
            LabelDatabase.Top = 118
            LabelCertification.Top = 118
            ComboBoxDatabase.Top = 134
            ComboBoxCertification.Top = 134
            GroupBoxCP.Top = 171
        End If
        ' The folder list is reloaded because the second column (the dune path) is shown only in
        ' the full local layout.
        LoadFolders()
    End Sub

    ''' <summary>
    ''' The text box cannot be typed into. Entering it opens the folder chooser, and focus moves to
    ''' the button so that a later click on the box raises Enter again.
    ''' </summary>
    Private Sub TextBoxWorkspace_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxWorkspace.Enter
        'Choose new workspace by entering textbox
        ButtonWorkspace.PerformClick()
        ButtonWorkspace.Focus()
    End Sub

    Private Sub TextBoxInterface_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxInterface.Enter
        'Choose new interface path by entering textbox
        ButtonInterface.PerformClick()
        ButtonInterface.Focus()
    End Sub

    ''' <summary>
    ''' Picks the workspace folder. A folder that already has files or subfolders and does not end
    ''' in "\workspace" (case-insensitive) gets a "workspace" subfolder created and used, and the
    ''' user is warned.
    ''' </summary>
    Private Sub ButtonWorkspace_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonWorkspace.Click
        Dim s As String = ""
        If MainForm.FolderBrowserDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim d As New DirectoryInfo(MainForm.FolderBrowserDialog.SelectedPath)
            If (d.GetFiles.Count > 0 Or d.GetDirectories.Count > 0) And Not LCase(MainForm.FolderBrowserDialog.SelectedPath).EndsWith("\workspace") Then
                s = "\workspace"
                ' Trailing backslashes are trimmed first, so "D:\Media\" becomes
                ' "D:\Media\workspace". An empty folder is used as chosen.
                Directory.CreateDirectory(MainForm.FolderBrowserDialog.SelectedPath.TrimEnd("\"c) & s)
                MessageBox.Show(GetString("140") & ". " & GetString("141") & ".", GetString("139") & " !", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            TextBoxWorkspace.Text = MainForm.FolderBrowserDialog.SelectedPath.TrimEnd("\"c) & s
            ' Only NewWorkspace and the text box change here. My.Settings.Workspace is not
            ' touched.
            NewWorkspace = TextBoxWorkspace.Text
        End If
    End Sub

    Private Sub ButtonInterface_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonInterface.Click
        Dim s As String = ""
        If MainForm.FolderBrowserDialog.ShowDialog = Windows.Forms.DialogResult.OK Then

            Dim d As New DirectoryInfo(MainForm.FolderBrowserDialog.SelectedPath)
            ' Same rule as the workspace picker, but the check has no leading backslash, so any
            ' folder whose name ends in "yadis" is taken as is. Otherwise a "yaDIS" subfolder is
            ' created.
            If (d.GetFiles.Count > 0 Or d.GetDirectories.Count > 0) And Not LCase(MainForm.FolderBrowserDialog.SelectedPath).EndsWith("yadis") Then
                s = "\yaDIS"
                Directory.CreateDirectory(MainForm.FolderBrowserDialog.SelectedPath.TrimEnd("\"c) & s)
                MessageBox.Show(GetString("140") & ". " & GetString("141") & ".", GetString("139") & " !", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            TextBoxInterface.Text = MainForm.FolderBrowserDialog.SelectedPath.TrimEnd("\"c) & s
        End If
    End Sub
#End Region

#Region "Folders"
    ''' <summary>
    ''' AddFolderForm is shared with the edit handler, so every field is reset before it is shown.
    ''' OK starts disabled.
    ''' </summary>
    Private Sub ButtonAddFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonAddFolder.Click
        Dim FolderNode, FolderPath, FolderType, FolderDunePath As XmlElement
        Dim NewItem As ListViewItem

        'Fill the AddFolderForm
        AddFolderForm.Text = GetString("86")
        AddFolderForm.ComboBoxFolderType.SelectedIndex = 0
        AddFolderForm.TextBoxFolder.Text = ""
        AddFolderForm.ComboBoxDunePath.Text = ""
        AddFolderForm.ButtonFolderOK.Enabled = False

        AddFolderForm.ShowDialog()

        If AddFolderForm.DialogResult = Windows.Forms.DialogResult.OK Then

            ' The second column holds the dune path only in the full local layout. In all other
            ' cases it holds a single space.
            NewItem = ListViewMediaFolders.Items.Add(AddFolderForm.TextBoxFolder.Text)
            NewItem.SubItems.Add(" ")
            If ComboBoxMode.SelectedIndex = 0 And CheckBoxBasicMode.Checked = False Then NewItem.SubItems(1).Text = AddFolderForm.ComboBoxDunePath.Text
            ' The type index is used directly as the group index, so the group order must match
            ' the folder type list order.
            '1: Dedicated movies; 2: Dedicated TV Shows; 3: Music; 4: Top-level movies folder; 5: Top-level TV Shows folder
            NewItem.Group = ListViewMediaFolders.Groups.Item(AddFolderForm.ComboBoxFolderType.SelectedIndex)
            ' The new folder element is created by the Folders document but is not appended to it
            ' here. It lives only in the item's Tag, with the type stored as its index text.
            FolderNode = Folders.CreateElement("folder")
            FolderPath = Folders.CreateElement("path")
            FolderType = Folders.CreateElement("type")
            FolderDunePath = Folders.CreateElement("dunepath")
            FolderPath.InnerText = AddFolderForm.TextBoxFolder.Text
            FolderType.InnerText = AddFolderForm.ComboBoxFolderType.SelectedIndex
            FolderDunePath.InnerText = AddFolderForm.ComboBoxDunePath.Text
            FolderNode.AppendChild(FolderPath)
            FolderNode.AppendChild(FolderType)
            FolderNode.AppendChild(FolderDunePath)
            NewItem.Tag = FolderNode

        End If
    End Sub

    Private Sub ButtonEditFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonEditFolder.Click
        Dim SelectedItem As ListViewItem
        Dim FolderNode As XmlNode

        ' The edit and delete buttons are enabled only while an item is selected, so item 0 of the
        ' selection is there when they are clicked.
        SelectedItem = ListViewMediaFolders.SelectedItems.Item(0)
        FolderNode = CType(SelectedItem.Tag, XmlNode)

        'Fill the AddFolderForm
        AddFolderForm.Text = GetString("87")
        ' The type was stored as index text, so CShort turns it back into the combo index.
        AddFolderForm.ComboBoxFolderType.SelectedIndex = CShort(FolderNode.SelectSingleNode("type").InnerText)
        AddFolderForm.TextBoxFolder.Text = FolderNode.SelectSingleNode("path").InnerText
        AddFolderForm.ComboBoxDunePath.Text = FolderNode.SelectSingleNode("dunepath").InnerText
        AddFolderForm.ButtonFolderOK.Enabled = True

        AddFolderForm.ShowDialog()

        If AddFolderForm.DialogResult = Windows.Forms.DialogResult.OK Then
            ' The tagged node is edited in place, so the Tag already points to the updated data.
            FolderNode.SelectSingleNode("type").InnerText = AddFolderForm.ComboBoxFolderType.SelectedIndex
            FolderNode.SelectSingleNode("path").InnerText = AddFolderForm.TextBoxFolder.Text
            FolderNode.SelectSingleNode("dunepath").InnerText = AddFolderForm.ComboBoxDunePath.Text
            SelectedItem.Tag = FolderNode
            SelectedItem.Text = AddFolderForm.TextBoxFolder.Text
            ' Unlike adding, the second column is cleared to an empty string when the dune path is
            ' not shown.
            If (ComboBoxMode.SelectedIndex = 0 And CheckBoxBasicMode.Checked = False) Then
                SelectedItem.SubItems(1).Text = AddFolderForm.ComboBoxDunePath.Text
            Else
                SelectedItem.SubItems(1).Text = ""
            End If
            '1: Dedicated movies; 2: Dedicated TV Shows; 3: Music; 4: Top-level movies folder; 5: Top-level TV Shows folder
            SelectedItem.Group = ListViewMediaFolders.Groups.Item(CShort(FolderNode.SelectSingleNode("type").InnerText))
        End If

    End Sub

    Private Sub ButtonDeleteFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonDeleteFolder.Click
        ' Deleting marks the folders as changed. The item and the node in its Tag are simply
        ' dropped from the list.
        FolderChanged = True
        ListViewMediaFolders.SelectedItems.Item(0).Remove()
    End Sub

    Private Sub ListViewMediaFolders_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewMediaFolders.DoubleClick
        ButtonEditFolder_Click(vbNull, EventArgs.Empty)
    End Sub

    Private Sub ListViewMediaFolders_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewMediaFolders.SelectedIndexChanged
        If ListViewMediaFolders.SelectedItems.Count > 0 Then
            ButtonDeleteFolder.Enabled = True
            ButtonEditFolder.Enabled = True
        Else
            ButtonDeleteFolder.Enabled = False
            ButtonEditFolder.Enabled = False
        End If

    End Sub
#End Region

#Region "Connectivity"
    Private Sub CheckBoxRemote_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxRemote.CheckedChanged
        If CheckBoxRemote.Checked Then
            ' The IP test controls are usable only while remote control is enabled.
            PanelTest.Enabled = True
        Else
            PanelTest.Enabled = False
        End If
    End Sub

    Private Sub ButtonTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonTest.Click
        ' Runs only when no test is already in progress. The test button, OK and Cancel are
        ' disabled so the dialog cannot close while the worker runs, and they are not re-enabled
        ' in this handler.
        If bgwTest.IsBusy <> True Then
            ButtonTest.Enabled = False
            LabelTest.Text = ""
            Cursor = Cursors.WaitCursor
            ButtonSetupOK.Enabled = False
            ButtonSetupCancel.Enabled = False
            ' DuneIP is written to the in-memory settings before the worker starts. It is
            ' persisted only when My.Settings.Save runs.
            My.Settings.DuneIP = TextBoxIP.Text
            bgwTest.RunWorkerAsync()
        End If
    End Sub
#End Region

#Region "Shortcuts"
    ''' <summary>
    ''' Shows the inputs for the chosen shortcut type, then clears the name, path and genre, so
    ''' input from a previous type does not carry over. The selection combo keeps its choice.
    ''' </summary>
    Private Sub ComboBoxShortcutType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxShortcutType.SelectedIndexChanged
        '0 = Selection, 1 = Genre, 2 = Custom
        Select Case ComboBoxShortcutType.SelectedIndex
            Case 0
                ComboBoxGenreList.Visible = False
                ComboBoxSelectionList.Visible = True
                TextBoxShortcutName.Visible = False
                TextBoxShortcutPath.Visible = False
                LabelShortcutName.Visible = False
                LabelShortcutPath.Visible = False
                LabelShortcutGenre.Visible = False
                LabelShortcutSelection.Visible = True
            Case 1
                ComboBoxGenreList.Visible = True
                ComboBoxSelectionList.Visible = False
                TextBoxShortcutName.Visible = False
                TextBoxShortcutPath.Visible = False
                LabelShortcutName.Visible = False
                LabelShortcutPath.Visible = False
                LabelShortcutGenre.Visible = True
                LabelShortcutSelection.Visible = False
            Case 2
                ComboBoxGenreList.Visible = False
                ComboBoxSelectionList.Visible = False
                TextBoxShortcutName.Visible = True
                TextBoxShortcutPath.Visible = True
                LabelShortcutName.Visible = True
                LabelShortcutPath.Visible = True
                LabelShortcutGenre.Visible = False
                LabelShortcutSelection.Visible = False
        End Select
        TextBoxShortcutName.Text = ""
        TextBoxShortcutPath.Text = ""
        ComboBoxGenreList.SelectedIndex = -1
        ChangeAddButtonState()
    End Sub

    Private Sub ComboBoxSelectionList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxSelectionList.SelectedIndexChanged
        ChangeAddButtonState()
    End Sub

    Private Sub ComboBoxGenreList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxGenreList.SelectedIndexChanged
        ChangeAddButtonState()
    End Sub

    Private Sub TextBoxShortcutName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxShortcutName.TextChanged
        ChangeAddButtonState()
    End Sub

    Private Sub TextBoxShortcutPath_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxShortcutPath.TextChanged
        ChangeAddButtonState()
    End Sub

    ''' <summary>
    ''' Add is enabled for a selection or genre shortcut only when an entry is chosen, and for a
    ''' custom one only when both name and path are filled. Any other index leaves the button as it
    ''' is.
    ''' </summary>
    Private Sub ChangeAddButtonState()
        Select Case ComboBoxShortcutType.SelectedIndex
            Case 0
                If ComboBoxSelectionList.SelectedIndex <> -1 Then
                    ButtonAddShortcut.Enabled = True
                Else
                    ButtonAddShortcut.Enabled = False
                End If
            Case 1
                If ComboBoxGenreList.SelectedIndex <> -1 Then
                    ButtonAddShortcut.Enabled = True
                Else
                    ButtonAddShortcut.Enabled = False
                End If
            Case 2
                If TextBoxShortcutName.Text <> "" And TextBoxShortcutPath.Text <> "" Then
                    ButtonAddShortcut.Enabled = True
                Else
                    ButtonAddShortcut.Enabled = False
                End If
        End Select
    End Sub

    Private Sub ListBoxShortcuts_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBoxShortcuts.KeyDown
        Try
            If e.KeyCode = Keys.Delete Then
                ' Every selected shortcut is removed when Delete is pressed. Any exception raised
                ' here is swallowed.
                For Each lItem In ListBoxShortcuts.SelectedItems
                    ListBoxShortcuts.Items.Remove(lItem)
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Selection and genre shortcuts store only a name and leave Path as Nothing. Custom shortcuts
    ''' carry both name and path, and Type records the combo index.
    ''' </summary>
    Private Sub ButtonAddShortcut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonAddShortcut.Click
        Dim NewShortcut As Shortcut = New Shortcut

        Select Case ComboBoxShortcutType.SelectedIndex
            Case 0
                NewShortcut.Name = ComboBoxSelectionList.Text
                NewShortcut.Path = Nothing
                NewShortcut.Type = 0
                ListBoxShortcuts.Items.Add(NewShortcut)
            Case 1
                NewShortcut.Name = ComboBoxGenreList.Text
                NewShortcut.Path = Nothing
                NewShortcut.Type = 1
                ListBoxShortcuts.Items.Add(NewShortcut)
            Case 2
                NewShortcut.Name = TextBoxShortcutName.Text
                NewShortcut.Path = TextBoxShortcutPath.Text
                NewShortcut.Type = 2
                ListBoxShortcuts.Items.Add(NewShortcut)
        End Select
    End Sub

    Private Sub CheckBoxActivateRecent_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxActivateRecent.CheckedChanged
        LabelRecentlyAdded.Enabled = CheckBoxActivateRecent.Checked
        LabelLastDays.Enabled = CheckBoxActivateRecent.Checked
        LabelRecentSorting.Enabled = CheckBoxActivateRecent.Checked
        TextBoxLastDays.Enabled = CheckBoxActivateRecent.Checked
        ComboBoxRecentSorting.Enabled = CheckBoxActivateRecent.Checked
    End Sub

    Private Sub CheckBoxCases_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxCases.CheckedChanged
        MainForm.LabelCase.Visible = CheckBoxCases.Checked
        MainForm.ComboBoxCase.Visible = CheckBoxCases.Checked
    End Sub

    ''' <summary>
    ''' Starts a drag only when the press lands on an item. The item's index is carried as text for
    ''' the drop handler.
    ''' </summary>
    Private Sub ListBoxShortcuts_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBoxShortcuts.MouseDown
        Dim i As Integer
        i = ListBoxShortcuts.IndexFromPoint(e.Location)
        If i <> ListBox.NoMatches Then
            ListBoxShortcuts.DoDragDrop(i.ToString(), DragDropEffects.Move)
        End If
    End Sub

    Private Sub ListBoxShortcuts_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListBoxShortcuts.DragOver
        If (e.Data.GetDataPresent(DataFormats.Text)) Then
            e.Effect = DragDropEffects.Move
            ' Highlights the item under the pointer during the drag. Over empty space,
            ' IndexFromPoint returns NoMatches (-1), which clears the selection.
            ListBoxShortcuts.SelectedIndex = ListBoxShortcuts.IndexFromPoint(ListBoxShortcuts.PointToClient(New Point(e.X, e.Y)))
        End If
    End Sub

    Private Sub ListBoxShortcuts_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListBoxShortcuts.DragDrop
        If (e.Data.GetDataPresent(DataFormats.Text)) Then
            Dim s As Integer
            ' The dragged data is the source index written by MouseDown.
            s = CInt(e.Data.GetData(DataFormats.Text))
            Dim d As Integer = ListBoxShortcuts.IndexFromPoint(ListBoxShortcuts.PointToClient((New Point(e.X, e.Y))))
            If d <> ListBox.NoMatches Then
                ' Removes the item and reinserts it at the drop index. Example: dragging item 0
                ' onto item 2 removes it, shifts the others up, and inserts it at 2, so it ends up
                ' third.
                Dim movedItem As Object = ListBoxShortcuts.Items.Item(s)
                ListBoxShortcuts.Items.Remove(movedItem)
                ListBoxShortcuts.Items.Insert(d, movedItem)
            End If
        End If
    End Sub
#End Region

#Region "CP"
    Private Sub LinkLabelRegister_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelRegister.LinkClicked
        ' Opens the page through the shell's default handler for web addresses.
        Process.Start("http://passion-xbmc.org/register/")
    End Sub

    Private Sub LinkLabelSubscribe_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelSubscribe.LinkClicked
        Process.Start("http://passion-xbmc.org/profile/?sa=subscriptions")
    End Sub

    Private Sub ComboBoxDatabase_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxDatabase.SelectedIndexChanged
        ' Index 0 needs no account, so the CP group is hidden.
        If ComboBoxDatabase.SelectedIndex = 0 Then
            GroupBoxCP.Visible = False
        Else
            GroupBoxCP.Visible = True
            ' Credits are fetched automatically only when both credentials are filled, no fetch is
            ' running, and CPCredits is still 0. The user name and password go to the worker as a
            ' two-element array.
            If TextBoxUser.Text <> "" And TextBoxPassword.Text <> "" And bgwGetCredits.IsBusy <> True And CPCredits = 0 Then
                bgwGetCredits.RunWorkerAsync({TextBoxUser.Text, TextBoxPassword.Text})
            End If
        End If
    End Sub

    Private Sub ButtonTestCP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonTestCP.Click
        ' Runs a manual credentials check. As with the IP test, OK and Cancel are locked while the
        ' worker runs.
        If bgwGetCredits.IsBusy <> True Then
            ButtonTestCP.Enabled = False
            LabelTestCP.Text = ""
            Cursor = Cursors.WaitCursor
            ButtonSetupOK.Enabled = False
            ButtonSetupCancel.Enabled = False
            bgwGetCredits.RunWorkerAsync({TextBoxUser.Text, TextBoxPassword.Text})
        End If
    End Sub
#End Region

End Class
