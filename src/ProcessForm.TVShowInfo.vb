Imports System.IO
Imports System.Net
Imports System.Xml
Imports AAImageLib

Partial Public Class ProcessForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Artwork and episode images are gathered under the workspace folder data\&lt;filename&gt;,
    ''' while local artwork is looked up in item/path\&lt;filename&gt;; the item's filename doubles
    ''' as the show name sent to the series search.
    ''' </summary>
    Private Sub GetTVShow()

        Dim xmlTemp As New XmlDocument
        Dim wci As New WebClient
        Dim showFolder As String = My.Settings.Workspace & "\data\" & XmlInfo.SelectSingleNode("//item/filename").InnerText
        Dim sName As String = XmlInfo.SelectSingleNode("//item/filename").InnerText
        Dim sID As String

        ' A non-empty ChangeID skips the name search and is used directly as the series id.
        If ChangeID = "" Then
            Try
                ' XmlDocument.Load fetches the search response over HTTP; the name is escaped, so
                ' a name such as "Law & Order" cannot split the query string.
                xmlTemp.Load("http://www.thetvdb.com/api/GetSeries.php?seriesname=" & Uri.EscapeDataString(sName) & "&language=" & GetString("0"))
            Catch ex As Exception
                ' The text is built as "filename|message" because DisplayError splits at the first
                ' pipe into its two columns.
                DisplayError(XmlInfo.SelectSingleNode("//item/filename").InnerText & "|" & GetString("109"))
                Exit Sub
            End Try

            Dim nodeList As XmlNodeList
            nodeList = xmlTemp.GetElementsByTagName("Series")

            If nodeList.Count > 0 Then
                ' The "//" path searches the whole response, so this takes the first seriesid in
                ' the document, which belongs to the first Series element.
                sID = nodeList(0).SelectSingleNode("//seriesid").InnerText
            Else
                sID = ""
            End If
        Else
            sID = ChangeID
        End If

        If sID <> "" Then

            Dim sLang As String
            Try
                sLang = GetString("0")
                ' These five language codes are replaced with "en" before the request, so both the
                ' zip and the extracted xml are then named en.zip and en.xml.
                If sLang = "th" Or sLang = "bg" Or sLang = "ro" Or sLang = "hu" Or sLang = "et" Then sLang = "en"
                wci.DownloadFile("http://thetvdb.com/api/YOUR_THETVDB_API_KEY/series/" & sID & "/all/" & sLang & ".zip", "temp\" & sLang & ".zip")
                ' The Wait argument is True and the timeout is -1, so the call blocks until 7z
                ' exits; "e" extracts every entry flat into temp, which is where the next step
                ' reads <lang>.xml and banners.xml.
                Shell("cmd /c bin\7z.exe e temp\" & sLang & ".zip -otemp", AppWinStyle.Hide, True, -1)
            Catch ex As Exception
                DisplayError(XmlInfo.SelectSingleNode("//item/filename").InnerText & "|" & GetString("109"))
                Exit Sub
            End Try

            ' The returned node belongs to another document, so it is imported before being
            ' appended under XmlInfo's root; the temp folder is emptied only after both files have
            ' been read.
            XmlInfo.DocumentElement.AppendChild(XmlInfo.ImportNode(CreateTVShowXML("temp\" & sLang & ".xml", "temp\banners.xml"), True))
            EmptyTempFolder()
        Else
            DisplayError(XmlInfo.SelectSingleNode("//item/filename").InnerText & "|" & GetString("111"))
        End If

        ' This step is reached even when no series was found, so the artwork and episode steps
        ' still run on whatever XmlInfo already holds.
        SetLabelTask(GetString("107"))

        ' The template decides between a banner and a poster: a tv/banner node selects the banner,
        ' otherwise a poster is fetched.
        If Not CurrentTemplate.Xml.SelectSingleNode("//template/tv/banner") Is Nothing Then
            Dim FoundFile() As IO.FileInfo
            Dim nodeBanner As XmlNode

            ' The trailing backslash is trimmed so the join gives one separator, e.g. path
            ' "D:\TV\" and filename "Lost" give "D:\TV\Lost".
            Dim di As New IO.DirectoryInfo(XmlInfo.SelectSingleNode("//item/path").InnerText.TrimEnd("\"c) & "\" & XmlInfo.SelectSingleNode("//item/filename").InnerText)
            FoundFile = di.GetFiles("*banner.jpg")

            ' A local file matching the pattern wins over any download and overwrites the
            ' workspace copy; when several match, only the first returned is used.
            If FoundFile.Count > 0 Then
                File.Copy(FoundFile(0).FullName, showFolder & "\banner.jpg", True)
            Else
                ' The download is attempted only when the workspace has no image yet, so an
                ' earlier download is kept.
                If Not File.Exists(showFolder & "\banner.jpg") Then
                    Try
                        nodeBanner = XmlInfo.SelectSingleNode("//banner")
                        ' A WebClient runs one operation at a time, so the loop waits until the
                        ' previous transfer on PosterDownload finishes before starting another.
                        Do While PosterDownload.IsBusy
                        Loop
                        ' DownloadFileAsync returns at once and the file arrives later; a missing
                        ' banner node throws inside the Try and the step is skipped without an
                        ' error row.
                        PosterDownload.DownloadFileAsync(New Uri("http://www.thetvdb.com/banners/" & nodeBanner.InnerText), showFolder & "\banner.jpg")
                    Catch ex As Exception

                    End Try
                End If
            End If
        Else
            Dim FoundFile() As IO.FileInfo
            Dim nodePoster As XmlNode

            Dim di As New IO.DirectoryInfo(XmlInfo.SelectSingleNode("//item/path").InnerText.TrimEnd("\"c) & "\" & XmlInfo.SelectSingleNode("//item/filename").InnerText)
            FoundFile = di.GetFiles("*poster.jpg")

            If FoundFile.Count > 0 Then
                File.Copy(FoundFile(0).FullName, showFolder & "\poster.jpg", True)
            Else
                If Not File.Exists(showFolder & "\poster.jpg") Then
                    Try
                        nodePoster = XmlInfo.SelectSingleNode("//poster")
                        Do While PosterDownload.IsBusy
                        Loop
                        PosterDownload.DownloadFileAsync(New Uri("http://www.thetvdb.com/banners/" & nodePoster.InnerText), showFolder & "\poster.jpg")
                    Catch ex As Exception

                    End Try
                End If
            End If

        End If

        Dim FoundFileFanart() As IO.FileInfo
        Dim nodeFanart As XmlNode

        ' Fanart is handled whatever the template says and uses its own FanartDownload client, so
        ' it can transfer while PosterDownload is still busy.
        Dim di2 As New IO.DirectoryInfo(XmlInfo.SelectSingleNode("//item/path").InnerText.TrimEnd("\"c) & "\" & XmlInfo.SelectSingleNode("//item/filename").InnerText)
        FoundFileFanart = di2.GetFiles("*fanart.jpg")

        If FoundFileFanart.Count > 0 Then
            File.Copy(FoundFileFanart(0).FullName, showFolder & "\fanart.jpg", True)
        Else
            If Not File.Exists(showFolder & "\fanart.jpg") Then
                Try
                    nodeFanart = XmlInfo.SelectSingleNode("//fanart")
                    Do While FanartDownload.IsBusy
                    Loop
                    FanartDownload.DownloadFileAsync(New Uri("http://www.thetvdb.com/banners/" & nodeFanart.InnerText), showFolder & "\fanart.jpg")
                Catch ex As Exception

                End Try
            End If
        End If

        Dim nodeTVEpisode As XmlNode

        ' Each episode has its own Try, so a missing attribute, a missing image node or a failed
        ' download skips only that episode.
        For Each nodeTVEpisode In XmlInfo.GetElementsByTagName("episode")
            Try

                SetLabelTask(GetString("107") & " (" & nodeTVEpisode.Attributes.GetNamedItem("season").Value & "x" & nodeTVEpisode.Attributes.GetNamedItem("episode").Value & ")")

                If Not nodeTVEpisode.SelectSingleNode("image").InnerText = "" Then
                    ' EpisodeImagePath throws when the name would leave the show folder, and the
                    ' Catch below then skips that episode.
                    Dim episodeImage As String = EpisodeImagePath(showFolder, nodeTVEpisode)
                    Do While PosterDownload.IsBusy
                    Loop
                    ' This download is synchronous, so the loop waits for it before the next
                    ' episode, after first waiting out any async banner or poster transfer on the
                    ' same client.
                    PosterDownload.DownloadFile(New Uri("http://www.thetvdb.com/banners/" & nodeTVEpisode.SelectSingleNode("image").InnerText), episodeImage)
                End If

            Catch ex As Exception

            End Try
        Next

    End Sub

    ''' <summary>
    ''' Refreshes an existing show from the id stored in XmlInfo instead of searching by name.
    ''' </summary>
    Private Sub UpdateTVShow()

        Dim wci As New WebClient
        Dim showFolder As String = My.Settings.Workspace & "\data\" & XmlInfo.SelectSingleNode("//item/filename").InnerText
        Dim sID As String

        Try
            ' A missing info/id node makes InnerText throw, which lands in the Catch and leaves
            ' the id empty, so no download is attempted.
            sID = XmlInfo.SelectSingleNode("//info/id").InnerText
        Catch ex As Exception
            sID = ""
        End Try

        If sID <> "" Then
            Dim sLang As String
            Try
                sLang = GetString("0")
                If sLang = "th" Or sLang = "bg" Or sLang = "ro" Or sLang = "hu" Or sLang = "et" Then sLang = "en"
                wci.DownloadFile("http://thetvdb.com/api/YOUR_THETVDB_API_KEY/series/" & sID & "/all/" & sLang & ".zip", "temp\" & sLang & ".zip")
                Shell("cmd /c bin\7z.exe e temp\" & sLang & ".zip -otemp", AppWinStyle.Hide, True, -1)
            Catch ex As Exception
                DisplayError(XmlInfo.SelectSingleNode("//item/filename").InnerText & "|" & GetString("109"))
                Exit Sub
            End Try

            ' UpdateTVShowXML is given XmlInfo itself, so the update happens in that document
            ' rather than through an appended node as in GetTVShow.
            UpdateTVShowXML(XmlInfo, "temp\" & sLang & ".xml", "temp\banners.xml")
            EmptyTempFolder()
        End If

        Dim nodeTVEpisode As XmlNode

        For Each nodeTVEpisode In XmlInfo.GetElementsByTagName("episode")
            Try

                SetLabelTask(GetString("107") & " (" & nodeTVEpisode.Attributes.GetNamedItem("season").Value & "x" & nodeTVEpisode.Attributes.GetNamedItem("episode").Value & ")")

                Dim episodeImage As String = EpisodeImagePath(showFolder, nodeTVEpisode)

                ' Unlike GetTVShow, only images missing on disk are downloaded; And evaluates both
                ' sides, so a missing image node throws here and the episode is skipped.
                If Not File.Exists(episodeImage) And Not nodeTVEpisode.SelectSingleNode("image").InnerText = "" Then
                    Do While PosterDownload.IsBusy
                    Loop
                    PosterDownload.DownloadFile(New Uri("http://www.thetvdb.com/banners/" & nodeTVEpisode.SelectSingleNode("image").InnerText), episodeImage)
                End If


            Catch ex As Exception

            End Try
        Next

    End Sub

    ''' <summary>
    ''' Builds the image path as "&lt;season&gt;x&lt;episode&gt;.jpg", e.g. season "2" and episode
    ''' "7" give "2x7.jpg".
    ''' </summary>
    Private Function EpisodeImagePath(ByVal showFolder As String, ByVal nodeTVEpisode As XmlNode) As String
        Dim imageName As String = nodeTVEpisode.Attributes.GetNamedItem("season").Value & "x" & nodeTVEpisode.Attributes.GetNamedItem("episode").Value & ".jpg"
        ' Both paths are normalized and the base gets exactly one trailing separator, so
        ' "C:\ws\data\Lost" becomes "C:\ws\data\Lost\" and a sibling such as "C:\ws\data\Lost2"
        ' cannot pass the prefix check.
        Dim baseFolder As String = Path.GetFullPath(showFolder).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim target As String = Path.GetFullPath(Path.Combine(baseFolder, imageName))
        ' Attribute values containing "..\" would resolve above the base, e.g. season "..\x" gives
        ' "C:\ws\data\x1.jpg", which fails the prefix test and throws.
        If Not target.StartsWith(baseFolder, StringComparison.OrdinalIgnoreCase) Then
            Throw New IOException("Episode image path is outside the show folder.")
        End If
        ' The path returned is the unnormalized join; the normalized form served only for the
        ' check.
        Return showFolder & "\" & imageName
    End Function

#Region "MEDIAINFO"

    ''' <summary>
    ''' Builds a mediainfo XML string from MediaInfo queries, then rewrites codec, frame rate,
    ''' aspect ratio, resolution, format, source and channel values into short labels; any failure
    ''' yields the same skeleton with empty values.
    ''' </summary>
    Public Function GetMediaInfo(ByVal VideoFile As String) As XmlElement

        Dim xmlTemp As New XmlDocument
        Dim xmlMediaInfo As XmlNode
        Dim MI As New MediaInfo

        Try
            Dim sourceFormat As String
            Dim sourceResolution As String
            Dim sourceType As String

            Dim MediaInfoXml As String = ""

            If LCase(VideoFile).EndsWith(".iso") Then
                UseDuration = False
                ' The archive listing is redirected to temp\file.tmp and read back lowercased, so
                ' the checks below look for lowercase names.
                Shell("cmd /c bin\7z.exe l """ & VideoFile & """ >temp\file.tmp", AppWinStyle.Hide, True, -1)

                Dim fileReader As System.IO.StreamReader
                fileReader = System.IO.File.OpenText("temp\file.tmp")
                Dim content As String = LCase(fileReader.ReadToEnd())
                fileReader.Close()
                System.IO.File.Delete("temp\file.tmp")

                ' A listing containing video_ts is treated as a DVD image; otherwise the image
                ' gets fixed Blu-ray values and, since VideoFile still ends in .iso, the MediaInfo
                ' block below is skipped.
                If content.Contains("video_ts") Then
                    Shell("cmd /c bin\7z.exe e """ & VideoFile & """ ""video_ts\vts*.ifo"" -otemp", AppWinStyle.Hide, True, -1)
                    ' dir /os sorts by size ascending, so the last "vts_" in the listing is the
                    ' largest IFO, and its 12 characters give a name such as "vts_01_0.ifo".
                    Shell("cmd /c dir /os ""temp\*.ifo"" >temp\file.tmp", AppWinStyle.Hide, True, -1)

                    fileReader = System.IO.File.OpenText("temp\file.tmp")
                    content = LCase(fileReader.ReadToEnd())
                    fileReader.Close()

                    VideoFile = "temp\" & content.Substring(content.LastIndexOf("vts_"), 12)
                Else
                    xmlTemp.LoadXml("<mediainfo><format>Blu-ray</format><source>Blu-ray</source><video><codec>AVC</codec><resolution>1080p</resolution><framerate>23.976</framerate><aspectratio>16:9</aspectratio></video><audio><codec>AC3</codec><channels>5.1</channels><languages/></audio><subtitles><languages/></subtitles></mediainfo>")
                End If
            End If

            ' VideoFile is the BDMV folder here, e.g. "D:\Movie\BDMV" is rewritten to
            ' "D:\Movie\bdmv\clipinf\00001.clpi", the largest clip info file; the 10 characters
            ' are the 5 before ".clpi" plus ".clpi".
            If VideoFile.Contains("BDMV") Then
                UseDuration = False
                Shell("cmd /c dir /os """ & VideoFile & "\clipinf\*.clpi"" >temp\file.tmp", AppWinStyle.Hide, True, -1)

                Dim fileReader As System.IO.StreamReader
                fileReader = System.IO.File.OpenText("temp\file.tmp")
                Dim content As String = LCase(fileReader.ReadToEnd())
                fileReader.Close()
                System.IO.File.Delete("temp\file.tmp")

                VideoFile = VideoFile.Substring(0, VideoFile.LastIndexOf("\")) & "\bdmv\clipinf\" & content.Substring(content.LastIndexOf(".clpi") - 5, 10)

            End If

            ' Contains is case-sensitive, so the lowercase "temp\vts_..." path produced by the ISO
            ' branch does not enter this branch.
            If VideoFile.Contains("VIDEO_TS") Then
                UseDuration = False
                Shell("cmd /c dir /os """ & VideoFile & "\*.ifo"" >temp\file.tmp", AppWinStyle.Hide, True, -1)

                Dim fileReader As System.IO.StreamReader
                fileReader = System.IO.File.OpenText("temp\file.tmp")
                Dim content As String = LCase(fileReader.ReadToEnd())
                fileReader.Close()
                System.IO.File.Delete("temp\file.tmp")

                VideoFile = VideoFile.Substring(0, VideoFile.LastIndexOf("\")) & "\video_ts\" & content.Substring(content.LastIndexOf("vts_"), 12)

            End If

            ' ISO Blu-ray images still end in .iso at this point and keep the fixed values loaded
            ' above.
            If Not LCase(VideoFile).EndsWith(".iso") And VideoFile IsNot "" Then
                MediaInfoXml = "<mediainfo><format>"

                'format
                MI.Open(VideoFile)
                ' Each Option_("Inform", template) call sets the output template, and the
                ' following Inform() returns the opened file's values formatted through it.
                MI.Option_("Inform", "General;%Format%")
                MediaInfoXml = MediaInfoXml & MI.Inform() & "</format><source></source><duration>"

                'duration
                Dim Duration As String

                MI.Option_("Inform", "General;%Duration%")
                Duration = MI.Inform()

                ' Only the part before any decimal point is kept, e.g. "5412345.678" becomes
                ' "5412345".
                If InStr(Duration, ".") <> 0 Then Duration = Duration.Substring(0, Duration.IndexOf("."))

                MediaInfoXml = MediaInfoXml & Duration & "</duration><video><codec>"

                'videocodec
                Dim videoCodec As String

                ' The trailing pipe repeats the template for each video stream, e.g. "AVC|VC-1|";
                ' trimming pipes and cutting at the first one leaves the first stream, "AVC".
                MI.Option_("Inform", "Video;%Codec%|")
                videoCodec = MI.Inform().Trim("|"c)

                If InStr(videoCodec, "|") <> 0 Then videoCodec = videoCodec.Substring(0, videoCodec.IndexOf("|"))

                MediaInfoXml = MediaInfoXml & videoCodec & "</codec><resolution>"

                'resolution
                Dim Resolution As String

                MI.Option_("Inform", "Video;%Height%|")
                Resolution = MI.Inform.Trim("|"c)

                If InStr(Resolution, "|") <> 0 Then Resolution = Resolution.Substring(0, Resolution.IndexOf("|"))

                MediaInfoXml = MediaInfoXml & Resolution & "</resolution><framerate>"

                'framerate
                Dim FrameRate As String

                MI.Option_("Inform", "Video;%FrameRate%|")
                FrameRate = MI.Inform.Trim("|"c)

                If InStr(FrameRate, "|") <> 0 Then FrameRate = FrameRate.Substring(0, FrameRate.IndexOf("|"))

                MediaInfoXml = MediaInfoXml & FrameRate & "</framerate><aspectratio>"

                'aspectratio
                Dim aspectRatio As String

                MI.Option_("Inform", "Video;%DisplayAspectRatio%|")
                aspectRatio = MI.Inform.Trim("|"c)

                If InStr(aspectRatio, "|") <> 0 Then aspectRatio = aspectRatio.Substring(0, aspectRatio.IndexOf("|"))

                MediaInfoXml = MediaInfoXml & aspectRatio & "</aspectratio></video><audio><codec>"

                'audiocodec
                Dim audioCodec As String

                MI.Option_("Inform", "Audio;%Codec%|")
                audioCodec = MI.Inform().Trim("|"c)

                If InStr(audioCodec, "|") <> 0 Then audioCodec = audioCodec.Substring(0, audioCodec.IndexOf("|"))

                ' For DTS-HD the profile picks the label: a profile starting "HRA" or "MA" gives
                ' "DTS-HD HRA" or "DTS-HD MA", otherwise "DTS-HD" stays.
                If audioCodec = "DTS-HD" Then
                    MI.Option_("Inform", "Audio;%Format_Profile%|")
                    If MI.Inform.StartsWith("HRA") Then
                        audioCodec = "DTS-HD HRA"
                    ElseIf MI.Inform.StartsWith("MA") Then
                        audioCodec = "DTS-HD MA"
                    End If
                End If

                MediaInfoXml = MediaInfoXml & audioCodec & "</codec><channels>"

                'channels
                Dim Channels As String

                MI.Option_("Inform", "Audio;%Channels%|")
                Channels = MI.Inform().Trim("|"c)

                If InStr(Channels, "|") <> 0 Then Channels = Channels.Substring(0, Channels.IndexOf("|"))

                MediaInfoXml = MediaInfoXml & Channels & "</channels><languages>"

                'Audio languages
                Dim audioLanguage As String

                ' Languages keep every stream, so two audio tracks give a value such as "en|fr"
                ' rather than the first only.
                MI.Option_("Inform", "Audio;%Language%|")
                audioLanguage = MI.Inform().Trim("|"c)
                MediaInfoXml = MediaInfoXml & audioLanguage & "</languages></audio><subtitles><languages>"

                'subtitle languages
                Dim subLanguage As String

                MI.Option_("Inform", "Text;%Language%|")
                subLanguage = MI.Inform().Trim("|"c)
                MediaInfoXml = MediaInfoXml & subLanguage & "</languages></subtitles></mediainfo>"

                ' Only the first letter is kept, lowercased, so "Progressive" gives "p" and
                ' "Interlaced" gives "i".
                MI.Option_("Inform", "Video;%ScanType%")
                sourceType = MI.Inform()
                If sourceType <> "" Then sourceType = LCase(sourceType.Substring(0, 1))

                MI.Option_("Inform", "Video;%Width%")
                sourceResolution = MI.Inform()

                xmlTemp.LoadXml(MediaInfoXml)

                ' Only the DVD folder branch builds a path with lowercase "video_ts"; its scan
                ' type is read again from the matching VOB, e.g. "vts_01_0.ifo" becomes
                ' "vts_01_1.vob".
                If VideoFile.Contains("video_ts") Then
                    VideoFile = VideoFile.Replace("0.ifo", "1.vob")
                    MI.Open(VideoFile)

                    MI.Option_("Inform", "Video;%ScanType%")
                    sourceType = MI.Inform()
                    If sourceType <> "" Then sourceType = LCase(sourceType.Substring(0, 1))
                End If

                ' Anything but "p", including an empty value, is labelled interlaced.
                If Not sourceType = "p" Then sourceType = "i"

                xmlMediaInfo = xmlTemp.SelectSingleNode("//mediainfo/video/codec")

                sourceFormat = UCase(xmlMediaInfo.InnerText)
                ' Padding both the list and the code with spaces forces whole-token matches, so
                ' "MP4V" matches " MP4V " while a code like "MP4" does not; the checks run in
                ' order and a later one can overwrite an earlier result.
                If " 8BPS AVDJ AVRN RLE RP2A A2PR SMC ZYGO JPEG H263 ".Contains(" " & sourceFormat & " ") Then sourceFormat = "QuickTime"
                If " BLZ0 DIGI DXGM EM4A EPHV FMP4 FVFW HDX4 M4CC M4S2 MP4S MP4V MVXM RMP4 SEDG SMP4 UMP4 WV1F GEOX ".Contains(" " & sourceFormat & " ") Then sourceFormat = "MPEG-4"
                If sourceFormat.Contains("AVC") Then sourceFormat = "AVC"
                If " H264 X264 VSSH ".Contains(" " & sourceFormat & " ") Then sourceFormat = "H.264"
                If sourceFormat.Contains("3IV") Then sourceFormat = "3IVX"
                If sourceFormat.Contains("VC1") Then sourceFormat = "VC-1"
                If sourceFormat.Contains("DIV") Or sourceFormat = "DX50" Then sourceFormat = "DivX"
                If sourceFormat.Contains("XVI") Then sourceFormat = "XviD"
                If sourceFormat.Contains("MPEG-1") Or sourceFormat.Contains("MPEG1") Or sourceFormat.Contains("PIM1") Then sourceFormat = "MPEG-1"
                If sourceFormat.Contains("MPEG-2") Or sourceFormat.Contains("MPEG2") Or sourceFormat.Contains("MMES") Then sourceFormat = "MPEG-2"
                If sourceFormat.Contains("WMV") Or sourceFormat = "WVP2" Then sourceFormat = "WMV"
                If " RV10 RV13 RV20 RV30 RV40 ".Contains(" " & sourceFormat & " ") Then sourceFormat = "RealVideo"
                If sourceFormat = "THEORA" Then sourceFormat = "Ogg"

                xmlMediaInfo.InnerText = sourceFormat

                xmlMediaInfo = xmlTemp.SelectSingleNode("//mediainfo/video/framerate")
                ' Trailing zeros and then a bare point are trimmed, so "25.000" becomes "25" while
                ' "23.976" stays unchanged.
                If xmlMediaInfo.InnerText.Contains(".") Then xmlMediaInfo.InnerText = xmlMediaInfo.InnerText.TrimEnd("0"c).TrimEnd("."c)

                xmlMediaInfo = xmlTemp.SelectSingleNode("//mediainfo/video/aspectratio")

                ' Only the first three characters of the decimal ratio decide the label, e.g.
                ' "1.778" becomes "16:9" and "1.333" becomes "4:3"; unmatched values stay as read.
                Select Case Strings.Left(xmlMediaInfo.InnerText, 3)
                    Case "1.2"
                        xmlMediaInfo.InnerText = "1.25:1"
                    Case "1.3"
                        xmlMediaInfo.InnerText = "4:3"
                    Case "1.5"
                        xmlMediaInfo.InnerText = "1.50:1"
                    Case "1.6"
                        xmlMediaInfo.InnerText = "1.66:1"
                    Case "1.7"
                        xmlMediaInfo.InnerText = "16:9"
                    Case "1.8"
                        xmlMediaInfo.InnerText = "1.85:1"
                    Case "2.3"
                        xmlMediaInfo.InnerText = "2.35:1"
                    Case "2.4"
                        xmlMediaInfo.InnerText = "2.40:1"
                End Select

                xmlMediaInfo = xmlTemp.SelectSingleNode("//mediainfo/video/resolution")

                ' Width overrides the stored height for these two sizes, so a 1920x800 progressive
                ' video becomes "1080p" rather than "800p".
                If sourceResolution = "1920" Then xmlMediaInfo.InnerText = "1080"
                If sourceResolution = "1280" Then xmlMediaInfo.InnerText = "720"
                xmlMediaInfo.InnerText = xmlMediaInfo.InnerText & sourceType

                xmlMediaInfo = xmlTemp.SelectSingleNode("//mediainfo/format")

                If xmlMediaInfo.InnerText.Contains("DVD") Then xmlMediaInfo.InnerText = "DVD"
                If xmlMediaInfo.InnerText.Contains("Blu-ray") Then xmlMediaInfo.InnerText = "Blu-ray"
                If xmlMediaInfo.InnerText = "MPEG-4" Then xmlMediaInfo.InnerText = "MP4"
                If xmlMediaInfo.InnerText = "OGG" Then xmlMediaInfo.InnerText = "Ogg"

                ' The source is filled only for these container formats, with BDAV mapped to
                ' Blu-ray; for other formats it stays empty.
                If xmlMediaInfo.InnerText = "Blu-ray" Or xmlMediaInfo.InnerText = "DVD" Or xmlMediaInfo.InnerText = "Matroska" Then
                    xmlTemp.SelectSingleNode("//mediainfo/source").InnerText = xmlMediaInfo.InnerText
                End If
                If xmlMediaInfo.InnerText = "BDAV" Then
                    xmlTemp.SelectSingleNode("//mediainfo/source").InnerText = "Blu-ray"
                End If

                xmlMediaInfo = xmlTemp.SelectSingleNode("//mediainfo/audio/codec")

                sourceFormat = UCase(xmlMediaInfo.InnerText)
                If sourceFormat.Contains("AAC") Then sourceFormat = "AAC"
                If sourceFormat = "A_TRUEHD" Then sourceFormat = "AC3+"

                If sourceFormat.Contains("OGG") Or sourceFormat.Contains("VORBIS") Then sourceFormat = "Vorbis"
                If " 160 161 162 ".Contains(" " & sourceFormat & " ") Then sourceFormat = "WMA"
                If sourceFormat.Contains("PCM") Then sourceFormat = "PCM"
                ' Numeric audio codes are compared as whole strings, so only an exact "55" matches
                ' here, while the padded list above catches 160, 161 and 162.
                If sourceFormat.Contains("MPA") Or sourceFormat = "55" Then sourceFormat = "MP3"

                xmlMediaInfo.InnerText = sourceFormat

                xmlMediaInfo = xmlTemp.SelectSingleNode("//mediainfo/audio/channels")

                ' Counts of 1, 2 or 5 get ".0"; any other count is read as one channel being LFE,
                ' so "6" becomes "5.1" and "8" becomes "7.1".
                If (xmlMediaInfo.InnerText = "1" Or xmlMediaInfo.InnerText = "2" Or xmlMediaInfo.InnerText = "5") Then
                    xmlMediaInfo.InnerText = xmlMediaInfo.InnerText & ".0"
                Else
                    xmlMediaInfo.InnerText = (Val(xmlMediaInfo.InnerText) - 1) & ".1"
                End If

            End If

            MI.Close()
        Catch ex As Exception
            ' The fallback keeps every element, so callers selecting any mediainfo node still find
            ' it, only with empty text.
            xmlTemp.LoadXml("<mediainfo><format></format><source></source><video><codec></codec><resolution></resolution><framerate></framerate><aspectratio></aspectratio></video><audio><codec></codec><channels></channels><languages/></audio><subtitles><languages/></subtitles></mediainfo>")
        End Try

        ' This runs after both the success and the failure path, once every temp file needed here
        ' has been read.
        EmptyTempFolder()

        Return xmlTemp.DocumentElement

    End Function

#End Region


End Class
