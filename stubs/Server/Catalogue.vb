' Stand-in web server for yaDIS's online services, written from the program's callers (see
' shared notes hosts.md). This file reads catalogue.xml, the made-up data every answer is
' computed from. Its root <catalogue> holds <users> (Ciné-Passion accounts), <movies> and
' <shows> (TheTVDB series); later services can add siblings and read them from
' Catalogue.Document.

Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>The catalogue: the movies, and the picture files they name.</summary>
Public Class Catalogue

    ''' <summary>The whole catalogue file, for handlers that read other sections.</summary>
    Public ReadOnly Property Document As XmlDocument
    Public ReadOnly Property Movies As New List(Of CatalogueMovie)
    ''' <summary>TheTVDB series.</summary>
    Public ReadOnly Property Shows As New List(Of CatalogueShow)
    ''' <summary>Ciné-Passion accounts.</summary>
    Public ReadOnly Property Users As New List(Of CatalogueUser)
    ''' <summary>Every picture by file name (without ".jpg"), case-insensitive.</summary>
    Public ReadOnly Property Pictures As New Dictionary(Of String, CataloguePicture)(StringComparer.OrdinalIgnoreCase)

    ' The program turns list URLs into full-size ones by plain string replacement on the whole
    ' URL (MainForm.Pictures.vb), so a file name holding one of these would be mangled.
    Private Shared ReadOnly ForbiddenInFileNames As String() = {"w92", "w154", "w185", "w300", "w342", "w500", "w780", "original", "preview", "_cache"}

    Private Sub New(doc As XmlDocument)
        Document = doc
    End Sub

    Public Shared Function Load(path As String) As Catalogue
        Dim doc As New XmlDocument()
        doc.Load(path)
        Dim c As New Catalogue(doc)
        For Each u As XmlElement In doc.SelectNodes("/catalogue/users/user")
            Dim credits As Integer
            Integer.TryParse(u.GetAttribute("credits"), credits)
            c.Users.Add(New CatalogueUser With {.Name = u.GetAttribute("name"), .Password = u.GetAttribute("password"), .Credits = credits})
        Next
        For Each node As XmlElement In doc.SelectNodes("/catalogue/movies/movie")
            Dim m = CatalogueMovie.FromXml(node)
            If c.Movies.Any(Function(x) x.TmdbId = m.TmdbId) Then Throw New InvalidDataException("catalogue: duplicate tmdb id " & m.TmdbId)
            For Each other In c.Movies
                If m.CpId <> "" AndAlso other.CpId = m.CpId Then Throw New InvalidDataException("catalogue: duplicate cp id " & m.CpId)
                If m.OfdbId <> "" AndAlso other.OfdbId = m.OfdbId Then Throw New InvalidDataException("catalogue: duplicate ofdb id " & m.OfdbId)
                If m.MovieMeterId <> "" AndAlso other.MovieMeterId = m.MovieMeterId Then Throw New InvalidDataException("catalogue: duplicate moviemeter id " & m.MovieMeterId)
            Next
            If m.OfdbId <> "" AndAlso Not m.Translations.ContainsKey("de") Then Throw New InvalidDataException("catalogue: movie " & m.TmdbId & " has an ofdb id but no de translation")
            If m.MovieMeterId <> "" AndAlso Not m.Translations.ContainsKey("nl") Then Throw New InvalidDataException("catalogue: movie " & m.TmdbId & " has a moviemeter id but no nl translation")
            c.Movies.Add(m)
            For Each p In m.Posters.Concat(m.Backdrops)
                For Each bad In ForbiddenInFileNames
                    If p.File.IndexOf(bad, StringComparison.OrdinalIgnoreCase) >= 0 Then
                        Throw New InvalidDataException("catalogue: picture file name '" & p.File & "' contains '" & bad & "', which the program rewrites in URLs")
                    End If
                Next
                If c.Pictures.ContainsKey(p.File) Then Throw New InvalidDataException("catalogue: picture file '" & p.File & "' used twice")
                c.Pictures.Add(p.File, p)
            Next
        Next
        Dim episodeIds As New HashSet(Of String)
        Dim paths As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each node As XmlElement In doc.SelectNodes("/catalogue/shows/show")
            Dim sh = CatalogueShow.FromXml(node)
            If c.Shows.Any(Function(x) x.Id = sh.Id) Then Throw New InvalidDataException("catalogue: duplicate show id " & sh.Id)
            For Each ep In sh.Episodes
                If Not episodeIds.Add(ep.Id) Then Throw New InvalidDataException("catalogue: duplicate episode id " & ep.Id)
                If sh.Episodes.Where(Function(x) x.Season = ep.Season AndAlso x.Number = ep.Number).Count() > 1 Then Throw New InvalidDataException("catalogue: show " & sh.Id & " has two episodes " & ep.Season & "x" & ep.Number)
            Next
            For Each p In sh.Pictures
                If Not paths.Add(p.Path) Then Throw New InvalidDataException("catalogue: picture path '" & p.Path & "' used twice")
            Next
            c.Shows.Add(sh)
        Next
        Return c
    End Function

    Public Function FindShow(id As String) As CatalogueShow
        id = If(id, "").Trim()
        Return Shows.FirstOrDefault(Function(s) s.Id = id)
    End Function

    Public Function FindByTmdbId(id As String) As CatalogueMovie
        If id Is Nothing Then Return Nothing
        id = id.Trim()
        If id.StartsWith("tt", StringComparison.OrdinalIgnoreCase) Then Return FindByImdbId(id)
        Return Movies.FirstOrDefault(Function(m) m.TmdbId = id)
    End Function

    ''' <summary>The movie with this Ciné-Passion id (also the Allociné code), or Nothing.</summary>
    Public Function FindByCpId(id As String) As CatalogueMovie
        id = If(id, "").Trim()
        Return If(id = "", Nothing, Movies.FirstOrDefault(Function(m) m.CpId = id))
    End Function

    Public Function FindByOfdbId(id As String) As CatalogueMovie
        id = If(id, "").Trim()
        Return If(id = "", Nothing, Movies.FirstOrDefault(Function(m) m.OfdbId = id))
    End Function

    Public Function FindByMovieMeterId(id As String) As CatalogueMovie
        id = If(id, "").Trim()
        Return If(id = "", Nothing, Movies.FirstOrDefault(Function(m) m.MovieMeterId = id))
    End Function

    ''' <summary>"tt0133093", "TT133093" and "133093" all name the same number.</summary>
    Public Function FindByImdbId(id As String) As CatalogueMovie
        Dim n = ImdbNumber(id)
        If n < 0 Then Return Nothing
        Return Movies.FirstOrDefault(Function(m) ImdbNumber(m.ImdbId) = n)
    End Function

    Public Shared Function ImdbNumber(id As String) As Long
        If id Is Nothing Then Return -1
        Dim s = id.Trim()
        If s.StartsWith("tt", StringComparison.OrdinalIgnoreCase) Then s = s.Substring(2)
        Dim n As Long
        If s.Length = 0 OrElse Not s.All(AddressOf Char.IsDigit) OrElse Not Long.TryParse(s, n) Then Return -1
        Return n
    End Function

