' Stand-in web server for yaDIS's online services, written from the program's callers (see
' shared notes hosts.md, A2 and E: ProcessForm.MovieInfo.vb GetMovie_CP, MainModule.vb CreateMovieXML_CP
' and EncodeCredentials, ChangeForm.vb, SetupForm.Credits.vb bgwGetCredits). This file answers
' passion-xbmc.org, Ciné-Passion scraper API 1, XML only:
'   /scraper/API/1/Movie.Search/{u64}/{sha}/Title/{L}/XML/{key}/{title}
'   /scraper/API/1/Movie.Search/{u64}/{sha}/IMDB/{L}/XML/{key}/{imdb number, no "tt"}
'   /scraper/API/1/Movie.GetInfo/{u64}/{sha}/ID/{L}/XML/{key}/{cpId}
'   /scraper/API/1/User.GetInfos/{u64}/{sha}/{L}/XML/{key}
' {L} is fr or en (texts in that language, else English). The key is any value. {u64} may hold
' "/", "+" and "=" or be empty, so the path is cut at the 40-hex {sha} segment.
' Credentials: {u64} = Base64(UTF-8(lower(user))), {sha} = hex SHA-1(UTF-8(lower(user) & password))
' of a catalogue user. A wrong or unknown pair answers HTTP 401 with an <error> body, so every
' caller's Load throws: error 109 or no movie in processing, an empty list or message 142 in the
' change dialog, CPError=True in bgwGetCredits. An unknown cpId in GetInfo answers 404 (error 109,
' rather than a document without <title> that would kill the processing worker).
' The callers read "//id", "//title", "//plot", "//url" ... as the first such element of the whole
' document, so each document holds one movie's elements before anything else of that name, and
' every <person> is an actor (directors are <director> text).

Imports System.Globalization
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions

