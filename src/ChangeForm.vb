Imports System.IO
Imports System.Net
Imports System.Xml

Public Class ChangeForm

    ''' <summary>
    ''' XML node of the media being changed, taken from SelectedMedias(1) on each load. Its queries
    ''' start with "//", so under XPath they search the whole document that owns the node, not just
    ''' the node's own subtree.
    ''' </summary>
    Private SelectedItem As XmlNode
    ''' <summary>
    ''' Folder under the workspace's data directory, named after the item's filename. DoChange
    ''' deletes data.xml and every .jpg in it before reprocessing.
    ''' </summary>
    Dim DataPath As String
    ''' <summary>
    ''' Set from GetString("0") on each load. When MovieDB setting 1 is used, it is narrowed to "fr"
    ''' or "en", and that value stays in the field until the next load resets it.
    ''' </summary>
    Dim Language As String
    ''' <summary>
    ''' Cleaned title sent as the query in GetSearchResults. It is recomputed in FormChange_Load
    ''' each time a search runs.
    ''' </summary>
    Dim SearchTitle As String = Nothing

#Region " Données "

    ''' <summary>
    ''' Looks up a typed id directly instead of searching by title. On success it sets ChangeID and
    ''' calls DoChange. Any failure, such as a network error or a reply with no id node, lands in
    ''' the Catch, shows a message and leaves the form open.
    ''' </summary>
    Private Sub IMDBSearch()
        Dim XMLDoc As New XmlDocument
        Cursor = Cursors.WaitCursor
        Try
            Select Case My.Settings.MovieDB
                Case 0
                    ' MovieDB setting 0 receives the typed text unchanged, for example
                    ' "tt0133093".
                    XMLDoc.Load("http://api.themoviedb.org/2.1/Movie.imdbLookup/" & Language & "/xml/YOUR_TMDB_API_KEY/" & TextBoxManualSearch.Text)
                Case 1
                    If Language <> "fr" Then Language = "en"
                    ' Setting 1 is sent the bare number: "TT0133093" is lowered and loses "tt" to
                    ' give "0133093", and TrimStart then drops the leading zero, leaving "133093".
                    XMLDoc.Load("http://passion-xbmc.org/scraper/API/1/Movie.Search/" & base64_UserName & "/" & sha1_Password & "/IMDB/" & Language & "/XML/YOUR_PASSION_XBMC_API_KEY/" & TextBoxManualSearch.Text.ToLower.Replace("tt", "").TrimStart("0"))
            End Select
            ' The movie database gives the id as imdb_id ("tt0133093"), the second one as imdb.
            ChangeID = "tt" & String.Format("{0:0000000}", Val(XMLDoc.SelectSingleNode("//imdb | //imdb_id").InnerText.Replace("tt", "")))
            ' Whichever setting answered, the id is rebuilt to seven digits. For example, 133093
            ' becomes "0133093" and then "tt0133093", so DoChange always gets ChangeID in one
            ' form.
            DoChange()
        Catch ex As Exception
            MessageBox.Show(GetString("142") & " !", GetString("126") & " !", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        ' Runs after both success and the handled failure. On success it runs only after
        ' DoChange's modal ProcessForm has closed.
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Fills ListViewResults with one tile per result. The service is chosen by the item's media
    ''' type and, for movies, by My.Settings.MovieDB. Each item's Tag holds the id that
    ''' ButtonSelect_Click copies into ChangeID. The list is not cleared here, because
    ''' FormChange_Load clears it before calling.
    ''' </summary>
    Private Sub GetSearchResults()
        Dim XMLDoc As New XmlDocument
        Dim XMLNode As XmlNode
        Dim XMLNodeList As XmlNodeList
        Dim ListItem As ListViewItem
        Dim SubItem As ListViewItem.ListViewSubItem
        Select Case SelectedItem.SelectSingleNode("//item/type").InnerText
            Case MediaType.Movie
                ListViewResults.LargeImageList = ImageListPoster
                ListViewResults.TileSize = New Size(660, 128)
                Select Case My.Settings.MovieDB
                    Case 0
                        ' If the load fails, the message is shown and the loop below finds no
                        ' "movie" elements in the empty document, so the list stays empty.
                        Try
                            XMLDoc.Load("http://api.themoviedb.org/2.1/Movie.search/" & Language & "/xml/YOUR_TMDB_API_KEY/" & SearchTitle)
                        Catch ex As Exception
                            MessageBox.Show(GetString("109") & " !", GetString("126") & " !", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End Try
                        XMLNodeList = XMLDoc.GetElementsByTagName("movie")
                        For Each XMLNode In XMLNodeList
                            ' Subitems go in the same order in both movie branches: title,
                            ' original title in brackets, blank, year, blank, overview. This keeps
                            ' the tiles laid out alike.
                            ListItem = ListViewResults.Items.Add(XMLNode.SelectSingleNode("name").InnerText)
                            ListItem.Font = New Font(Me.Font.Name, 13, FontStyle.Bold)
                            ' Without this, the item's bold 13-point style would override each
                            ' subitem's own font and colour.
                            ListItem.UseItemStyleForSubItems = False
                            SubItem = ListItem.SubItems.Add("(" & XMLNode.SelectSingleNode("original_name").InnerText & ")")
                            SubItem.Font = New Font(Me.Font.Name, 10, FontStyle.Italic)
                            SubItem = ListItem.SubItems.Add(" ")
                            SubItem.Font = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Regular)
                            SubItem.ForeColor = Color.DarkGray
                            Try
                                ' The year is the first four characters of the release date, so
                                ' "1999-03-31" gives "1999". A missing node or a shorter string
                                ' falls back to a blank subitem.
                                SubItem = ListItem.SubItems.Add(XMLNode.SelectSingleNode("released").InnerText.Substring(0, 4))
                            Catch ex As Exception
                                SubItem = ListItem.SubItems.Add(" ")
                            End Try
                            SubItem.Font = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Regular)
                            SubItem.ForeColor = Color.DarkGray
                            SubItem = ListItem.SubItems.Add(" ")
                            SubItem.Font = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Regular)
                            SubItem.ForeColor = Color.DarkGray
                            SubItem = ListItem.SubItems.Add(XMLNode.SelectSingleNode("overview").InnerText)
                            SubItem.Font = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Regular)
                            SubItem.ForeColor = Color.DarkGray
                            Try
                                ' One poster is downloaded per result while the loop runs. Count -
                                ' 1 points at the image just added, which lines up only because
                                ' images are added nowhere else and both lists are cleared on
                                ' load. A failed download leaves the tile without a picture.
                                ImageListPoster.Images.Add(Image.FromStream(WebRequest.Create(XMLNode.SelectSingleNode("images/image[@size='thumb' and @type='poster']").Attributes.GetNamedItem("url").Value).GetResponse.GetResponseStream()))
                                ListItem.ImageIndex = ImageListPoster.Images.Count - 1
                            Catch ex As Exception
                            End Try
                            Try
                                ' When the item's current info came from a source other than 0,
                                ' the Tag gets the cross-service imdb_id; otherwise it gets the
                                ' native id. A missing info node, a missing imdb_id or a
                                ' non-numeric source throws and falls back to the native id.
                                If SelectedItem.SelectSingleNode("//info/source").InnerText <> 0 Then
                                    ListItem.Tag = XMLNode.SelectSingleNode("imdb_id").InnerText
                                Else
                                    ListItem.Tag = XMLNode.SelectSingleNode("id").InnerText
                                End If
                            Catch ex As Exception
                                ListItem.Tag = XMLNode.SelectSingleNode("id").InnerText
                            End Try
                        Next
                    Case 1
                        If Language <> "fr" Then Language = "en"
                        Try
                            ' Unlike IMDBSearch, this setting is queried by title rather than by
                            ' id.
                            XMLDoc.Load("http://passion-xbmc.org/scraper/API/1/Movie.Search/" & base64_UserName & "/" & sha1_Password & "/Title/" & Language & "/XML/YOUR_PASSION_XBMC_API_KEY/" & SearchTitle)
                        Catch ex As Exception
                            MessageBox.Show(GetString("109") & " !", GetString("126") & " !", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End Try
                        XMLNodeList = XMLDoc.GetElementsByTagName("movie")
                        For Each XMLNode In XMLNodeList
                            ListItem = ListViewResults.Items.Add(XMLNode.SelectSingleNode("title").InnerText)
                            ListItem.Font = New Font(Me.Font.Name, 13, FontStyle.Bold)
                            ListItem.UseItemStyleForSubItems = False
                            SubItem = ListItem.SubItems.Add("(" & XMLNode.SelectSingleNode("originaltitle").InnerText & ")")
                            SubItem.Font = New Font(Me.Font.Name, 10, FontStyle.Italic)
                            SubItem = ListItem.SubItems.Add(" ")
                            SubItem.Font = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Regular)
                            SubItem.ForeColor = Color.DarkGray
                            Try
                                SubItem = ListItem.SubItems.Add(XMLNode.SelectSingleNode("year").InnerText.Substring(0, 4))
                            Catch ex As Exception
                                SubItem = ListItem.SubItems.Add(" ")
                            End Try
                            SubItem.Font = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Regular)
                            SubItem.ForeColor = Color.DarkGray
                            SubItem = ListItem.SubItems.Add(" ")
                            SubItem.Font = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Regular)
                            SubItem.ForeColor = Color.DarkGray
                            SubItem = ListItem.SubItems.Add(XMLNode.SelectSingleNode("plot").InnerText)
                            SubItem.Font = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Regular)
                            SubItem.ForeColor = Color.DarkGray
                            Try
                                ImageListPoster.Images.Add(Image.FromStream(WebRequest.Create(XMLNode.SelectSingleNode("images/image[@size='preview' and @type='Poster']").Attributes.GetNamedItem("url").Value).GetResponse.GetResponseStream()))
                                ListItem.ImageIndex = ImageListPoster.Images.Count - 1
                            Catch ex As Exception
                            End Try
                            Try
                                ' This mirrors setting 0's rule with source 1. For example, an
                                ' imdb value of 133093 becomes "tt0133093", the same form
                                ' IMDBSearch produces.
                                If SelectedItem.SelectSingleNode("//info/source").InnerText <> 1 Then
                                    ListItem.Tag = "tt" & String.Format("{0:0000000}", Val(XMLNode.SelectSingleNode("imdb").InnerText))
                                Else
                                    ListItem.Tag = XMLNode.SelectSingleNode("id").InnerText
                                End If
                            Catch ex As Exception
                                ListItem.Tag = XMLNode.SelectSingleNode("id").InnerText
                            End Try
                        Next
                End Select
            ' TV shows always use the series service, whatever MovieDB is set to.
            Case MediaType.TVShow
                ListViewResults.LargeImageList = ImageListPoster
                ListViewResults.TileSize = New Size(660, 128)
                Try
                    XMLDoc.Load("http://www.thetvdb.com/api/GetSeries.php?seriesname=" & SearchTitle & "&language=" & Language)
                Catch ex As Exception
                    MessageBox.Show(GetString("109") & " !", GetString("126") & " !", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try
                XMLNodeList = XMLDoc.GetElementsByTagName("Series")
                For Each XMLNode In XMLNodeList
                    ListItem = ListViewResults.Items.Add(XMLNode.SelectSingleNode("SeriesName").InnerText)
                    ListItem.Font = New Font(Me.Font.Name, 13, FontStyle.Bold)
                    ListItem.UseItemStyleForSubItems = False
                    Try
                        SubItem = ListItem.SubItems.Add(XMLNode.SelectSingleNode("FirstAired").InnerText.Substring(0, 4))
                    Catch ex As Exception
                        SubItem = ListItem.SubItems.Add(" ")
                    End Try
                    SubItem.Font = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Regular)
                    SubItem.ForeColor = Color.DarkGray
                    SubItem = ListItem.SubItems.Add(" ")
                    SubItem.Font = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Regular)
                    SubItem.ForeColor = Color.DarkGray
                    ' The overview is optional here, so a missing node becomes a blank subitem
                    ' instead of ending the loop with an error.
                    Try
                        SubItem = ListItem.SubItems.Add(XMLNode.SelectSingleNode("Overview").InnerText)
                    Catch ex As Exception
                        SubItem = ListItem.SubItems.Add(" ")
                    End Try
                    SubItem.Font = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Regular)
                    SubItem.ForeColor = Color.DarkGray
                    Try
                        ' The poster path is built from the banner path: "graphical/12345-g.jpg"
                        ' becomes "posters/12345-g.jpg", then "posters/12345" plus "-1" plus
                        ' ".jpg". A name without "-" gives IndexOf -1, so Substring throws and the
                        ' tile is left without an image.
                        Dim FileName As String = XMLNode.SelectSingleNode("banner").InnerText.Replace("graphical", "posters")
                        FileName = FileName.Substring(0, FileName.IndexOf("-")) & "-1" & FileName.Substring(FileName.IndexOf("."))
                        ImageListPoster.Images.Add(Image.FromStream(WebRequest.Create("http://www.thetvdb.com/banners/_cache/" & FileName).GetResponse.GetResponseStream()))
                        ListItem.ImageIndex = ImageListPoster.Images.Count - 1
                    Catch ex As Exception
                    End Try
                    ' Series results always carry the service's own id, with no cross-source
                    ' choice.
                    ListItem.Tag = XMLNode.SelectSingleNode("id").InnerText
                Next
        End Select
    End Sub

