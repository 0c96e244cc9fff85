' Stand-in web server for yaDIS's online services, written from the program's callers (see
' shared notes hosts.md, A6 and A7: ProcessForm.TVShowInfo.vb GetTVShow/UpdateTVShow, MainModule.vb
' CreateTVShowXML/UpdateTVShowXML, ChangeForm.vb, MainForm.Pictures.vb). This file answers
' www.thetvdb.com and thetvdb.com (both hosts answer every path):
'   /api/GetSeries.php?seriesname={name}&language={lang}
'       <Data><Series>..</Series>..</Data>, best matches first (same name matching as TMDb's
'       search: any language's name, accents and case ignored, whole words); none → <Data></Data>
'   /api/{key}/series/{id}/all/{lang}.zip
'       a zip holding {lang}.xml (<Data>: <Series> first, then the <Episode>s, in the asked
'       language, else English) and banners.xml (<Banners><Banner>..); unknown id → 404
'   /banners/{path} and /banners/_cache/{path}
'       the series pictures the catalogue lists, the episode pictures episodes/{show}/{episode}.jpg
'       and ChangeForm's thumbnail guess (first banner, "graphical" → "posters", "-1"), drawn
'       on request: full size or the smaller _cache size (see Sizes)
' The program reads "//id", "//Overview", "//Rating" and "//FirstAired" as the first ones of the
' whole document, which is why <Series> comes before every <Episode>.

Imports System.Drawing
Imports System.Globalization
Imports System.IO.Compression
Imports System.Text.RegularExpressions

