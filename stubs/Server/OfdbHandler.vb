' Stand-in web server for yaDIS's online services, written from the program's callers (see
' shared notes hosts.md, A3: ProcessForm.MovieInfo.vb GetOFDB). This file answers ofdbgw.org, XML:
'   /imdb2ofdb/{imdb}   (tt0133093, or the digits)  → <resultat><ofdbid>
'   /movie/{ofdbid}                                   → <resultat><titel>, <beschreibung> ...
' Texts are the catalogue's German ones. Every answer is an <ofdbgw> document with a <status>
' (rcode 0 "Ok"); an unknown IMDb or ofdb id gives rcode 4 "Keine Resultate" and no <resultat>.

Imports System.Globalization

Public Class OfdbHandler

    Public Const HostName As String = "ofdbgw.org"
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    Private ReadOnly _catalogue As Catalogue

    Public Sub New(catalogue As Catalogue)
        _catalogue = catalogue
    End Sub

    Public Function Handle(request As StandInRequest) As StandInResponse
        Dim s = request.Segments
        If s.Length <> 2 Then Return Nothing
        Select Case s(0)
            Case "imdb2ofdb"
                Dim m = _catalogue.FindByImdbId(s(1))
                If m IsNot Nothing AndAlso m.OfdbId = "" Then m = Nothing
                Dim doc = NewAnswer(s(0), m IsNot Nothing)
                If m IsNot Nothing Then Add(Add(doc.DocumentElement, "resultat"), "ofdbid", m.OfdbId)
                Return StandInResponse.Xml(doc)
            Case "movie"
                Dim m = _catalogue.FindByOfdbId(s(1))
                Dim doc = NewAnswer(s(0), m IsNot Nothing)
                If m IsNot Nothing Then WriteMovie(Add(doc.DocumentElement, "resultat"), m)
                Return StandInResponse.Xml(doc)
            Case Else
                Return Nothing
        End Select
    End Function

    Private Shared Sub WriteMovie(r As XmlElement, m As CatalogueMovie)
        Dim de = m.Translations("de")
        Add(r, "titel", de.Title)
        If m.Released IsNot Nothing AndAlso m.Released.Length >= 4 Then Add(r, "jahr", m.Released.Substring(0, 4))
        If m.Posters.Count > 0 Then Add(r, "bild", ImageHandler.Url("w342", m.Posters(0).File))
        Dim rating = Add(r, "bewertung")
        Add(rating, "note", m.Rating.ToString("0.00", Inv))
        Add(rating, "stimmen", m.Votes.ToString(Inv))
        Dim genre = Add(r, "genre")
        For Each g In m.Genres
            Add(genre, "titel", g.NameIn("de"))
        Next
        Dim regie = Add(r, "regie")
        For Each d In m.Directors
            Add(Add(regie, "person"), "name", d.Name)
        Next
        Dim cast = Add(r, "besetzung")
        For Each a In m.Actors
            Dim p = Add(cast, "person")
            Add(p, "name", a.Name)
            Add(p, "rolle", If(a.Character, ""))
        Next
        Add(r, "kurzbeschreibung", If(de.Tagline, ""))
        Add(r, "beschreibung", de.Overview)
        Add(r, "imdb", m.ImdbId)
    End Sub

    Private Shared Function NewAnswer(mode As String, found As Boolean) As XmlDocument
        Dim doc = NewDocument("ofdbgw")
        Dim root = doc.DocumentElement
        Dim status = Add(root, "status")
        Add(status, "rcode", If(found, "0", "4"))
        Add(status, "rcodedesc", If(found, "Ok", "Keine Resultate"))
        Add(status, "modus", mode)
        Return doc
    End Function

End Class
