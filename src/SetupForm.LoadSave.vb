' Loads the setup dialog's lists from folders.xml and shortcuts.xml in the workspace folder and
' from My.Settings, writes the edited lists back, and checks whether a DUNE player answers over
' HTTP. LoadFolders and LoadShortcuts fill the shared Folders and Shortcuts documents and their
' list controls. SaveFolders and SaveShortcuts rebuild those same documents from the lists before
' writing them. The DUNE check runs on bgwTest: DoWork leaves a message in DuneTestResult,
' RunWorkerCompleted shows it and re-enables the buttons, and FormClosing refuses to close while
' the worker is still busy.
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Net
Imports System.Xml
Imports CookComputing.XmlRpc

Partial Public Class SetupForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Test the DUNE communication
    ''' </summary>
    Private Sub bgwTest_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwTest.DoWork

        ' Any failure, such as a bad address, a refused connection, a timeout, or a non-success
        ' status (which GetResponse raises as a WebException), falls to the Catch and yields the
        ' "no DUNE" message.
        Try
            Dim HttpWReq As HttpWebRequest
            Dim HttpWResp As HttpWebResponse
            HttpWReq = WebRequest.Create("http://" & TextBoxIP.Text & "/cgi-bin/do?cmd=nothing")
            HttpWResp = HttpWReq.GetResponse()
            HttpWResp.Close()
            DuneTestResult = GetString("159") 'DUNE answered
        Catch ex As Exception
            DuneTestResult = GetString("160") & " !" 'No DUNE
        End Try

    End Sub

    ''' <summary>
    '''Actions after the DUNE test
    ''' </summary>
    Private Sub bgwTest_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwTest.RunWorkerCompleted

        ' RunWorkerCompleted runs on the UI thread, so this is where the message from DoWork
        ' reaches the label.
        ButtonTest.Enabled = True
        LabelTest.Text = DuneTestResult
        Cursor = Cursors.Default
        ButtonSetupOK.Enabled = True
        ButtonSetupCancel.Enabled = True

    End Sub

    ''' <summary>
    ''' Load Sources List
    ''' </summary>
    Private Sub LoadFolders()
        Dim item As ListViewItem

        ' Charger la liste des sources
        Folders.Load(My.Settings.Workspace & "\folders.xml")
        ListViewMediaFolders.Items.Clear()
        For Each folder In Folders.GetElementsByTagName("folder")
            ' And binds tighter than Or, so this reads as "index 0, or (index above 0 and type is
            ' Movie)". Because Or does not short-circuit, the type node is read for every folder.
            If ComboBoxMode.SelectedIndex = 0 Or ComboBoxMode.SelectedIndex > 0 And folder.SelectSingleNode("type").InnerText = MediaType.Movie Then ' Only category Dune Movies for Multimode
                item = ListViewMediaFolders.Items.Add(folder.SelectSingleNode("path").InnerText)
                ' The Tag keeps the XmlNode owned by Folders. SaveFolders appends these same nodes
                ' back after resetting the document, so only folders present in this list, and
                ' in a multimode profile the unlisted ones, are written.
                item.Tag = folder
                item.SubItems.Add(" ")
                ' The DUNE path column is filled only in profile 0 outside basic mode; otherwise
                ' it keeps the single space added above.
                If ComboBoxMode.SelectedIndex = 0 And Not CheckBoxBasicMode.Checked Then item.SubItems.Item(1).Text = folder.SelectSingleNode("dunepath").InnerText
                ' The type text, converted to a number, is the index of the group in
                ' ListViewMediaFolders.Groups.
                item.Group = ListViewMediaFolders.Groups(CShort(folder.SelectSingleNode("type").InnerText))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Save folders.xml
    ''' </summary>
    Private Sub SaveFolders()
        Dim item As ListViewItem
        ' A multimode profile lists only folders of type 0; the others are kept as they are.
        Dim Unlisted As New List(Of Xml.XmlNode)
        ' AddRange copies the nodes now, because after the reset below this query would find
        ' nothing.
        If ComboBoxMode.SelectedIndex > 0 Then Unlisted.AddRange(Folders.SelectNodes("//folder[type!=0]").Cast(Of Xml.XmlNode))
        ' LoadXml reuses the same XmlDocument object, so the old nodes still belong to Folders and
        ' can be appended without ImportNode.
        Folders.LoadXml("<?xml version='1.0' encoding='utf-8'?><folders></folders>")
        For Each item In ListViewMediaFolders.Items
            ' Every list item's Tag must hold an XmlNode owned by Folders, or the cast or the
            ' append fails.
            Folders.DocumentElement.AppendChild(CType(item.Tag, Xml.XmlNode))
        Next
        For Each Folder As Xml.XmlNode In Unlisted
            Folders.DocumentElement.AppendChild(Folder)
        Next
        Folders.Save(My.Settings.Workspace & "\folders.xml")
    End Sub

    ''' <summary>
    ''' Load Shortcuts List
    ''' </summary>
    Private Sub LoadShortcuts()
        Dim Shortcut As MainModule.Shortcut
        ' Any error, such as a missing file or a shortcut without a type attribute, is swallowed
        ' and leaves the list with whatever was added before it.
        Try
            ' Charger la liste des Raccourcis
            ListBoxShortcuts.Items.Clear()
            Shortcuts.Load(My.Settings.Workspace & "\shortcuts.xml")
            For Each ShortcutNode As XmlNode In Shortcuts.SelectNodes("//shortcut")
                Shortcut = New MainModule.Shortcut
                Shortcut.Name = ShortcutNode.InnerText
                Shortcut.Type = CType(ShortcutNode.Attributes.GetNamedItem("type").Value, Int16)
                ' Only type 2 carries a path attribute. SaveShortcuts writes the same layout, so
                ' the two methods round-trip.
                If Shortcut.Type = 2 Then Shortcut.Path = ShortcutNode.Attributes.GetNamedItem("path").Value
                ListBoxShortcuts.Items.Add(Shortcut)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Save shortcuts.xml
    ''' </summary>
    Private Sub SaveShortcuts()
        Dim ShortcutNode As XmlNode
        Shortcuts.LoadXml("<?xml version='1.0' encoding='utf-8'?><shortcuts></shortcuts>")
        For Each Shortcut As MainModule.Shortcut In ListBoxShortcuts.Items
            ShortcutNode = Shortcuts.CreateNode(XmlNodeType.Element, "shortcut", "")
            ShortcutNode.InnerText = Shortcut.Name
            ShortcutNode.Attributes.Append(Shortcuts.CreateAttribute("type"))
            ' The type is written as text and read back in LoadShortcuts as Int16.
            ShortcutNode.Attributes.GetNamedItem("type").Value = CType(Shortcut.Type, String)
            If Shortcut.Type = 2 Then
                ShortcutNode.Attributes.Append(Shortcuts.CreateAttribute("path"))
                ShortcutNode.Attributes.GetNamedItem("path").Value = Shortcut.Path
            End If
            Shortcuts.DocumentElement.AppendChild(ShortcutNode)
        Next
        Shortcuts.Save(My.Settings.Workspace & "\shortcuts.xml")
    End Sub

    ''' <summary>
    ''' Form Initialisation
    ''' </summary>
    Private Sub SetupForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim Selection As XmlNode
        Dim ListIndex As Integer
        Dim ListItem As ListViewItem
        Dim Movie As XmlNode
        Dim Genre As XmlNode

        NewWorkspace = ""
        FolderChanged = False
        LoadedGenres = ""
        TextBoxShortcutName.Text = ""
        TextBoxShortcutPath.Text = ""
        LabelTest.Text = ""
        LabelTestCP.Text = ""
        LabelCredits.Text = ""
        ButtonDeleteFolder.Enabled = False
        ButtonEditFolder.Enabled = False
        ButtonAddShortcut.Enabled = False
        ListViewSelections.Items.Clear()
        ComboBoxSelectionList.Items.Clear()
        ComboBoxAutoSelection.Items.Clear()
        ComboBoxGenreList.Items.Clear()

        ' Init
        ComboBoxShortcutType.SelectedIndex = 0

        ' Load Sources and Shortcuts Lists
        LoadFolders()
        LoadShortcuts()

        ' Load Selections List
        For Each Selection In XmlGroups.SelectNodes("//selection")
            ListItem = ListViewSelections.Items.Add(Selection.SelectSingleNode("name").InnerText)
            ComboBoxSelectionList.Items.Add(Selection.SelectSingleNode("name").InnerText)
            ComboBoxAutoSelection.Items.Add(Selection.SelectSingleNode("name").InnerText)
            ' A selection is checked only when its enabled attribute is exactly "yes".
            If Selection.Attributes.GetNamedItem("enabled").Value = "yes" Then
                ListItem.Checked = True
            Else
                ListItem.Checked = False
            End If
            ' The tag keeps the selection's XmlNode from XmlGroups.
            ListItem.Tag = Selection
        Next

        ' Load categories
        If My.Settings.Categories.Substring(0, 1) = "1" Then CheckBoxActivateRecent.Checked = True Else CheckBoxActivateRecent.Checked = False
        For ListIndex = 2 To My.Settings.Categories.Length
            If My.Settings.Categories.Substring(ListIndex - 1, 1) = "1" Then
                ListViewCategories.Items(ListIndex - 2).Checked = True
            Else
                ListViewCategories.Items(ListIndex - 2).Checked = False
            End If
        Next

        ' Loads list of genres
        For Each Movie In Medias
            If Movie.SelectSingleNode("//item/type").InnerText = MediaType.Movie Then ' Load list of genres only for movies
                For Each Genre In Movie.SelectNodes("//genre")
                    ' LoadedGenres is a "|"-separated list, and the added trailing "|" makes the
                    ' test match whole names only. With "|Drama|Action", the genre "Act" is not
                    ' found in "|Drama|Action|" and is added, while "Action" is found and skipped.
                    If Not (LoadedGenres & "|").Contains("|" & Genre.InnerText & "|") Then
                        LoadedGenres = LoadedGenres & "|" & Genre.InnerText
                        ComboBoxGenreList.Items.Add(Genre.InnerText)
                    End If
                Next
            End If
        Next

        ' Initialize
        ComboBoxMode.SelectedIndex = My.Settings.Profile
        CheckBoxBasicMode.Checked = My.Settings.BasicMode
        CheckBoxCases.Checked = My.Settings.UseCase
        CheckBoxSelectionBox.Checked = My.Settings.SelectionBox
        CheckBoxScrollbar.Checked = My.Settings.Scrollbar
        RadioButtonAAI.Checked = My.Settings.UseAAI
        RadioButtonJPG.Checked = Not My.Settings.UseAAI
        TextBoxLastDays.Text = My.Settings.LastDays
        TextBoxWorkspace.Text = My.Settings.Workspace
        TextBoxInterface.Text = My.Settings.ExportPath
        ComboBoxCertification.SelectedIndex = My.Settings.Certification
        CheckBoxRemote.Checked = My.Settings.UseRemote
        TextBoxIP.Text = My.Settings.DuneIP
        ComboBoxPosterRes.SelectedIndex = My.Settings.MedPosterRes
        ComboBoxSynopsisRes.SelectedIndex = My.Settings.MedSynopsisRes
        ComboBoxRecentSorting.SelectedIndex = My.Settings.RecentSorting
        CheckBoxIgnoreArticles.Checked = My.Settings.IgnoreArticles
        TextBoxArticles.Text = My.Settings.Articles
        ' The handler is called directly after both the checkbox and the articles text are
        ' assigned, so it runs with the saved values.
        CheckBoxIgnoreArticles_CheckedChanged(vbNull, System.EventArgs.Empty)
        TextBoxQuality.Text = My.Settings.JPGQuality
        CheckBoxAutoSelection.Checked = My.Settings.AutoSelect
        ' The auto-selection items were filled from XmlGroups above, before the saved name is put
        ' in the text.
        ComboBoxAutoSelection.Text = My.Settings.AutoSelectName
        ComboBoxDatabase.SelectedIndex = My.Settings.MovieDB
        TextBoxUser.Text = My.Settings.DBUser
        TextBoxPassword.Text = My.Settings.DBPassword
        ComboBoxTemplate.SelectedItem = CurrentTemplate
        CheckBoxAutoSelection_CheckedChanged(vbNull, System.EventArgs.Empty)

        TextBoxPassword_TextChanged(vbNull, System.EventArgs.Empty)

    End Sub

    ''' <summary>
    ''' Can't close the form while testing DUNE
    ''' </summary>
    Private Sub SetupForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' While the test is running, the form stays open, so RunWorkerCompleted can still update
        ' its controls.
        If bgwTest.IsBusy Then
            e.Cancel = True
        End If

    End Sub

End Class