End Class

''' <summary>A Ciné-Passion account; Credits is the quota User.GetInfos reports.</summary>
Public Class CatalogueUser
    Public Property Name As String
    Public Property Password As String
    Public Property Credits As Integer
End Class

''' <summary>A title, plot and tagline in one language.</summary>
Public Class CatalogueTranslation
    Public Property Language As String
    Public Property Title As String
    Public Property Overview As String
    Public Property Tagline As String
    Public Property AlternativeTitle As String

    ''' <summary>The one for a language code ("fr", "fr-fr"), else English, else the first.</summary>
    Public Shared Function Pick(translations As Dictionary(Of String, CatalogueTranslation), lang As String, ByRef exact As Boolean) As CatalogueTranslation
        Dim t As CatalogueTranslation = Nothing
        exact = translations.TryGetValue(CatalogueMovie.LanguagePart(lang), t)
        If exact OrElse translations.TryGetValue("en", t) Then Return t
        Return translations.Values.First()
    End Function

    ''' <summary>The &lt;translation lang=".."&gt; children (title, overview) of an element; English is required.</summary>
    Friend Shared Function ReadAll(e As XmlElement, owner As String) As Dictionary(Of String, CatalogueTranslation)
        Dim d As New Dictionary(Of String, CatalogueTranslation)(StringComparer.OrdinalIgnoreCase)
        For Each t As XmlElement In e.SelectNodes("translation")
            Dim tr As New CatalogueTranslation With {.Language = CatalogueMovie.Req(t, "lang").ToLowerInvariant(), .Title = CatalogueMovie.Req(t, "title"), .Overview = CatalogueMovie.Text(t, "overview")}
            d(tr.Language) = tr
        Next
        If Not d.ContainsKey("en") Then Throw New InvalidDataException("catalogue: " & owner & " has no en translation")
        Return d
    End Function