#End Region

#Region " Interface "

    ''' <summary>
    ''' Also called by ButtonSearch_Click to rerun a search. Clearing both the list and the image
    ''' list each time keeps ImageIndex values aligned. Resetting the cursor at the end undoes the
    ''' wait cursor set there.
    ''' </summary>
    Private Sub FormChange_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ListViewResults.Items.Clear()
        ListViewResults.BeginUpdate()
        ImageListPoster.Images.Clear()

        ' Re-read on each run, which undoes the "fr"/"en" narrowing a setting-1 search made.
        Language = GetString("0")
        SelectedItem = SelectedMedias(1)
        DataPath = My.Settings.Workspace & "\data\" & SelectedItem.SelectSingleNode("//item/filename").InnerText
        ' Runs on every load, before the search whose setting-1 URLs use base64_UserName and
        ' sha1_Password.
        EncodeCredentials(My.Settings.DBUser, My.Settings.DBPassword)

        ' A non-empty box, as after ButtonSearch, is searched as typed, cleaned with True.
        ' Otherwise the title comes from the item's filename, with folder = "yes" passed as the
        ' flag, and the box is filled with the same text.
        If TextBoxManualSearch.Text <> "" Then
            SearchTitle = CleanTitle(TextBoxManualSearch.Text, True)
        Else
            SearchTitle = CleanTitle(SelectedItem.SelectSingleNode("//item/filename").InnerText, SelectedItem.SelectSingleNode("//item/folder").InnerText = "yes")
            TextBoxManualSearch.Text = CleanTitle(SelectedItem.SelectSingleNode("//item/filename").InnerText, SelectedItem.SelectSingleNode("//item/folder").InnerText = "yes")
        End If
        GetSearchResults()

        ' The list was just rebuilt with nothing selected. SelectedIndexChanged enables the button
        ' once exactly one tile is selected.
        ButtonSelect.Enabled = False

        ListViewResults.EndUpdate()
        Cursor = Cursors.Default

    End Sub

    Private Sub FormChange_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If ListViewResults.Items.Count > 0 Then ListViewResults.Focus() Else TextBoxManualSearch.Focus()
    End Sub

    Private Sub ListViewResults_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewResults.DoubleClick
        ' This uses the same one-selection rule that enables ButtonSelect, so the click always
        ' finds SelectedItems(0).
        If ListViewResults.SelectedItems.Count = 1 Then ButtonSelect.PerformClick()
    End Sub

    Private Sub ListViewResults_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewResults.SelectedIndexChanged
        If ListViewResults.SelectedItems.Count = 1 Then ButtonSelect.Enabled = True Else ButtonSelect.Enabled = False
    End Sub

    ''' <summary>
    ''' Needs ChangeID already set by IMDBSearch or ButtonSelect_Click. It closes this form, drops
    ''' the item's old info, cached data and images, queues the item alone in SelectedMedias, then
    ''' runs ProcessForm modally with Task = Process.
    ''' </summary>
    Private Sub DoChange()
        Close()

        ' Only movies are taken out of ProcessForm's index here.
        If SelectedItem.SelectSingleNode("//item/type").InnerText = MediaType.Movie Then ProcessForm.RemoveFromIndex(CType(SelectedItem, XmlElement))
        ' A TV show's pages are the old show's: its interface folder goes, as when it is deleted,
        ' so that every season and episode page is drawn for the new one.
        If SelectedItem.SelectSingleNode("//item/type").InnerText = MediaType.TVShow Then
            ' Errors are ignored, so a folder that does not exist does not stop the change.
            Try : Directory.Delete(My.Settings.Workspace & "\interface\01\" & SelectedItem.SelectSingleNode("//item/filename").InnerText, True) : Catch ex As Exception : End Try
        End If

        ' Removes the old info node. If the removal throws, for instance because no info node
        ' exists, the change continues.
        Try : SelectedItem.RemoveChild(SelectedItem.SelectSingleNode("//info")) : Catch ex As Exception : End Try

        ' SelectedMedias then holds only this item, keyed by its filename, so the processing run
        ' touches nothing else.
        SelectedMedias.Clear()
        SelectedMedias.Add(SelectedItem, SelectedItem.SelectSingleNode("//item/filename").InnerText, Nothing, Nothing)

        ' File.Delete does nothing when data.xml is already gone. The loop then clears every
        ' cached .jpg in the same folder.
        File.Delete(DataPath & "\data.xml")
        For Each fiFile As FileInfo In New DirectoryInfo(DataPath).GetFiles("*.jpg")
            fiFile.Delete()
        Next

        ' These flags are set False so no value left from an earlier run changes how this one
        ' processes.
        ForceReloadInfo = False
        ForceReloadMediaInfo = False
        ProcessAllEpisodes = False
        ' Puts ProcessForm back in its starting state before it is shown: zero progress, Cancel
        ' shown and Close hidden, labels and error list emptied, height 238.
        ProcessForm.ProgressBarProcess.Value = 0
        ProcessForm.ButtonProcessCancel.Visible = True
        ProcessForm.ButtonProcessClose.Visible = False
        ProcessForm.LabelCurrentItem.Text = ""
        ProcessForm.LabelCurrentTask.Text = ""
        ProcessForm.ListViewErrors.Items.Clear()
        ProcessForm.Height = 238
        Task = Tasks.Process
        ProcessForm.ShowDialog()
    End Sub

    Private Sub ButtonSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSelect.Click
        ' Clears the text so a later load of this form takes the title from the item again instead
        ' of reusing this search text.
        TextBoxManualSearch.Text = ""
        ChangeID = ListViewResults.SelectedItems(0).Tag
        DoChange()
    End Sub

    Private Sub TextBoxManualSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxManualSearch.KeyDown
        If TextBoxManualSearch.Text = "" Then
            ButtonSearch.Enabled = False
        Else
            ButtonSearch.Enabled = True
            ' Enter runs the search. SuppressKeyPress keeps the key from reaching the text box.
            If e.KeyCode = Keys.Return Then
                e.SuppressKeyPress = True
                ButtonSearch.PerformClick()
            End If
        End If
    End Sub

    Private Sub TextBoxManualSearch_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxManualSearch.TextChanged
        If TextBoxManualSearch.Text = "" Then
            ButtonSearch.Enabled = False
        Else
            ButtonSearch.Enabled = True
        End If
    End Sub

    Private Sub ButtonSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSearch.Click
        ' For movies, text starting with "tt" in any case, such as "TT0133093", is treated as an
        ' id and looked up directly. Everything else reruns the title search.
        If LCase(TextBoxManualSearch.Text).StartsWith("tt") And SelectedItem.SelectSingleNode("//item/type").InnerText = MediaType.Movie Then
            IMDBSearch()
        Else
            Cursor = Cursors.WaitCursor
            ' Reruns the load handler, which clears the results and searches the box's current
            ' text.
            FormChange_Load(vbNull, EventArgs.Empty)
            TextBoxManualSearch.Focus()
        End If
    End Sub

#End Region

End Class
