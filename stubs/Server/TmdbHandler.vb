' Stand-in web server for yaDIS's online services, written from the program's callers (see
' shared notes hosts.md, A1: ProcessForm.MovieInfo.vb GetMovie, MainModule.vb CreateMovieXML and
' ChangeForm.vb). This file answers api.themoviedb.org, API 2.1, XML only:
'   /2.1/Movie.search/{lang}/xml/{key}/{title}
'   /2.1/Movie.imdbLookup/{lang}/xml/{key}/{ttNNNNNNN}
'   /2.1/Movie.getTranslations/{lang}/xml/{key}/{tmdbId}
'   /2.1/Movie.getInfo/{lang}/xml/{key}/{tmdbId}        (lang like en-gb, en-us, fr-fr, de-de)
' The key is any value. Answers are <OpenSearchDescription> documents with <movies><movie>...;
' nothing found gives the same document with an empty <movies/>.
' The callers read "//id" as the first <id> element of the whole document, so inside a movie
' nothing with an <id> element comes before the movie's own <id>, and ids of pictures, genres,
' studios and people are attributes.

Imports System.Globalization
Imports System.Text.RegularExpressions

Public Class TmdbHandler

    Private Const OpenSearchNs As String = "http://a9.com/-/spec/opensearch/1.1/"
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    Private ReadOnly _catalogue As Catalogue

    Public Sub New(catalogue As Catalogue)
        _catalogue = catalogue
    End Sub

    Private Enum Detail
        Brief
        Full
    End Enum

    ''' <summary>Nothing (404) for anything but /2.1/{method}/{lang}/xml/{key}/{argument}.</summary>
    Public Function Handle(request As StandInRequest) As StandInResponse
        Dim s = request.Segments
        If s.Length < 5 OrElse s(0) <> "2.1" Then Return Nothing
        Dim method = s(1)
        Dim lang = s(2)
        If Not s(3).Equals("xml", StringComparison.OrdinalIgnoreCase) Then Return Nothing
        ' Everything after the key is the argument (a decoded "/" would have split it).
        Dim argument = If(s.Length > 5, String.Join("/", s.Skip(5)), "")
        Select Case method.ToLowerInvariant()
            Case "movie.search"
                Return StandInResponse.Xml(Search(lang, argument))
            Case "movie.imdblookup"
                Return StandInResponse.Xml(ImdbLookup(lang, argument))
            Case "movie.gettranslations"
                Return StandInResponse.Xml(GetTranslations(argument))
            Case "movie.getinfo"
                Return StandInResponse.Xml(GetInfo(lang, argument))
            Case Else
                Return Nothing
        End Select
    End Function

    ' ---- the four calls ----

    ''' <summary>
    ''' Movies whose title (any language, alternative or original) equals the query, contains it
    ''' as whole words, or is contained in it as whole words (a folder name with a year or
    ''' quality tags). Best matches first.
    ''' </summary>
    Public Function Search(lang As String, query As String) As XmlDocument
        Dim found As New List(Of Tuple(Of CatalogueMovie, Double))
        For Each m In _catalogue.Movies
            Dim best = m.AllTitles().Select(Function(t) MatchScore(query, t)).DefaultIfEmpty(0).Max()
            If best > 0 Then found.Add(Tuple.Create(m, best))
        Next
        Dim ordered = found.OrderByDescending(Function(x) x.Item2).ThenByDescending(Function(x) x.Item1.Popularity).ToList()
        Dim doc = NewResult(query, ordered.Count)
        Dim movies = doc.DocumentElement("movies")
        For Each x In ordered
            WriteMovie(movies, x.Item1, lang, Detail.Brief, x.Item2)
        Next
        Return doc
    End Function

    Public Function ImdbLookup(lang As String, imdbId As String) As XmlDocument
        Dim m = _catalogue.FindByImdbId(imdbId)
        Dim doc = NewResult(imdbId, If(m Is Nothing, 0, 1))
        If m IsNot Nothing Then WriteMovie(doc.DocumentElement("movies"), m, lang, Detail.Brief, Nothing)
        Return doc
    End Function

    ''' <summary>The languages the catalogue has for the movie, as elements with @iso_639_1.</summary>
    Public Function GetTranslations(id As String) As XmlDocument
        Dim m = _catalogue.FindByTmdbId(id)
        Dim doc = NewResult(id, If(m Is Nothing, 0, 1))
        If m Is Nothing Then Return doc
        Dim movie = Add(doc.DocumentElement("movies"), "movie")
        Add(movie, "id", m.TmdbId)
        Add(movie, "imdb_id", m.ImdbId)
        Add(movie, "name", m.OriginalTitle)
        Dim translations = Add(movie, "translations")
        For Each code In m.Languages
            Dim l = Add(translations, "language")
            l.SetAttribute("iso_639_1", code)
            l.SetAttribute("english_name", EnglishLanguageName(code))
            l.SetAttribute("native_name", NativeLanguageName(code))
        Next
        Return doc
    End Function

    Public Function GetInfo(lang As String, id As String) As XmlDocument
        Dim m = _catalogue.FindByTmdbId(id)
        Dim doc = NewResult(id, If(m Is Nothing, 0, 1))
        If m IsNot Nothing Then WriteMovie(doc.DocumentElement("movies"), m, lang, Detail.Full, Nothing)
        Return doc
    End Function

    ' ---- documents ----

    Private Shared Function NewResult(searchTerms As String, total As Integer) As XmlDocument
        Dim doc = NewDocument("OpenSearchDescription")
        Dim root = doc.DocumentElement
        root.SetAttribute("xmlns:opensearch", OpenSearchNs)
        Dim q = doc.CreateElement("opensearch", "Query", OpenSearchNs)
        q.SetAttribute("searchTerms", searchTerms)
        root.AppendChild(q)
        Dim t = doc.CreateElement("opensearch", "totalResults", OpenSearchNs)
        t.InnerText = total.ToString(Inv)
        root.AppendChild(t)
        root.AppendChild(doc.CreateElement("movies"))
        Return doc
    End Function

    ''' <summary>
    ''' One &lt;movie&gt;, with the elements in the order of the TMDb 2.1 answers. Brief is what
    ''' search and imdbLookup give (no tagline, runtime, genres, studios, countries or cast), Full
    ''' is getInfo. <paramref name="score"/> is written only for search results.
    ''' </summary>
    Private Shared Sub WriteMovie(movies As XmlElement, m As CatalogueMovie, lang As String, detail As Detail, score As Double?)
        Dim exact As Boolean
        Dim tr = m.TranslationFor(lang, exact)
        Dim en As CatalogueTranslation = Nothing
        m.Translations.TryGetValue("en", en)
        Dim code = tr.Language
        Dim movie = Add(movies, "movie")
        If score.HasValue Then Add(movie, "score", score.Value.ToString("0.0###", Inv))
        Add(movie, "popularity", m.Popularity.ToString("0.0#####", Inv))
        Add(movie, "translated", If(exact, "true", "false"))
        Add(movie, "adult", "false")
        Add(movie, "language", code)
        Add(movie, "original_name", m.OriginalTitle)
        Add(movie, "name", tr.Title)
        Add(movie, "alternative_name", If(tr.AlternativeTitle, ""))
        Add(movie, "type", "movie")
        Add(movie, "id", m.TmdbId)
        Add(movie, "imdb_id", m.ImdbId)
        Add(movie, "url", "http://www.themoviedb.org/movie/" & m.TmdbId)
        Add(movie, "overview", If(String.IsNullOrEmpty(tr.Overview) AndAlso en IsNot Nothing, en.Overview, tr.Overview))
        Add(movie, "votes", m.Votes.ToString(Inv))
        Add(movie, "rating", m.Rating.ToString("0.0", Inv))
        If detail = Detail.Full Then
            Add(movie, "tagline", If(String.IsNullOrEmpty(tr.Tagline) AndAlso en IsNot Nothing, en.Tagline, tr.Tagline))
        End If
        Add(movie, "certification", m.CertificationFor(lang))
        Add(movie, "released", m.Released)
        If detail = Detail.Full Then
            Add(movie, "runtime", m.Runtime.ToString(Inv))
            Add(movie, "budget", m.Budget.ToString(Inv))
            Add(movie, "revenue", m.Revenue.ToString(Inv))
            Add(movie, "homepage", m.Homepage)
            Add(movie, "trailer", m.Trailer)
            Dim categories = Add(movie, "categories")
            For Each g In m.Genres
                Dim c = Add(categories, "category")
                c.SetAttribute("type", "genre")
                c.SetAttribute("url", "http://themoviedb.org/genre/" & Slug(g.NameIn("en")))
                c.SetAttribute("name", g.NameIn(code))
                c.SetAttribute("id", g.Id)
            Next
            Dim studios = Add(movie, "studios")
            For Each st In m.Studios
                Dim e = Add(studios, "studio")
                e.SetAttribute("url", "http://www.themoviedb.org/company/" & Slug(st.Name))
                e.SetAttribute("name", st.Name)
                e.SetAttribute("id", st.Id)
            Next
            Dim countries = Add(movie, "countries")
            For Each c In m.Countries
                Dim e = Add(countries, "country")
                e.SetAttribute("code", c.Code)
                e.SetAttribute("name", c.Name)
                e.SetAttribute("url", "http://www.themoviedb.org/country/" & c.Code.ToLowerInvariant())
            Next
        End If
        WriteImages(Add(movie, "images"), m)
        If detail = Detail.Full Then
            Dim cast = Add(movie, "cast")
            Dim order = 0
            For Each a In m.Actors
                Dim p = Add(cast, "person")
                p.SetAttribute("name", a.Name)
                p.SetAttribute("character", If(a.Character, ""))
                p.SetAttribute("job", "Actor")
                p.SetAttribute("id", a.Id)
                p.SetAttribute("thumb", "")
                p.SetAttribute("department", "Actors")
                p.SetAttribute("url", "http://www.themoviedb.org/person/" & a.Id)
                p.SetAttribute("order", order.ToString(Inv))
                p.SetAttribute("cast_id", (order + 1).ToString(Inv))
                order += 1
            Next
            For Each d In m.Directors
                Dim p = Add(cast, "person")
                p.SetAttribute("name", d.Name)
                p.SetAttribute("character", "")
                p.SetAttribute("job", "Director")
                p.SetAttribute("id", d.Id)
                p.SetAttribute("thumb", "")
                p.SetAttribute("department", "Directing")
                p.SetAttribute("url", "http://www.themoviedb.org/person/" & d.Id)
                p.SetAttribute("order", "0")
                p.SetAttribute("cast_id", "0")
            Next
        End If
        Add(movie, "version", "1")
        Add(movie, "last_modified_at", If(String.IsNullOrEmpty(m.LastModified), "2011-01-01 00:00:00", m.LastModified))
    End Sub

    ''' <summary>
    ''' Posters in sizes original, mid (w500), cover (w185) and thumb (w185); backdrops in
    ''' original, poster (w780) and thumb (w300). The program keeps poster cover and backdrop
    ''' thumb as its list pictures and rewrites w185/w300 to "original" for the full-size one.
    ''' </summary>
    Private Shared Sub WriteImages(images As XmlElement, m As CatalogueMovie)
        For Each p In m.Posters
            WriteImage(images, p, "original", "original")
            WriteImage(images, p, "mid", "w500")
            WriteImage(images, p, "cover", "w185")
            WriteImage(images, p, "thumb", "w185")
        Next
        For Each b In m.Backdrops
            WriteImage(images, b, "original", "original")
            WriteImage(images, b, "poster", "w780")
            WriteImage(images, b, "thumb", "w300")
        Next
    End Sub

    Private Shared Sub WriteImage(images As XmlElement, p As CataloguePicture, sizeName As String, sizeWord As String)
        Dim dims = ImageHandler.Dimensions(p.Kind, sizeWord)
        Dim e = Add(images, "image")
        e.SetAttribute("type", p.Kind)
        e.SetAttribute("url", ImageHandler.Url(sizeWord, p.File))
        e.SetAttribute("size", sizeName)
        e.SetAttribute("width", dims.Width.ToString(Inv))
        e.SetAttribute("height", dims.Height.ToString(Inv))
        e.SetAttribute("id", p.Id)
    End Sub

    ' ---- title matching ----

    Private Shared ReadOnly Articles As New HashSet(Of String) From {"the", "a", "an", "le", "la", "les", "l", "der", "die", "das", "de", "het", "een", "el", "il", "lo"}

    ''' <summary>
    ''' 1 for the same title, 0.8 when the whole title is inside the query (extra words such as a
    ''' year), up to 0.6 when the query is inside the title, else 0. Case, accents, punctuation
    ''' and a leading article (also written "Title, The") do not count.
    ''' </summary>
    Public Shared Function MatchScore(query As String, title As String) As Double
        Dim q = Normalize(query)
        Dim t = Normalize(title)
        If q = "" OrElse t = "" Then Return 0
        If q = t Then Return 1.0
        If (" " & q & " ").Contains(" " & t & " ") Then Return 0.8
        If (" " & t & " ").Contains(" " & q & " ") Then Return 0.2 + 0.4 * q.Length / t.Length
        Return 0
    End Function

    Public Shared Function Normalize(s As String) As String
        If s Is Nothing Then Return ""
        s = s.Trim().ToLowerInvariant()
        ' "Glass Orchard, The" → "The Glass Orchard".
        Dim m = Regex.Match(s, "^(.+),\s*(the|a|an|le|la|les|l'|der|die|das|de|het|een)$")
        If m.Success Then s = m.Groups(2).Value & " " & m.Groups(1).Value
        ' Accents off.
        Dim d = s.Normalize(NormalizationForm.FormD)
        Dim sb As New StringBuilder()
        For Each ch In d
            Dim cat = CharUnicodeInfo.GetUnicodeCategory(ch)
            If cat = UnicodeCategory.NonSpacingMark Then Continue For
            sb.Append(If(Char.IsLetterOrDigit(ch), ch, " "c))
        Next
        Dim words = sb.ToString().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries).ToList()
        If words.Count > 1 AndAlso Articles.Contains(words(0)) Then words.RemoveAt(0)
        Return String.Join(" ", words)
    End Function

    ' ---- small tables ----

    Private Shared Function Slug(s As String) As String
        Return Regex.Replace(Normalize(s), " ", "-")
    End Function

    Private Shared Function EnglishLanguageName(code As String) As String
        Select Case code
            Case "en" : Return "English"
            Case "fr" : Return "French"
            Case "de" : Return "German"
            Case "nl" : Return "Dutch"
            Case "es" : Return "Spanish"
            Case "it" : Return "Italian"
            Case "pt" : Return "Portuguese"
            Case "sv" : Return "Swedish"
            Case "da" : Return "Danish"
            Case Else : Return code
        End Select
    End Function

    Private Shared Function NativeLanguageName(code As String) As String
        Select Case code
            Case "en" : Return "English"
            Case "fr" : Return "Français"
            Case "de" : Return "Deutsch"
            Case "nl" : Return "Nederlands"
            Case "es" : Return "Español"
            Case "it" : Return "Italiano"
            Case "pt" : Return "Português"
            Case "sv" : Return "svenska"
            Case "da" : Return "Dansk"
            Case Else : Return code
        End Select
    End Function

End Class
