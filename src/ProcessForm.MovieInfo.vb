Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports System.Xml

Partial Public Class ProcessForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on the UI thread each time the worker reports progress. The bar is switched to
    ''' Continuous here so that the percentage is drawn as a filled bar instead of in whatever style
    ''' the bar had before.
    ''' </summary>
    Private Sub bgwExport_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgwExport.ProgressChanged
        ProgressBarProcess.Style = ProgressBarStyle.Continuous
        ProgressBarProcess.Value = e.ProgressPercentage
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after DoWork has returned. It shows any stored export error, waits
    ''' briefly while still painting, and then closes the form through its Close button.
    ''' </summary>
    Private Sub bgwExport_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwExport.RunWorkerCompleted
        Dim i As Integer

        ' ExportError and ExportErrorText are set only by the catch in DoWork. The message box
        ' blocks until the user dismisses it, so the close below waits for that.
        If ExportError = True Then MessageBox.Show(GetString("168") & " !" & vbCrLf & vbCrLf & ExportErrorText, GetString("126") & " !", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ' 75 passes of 10 ms give about three quarters of a second. During that time pending
        ' window messages are still pumped, so the final progress state is painted before the form
        ' closes.
        For i = 1 To 75
            Application.DoEvents()
            Thread.Sleep(10)
        Next
        ' The Close button is made visible before PerformClick, because a hidden button does not
        ' raise its Click event.
        ButtonProcessClose.Visible = True
        ButtonProcessCancel.Visible = False
        ButtonProcessClose.PerformClick()
    End Sub

    ''' <summary>
    ''' Builds the menu layer of Workspace\interface, then mirrors the interface to the export
    ''' folder; SyncInterface reports the progress and the Cancel button.
    ''' </summary>
    Private Sub bgwExport_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwExport.DoWork
        ' The interface folder under the workspace is the source tree. The arguments on the
        ' SyncInterface line are evaluated only after CreateMenus returns, so CountDirs also
        ' counts any folders that CreateMenus created. That count is then passed on as the total
        ' for progress.
        Dim InterfaceFolder As New DirectoryInfo(My.Settings.Workspace & "\interface")

        ' These fields are reset at the start of each run, so an error or position from an earlier
        ' export does not carry into this one.
        ExportError = False
        ExportErrorText = ""
        Position = 0
        Try
            CreateMenus()
            SyncInterface(InterfaceFolder, New DirectoryInfo(My.Settings.ExportPath), CountDirs(InterfaceFolder), e)
        Catch ex As Exception
            ExportError = True
            ExportErrorText = ex.Message
        End Try
    End Sub

    Private Sub GetMovie()
        Dim MyAttributes As XmlAttributeCollection
        Dim RemoteFileName, PosterFolder As String
        Dim MyFileInfo() As FileInfo
        Dim Lang, FilePath, ID As String
        Dim MyXmlNode As XmlNode
        Dim MyXmlNodeList As XmlNodeList
        Dim SearchTitle, SearchFile As String
        Dim MyXml As New XmlDocument

        ' PosterFolder is the item's own folder under Workspace\data, named by the item's
        ' filename. Both poster.jpg and fanart.jpg are written there.
        PosterFolder = My.Settings.Workspace & "\data\" & XmlInfo.SelectSingleNode("//item/filename").InnerText
        Lang = GetString("0")
        ' An empty ChangeID means an automatic lookup by cleaned title. Otherwise the given id is
        ' used as it is, and the search is skipped.
        If ChangeID = "" Then
            ' The second argument tells CleanTitle whether the item is a folder, based on the
            ' item's "yes"/"no" folder value.
            SearchTitle = CleanTitle(XmlInfo.SelectSingleNode("//item/filename").InnerText, (XmlInfo.SelectSingleNode("//item/folder").InnerText = "yes"))
            Try
                ' XmlDocument.Load fetches the URL synchronously. If it fails, an error is shown
                ' and the item is abandoned before anything is added to XmlInfo.
                MyXml.Load("http://api.themoviedb.org/2.1/Movie.search/" & Lang & "/xml/YOUR_API_KEY/" & SearchTitle)
            Catch exp As Exception
                DisplayError(XmlInfo.SelectSingleNode("//item/filename").InnerText & "|" & GetString("109"))
                Exit Sub
            End Try
            ' Only the first match is used. With no match, ID stays empty, both following blocks
            ' are skipped, and the method ends without adding anything and without showing an
            ' error.
            MyXmlNodeList = MyXml.GetElementsByTagName("movie")
            If MyXmlNodeList.Count > 0 Then
                ID = MyXmlNodeList(0).SelectSingleNode("//id").InnerText
            Else
                ID = ""
            End If
        Else
            ID = ChangeID
        End If

        ' An id starting with "tt" is exchanged for the service's own id. If that lookup fails, ID
        ' becomes empty and the item is skipped without any message.
        If ID.StartsWith("tt") Then
            Try
                MyXml.Load("http://api.themoviedb.org/2.1/Movie.imdbLookup/" & Lang & "/xml/YOUR_API_KEY/" & ID)
                ID = MyXml.SelectSingleNode("//movie/id").InnerText
            Catch exp As Exception
                ID = ""
            End Try
        End If

        If ID <> "" Then
            Try
                ' Translations are always requested in English, and the result decides the
                ' language used for getInfo. For example, "de" with a German entry becomes
                ' "de-de". "en" becomes "en-gb" when Certification is 0 and "en-us" otherwise. A
                ' language with no entry falls back to "en-us".
                MyXml.Load("http://api.themoviedb.org/2.1/Movie.getTranslations/en/xml/YOUR_API_KEY/" & ID)
                If MyXml.SelectSingleNode("//*[@iso_639_1='" & Lang & "']") Is Nothing Then
                    Lang = "en-us"
                Else
                    If Lang = "en" Then
                        If My.Settings.Certification = 0 Then
                            Lang = "en-gb"
                        Else
                            Lang = "en-us"
                        End If
                    Else
                        Lang = Lang & "-" & Lang
                    End If
                End If
                MyXml.Load("http://api.themoviedb.org/2.1/Movie.getInfo/" & Lang & "/xml/YOUR_API_KEY/" & ID)
            Catch exp As Exception
                DisplayError(XmlInfo.SelectSingleNode("//item/filename").InnerText & "|" & GetString("109"))
                Exit Sub
            End Try
            ' The node returned by CreateMovieXML is imported into XmlInfo first, because a node
            ' can only be appended to the document that owns it.
            XmlInfo.DocumentElement.AppendChild(XmlInfo.ImportNode(CreateMovieXML(MyXml), True))
            ' The regional sources overwrite the title and plot using elements of the node just
            ' appended, so these calls must come after the append.
            Select Case GetString("0")
                Case "de"
                    GetOFDB()
                Case "nl"
                    GetMovieMeter()
            End Select
            SetLabelTask(GetString("107"))
            ' For a single file, the images are searched in the file's own folder with the file's
            ' base name as prefix. For example, "Film.avi" gives the pattern "Film*cover.jpg". For
            ' a folder item, the search looks inside that folder with no prefix.
            FilePath = XmlInfo.SelectSingleNode("//item/path").InnerText
            Select Case XmlInfo.SelectSingleNode("//item/folder").InnerText
                Case "no"
                    SearchFile = XmlInfo.SelectSingleNode("//item/filename").InnerText.Substring(0, XmlInfo.SelectSingleNode("//item/filename").InnerText.LastIndexOf("."))
                Case Else
                    FilePath = FilePath.TrimEnd("\") & "\" & XmlInfo.SelectSingleNode("//item/filename").InnerText
                    SearchFile = ""
            End Select
            Try
                ' A local cover takes precedence over a local poster, and either one overwrites an
                ' existing poster.jpg. A download happens only when neither local image is found
                ' and poster.jpg is absent.
                Dim dir_poster As New DirectoryInfo(FilePath)
                MyFileInfo = dir_poster.GetFiles(SearchFile & "*cover.jpg")
                If MyFileInfo.Count = 0 Then
                    MyFileInfo = dir_poster.GetFiles(SearchFile & "*poster.jpg")
                End If
                If MyFileInfo.Count > 0 Then
                    File.Copy(MyFileInfo.First.FullName, PosterFolder & "\poster.jpg", True)
                Else
                    If File.Exists(PosterFolder & "\poster.jpg") = False Then
                        ' The URL is taken from the first original-size poster in the info
                        ' response. If no such node exists, the exception falls into the empty
                        ' catch and no poster is made.
                        MyXmlNode = MyXml.SelectSingleNode("//*[@size='original' and @type='poster']")
                        MyAttributes = MyXmlNode.Attributes
                        RemoteFileName = MyAttributes.GetNamedItem("url").Value
                        ' This spins until the previous item's poster download has finished, so
                        ' that download is not cut off. The new download then continues in the
                        ' background after this method returns.
                        Do While PosterDownload.IsBusy = True
                        Loop
                        PosterDownload.DownloadFileAsync(New Uri(RemoteFileName), PosterFolder & "\poster.jpg")
                    End If
                End If
            Catch
            End Try

            ' Fanart follows the same local-first rule with a single pattern. The remote image
            ' comes from the original-size backdrop.
            Try
                Dim dir As New DirectoryInfo(FilePath)
                MyFileInfo = dir.GetFiles(SearchFile & "*fanart.jpg")
                If MyFileInfo.Count > 0 Then
                    File.Copy(MyFileInfo.First.FullName, PosterFolder & "\fanart.jpg", True)
                Else
                    If File.Exists(PosterFolder & "\fanart.jpg") = False Then
                        MyXmlNode = MyXml.SelectSingleNode("//*[@size='original' and @type='backdrop']")
                        MyAttributes = MyXmlNode.Attributes
                        RemoteFileName = MyAttributes.GetNamedItem("url").Value
                        Do While FanartDownload.IsBusy = True
                        Loop
                        FanartDownload.DownloadFileAsync(New Uri(RemoteFileName), PosterFolder & "\fanart.jpg")
                    End If
                End If
            Catch
            End Try
        End If


    End Sub

    Private Sub GetMovie_CP()
        Dim MyAttributes As XmlAttributeCollection
        Dim RemoteFileName, PosterFolder As String
        Dim MyFileInfo() As FileInfo
        Dim Lang, FilePath, ID As String
        Dim MyXmlNode As XmlNode
        Dim MyXmlNodeList As XmlNodeList
        Dim SearchTitle, SearchFile As String
        Dim MyXml As New XmlDocument

        PosterFolder = My.Settings.Workspace & "\data\" & XmlInfo.SelectSingleNode("//item/filename").InnerText
        Lang = GetString("0")
        ' Any language other than "fr" is sent as "en", so every request below uses one of these
        ' two.
        If Lang <> "fr" Then Lang = "en"
        ' This must run before the requests below, because each of them puts base64_UserName and
        ' sha1_Password into its path.
        EncodeCredentials(My.Settings.DBUser, My.Settings.DBPassword)
        If ChangeID = "" Then
            SearchTitle = CleanTitle(XmlInfo.SelectSingleNode("//item/filename").InnerText, (XmlInfo.SelectSingleNode("//item/folder").InnerText = "yes"))
            Try
                MyXml.Load("http://passion-xbmc.org/scraper/API/1/Movie.Search/" & base64_UserName & "/" & sha1_Password & "/Title/" & Lang & "/XML/YOUR_API_KEY/" & SearchTitle)
            Catch exp As Exception
                DisplayError(XmlInfo.SelectSingleNode("//item/filename").InnerText & "|" & GetString("109"))
                Exit Sub
            End Try
            MyXmlNodeList = MyXml.GetElementsByTagName("movie")
            If MyXmlNodeList.Count > 0 Then
                ID = MyXmlNodeList(0).SelectSingleNode("//id").InnerText
            Else
                ID = ""
            End If
        Else
            ID = ChangeID
        End If

        If ID.StartsWith("tt") Then
            Try
                ' The id is sent in numeric form: "tt0123456" loses its prefix and leading zeros
                ' and becomes "123456".
                MyXml.Load("http://passion-xbmc.org/scraper/API/1/Movie.Search/" & base64_UserName & "/" & sha1_Password & "/IMDB/" & Lang & "/XML/YOUR_API_KEY/" & ID.Replace("tt", "").TrimStart("0"))
                ID = MyXml.SelectSingleNode("//id").InnerText
            Catch exp As Exception
                ID = ""
            End Try
        End If

        If ID <> "" Then
            Try
                MyXml.Load("http://passion-xbmc.org/scraper/API/1/Movie.GetInfo/" & base64_UserName & "/" & sha1_Password & "/ID/" & Lang & "/XML/YOUR_API_KEY/" & ID)
            Catch exp As Exception
                DisplayError(XmlInfo.SelectSingleNode("//item/filename").InnerText & "|" & GetString("109"))
                Exit Sub
            End Try
            XmlInfo.DocumentElement.AppendChild(XmlInfo.ImportNode(CreateMovieXML_CP(MyXml), True))
            ' The same regional overrides are applied, plus a French source. GetAllocine reads the
            ' id element of the node appended just above.
            Select Case GetString("0")
                Case "de"
                    GetOFDB()
                Case "nl"
                    GetMovieMeter()
                Case "fr"
                    GetAllocine()
            End Select
            SetLabelTask(GetString("107"))
            FilePath = XmlInfo.SelectSingleNode("//item/path").InnerText
            Select Case XmlInfo.SelectSingleNode("//item/folder").InnerText
                Case "no"
                    SearchFile = XmlInfo.SelectSingleNode("//item/filename").InnerText.Substring(0, XmlInfo.SelectSingleNode("//item/filename").InnerText.LastIndexOf("."))
                Case Else
                    FilePath = FilePath.TrimEnd("\") & "\" & XmlInfo.SelectSingleNode("//item/filename").InnerText
                    SearchFile = ""
            End Select

            Try
                Dim dir_poster As New DirectoryInfo(FilePath)
                MyFileInfo = dir_poster.GetFiles(SearchFile & "*cover.jpg")
                If MyFileInfo.Count = 0 Then
                    MyFileInfo = dir_poster.GetFiles(SearchFile & "*poster.jpg")
                End If
                If MyFileInfo.Count > 0 Then
                    File.Copy(MyFileInfo.First.FullName, PosterFolder & "\poster.jpg", True)
                Else
                    If File.Exists(PosterFolder & "\poster.jpg") = False Then
                        ' The poster is looked up in XmlInfo rather than in the response. An image
                        ' that GetAllocine inserted before the first image element is therefore
                        ' found first.
                        MyXmlNode = XmlInfo.SelectSingleNode("//*[@size='original' and @type='poster']")
                        MyAttributes = MyXmlNode.Attributes
                        RemoteFileName = MyAttributes.GetNamedItem("url").Value
                        Do While PosterDownload.IsBusy = True
                        Loop
                        PosterDownload.DownloadFileAsync(New Uri(RemoteFileName), PosterFolder & "\poster.jpg")
                        ' A poster element without an id attribute is removed from XmlInfo once
                        ' its download has started. One that has an id is kept.
                        If MyXmlNode.Attributes.GetNamedItem("id") Is Nothing Then
                            MyXmlNode.ParentNode.RemoveChild(MyXmlNode)
                        End If
                    End If
                End If
            Catch
            End Try

            Try
                Dim dir As New DirectoryInfo(FilePath)
                MyFileInfo = dir.GetFiles(SearchFile & "*fanart.jpg")
                If MyFileInfo.Count > 0 Then
                    File.Copy(MyFileInfo.First.FullName, PosterFolder & "\fanart.jpg", True)
                Else
                    If File.Exists(PosterFolder & "\fanart.jpg") = False Then
                        ' Here the fanart is matched by type 'fanart', not 'backdrop' as in
                        ' GetMovie.
                        MyXmlNode = XmlInfo.SelectSingleNode("//*[@size='original' and @type='fanart']")
                        MyAttributes = MyXmlNode.Attributes
                        RemoteFileName = MyAttributes.GetNamedItem("url").Value
                        Do While FanartDownload.IsBusy = True
                        Loop
                        FanartDownload.DownloadFileAsync(New Uri(RemoteFileName), PosterFolder & "\fanart.jpg")
                    End If
                End If
            Catch
            End Try
        End If


    End Sub

    ''' <summary>
    ''' German title, sort title and plot are taken from a gateway, by mapping the IMDb id to the
    ''' gateway's id and then loading that movie. Nothing happens when the plot already has a
    ''' language attribute. A failure part way can leave the plot replaced but unmarked, because
    ''' each field is written in turn.
    ''' </summary>
    Private Sub GetOFDB()
        Dim IMDBID, OFDBID As String
        Dim ofdbdoc As New XmlDocument

        Try
            If XmlInfo.SelectSingleNode("//info/plot").Attributes.GetNamedItem("language") Is Nothing Then
                IMDBID = XmlInfo.SelectSingleNode("//info/imdb").InnerText
                ofdbdoc.Load("http://ofdbgw.org/imdb2ofdb/" & IMDBID)
                OFDBID = ofdbdoc.SelectSingleNode("//ofdbgw/resultat/ofdbid").InnerText
                ofdbdoc.Load("http://ofdbgw.org/movie/" & OFDBID)
                XmlInfo.SelectSingleNode("//info/plot").InnerText = ofdbdoc.SelectSingleNode("//ofdbgw/resultat/beschreibung").InnerText
                XmlInfo.SelectSingleNode("//info/title").InnerText = ofdbdoc.SelectSingleNode("//ofdbgw/resultat/titel").InnerText
                XmlInfo.SelectSingleNode("//info/sort_title").InnerText = ofdbdoc.SelectSingleNode("//ofdbgw/resultat/titel").InnerText
                ' The plot is marked "de" so that a later call finds the attribute and skips the
                ' whole lookup.
                XmlInfo.SelectSingleNode("//info/plot").Attributes.Prepend(XmlInfo.CreateAttribute("language"))
                XmlInfo.SelectSingleNode("//info/plot").Attributes.GetNamedItem("language").Value = "de"
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Dutch data is fetched through the Moviemeter wrapper: the IMDb id becomes a film id, and
    ''' that id fetches a structure of details. A film id that CInt cannot convert throws into the
    ''' empty catch, leaving XmlInfo as it was.
    ''' </summary>
    Private Sub GetMovieMeter()
        Dim IMDBID, MMovieID As String
        Dim res As CookComputing.XmlRpc.XmlRpcStruct
        Dim MovieMeter As Moviemeter

        MMovieID = ""
        MovieMeter = New Moviemeter

        Try
            If XmlInfo.SelectSingleNode("//info/plot").Attributes.GetNamedItem("language") Is Nothing Then
                IMDBID = XmlInfo.SelectSingleNode("//info/imdb").InnerText
                MMovieID = MovieMeter.GetFilmID(IMDBID)
                res = MovieMeter.GetFilmDetailedData(CInt(MMovieID))
                ' The fields are written and the plot is marked "nl" only when details came back.
                If Not res Is Nothing Then
                    XmlInfo.SelectSingleNode("//info/plot").InnerText = CStr(res("plot"))
                    XmlInfo.SelectSingleNode("//info/title").InnerText = CStr(res("title"))
                    XmlInfo.SelectSingleNode("//info/sort_title").InnerText = CStr(res("title"))
                    XmlInfo.SelectSingleNode("//info/plot").Attributes.Prepend(XmlInfo.CreateAttribute("language"))
                    XmlInfo.SelectSingleNode("//info/plot").Attributes.GetNamedItem("language").Value = "nl"
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub GetAllocine()
        Dim doc As New XmlDocument
        Dim myXmlAttribute As XmlAttribute
        Dim ChildNode, ParentNode As XmlNode
        Dim ImageUrl, actors, MyActor As String

        Try
            ' The lookup uses the id element of the movie node that GetMovie_CP has already
            ' appended.
            doc.Load("http://api.allocine.fr/rest/v3/movie?partner=YOUR_PARTNER_ID&profile=small&format=xml&code=" & XmlInfo.SelectSingleNode("//info/id").InnerText)
            ' The default namespace declaration is removed and the text reparsed. This lets the
            ' unprefixed XPath queries below, such as "//poster", match the elements.
            doc.LoadXml(doc.InnerXml.Replace("xmlns=""http://www.allocine.net/v6/ns/""", ""))
        Catch ex As Exception
            Exit Sub
        End Try

        Try
            ' A new image element with type poster, size original and this URL, but no id
            ' attribute, is inserted just before the first existing image element. GetMovie_CP's
            ' poster query then picks it first.
            ImageUrl = doc.SelectSingleNode("//poster").Attributes.GetNamedItem("href").Value
            ParentNode = XmlInfo.SelectSingleNode("//image")
            ChildNode = XmlInfo.CreateElement("image")
            myXmlAttribute = XmlInfo.CreateAttribute("type")
            myXmlAttribute.Value = "poster"
            ChildNode.Attributes.Append(myXmlAttribute)
            myXmlAttribute = XmlInfo.CreateAttribute("size")
            myXmlAttribute.Value = "original"
            ChildNode.Attributes.Append(myXmlAttribute)
            myXmlAttribute = XmlInfo.CreateAttribute("url")
            myXmlAttribute.Value = ImageUrl
            ChildNode.Attributes.Append(myXmlAttribute)
            ParentNode.ParentNode.InsertBefore(ChildNode, ParentNode)
        Catch ex As Exception
        End Try

        Try
            ' The actor text is split on commas, and each part has "(II)" removed and is trimmed.
            ' For example, "A, B (II)" gives "A" and "B". If the response has no actors node, the
            ' exception happens before RemoveAll and the existing actors stay.
            actors = doc.SelectSingleNode("//actors").InnerText
            ParentNode = XmlInfo.SelectSingleNode("//actors")
            ' RemoveAll clears both the children and the attributes of the actors element before
            ' the new actor elements are added.
            ParentNode.RemoveAll()

            For Each MyActor In Split(actors, ",")
                ChildNode = XmlInfo.CreateElement("actor")
                ChildNode.InnerText = MyActor.Replace("(II)", "").Trim()
                ParentNode.AppendChild(ChildNode)
            Next
        Catch ex As Exception
        End Try
    End Sub

End Class