Public Class CinePassionHandler

    Public Const HostName As String = "passion-xbmc.org"
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private Shared ReadOnly Sha1Segment As New Regex("^[0-9a-fA-F]{40}$")

    Private ReadOnly _catalogue As Catalogue

    Public Sub New(catalogue As Catalogue)
        _catalogue = catalogue
    End Sub

    ''' <summary>Nothing (404) for anything but the four calls above.</summary>
    Public Function Handle(request As StandInRequest) As StandInResponse
        Dim s = request.Segments
        If s.Length < 8 OrElse s(0) <> "scraper" OrElse s(1) <> "API" OrElse s(2) <> "1" Then Return Nothing
        Dim method = s(3)
        ' Segments after {sha} up to and including "XML": Search/GetInfo {Type}/{L}/XML, GetInfos {L}/XML.
        Dim xmlOffset = If(method = "User.GetInfos", 2, 3)
        Dim shaAt = -1
        For i = 4 To s.Length - 1 - xmlOffset
            If Sha1Segment.IsMatch(s(i)) AndAlso s(i + xmlOffset) = "XML" Then shaAt = i : Exit For
        Next
        If shaAt < 0 Then Return Nothing
        Dim u64 = String.Join("/", s, 4, shaAt - 4)
        Dim sha = s(shaAt)
        Dim rest = s.Skip(shaAt + 1).ToArray()
        ' After {key}: the argument (a "/" inside a title would have split it).
        Dim argument = String.Join("/", rest.Skip(xmlOffset + 1))

        Select Case method
            Case "Movie.Search", "Movie.GetInfo"
                If rest.Length < 5 Then Return Nothing
            Case "User.GetInfos"
                If rest.Length <> 3 Then Return Nothing
            Case Else
                Return Nothing
        End Select

        Dim user = FindUser(u64, sha)
        If user Is Nothing Then Return ErrorAnswer(401, "Authentication failed: unknown user or wrong password")

        Select Case method
            Case "User.GetInfos"
                Return StandInResponse.Xml(UserInfos(user))
            Case "Movie.Search"
                Dim lang = TextLanguage(rest(1))
                Select Case rest(0)
                    Case "Title"
                        Return StandInResponse.Xml(SearchByTitle(lang, argument))
                    Case "IMDB"
                        Return StandInResponse.Xml(SearchResult(lang, {_catalogue.FindByImdbId(argument)}))
                    Case Else
                        Return Nothing
                End Select
            Case Else ' Movie.GetInfo
                If rest(0) <> "ID" Then Return Nothing
                Dim m = _catalogue.FindByCpId(argument)
                If m Is Nothing Then Return ErrorAnswer(404, "No movie with id " & argument)
                Return StandInResponse.Xml(GetInfo(TextLanguage(rest(1)), m))
        End Select
    End Function

    ' ---- credentials ----

    ''' <summary>The catalogue user whose encoded name and password hash these are, or Nothing.</summary>
    Public Function FindUser(u64 As String, sha As String) As CatalogueUser
        For Each u In _catalogue.Users
            Dim name = u.Name.ToLower()
            If u64 = Convert.ToBase64String(Encoding.UTF8.GetBytes(name)) AndAlso
               String.Equals(sha, Sha1Hex(name & u.Password), StringComparison.OrdinalIgnoreCase) Then Return u
        Next
        Return Nothing
    End Function

    Public Shared Function Sha1Hex(text As String) As String
        Using sha1 As SHA1 = SHA1.Create()
            Return String.Concat(sha1.ComputeHash(Encoding.UTF8.GetBytes(text)).Select(Function(b) b.ToString("x2")))
        End Using
    End Function

    ' ---- the calls ----

    Private Shared Function UserInfos(user As CatalogueUser) As XmlDocument
        Dim doc = NewDocument("user")
        Add(doc.DocumentElement, "username", user.Name)
        Add(doc.DocumentElement, "quota", user.Credits.ToString(Inv))
        Return doc
    End Function

    ''' <summary>Movies with a matching title in any language, best first (same rule as TMDb).</summary>
    Private Function SearchByTitle(lang As String, query As String) As XmlDocument
        Dim found = _catalogue.Movies.Where(Function(m) m.CpId <> "").
            Select(Function(m) Tuple.Create(m, m.AllTitles().Select(Function(t) TmdbHandler.MatchScore(query, t)).DefaultIfEmpty(0).Max())).
            Where(Function(x) x.Item2 > 0).
            OrderByDescending(Function(x) x.Item2).ThenByDescending(Function(x) x.Item1.Popularity)
        Return SearchResult(lang, found.Select(Function(x) x.Item1))
    End Function

    ''' <summary>&lt;results&gt; with one brief &lt;movie&gt; per movie (Nothing and movies without cp id skipped).</summary>
    Private Shared Function SearchResult(lang As String, movies As IEnumerable(Of CatalogueMovie)) As XmlDocument
        Dim list = movies.Where(Function(m) m IsNot Nothing AndAlso m.CpId <> "").ToList()
        Dim doc = NewDocument("results")
        doc.DocumentElement.SetAttribute("count", list.Count.ToString(Inv))
        For Each m In list
            Dim tr = Texts(m, lang)
            Dim movie = Add(doc.DocumentElement, "movie")
            Add(movie, "id", m.CpId)
            ' Digits only: the change dialog reads it through Val() and formats "tt0000000".
            Add(movie, "imdb", Catalogue.ImdbNumber(m.ImdbId).ToString("0000000", Inv))
            Add(movie, "title", tr.Title)
            Add(movie, "originaltitle", m.OriginalTitle)
            Add(movie, "year", Year(m))
            Add(movie, "plot", tr.Overview)
            Dim images = Add(movie, "images")
            For Each p In m.Posters
                AddImage(images, p, "Poster", "preview", "w185")
            Next
        Next
        Return doc
    End Function

    ''' <summary>The full &lt;movie&gt; that CreateMovieXML_CP converts.</summary>
    Private Shared Function GetInfo(lang As String, m As CatalogueMovie) As XmlDocument
        Dim tr = Texts(m, lang)
        Dim doc = NewDocument("movie")
        Dim movie = doc.DocumentElement
        Add(movie, "id", m.CpId)
        Add(movie, "id_imdb", m.ImdbId)
        Add(movie, "last_change", If(String.IsNullOrEmpty(m.LastModified), "2011-01-01 00:00:00", m.LastModified))
        Add(movie, "url", "http://passion-xbmc.org/scraper/index.php?id=" & m.CpId)
        Add(movie, "title", tr.Title)
        Add(movie, "originaltitle", m.OriginalTitle)
        Add(movie, "year", Year(m))
        Add(movie, "runtime", m.Runtime.ToString(Inv))
        Add(movie, "plot", tr.Overview)
        Add(movie, "tagline", If(tr.Tagline, ""))
        Add(movie, "trailer", If(m.Trailer, ""))
        ' Allociné's 0-5 rating first, so only [@type='imdb'] finds the 0-10 one.
        Dim ratings = Add(movie, "ratings")
        Add(ratings, "rating", (m.Rating / 2).ToString("0.0", Inv)).SetAttribute("type", "allocine")
        Dim imdb = Add(ratings, "rating", m.Rating.ToString("0.0", Inv))
        imdb.SetAttribute("type", "imdb")
        imdb.SetAttribute("votes", m.Votes.ToString(Inv))
        Dim certifications = Add(movie, "certifications")
        For Each c In m.Certifications
            Add(certifications, "certification", c.Value).SetAttribute("nation", NationName(c.Key))
        Next
        Dim genres = Add(movie, "genres")
        For Each g In m.Genres
            Add(genres, "genre", g.NameIn(lang))
        Next
        Dim countries = Add(movie, "countries")
        For Each c In m.Countries
            Add(countries, "country", If(String.IsNullOrEmpty(c.French), c.Name, c.French))
        Next
        Dim studios = Add(movie, "studios")
        For Each st In m.Studios
            Add(studios, "studio", st.Name)
        Next
        Dim directors = Add(movie, "directors")
        For Each d In m.Directors
            Add(directors, "director", d.Name)
        Next
        Dim casting = Add(movie, "casting")
        For Each a In m.Actors
            Dim p = Add(casting, "person")
            p.SetAttribute("name", a.Name)
            p.SetAttribute("character", If(a.Character, ""))
            p.SetAttribute("idthumb", a.Id)
        Next
        Dim images = Add(movie, "images")
        For Each p In m.Posters
            AddImage(images, p, "Poster", "preview", "w185")
            AddImage(images, p, "Poster", "original", "original")
        Next
        For Each b In m.Backdrops
            AddImage(images, b, "Fanart", "preview", "w300")
            AddImage(images, b, "Fanart", "original", "original")
        Next
        Return doc
    End Function

    ' ---- helpers ----

    ''' <summary>"fr" gives French texts; anything else English.</summary>
    Private Shared Function TextLanguage(l As String) As String
        Return If(String.Equals(l, "fr", StringComparison.OrdinalIgnoreCase), "fr", "en")
    End Function

    Private Shared Function Texts(m As CatalogueMovie, lang As String) As CatalogueTranslation
        Dim exact As Boolean
        Return m.TranslationFor(lang, exact)
    End Function

    Private Shared Function Year(m As CatalogueMovie) As String
        Return If(m.Released IsNot Nothing AndAlso m.Released.Length >= 4, m.Released.Substring(0, 4), "")
    End Function

    ''' <summary>Catalogue nation code → the name the program's GetCertification asks for.</summary>
    Private Shared Function NationName(code As String) As String
        Select Case code.ToLowerInvariant()
            Case "gb", "uk" : Return "UK"
            Case "us" : Return "USA"
            Case "fr" : Return "France"
            Case "de" : Return "Germany"
            Case "nl" : Return "Netherlands"
            Case "es" : Return "Spain"
            Case Else : Return code.ToUpperInvariant()
        End Select
    End Function

    ''' <summary>
    ''' A picture on the picture host. The program turns preview URLs into full-size ones by
    ''' replacing "w185" (posters) or "w300" (fanart) and "preview" with "original".
    ''' </summary>
    Private Shared Sub AddImage(images As XmlElement, p As CataloguePicture, type As String, size As String, sizeWord As String)
        Dim dims = ImageHandler.Dimensions(p.Kind, sizeWord)
        Dim e = Add(images, "image")
        e.SetAttribute("type", type)
        e.SetAttribute("size", size)
        e.SetAttribute("url", ImageHandler.Url(sizeWord, p.File))
        e.SetAttribute("id", p.Id)
        e.SetAttribute("width", dims.Width.ToString(Inv))
        e.SetAttribute("height", dims.Height.ToString(Inv))
    End Sub

    Private Shared Function ErrorAnswer(status As Integer, message As String) As StandInResponse
        Dim doc = NewDocument("error")
        doc.DocumentElement.InnerText = message
        Dim r = StandInResponse.Xml(doc)
        r.StatusCode = status
        Return r
    End Function

End Class