End Class

''' <summary>A genre; <c>Names</c> maps a language to its name ("en" always present).</summary>
Public Class CatalogueGenre
    Public Property Id As String
    Public Property Names As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Public Function NameIn(lang As String) As String
        Dim n As String = Nothing
        If Names.TryGetValue(lang, n) AndAlso n <> "" Then Return n
        Return Names("en")
    End Function
End Class

Public Class CataloguePerson
    Public Property Id As String
    Public Property Name As String
    Public Property Character As String
End Class

Public Class CatalogueNamed
    Public Property Id As String
    Public Property Code As String
    Public Property Name As String
    ''' <summary>The French name (countries, for Ciné-Passion); "" when the catalogue has none.</summary>
    Public Property French As String
End Class

''' <summary>A picture file. Kind is "poster" or "backdrop".</summary>
Public Class CataloguePicture
    Public Property Id As String
    Public Property File As String
    Public Property Kind As String
    Public Property Movie As CatalogueMovie
End Class

Public Class CatalogueMovie
    Public Property TmdbId As String
    Public Property ImdbId As String
    ''' <summary>Ciné-Passion id (also the Allociné code), ofdbgw id, MovieMeter id; "" = unknown there.</summary>
    Public Property CpId As String
    Public Property OfdbId As String
    Public Property MovieMeterId As String
    ''' <summary>Allociné's cast list ("A, B, C"), or Nothing when Allociné does not know the movie.</summary>
    Public Property AllocineActors As String
    Public Property OriginalTitle As String
    Public Property OriginalLanguage As String
    Public Property Released As String
    Public Property Runtime As Integer
    Public Property Rating As Double
    Public Property Votes As Integer
    Public Property Popularity As Double
    Public Property Budget As Long
    Public Property Revenue As Long
    Public Property Homepage As String
    Public Property Trailer As String
    Public Property LastModified As String
    ''' <summary>By 2-letter language code.</summary>
    Public Property Translations As New Dictionary(Of String, CatalogueTranslation)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>Translation languages in catalogue order.</summary>
    Public Property Languages As New List(Of String)
    ''' <summary>By lower-case 2-letter country code (gb, us, fr, de, nl ...).</summary>
    Public Property Certifications As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Public Property Genres As New List(Of CatalogueGenre)
    Public Property Countries As New List(Of CatalogueNamed)
    Public Property Studios As New List(Of CatalogueNamed)
    Public Property Actors As New List(Of CataloguePerson)
    Public Property Directors As New List(Of CataloguePerson)
    Public Property Posters As New List(Of CataloguePicture)
    Public Property Backdrops As New List(Of CataloguePicture)

    ''' <summary>
    ''' The translation for a language code ("fr" or "fr-fr"), else English, else the original
    ''' language, else the first one. <paramref name="exact"/> tells whether the asked one was found.
    ''' </summary>
    Public Function TranslationFor(lang As String, ByRef exact As Boolean) As CatalogueTranslation
        Dim code = LanguagePart(lang)
        Dim t As CatalogueTranslation = Nothing
        exact = Translations.TryGetValue(code, t)
        If exact Then Return t
        If Translations.TryGetValue("en", t) Then Return t
        If OriginalLanguage IsNot Nothing AndAlso Translations.TryGetValue(OriginalLanguage, t) Then Return t
        Return Translations(Languages(0))
    End Function

    ''' <summary>"fr-fr" gives "fr"; "en" gives "en".</summary>
    Public Shared Function LanguagePart(lang As String) As String
        If lang Is Nothing Then Return "en"
        Dim dash = lang.IndexOfAny(New Char() {"-"c, "_"c})
        Return If(dash >= 0, lang.Substring(0, dash), lang).Trim().ToLowerInvariant()
    End Function

    ''' <summary>"en-gb" gives "gb"; "fr" gives "".</summary>
    Public Shared Function RegionPart(lang As String) As String
        If lang Is Nothing Then Return ""
        Dim dash = lang.IndexOfAny(New Char() {"-"c, "_"c})
        Return If(dash >= 0, lang.Substring(dash + 1).Trim().ToLowerInvariant(), "")
    End Function

    ''' <summary>
    ''' Certification for a locale: the region's ("en-gb" → gb), else the country named like the
    ''' language (fr, de, nl), else the US one, else "".
    ''' </summary>
    Public Function CertificationFor(lang As String) As String
        Dim v As String = Nothing
        Dim region = RegionPart(lang)
        If region <> "" AndAlso Certifications.TryGetValue(region, v) Then Return v
        Dim code = LanguagePart(lang)
        If code <> "en" AndAlso Certifications.TryGetValue(code, v) Then Return v
        If Certifications.TryGetValue("us", v) Then Return v
        Return ""
    End Function

    ''' <summary>Every title the movie is known by: translations, alternatives and the original.</summary>
    Public Function AllTitles() As IEnumerable(Of String)
        Dim list As New List(Of String) From {OriginalTitle}
        For Each t In Translations.Values
            list.Add(t.Title)
            If Not String.IsNullOrEmpty(t.AlternativeTitle) Then list.Add(t.AlternativeTitle)
        Next
        Return list.Where(Function(s) Not String.IsNullOrEmpty(s)).Distinct(StringComparer.OrdinalIgnoreCase)
    End Function

    Friend Shared Function FromXml(e As XmlElement) As CatalogueMovie
        Dim m As New CatalogueMovie With {
            .TmdbId = Req(e, "tmdb"),
            .ImdbId = Req(e, "imdb"),
            .CpId = e.GetAttribute("cp").Trim(),
            .OfdbId = e.GetAttribute("ofdb").Trim(),
            .MovieMeterId = e.GetAttribute("moviemeter").Trim(),
            .Released = Text(e, "released"),
            .Runtime = CInt(Num(Text(e, "runtime"))),
            .Rating = Num(Text(e, "rating")),
            .Votes = CInt(Num(Text(e, "votes"))),
            .Popularity = Num(Text(e, "popularity")),
            .Budget = CLng(Num(Text(e, "budget"))),
            .Revenue = CLng(Num(Text(e, "revenue"))),
            .Homepage = Text(e, "homepage"),
            .Trailer = Text(e, "trailer"),
            .LastModified = Text(e, "last_modified")
        }
        Dim orig = TryCast(e.SelectSingleNode("original_title"), XmlElement)
        If orig Is Nothing Then Throw New InvalidDataException("catalogue: movie " & m.TmdbId & " has no <original_title>")
        m.OriginalTitle = orig.InnerText.Trim()
        m.OriginalLanguage = orig.GetAttribute("lang")
        Dim allocine = TryCast(e.SelectSingleNode("allocine"), XmlElement)
        If allocine IsNot Nothing Then m.AllocineActors = allocine.GetAttribute("actors")

        For Each t As XmlElement In e.SelectNodes("translations/translation")
            Dim tr As New CatalogueTranslation With {
                .Language = Req(t, "lang").ToLowerInvariant(),
                .Title = Text(t, "title"),
                .Overview = Text(t, "overview"),
                .Tagline = Text(t, "tagline"),
                .AlternativeTitle = Text(t, "alternative_title")
            }
            m.Translations(tr.Language) = tr
            If Not m.Languages.Contains(tr.Language) Then m.Languages.Add(tr.Language)
        Next
        If m.Translations.Count = 0 Then Throw New InvalidDataException("catalogue: movie " & m.TmdbId & " has no translation")

        For Each c As XmlElement In e.SelectNodes("certifications/certification")
            m.Certifications(Req(c, "nation")) = c.InnerText.Trim()
        Next
        For Each g As XmlElement In e.SelectNodes("genres/genre")
            Dim genre As New CatalogueGenre With {.Id = g.GetAttribute("id")}
            genre.Names("en") = Req(g, "name")
            For Each a As XmlAttribute In g.Attributes
                If a.Name <> "id" AndAlso a.Name <> "name" Then genre.Names(a.Name) = a.Value
            Next
            m.Genres.Add(genre)
        Next
        For Each c As XmlElement In e.SelectNodes("countries/country")
            m.Countries.Add(New CatalogueNamed With {.Code = Req(c, "code").ToUpperInvariant(), .Name = c.GetAttribute("name"), .French = c.GetAttribute("fr")})
        Next
        For Each s As XmlElement In e.SelectNodes("studios/studio")
            m.Studios.Add(New CatalogueNamed With {.Id = s.GetAttribute("id"), .Name = Req(s, "name")})
        Next
        For Each a As XmlElement In e.SelectNodes("cast/actor")
            m.Actors.Add(New CataloguePerson With {.Id = a.GetAttribute("id"), .Name = Req(a, "name"), .Character = a.GetAttribute("character")})
        Next
        For Each d As XmlElement In e.SelectNodes("cast/director")
            m.Directors.Add(New CataloguePerson With {.Id = d.GetAttribute("id"), .Name = Req(d, "name")})
        Next
        For Each p As XmlElement In e.SelectNodes("images/*")
            Dim pic As New CataloguePicture With {.Id = Req(p, "id"), .File = Req(p, "file"), .Movie = m}
            Select Case p.Name
                Case "poster"
                    pic.Kind = "poster"
                    m.Posters.Add(pic)
                Case "backdrop"
                    pic.Kind = "backdrop"
                    m.Backdrops.Add(pic)
                Case Else
                    Throw New InvalidDataException("catalogue: unknown picture kind <" & p.Name & ">")
            End Select
        Next
        Return m
    End Function

    Friend Shared Function Req(e As XmlElement, name As String) As String
        Dim v = e.GetAttribute(name)
        If String.IsNullOrEmpty(v) Then
            Dim child = e.SelectSingleNode(name)
            If child IsNot Nothing Then v = child.InnerText.Trim()
        End If
        If String.IsNullOrEmpty(v) Then Throw New InvalidDataException("catalogue: <" & e.Name & "> needs " & name & " (" & e.OuterXml.Substring(0, Math.Min(80, e.OuterXml.Length)) & ")")
        Return v
    End Function

    ''' <summary>Attribute, else child element text, else "".</summary>
    Friend Shared Function Text(e As XmlElement, name As String) As String
        If e.HasAttribute(name) Then Return e.GetAttribute(name)
        Dim child = e.SelectSingleNode(name)
        ' Runs of white space (indentation of long texts in the file) become one space.
        Return If(child Is Nothing, "", Regex.Replace(child.InnerText, "\s+", " ").Trim())
    End Function

    Friend Shared Function Num(s As String) As Double
        Dim d As Double
        If Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d
        Return 0
    End Function
End Class

''' <summary>
''' A TheTVDB series. Translations hold the series name (Title) and overview per language.
''' Pictures are in catalogue order; Kind is "banner", "poster" or "fanart".
''' </summary>
Public Class CatalogueShow
    Public Property Id As String
    Public Property ImdbId As String
    Public Property Network As String
    Public Property FirstAired As String
    Public Property Status As String
    Public Property Runtime As Integer
    Public Property Rating As Double
    Public Property Translations As Dictionary(Of String, CatalogueTranslation)
    Public Property Genres As New List(Of String)
    Public Property Actors As New List(Of String)
    Public Property Pictures As New List(Of CatalogueShowPicture)
    Public Property Episodes As New List(Of CatalogueEpisode)

    ''' <summary>The English name.</summary>
    Public ReadOnly Property Name As String
        Get
            Return Translations("en").Title
        End Get
    End Property

    Public Function PicturesOf(kind As String) As IEnumerable(Of CatalogueShowPicture)
        Return Pictures.Where(Function(p) p.Kind = kind)
    End Function

    ' The program sorts banners.xml paths by substring (MainModule.vb CreateTVShowXML).
    Private Shared ReadOnly KindWords As New Dictionary(Of String, String) From {{"banner", "graphical"}, {"poster", "posters"}, {"fanart", "fanart"}}

    Friend Shared Function FromXml(e As XmlElement) As CatalogueShow
        Dim sh As New CatalogueShow With {
            .Id = CatalogueMovie.Req(e, "id"),
            .ImdbId = CatalogueMovie.Req(e, "imdb"),
            .Network = CatalogueMovie.Text(e, "network"),
            .FirstAired = CatalogueMovie.Text(e, "first_aired"),
            .Status = CatalogueMovie.Text(e, "status"),
            .Runtime = CInt(CatalogueMovie.Num(CatalogueMovie.Text(e, "runtime"))),
            .Rating = CatalogueMovie.Num(CatalogueMovie.Text(e, "rating"))
        }
        Dim translations = TryCast(e.SelectSingleNode("translations"), XmlElement)
        If translations Is Nothing Then Throw New InvalidDataException("catalogue: show " & sh.Id & " has no <translations>")
        sh.Translations = CatalogueTranslation.ReadAll(translations, "show " & sh.Id)
        For Each g As XmlElement In e.SelectNodes("genres/genre")
            sh.Genres.Add(CatalogueMovie.Req(g, "name"))
        Next
        For Each a As XmlElement In e.SelectNodes("actors/actor")
            sh.Actors.Add(CatalogueMovie.Req(a, "name"))
        Next
        For Each p As XmlElement In e.SelectNodes("images/*")
            Dim pic As New CatalogueShowPicture With {.Id = CatalogueMovie.Req(p, "id"), .Kind = p.Name, .Path = CatalogueMovie.Req(p, "path")}
            If Not KindWords.ContainsKey(pic.Kind) Then Throw New InvalidDataException("catalogue: unknown show picture kind <" & p.Name & ">")
            For Each kw In KindWords
                If pic.Path.Contains(kw.Value) <> (kw.Key = pic.Kind) Then Throw New InvalidDataException("catalogue: " & pic.Kind & " path '" & pic.Path & "' must contain '" & KindWords(pic.Kind) & "' and no other of graphical, posters, fanart")
            Next
            sh.Pictures.Add(pic)
        Next
        For Each ep As XmlElement In e.SelectNodes("episodes/episode")
            Dim x As New CatalogueEpisode With {
                .Id = CatalogueMovie.Req(ep, "id"),
                .Season = CInt(CatalogueMovie.Num(CatalogueMovie.Req(ep, "season"))),
                .Number = CInt(CatalogueMovie.Num(CatalogueMovie.Req(ep, "number"))),
                .FirstAired = CatalogueMovie.Text(ep, "aired"),
                .Rating = CatalogueMovie.Num(CatalogueMovie.Text(ep, "rating")),
                .AirsAfterSeason = CatalogueMovie.Text(ep, "airsafter_season"),
                .AirsBeforeSeason = CatalogueMovie.Text(ep, "airsbefore_season"),
                .AirsBeforeEpisode = CatalogueMovie.Text(ep, "airsbefore_episode")
            }
            x.Translations = CatalogueTranslation.ReadAll(ep, "episode " & x.Id)
            For Each d As XmlElement In ep.SelectNodes("director")
                x.Directors.Add(CatalogueMovie.Req(d, "name"))
            Next
            sh.Episodes.Add(x)
        Next
        Return sh
    End Function
End Class

Public Class CatalogueShowPicture
    Public Property Id As String
    ''' <summary>"banner", "poster" or "fanart".</summary>
    Public Property Kind As String
    ''' <summary>Relative to http://www.thetvdb.com/banners/, e.g. "graphical/80001-g.jpg".</summary>
    Public Property Path As String
End Class

''' <summary>An episode; season 0 is a special, placed by the airs* fields ("" when unset).</summary>
Public Class CatalogueEpisode
    Public Property Id As String
    Public Property Season As Integer
    Public Property Number As Integer
    Public Property FirstAired As String
    Public Property Rating As Double
    Public Property Directors As New List(Of String)
    Public Property AirsAfterSeason As String
    Public Property AirsBeforeSeason As String
    Public Property AirsBeforeEpisode As String
    Public Property Translations As Dictionary(Of String, CatalogueTranslation)
End Class
