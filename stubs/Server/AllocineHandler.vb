' Stand-in web server for yaDIS's online services, written from the program's callers (see
' shared notes hosts.md, A5: ProcessForm.MovieInfo.vb GetAllocine). This file answers api.allocine.fr,
' REST v3, XML only:
'   /rest/v3/movie?partner={any}&profile=small&format=xml&code={code}
' The program passes the Ciné-Passion id as the code, so the code is looked up as a cp id; the
' movie must also have an <allocine actors=".."/> entry in the catalogue. The answer is a
' <movie xmlns="http://www.allocine.net/v6/ns/" code=".."> document (the program deletes exactly
' that xmlns text and re-parses, so every element is in that one default namespace and nothing
' else declares one) with <poster href=".."/> (the first poster at w500 on the picture host) and
' <castingShort><actors>A, B, C</actors></castingShort> (the catalogue's list). An unknown code
' answers an <error> document without those (the program then keeps its Ciné-Passion data).

Imports System.Globalization

Public Class AllocineHandler

    Public Const HostName As String = "api.allocine.fr"
    Public Const Ns As String = "http://www.allocine.net/v6/ns/"
    ''' <summary>Size word of the poster Allociné gives (differs from Ciné-Passion's "original").</summary>
    Public Const PosterSize As String = "w500"
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    Private ReadOnly _catalogue As Catalogue

    Public Sub New(catalogue As Catalogue)
        _catalogue = catalogue
    End Sub

    Public Function Handle(request As StandInRequest) As StandInResponse
        If request.RawPath.TrimEnd("/"c) <> "/rest/v3/movie" Then Return Nothing
        Dim code = If(request.Query("code"), "").Trim()
        Dim m = _catalogue.FindByCpId(code)
        Dim doc As New XmlDocument()
        doc.AppendChild(doc.CreateXmlDeclaration("1.0", "utf-8", Nothing))
        If m Is Nothing OrElse m.AllocineActors Is Nothing Then
            Dim e = doc.CreateElement("error", Ns)
            e.SetAttribute("xmlns", Ns)
            e.SetAttribute("code", "0")
            e.InnerText = "No result for code " & code
            doc.AppendChild(e)
            Return StandInResponse.Xml(doc)
        End If

        Dim exact As Boolean
        Dim tr = m.TranslationFor("fr", exact)
        Dim movie = doc.CreateElement("movie", Ns)
        movie.SetAttribute("xmlns", Ns) ' written first, as Allociné does
        movie.SetAttribute("code", m.CpId)
        doc.AppendChild(movie)
        Add(movie, "originalTitle", m.OriginalTitle, Ns)
        Add(movie, "title", tr.Title, Ns)
        If m.Released IsNot Nothing AndAlso m.Released.Length >= 4 Then Add(movie, "productionYear", m.Released.Substring(0, 4), Ns)
        Add(Add(movie, "release", Nothing, Ns), "releaseDate", m.Released, Ns)
        Add(movie, "runtime", (m.Runtime * 60).ToString(Inv), Ns)
        Dim casting = Add(movie, "castingShort", Nothing, Ns)
        Add(casting, "directors", String.Join(", ", m.Directors.Select(Function(d) d.Name)), Ns)
        Add(casting, "actors", m.AllocineActors, Ns)
        If m.Posters.Count > 0 Then
            Dim p = m.Posters(0)
            Dim poster = Add(movie, "poster", Nothing, Ns)
            poster.SetAttribute("path", "/" & p.File & ".jpg")
            poster.SetAttribute("href", ImageHandler.Url(PosterSize, p.File))
        End If
        Return StandInResponse.Xml(doc)
    End Function

End Class