''' <summary>
''' Serves TheTVDB's paths from the catalogue instead of TheTVDB's own data. The constructor records
''' every picture path that GetSeries, SeriesFile and BannersFile can name, and Picture answers only
''' those paths. Each one is drawn as a captioned placeholder JPEG at its kind's size, once per path
''' and size, and kept in _drawn under a lock, whereas TheTVDB serves stored artwork.
''' </summary>
Public Class TvdbHandler

    Public Const HostName As String = "www.thetvdb.com"
    Public Const BareHostName As String = "thetvdb.com"
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    ''' <summary>Pixel size by kind: full size, then the _cache thumbnail.</summary>
    Public Shared ReadOnly Sizes As New Dictionary(Of String, Size()) From {
        {"banner", {New Size(758, 140), New Size(300, 55)}},
        {"poster", {New Size(680, 1000), New Size(340, 500)}},
        {"fanart", {New Size(1920, 1080), New Size(300, 169)}},
        {"episode", {New Size(400, 225), New Size(200, 113)}}}

    Private ReadOnly _catalogue As Catalogue
    ''' <summary>Picture path → show, kind and a caption line.</summary>
    Private ReadOnly _pictures As New Dictionary(Of String, Tuple(Of CatalogueShow, String, String))(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _drawn As New Dictionary(Of String, Byte())(StringComparer.OrdinalIgnoreCase)

    Public Sub New(catalogue As Catalogue)
        _catalogue = catalogue
        For Each sh In catalogue.Shows
            For Each p In sh.Pictures
                _pictures(p.Path) = Tuple.Create(sh, p.Kind, p.Kind & " " & p.Id)
            Next
            For Each ep In sh.Episodes
                _pictures(EpisodePicture(sh, ep)) = Tuple.Create(sh, "episode", String.Format(Inv, "{0}x{1:00} {2}", ep.Season, ep.Number, ep.Translations("en").Title))
            Next
            Dim guess = ChangeFormPoster(sh)
            If guess IsNot Nothing AndAlso Not _pictures.ContainsKey(guess) Then _pictures(guess) = Tuple.Create(sh, "poster", "poster (search thumbnail)")
        Next
    End Sub

    Public Shared Function EpisodePicture(sh As CatalogueShow, ep As CatalogueEpisode) As String
        Return "episodes/" & sh.Id & "/" & ep.Id & ".jpg"
    End Function

    ''' <summary>The thumbnail ChangeForm derives from the search's banner (ChangeForm.vb), or Nothing.</summary>
    Public Shared Function ChangeFormPoster(sh As CatalogueShow) As String
        Dim banner = sh.PicturesOf("banner").FirstOrDefault()
        If banner Is Nothing Then Return Nothing
        Dim f = banner.Path.Replace("graphical", "posters")
        If f.IndexOf("-"c) < 0 OrElse f.IndexOf("."c) < 0 Then Return Nothing
        Return f.Substring(0, f.IndexOf("-"c)) & "-1" & f.Substring(f.IndexOf("."c))
    End Function

    Public Function Handle(request As StandInRequest) As StandInResponse
        Dim s = request.Segments
        If s.Length = 2 AndAlso s(0) = "api" AndAlso s(1).Equals("GetSeries.php", StringComparison.OrdinalIgnoreCase) Then
            Return StandInResponse.Xml(GetSeries(request.Query("seriesname"), request.Query("language")))
        End If
        ' The {key} segment s(1) is never read, so any value works, unlike TheTVDB, which accepts
        ' only API keys it has issued.
        If s.Length = 6 AndAlso s(0) = "api" AndAlso s(2) = "series" AndAlso s(4) = "all" Then
            Dim m = Regex.Match(s(5), "^([A-Za-z_-]{1,10})\.zip$", RegexOptions.IgnoreCase)
            Dim sh = _catalogue.FindShow(s(3))
            If Not m.Success OrElse sh Is Nothing Then Return Nothing
            Return New StandInResponse With {.ContentType = "application/zip", .Body = SeriesZip(sh, m.Groups(1).Value)}
        End If
        If s.Length >= 2 AndAlso s(0) = "banners" Then
            Dim thumb = s(1) = "_cache"
            Return Picture(String.Join("/", s.Skip(If(thumb, 2, 1))), thumb)
        End If
        Return Nothing
    End Function

    ' ---- GetSeries.php ----

    Public Function GetSeries(name As String, lang As String) As XmlDocument
        Dim doc = NewDocument("Data")
        Dim found = _catalogue.Shows.Select(Function(sh) Tuple.Create(sh, sh.Translations.Values.Select(Function(t) TmdbHandler.MatchScore(name, t.Title)).Max())).
            Where(Function(x) x.Item2 > 0).OrderByDescending(Function(x) x.Item2)
        For Each x In found
            Dim sh = x.Item1
            Dim exact As Boolean
            Dim tr = CatalogueTranslation.Pick(sh.Translations, If(lang, "en"), exact)
            Dim series = AddWithEndTag(doc.DocumentElement, "Series")
            AddWithEndTag(series, "seriesid", sh.Id)
            AddWithEndTag(series, "language", tr.Language)
            AddWithEndTag(series, "SeriesName", tr.Title)
            Dim banner = sh.PicturesOf("banner").FirstOrDefault()
            If banner IsNot Nothing Then AddWithEndTag(series, "banner", banner.Path)
            AddWithEndTag(series, "Overview", tr.Overview)
            AddWithEndTag(series, "FirstAired", sh.FirstAired)
            AddWithEndTag(series, "IMDB_ID", sh.ImdbId)
            AddWithEndTag(series, "Network", sh.Network)
            AddWithEndTag(series, "id", sh.Id)
        Next
        doc.DocumentElement.IsEmpty = False
        Return doc
    End Function

    ' ---- the series zip ----

    Public Function SeriesZip(sh As CatalogueShow, lang As String) As Byte()
        Using ms As New MemoryStream()
            Using zip As New ZipArchive(ms, ZipArchiveMode.Create, True)
                For Each entry In {Tuple.Create(lang & ".xml", SeriesFile(sh, lang)), Tuple.Create("banners.xml", BannersFile(sh))}
                    Dim bytes = StandInResponse.Xml(entry.Item2).Body
                    Using w = zip.CreateEntry(entry.Item1).Open()
                        w.Write(bytes, 0, bytes.Length)
                    End Using
                Next
            End Using
            Return ms.ToArray()
        End Using
    End Function

    ''' <summary>{lang}.xml: the series, then its episodes by season and number (specials first).</summary>
    Public Function SeriesFile(sh As CatalogueShow, lang As String) As XmlDocument
        Dim doc = NewDocument("Data")
        Dim exact As Boolean
        Dim tr = CatalogueTranslation.Pick(sh.Translations, lang, exact)
        Dim series = AddWithEndTag(doc.DocumentElement, "Series")
        AddWithEndTag(series, "id", sh.Id)
        AddWithEndTag(series, "Actors", Bars(sh.Actors))
        AddWithEndTag(series, "FirstAired", sh.FirstAired)
        AddWithEndTag(series, "Genre", Bars(sh.Genres))
        AddWithEndTag(series, "IMDB_ID", sh.ImdbId)
        AddWithEndTag(series, "Language", tr.Language)
        AddWithEndTag(series, "Network", sh.Network)
        AddWithEndTag(series, "Overview", tr.Overview)
        AddWithEndTag(series, "Rating", sh.Rating.ToString("0.0", Inv))
        AddWithEndTag(series, "Runtime", sh.Runtime.ToString(Inv))
        AddWithEndTag(series, "SeriesName", tr.Title)
        AddWithEndTag(series, "Status", sh.Status)
        AddWithEndTag(series, "banner", First(sh, "banner"))
        AddWithEndTag(series, "fanart", First(sh, "fanart"))
        AddWithEndTag(series, "poster", First(sh, "poster"))
        For Each ep In sh.Episodes.OrderBy(Function(x) x.Season).ThenBy(Function(x) x.Number)
            Dim et = CatalogueTranslation.Pick(ep.Translations, lang, exact)
            Dim e = AddWithEndTag(doc.DocumentElement, "Episode")
            AddWithEndTag(e, "id", ep.Id)
            AddWithEndTag(e, "Director", Bars(ep.Directors))
            AddWithEndTag(e, "EpisodeName", et.Title)
            AddWithEndTag(e, "EpisodeNumber", ep.Number.ToString(Inv))
            AddWithEndTag(e, "FirstAired", ep.FirstAired)
            AddWithEndTag(e, "Language", et.Language)
            AddWithEndTag(e, "Overview", et.Overview)
            AddWithEndTag(e, "Rating", ep.Rating.ToString("0.0", Inv))
            AddWithEndTag(e, "SeasonNumber", ep.Season.ToString(Inv))
            AddWithEndTag(e, "airsafter_season", ep.AirsAfterSeason)
            AddWithEndTag(e, "airsbefore_episode", ep.AirsBeforeEpisode)
            AddWithEndTag(e, "airsbefore_season", ep.AirsBeforeSeason)
            AddWithEndTag(e, "filename", EpisodePicture(sh, ep))
            AddWithEndTag(e, "seriesid", sh.Id)
        Next
        Return doc
    End Function

    ''' <summary>banners.xml: the catalogue's pictures in order.</summary>
    Public Shared Function BannersFile(sh As CatalogueShow) As XmlDocument
        Dim doc = NewDocument("Banners")
        For Each p In sh.Pictures
            Dim b = AddWithEndTag(doc.DocumentElement, "Banner")
            AddWithEndTag(b, "id", p.Id)
            AddWithEndTag(b, "BannerPath", p.Path)
            AddWithEndTag(b, "BannerType", If(p.Kind = "banner", "series", p.Kind))
            Dim size = Sizes(p.Kind)(0)
            AddWithEndTag(b, "BannerType2", If(p.Kind = "banner", "graphical", size.Width & "x" & size.Height))
            ' Every picture is marked English here, whereas TheTVDB gives each banner its own
            ' language.
            AddWithEndTag(b, "Language", "en")
            If p.Kind = "fanart" Then AddWithEndTag(b, "ThumbnailPath", "_cache/" & p.Path)
        Next
        doc.DocumentElement.IsEmpty = False
        Return doc
    End Function

    ' ---- pictures ----

    Private Function Picture(path As String, thumb As Boolean) As StandInResponse
        Dim p As Tuple(Of CatalogueShow, String, String) = Nothing
        If Not _pictures.TryGetValue(path, p) Then Return Nothing
        Dim key = If(thumb, "_cache/", "") & path
        Dim bytes As Byte() = Nothing
        SyncLock _drawn
            If Not _drawn.TryGetValue(key, bytes) Then
                Dim size = Sizes(p.Item2)(If(thumb, 1, 0))
                bytes = ImageHandler.Render(size, path, {p.Item1.Name, p.Item3 & " " & size.Width & "x" & size.Height & If(thumb, " (_cache)", ""), path})
                _drawn(key) = bytes
            End If
        End SyncLock
        Return StandInResponse.Jpeg(bytes)
    End Function

    ' ---- helpers ----

    ''' <summary>"|A|B|" as TheTVDB writes lists; "" for none.</summary>
    Private Shared Function Bars(items As IEnumerable(Of String)) As String
        Return If(items.Any(), "|" & String.Join("|", items) & "|", "")
    End Function

    Private Shared Function First(sh As CatalogueShow, kind As String) As String
        Dim p = sh.PicturesOf(kind).FirstOrDefault()
        Return If(p Is Nothing, "", p.Path)
    End Function

End Class
