' Runs the form's long tasks on background workers and rebuilds the media list view from the
' Medias collection and the XmlGroups document. Each worker's DoWork does the file or network
' work, and its RunWorkerCompleted handler then re-enables controls, redraws the panel for the
' current type and updates the status bar. Deleting media edits Medias and XmlGroups inside the
' worker, and when the whole batch ends it saves groups.xml and refreshes the list in place. Each
' refresh that clears the list follows one pattern: add only media whose match test agrees with
' the InvertFilter setting and whose type equals the current type, select the first row, then call
' the mouse-up handler so selection-driven updates run.
Imports System.IO
Imports System.Xml
Imports System.Net
Imports System.Text

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Background Workers"

#Region "Move Workspace"

    ''' <summary>
    ''' Syncs the current workspace folder into NewWorkspace and only then points the Workspace
    ''' setting at the new path. If SyncWorkspace throws, the assignment is never reached and the
    ''' setting keeps the old path.
    ''' </summary>
    Private Sub bgwMoveWorkspace_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwMoveWorkspace.DoWork

        SyncWorkspace(New DirectoryInfo(My.Settings.Workspace), New DirectoryInfo(NewWorkspace))
        My.Settings.Workspace = NewWorkspace

    End Sub

    ''' <summary>
    ''' Restores controls and redraws the panel for the current media type. Details are reloaded
    ''' only when exactly one row is selected.
    ''' </summary>
    Private Sub bgwMoveWorkspace_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwMoveWorkspace.RunWorkerCompleted

        ActivateControls()
        If My.Settings.Type = SettingsType.Movies Then
            DisplayMoviePanel()
        Else
            DisplaySeriesPanel()
        End If
        If ListViewMedias.SelectedItems.Count = 1 Then LoadInfos()
        UpdateStatus()

    End Sub

#End Region

#Region "Delete Medias"

    ''' <summary>
    ''' Removes every media in SelectedMedias: first its data folder and Medias entry, then, by
    ''' type, its saga and selection entries, its index entry and its interface folder. The two Try
    ''' blocks are independent, so a failure in the first still lets the group cleanup run. Any
    ''' failure inside a block silently skips the rest of that block for this item only, and the
    ''' loop moves on to the next media.
    ''' </summary>
    Private Sub bgwDeleteMedias_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwDeleteMedias.DoWork

        For Each Item As XmlElement In SelectedMedias

            ' Deleting all media files and Medias entry

            Try
                ' Recursive delete of workspace\data\<filename>. Both calls share this Try, so
                ' when the delete throws, Medias.Remove is skipped too. The entry then stays in
                ' Medias, and the later in-place refresh keeps its row.
                System.IO.Directory.Delete(My.Settings.Workspace + "\data\" + Item.SelectSingleNode("//item/filename").InnerText, True)
                Medias.Remove(Item.SelectSingleNode("//item/filename").InnerText)
            Catch ex As Exception

            End Try

            ' Deleting all other entries

            Try

                ' The type text picks the cleanup: a movie is removed from sagas, selections, the
                ' index and interface\00\99, and a TV show gets only its interface folder removed.
                Select Case Item.SelectSingleNode("//item/type").InnerText

                    ' If it's a movie
                    ' Check if it's part of a 'saga'
                    ' Check for 'selections'

                    Case MediaType.Movie
                        Dim XmlNodeSaga As XmlNode
                        ' SelectSingleNode returns at most one match, so only the first saga
                        ' holding this filename is updated. The saga element is that entry's
                        ' parent node.
                        XmlNodeSaga = XmlGroups.SelectSingleNode("//saga/movie[.=""" + Item.SelectSingleNode("//item/filename").InnerText + """]")
                        If XmlNodeSaga IsNot Nothing Then
                            ' Deleting from saga
                            RemoveFromSaga(XmlNodeSaga.ParentNode, XmlNodeSaga)
                        End If

                        ' Deleting all selections

                        Dim XmlNodeMovie As XmlNode
                        ' Unlike the saga case, every selection entry with this filename is
                        ' removed. groups.xml is written by the completed handler once the whole
                        ' batch is done, not per item.
                        For Each XmlNodeMovie In XmlGroups.SelectNodes("//selection/movie[.=""" + Item.SelectSingleNode("//item/filename").InnerText + """]")
                            RemoveFromSelection(XmlNodeMovie.ParentNode, XmlNodeMovie)
                        Next

                        ' Deleting from index

                        ProcessForm.RemoveFromIndex(Item)

                        ' Deleting from interface

                        Directory.Delete(My.Settings.Workspace & "\interface\00\99\" & Item.SelectSingleNode("//item/filename").InnerText, True)

                    ' TV shows are kept under interface\01\<filename>.
                    Case MediaType.TVShow

                        ' Deleting from interface

                        Directory.Delete(My.Settings.Workspace & "\interface\01\" & Item.SelectSingleNode("//item/filename").InnerText, True)

                        ' If removing this show leaves interface\01 with no subfolders, 01 is
                        ' deleted as well, recursively, together with any files it still holds.
                        If Directory.GetDirectories(My.Settings.Workspace & "\interface\01").Count = 0 Then
                            Directory.Delete(My.Settings.Workspace & "\interface\01", True)
                        End If

                End Select

            Catch ex As Exception

            End Try

        Next

    End Sub

    ''' <summary>
    ''' Saves XmlGroups once for the whole batch. It then refreshes without clearing: rows whose
    ''' media left Medias drop out, and the rest keep their place and selection.
    ''' </summary>
    Private Sub bgwDeleteMedias_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwDeleteMedias.RunWorkerCompleted

        XmlGroups.Save(My.Settings.Workspace & "\groups.xml")
        RefreshMediaList(False)
        ActivateControls()
        ' RefreshMediaList makes its own BeginUpdate and EndUpdate pair, so this call is one more
        ' EndUpdate beyond that pair.
        ListViewMedias.EndUpdate()

    End Sub

#End Region

#Region "Dune IP"

    ''' <summary>
    ''' Sends DuneCommand to the player at My.Settings.DuneIP over its cgi-bin HTTP interface. A
    ''' probe first reads player_state. A start command sent while playback is running is replaced
    ''' by a fixed ir_code request; otherwise DuneCommand itself is sent. Both paths read
    ''' command_status, and any value other than "ok" triggers a black_screen request, an error
    ''' message and a main_screen request.
    ''' </summary>
    Private Sub bgwDuneIP_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwDuneIP.DoWork


        Dim XML As New XmlDocument
        ' With XmlResolver set to Nothing, LoadXml resolves no external resources, such as a DTD
        ' referenced by a reply.
        XML.XmlResolver = Nothing
        Dim Status As String = ""
        Dim Request As HttpWebRequest
        Dim Response As HttpWebResponse

        Try
            ' The probe reply is used only for its player_state. Any failure here, such as an
            ' unreachable address, shows the error and ends the worker before any command is sent.
            Request = WebRequest.Create("http://" & My.Settings.DuneIP & "/cgi-bin/do?cmd=nothing")
            Response = Request.GetResponse()
        Catch ex As Exception
            MessageBox.Show(GetString("157") & " !", GetString("126") & "!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        Dim UTF8 As Encoding = Encoding.UTF8
        Dim receiveStream As Stream = Response.GetResponseStream()
        Dim readStream As New StreamReader(receiveStream, UTF8)

        XML.LoadXml(readStream.ReadToEnd)
        ' The state is the value attribute of the first element carrying name='player_state'. If
        ' the reply has no such element, SelectSingleNode returns Nothing and the access throws,
        ' which ends the worker with e.Error set.
        Status = XML.SelectSingleNode("//*[@name='player_state']").Attributes.GetNamedItem("value").Value
        ' Each response is closed once read. An open response keeps its connection, and with two
        ' connections to the player at most, the next requests would wait for ever.
        Response.Close()

        ' Contains is a substring test on the whole command URL, so start appearing anywhere in
        ' it, in the path or in a parameter, takes this branch.
        If DuneCommand.Contains("start") Then
            ' Any player_state text containing playback counts as running. In that case
            ' DuneCommand is never sent; only the ir_code request goes out, and its command_status
            ' decides success.
            If Status.Contains("playback") Then
                'playback already running
                Request = WebRequest.Create("http://" & My.Settings.DuneIP & "/cgi-bin/do?cmd=ir_code&ir_code=B748BF00")
                Response = Request.GetResponse()
                receiveStream = Response.GetResponseStream
                readStream = New StreamReader(receiveStream, UTF8)
                XML.LoadXml(readStream.ReadToEnd)
                Status = XML.SelectSingleNode("//*[@name='command_status']").Attributes.GetNamedItem("value").Value
                Response.Close()
            Else
                ' No playback is running, so the command URL is sent exactly as given.
                Request = WebRequest.Create(DuneCommand)
                Response = Request.GetResponse()
                receiveStream = Response.GetResponseStream
                readStream = New StreamReader(receiveStream, UTF8)
                XML.LoadXml(readStream.ReadToEnd)
                Status = XML.SelectSingleNode("//*[@name='command_status']").Attributes.GetNamedItem("value").Value
                Response.Close()
            End If
        Else
            ' Commands without start are sent whatever the player state is.
            Request = WebRequest.Create(DuneCommand)
            Response = Request.GetResponse()
            receiveStream = Response.GetResponseStream
            readStream = New StreamReader(receiveStream, UTF8)
            XML.LoadXml(readStream.ReadToEnd)
            Status = XML.SelectSingleNode("//*[@name='command_status']").Attributes.GetNamedItem("value").Value
            Response.Close()
        End If

        ' Recovery runs in a fixed order: black_screen, then the error message with the failed
        ' command URL, then main_screen. MessageBox.Show blocks the worker until the user closes
        ' the message, so main_screen is sent only after that.
        If Status <> "ok" Then
            Request = WebRequest.Create("http://" & My.Settings.DuneIP & "/cgi-bin/do?cmd=black_screen")
            Response = Request.GetResponse()
            Response.Close()

            MessageBox.Show(GetString("158") & " !" & vbCrLf & vbCrLf & DuneCommand, GetString("126") & "!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Request = WebRequest.Create("http://" & My.Settings.DuneIP & "/cgi-bin/do?cmd=main_screen")
            Response = Request.GetResponse()
            Response.Close()

        End If

    End Sub

    Private Sub bgwDuneIP_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwDuneIP.RunWorkerCompleted

        ' Runs on every outcome, including the early exit when the probe fails. A command that
        ' failed after the probe is reported as a refused one is.
        Me.Cursor = Cursors.Default
        ' For example, a reply missing command_status makes SelectSingleNode return Nothing; the
        ' read throws, and that exception arrives here as e.Error.
        If e.Error IsNot Nothing Then MessageBox.Show(GetString("158") & " !" & vbCrLf & vbCrLf & DuneCommand, GetString("126") & "!", MessageBoxButtons.OK, MessageBoxIcon.Error)

    End Sub

#End Region

#Region "Flush Cache"

    ''' <summary>
    ''' Deletes only the files directly inside workspace\cache and leaves subfolders alone. Each
    ''' file that cannot be deleted is skipped without stopping the others. If the cache folder does
    ''' not exist, GetFiles throws and no file is touched.
    ''' </summary>
    Private Sub bgwFlushCache_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwFlushCache.DoWork

        Dim DirectoryCache As New DirectoryInfo(My.Settings.Workspace & "\cache")
        For Each FileCache As FileInfo In DirectoryCache.GetFiles()
            Try
                FileCache.Delete()
            Catch ex As Exception

            End Try
        Next

    End Sub

    ''' <summary>
    ''' Performs the same UI refresh as after moving the workspace, then confirms the flush with a
    ''' message.
    ''' </summary>
    Private Sub bgwFlushCache_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwFlushCache.RunWorkerCompleted

        ActivateControls()

        If My.Settings.Type = SettingsType.Movies Then
            DisplayMoviePanel()
        Else
            DisplaySeriesPanel()
        End If

        If ListViewMedias.SelectedItems.Count = 1 Then LoadInfos()
        UpdateStatus()

        MessageBox.Show(GetString("77") & ".", GetString("76"), MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

#End Region

#Region "Reset Interface"

    ''' <summary>
    ''' Empties workspace\interface in two passes: top-level files first, then each subfolder
    ''' deleted recursively. Every delete has its own Try, so a locked file or folder leaves only
    ''' that entry behind. The interface folder itself is kept.
    ''' </summary>
    Private Sub bgwResetInterface_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwResetInterface.DoWork

        Dim DirectoryInterface As New DirectoryInfo(My.Settings.Workspace & "\interface")

        For Each FileMain As FileInfo In DirectoryInterface.GetFiles()
            Try
                FileMain.Delete()
            Catch ex As Exception

            End Try
        Next

        DirectoryInterface = New DirectoryInfo(My.Settings.Workspace & "\interface")

        For Each DirectoryMain As DirectoryInfo In DirectoryInterface.GetDirectories()
            Try
                Directory.Delete(DirectoryMain.FullName, True)
            Catch ex As Exception

            End Try
        Next

    End Sub

    ''' <summary>
    ''' Refreshes the UI as the other completed handlers do. Its message appends a second localized
    ''' line to the text the cache flush shows.
    ''' </summary>
    Private Sub bgwResetInterface_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwResetInterface.RunWorkerCompleted

        ActivateControls()

        If My.Settings.Type = SettingsType.Movies Then
            DisplayMoviePanel()
        Else
            DisplaySeriesPanel()
        End If

        If ListViewMedias.SelectedItems.Count = 1 Then LoadInfos()
        UpdateStatus()

        MessageBox.Show(GetString("77") & "." & vbCrLf & vbCrLf & GetString("78") & ".", GetString("75"), MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

#End Region

#End Region

#Region "Refresh MediaList"

    ''' <summary>
    ''' With Clear False, only the selected rows are revalidated against Medias and the list is
    ''' otherwise left as it is. With Clear True, the default, the list is rebuilt from Medias
    ''' through the status filter and the first row is selected.
    ''' </summary>
    Public Sub RefreshMediaList(Optional ByVal Clear As Boolean = True)

        CurrentIndex = -1
        AlignToolBarButtons()
        Me.Cursor = Cursors.WaitCursor
        ' Redrawing stays suspended until the EndUpdate near the end, so the rows touched in the
        ' loops are painted once.
        ListViewMedias.BeginUpdate()

        If Clear = False Then

            NoStatusUpdate = True

            Dim XmlElementMedia As XmlElement
            Dim ListViewItemMedia As ListViewItem
            ' A row whose Medias lookup throws is removed from the list. Otherwise its status icon
            ' and Tag are replaced from the current element for its filename.
            For Each ListViewItemMedia In ListViewMedias.SelectedItems
                ' DoEvents keeps the window responsive during a long loop, which also lets other
                ' UI events run in the middle of the refresh.
                Application.DoEvents()
                Try
                    XmlElementMedia = Medias(ListViewItemMedia.Tag.SelectSingleNode("//item/filename").InnerText)
                Catch ex As Exception
                    XmlElementMedia = Nothing
                    ListViewItemMedia.Remove()
                End Try

                If XmlElementMedia IsNot Nothing Then
                    ' The status text converts to an integer used as the state image index, so
                    ' status values are also positions in the state image list.
                    ListViewItemMedia.StateImageIndex = XmlElementMedia.SelectSingleNode("//item/status").InnerText
                    ListViewItemMedia.Tag = XmlElementMedia
                End If
            Next
            NoStatusUpdate = False

        Else

            ListViewMedias.Items.Clear()
            Application.DoEvents()

            Dim Include As Boolean
            Dim XmlElementMedia As XmlElement
            Dim ListViewItemMedia As ListViewItem
            For Each XmlElementMedia In Medias
                ' A Status setting of 0 means no status filter; any other value N matches items
                ' whose status is N - 1, so a setting of 3 matches status 2. InvertFilter then
                ' flips the result, making Include equal to match Xor InvertFilter. With setting 0
                ' and InvertFilter on, every item fails.
                If XmlElementMedia.SelectSingleNode("//item/status").InnerText = My.Settings.Status - 1 Or My.Settings.Status = 0 Then
                    If My.Settings.InvertFilter = False Then
                        Include = True
                    Else
                        Include = False
                    End If
                Else
                    If My.Settings.InvertFilter = False Then
                        Include = False
                    Else
                        Include = True
                    End If
                End If
                ' Only items whose type text equals the current Type setting are added, so the
                ' list shows one media type at a time.
                If Include = True And XmlElementMedia.SelectSingleNode("//item/type").InnerText = My.Settings.Type Then
                    ListViewItemMedia = ListViewMedias.Items.Add(XmlElementMedia.SelectSingleNode("//item/filename").InnerText)
                    ' The tooltip is the full path: trailing backslashes are trimmed from the path
                    ' before one is added. "D:\Films\" and "D:\Films" therefore both give
                    ' "D:\Films\name".
                    ListViewItemMedia.ToolTipText = XmlElementMedia.SelectSingleNode("//item/path").InnerText.TrimEnd("\") & "\" & XmlElementMedia.SelectSingleNode("//item/filename").InnerText
                    ListViewItemMedia.StateImageIndex = XmlElementMedia.SelectSingleNode("//item/status").InnerText
                    ListViewItemMedia.Tag = XmlElementMedia
                End If
            Next

            Try
                ' On an empty list the index access throws, and the catch leaves nothing selected.
                ListViewMedias.Items(0).Selected = True
            Catch ex As Exception

            End Try

        End If

        ' Only this refresh rebuilds the genre menu; the filtered refresh methods below leave it
        ' as it is.
        CreateMenuGenres()

        UpdateStatus()
        ListViewMedias.EndUpdate()
        ' Calls the list's mouse-up handler directly, so the code that reacts to a selection runs
        ' for the current selection as if the user had clicked.
        ListViewMedias_MouseUp(vbNull, System.EventArgs.Empty)
        ' The wait cursor stays while bgwDeleteMedias is still running.
        If bgwDeleteMedias.IsBusy = False Then Me.Cursor = Cursors.Default

    End Sub

#Region "Refresh MediaList - Selections"

    ''' <summary>
    ''' Lists the media in the selection named Filter, limited to the current type; with
    ''' InvertFilter on, it lists those not in it. Filter must equal an existing selection's name,
    ''' or the lookup returns Nothing and reading ParentNode throws before the list is filled.
    ''' </summary>
    Public Sub RefreshMediaListSelection(ByVal Filter As String)
        CurrentIndex = -1
        AlignToolBarButtons()
        Me.Cursor = Cursors.WaitCursor
        ListViewMedias.BeginUpdate()
        ListViewMedias.Items.Clear()
        Application.DoEvents()

        Dim XmlNodeGroup As XmlNode = XmlGroups.SelectSingleNode("//selection/name[.=""" & Filter & """]").ParentNode
        Dim Include As Boolean
        Dim XmlElementMedia As XmlElement
        Dim ListViewItemMedia As ListViewItem
        For Each XmlElementMedia In Medias
            ' The relative path looks for a movie child of this one selection element whose text
            ' is exactly the filename.
            If XmlNodeGroup.SelectSingleNode("movie[.=""" & XmlElementMedia.SelectSingleNode("//item/filename").InnerText & """]") IsNot Nothing Then
                If My.Settings.InvertFilter = False Then
                    Include = True
                Else
                    Include = False
                End If
            Else
                If My.Settings.InvertFilter = False Then
                    Include = False
                Else
                    Include = True
                End If
            End If
            If Include = True And XmlElementMedia.SelectSingleNode("//item/type").InnerText = My.Settings.Type Then
                ListViewItemMedia = ListViewMedias.Items.Add(XmlElementMedia.SelectSingleNode("//item/filename").InnerText)
                ListViewItemMedia.ToolTipText = XmlElementMedia.SelectSingleNode("//item/path").InnerText.TrimEnd("\") & "\" & XmlElementMedia.SelectSingleNode("//item/filename").InnerText
                ListViewItemMedia.StateImageIndex = XmlElementMedia.SelectSingleNode("//item/status").InnerText
                ListViewItemMedia.Tag = XmlElementMedia
            End If
        Next

        Try
            ListViewMedias.Items(0).Selected = True
        Catch ex As Exception

        End Try

        UpdateStatus()
        ListViewMedias.EndUpdate()
        ListViewMedias_MouseUp(vbNull, System.EventArgs.Empty)
        If bgwDeleteMedias.IsBusy = False Then Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Follows the same pattern, but matches a genre element whose text equals Filter exactly.
    ''' There is no group lookup, so an unknown genre matches nothing, and with InvertFilter on
    ''' every media of the current type is listed.
    ''' </summary>
    Public Sub RefreshMediaListGenre(ByVal Filter As String)

        CurrentIndex = -1
        AlignToolBarButtons()
        Me.Cursor = Cursors.WaitCursor
        ListViewMedias.BeginUpdate()
        ListViewMedias.Items.Clear()
        Application.DoEvents()

        Dim Include As Boolean
        Dim XmlElementMedia As XmlElement
        Dim ListViewItemMedia As ListViewItem
        For Each XmlElementMedia In Medias
            If XmlElementMedia.SelectSingleNode("//genre[.='" & Filter & "']") IsNot Nothing Then
                If My.Settings.InvertFilter = False Then
                    Include = True
                Else
                    Include = False
                End If
            Else
                If My.Settings.InvertFilter = False Then
                    Include = False
                Else
                    Include = True
                End If
            End If
            If Include = True And XmlElementMedia.SelectSingleNode("//item/type").InnerText = My.Settings.Type Then
                ListViewItemMedia = ListViewMedias.Items.Add(XmlElementMedia.SelectSingleNode("//item/filename").InnerText)
                ListViewItemMedia.ToolTipText = XmlElementMedia.SelectSingleNode("//item/path").InnerText.TrimEnd("\") & "\" & XmlElementMedia.SelectSingleNode("//item/filename").InnerText
                ListViewItemMedia.StateImageIndex = XmlElementMedia.SelectSingleNode("//item/status").InnerText
                ListViewItemMedia.Tag = XmlElementMedia
            End If
        Next
        Try
            ListViewMedias.Items(0).Selected = True
        Catch ex As Exception

        End Try

        UpdateStatus()
        ListViewMedias.EndUpdate()
        ListViewMedias_MouseUp(vbNull, System.EventArgs.Empty)
        If bgwDeleteMedias.IsBusy = False Then Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' The saga counterpart of RefreshMediaListSelection. Filter must name an existing saga, and
    ''' membership means that saga has a movie child holding the filename.
    ''' </summary>
    Public Sub RefreshMediaListSaga(ByVal Filter As String)

        CurrentIndex = -1
        AlignToolBarButtons()
        Me.Cursor = Cursors.WaitCursor
        ListViewMedias.BeginUpdate()
        ListViewMedias.Items.Clear()
        Application.DoEvents()

        Dim XmlNodeGroup As XmlNode = XmlGroups.SelectSingleNode("//saga/name[.=""" & Filter & """]").ParentNode
        Dim Include As Boolean
        Dim XmlElementMedia As XmlElement
        Dim ListViewItemMedia As ListViewItem
        For Each XmlElementMedia In Medias
            ' The match is checked only inside the chosen saga, not across every saga in
            ' XmlGroups.
            If XmlNodeGroup.SelectSingleNode("movie[.=""" & XmlElementMedia.SelectSingleNode("//item/filename").InnerText & """]") IsNot Nothing Then
                If My.Settings.InvertFilter = False Then
                    Include = True
                Else
                    Include = False
                End If
            Else
                If My.Settings.InvertFilter = False Then
                    Include = False
                Else
                    Include = True
                End If
            End If
            If Include = True And XmlElementMedia.SelectSingleNode("//item/type").InnerText = My.Settings.Type Then
                ListViewItemMedia = ListViewMedias.Items.Add(XmlElementMedia.SelectSingleNode("//item/filename").InnerText)
                ListViewItemMedia.ToolTipText = XmlElementMedia.SelectSingleNode("//item/path").InnerText.TrimEnd("\") & "\" & XmlElementMedia.SelectSingleNode("//item/filename").InnerText
                ListViewItemMedia.StateImageIndex = XmlElementMedia.SelectSingleNode("//item/status").InnerText
                ListViewItemMedia.Tag = XmlElementMedia
            End If
        Next

        Try
            ListViewMedias.Items(0).Selected = True
        Catch ex As Exception

        End Try

        UpdateStatus()
        ListViewMedias.EndUpdate()
        ListViewMedias_MouseUp(vbNull, System.EventArgs.Empty)
        If bgwDeleteMedias.IsBusy = False Then Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Membership here means being in any selection at all: the path searches every selection
    ''' element of XmlGroups for this filename.
    ''' </summary>
    Public Sub RefreshMediaListAllSelections()

        CurrentIndex = -1
        AlignToolBarButtons()
        Me.Cursor = Cursors.WaitCursor
        ListViewMedias.BeginUpdate()
        ListViewMedias.Items.Clear()
        Application.DoEvents()

        Dim Include As Boolean
        Dim XmlElementMedia As XmlElement
        Dim ListViewItemMedia As ListViewItem
        For Each XmlElementMedia In Medias
            If XmlGroups.SelectSingleNode("//selection/movie[.=""" & XmlElementMedia.SelectSingleNode("//item/filename").InnerText & """]") IsNot Nothing Then
                If My.Settings.InvertFilter = False Then
                    Include = True
                Else
                    Include = False
                End If
            Else
                If My.Settings.InvertFilter = False Then
                    Include = False
                Else
                    Include = True
                End If
            End If
            If Include = True And XmlElementMedia.SelectSingleNode("//item/type").InnerText = My.Settings.Type Then
                ListViewItemMedia = ListViewMedias.Items.Add(XmlElementMedia.SelectSingleNode("//item/filename").InnerText)
                ListViewItemMedia.ToolTipText = XmlElementMedia.SelectSingleNode("//item/path").InnerText.TrimEnd("\") & "\" & XmlElementMedia.SelectSingleNode("//item/filename").InnerText
                ListViewItemMedia.StateImageIndex = XmlElementMedia.SelectSingleNode("//item/status").InnerText
                ListViewItemMedia.Tag = XmlElementMedia
            End If
        Next

        Try
            ListViewMedias.Items(0).Selected = True
        Catch ex As Exception

        End Try

        UpdateStatus()
        ListViewMedias.EndUpdate()
        ListViewMedias_MouseUp(vbNull, System.EventArgs.Empty)
        If bgwDeleteMedias.IsBusy = False Then Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Works as RefreshMediaListAllSelections does, but tests for membership in any saga of
    ''' XmlGroups.
    ''' </summary>
    Public Sub RefreshMediaListAllSagas()

        CurrentIndex = -1
        AlignToolBarButtons()
        Me.Cursor = Cursors.WaitCursor
        ListViewMedias.BeginUpdate()
        ListViewMedias.Items.Clear()
        Application.DoEvents()

        Dim Include As Boolean
        Dim XmlElementMedia As XmlElement
        Dim ListViewItemMedia As ListViewItem
        For Each XmlElementMedia In Medias
            ' A movie listed in several sagas still adds only one row, since each media in Medias
            ' is visited once.
            If XmlGroups.SelectSingleNode("//saga/movie[.=""" & XmlElementMedia.SelectSingleNode("//item/filename").InnerText & """]") IsNot Nothing Then
                If My.Settings.InvertFilter = False Then
                    Include = True
                Else
                    Include = False
                End If
            Else
                If My.Settings.InvertFilter = False Then
                    Include = False
                Else
                    Include = True
                End If
            End If
            If Include = True And XmlElementMedia.SelectSingleNode("//item/type").InnerText = My.Settings.Type Then
                ListViewItemMedia = ListViewMedias.Items.Add(XmlElementMedia.SelectSingleNode("//item/filename").InnerText)
                ListViewItemMedia.ToolTipText = XmlElementMedia.SelectSingleNode("//item/path").InnerText.TrimEnd("\") & "\" & XmlElementMedia.SelectSingleNode("//item/filename").InnerText
                ListViewItemMedia.StateImageIndex = XmlElementMedia.SelectSingleNode("//item/status").InnerText
                ListViewItemMedia.Tag = XmlElementMedia
            End If
        Next

        Try
            ListViewMedias.Items(0).Selected = True
        Catch ex As Exception

        End Try

        UpdateStatus()
        ListViewMedias.EndUpdate()
        ListViewMedias_MouseUp(vbNull, System.EventArgs.Empty)
        If bgwDeleteMedias.IsBusy = False Then Me.Cursor = Cursors.Default

    End Sub

#End Region

#End Region

End Class
