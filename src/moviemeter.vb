Imports CookComputing.XmlRpc

Public Class Moviemeter
    Dim MovieMeterProxy As MovieMeterApi
    Dim ClientProtocol As XmlRpcClientProtocol
    Public SessionID As String
    Public ApiKey As String = "YOUR_MOVIEMETER_API_KEY"

    Public Sub GetStarted(Optional ByVal Retry As Boolean = True)
        '//Setting up MovieMeter for use
        Dim SessionKey As String = Nothing
        Dim SessionInfo As XmlRpcStruct = New XmlRpcStruct
        '//First we create a proxy and cast as a client protocol
        MovieMeterProxy = XmlRpcProxyGen.Create(GetType(MovieMeterApi))
        ' The generated proxy also implements XmlRpcClientProtocol, so this cast exposes its Url.
        ClientProtocol = MovieMeterProxy
        '//Next, we configure the proxy to point toward an URL
        ClientProtocol.Url = "http://www.moviemeter.nl/ws"
        '//Next, let's get a session_key if nessecary:
        If SessionID Is Nothing Then
            ' A Nothing or blank ApiKey means no session is requested and SessionID stays Nothing.
            If (Not ApiKey Is Nothing AndAlso ApiKey.Trim().Length <> 0) Then
                Try
                    SessionInfo = MovieMeterProxy.GetSessionInfo(ApiKey)
                Catch ex As Exception
                    'retry, once
                    If Retry Then GetStarted(False)
                End Try

                If Not SessionInfo Is Nothing Then
                    SessionKey = CStr(SessionInfo.Item("session_key"))
                End If
            End If
            If Not SessionKey Is Nothing Then
                SessionID = SessionKey
            End If
        Else
            If SessionID.Trim().Length = 0 Then
                If (Not ApiKey Is Nothing AndAlso ApiKey.Trim().Length <> 0) Then
                    SessionInfo = MovieMeterProxy.GetSessionInfo(ApiKey)
                    If Not SessionInfo Is Nothing Then
                        SessionKey = CStr(SessionInfo.Item("session_key"))
                    End If
                End If
                ' A blank SessionID is replaced even when no key came back, so it can become
                ' Nothing here.
                SessionID = SessionKey
            End If
        End If

    End Sub

    Public Function GetFilmID(ByVal IMDB As String) As String
        Dim FilmIDString As String = Nothing
        'ensure sessionid is not nothing
        If SessionID IsNot Nothing Then
            If SessionID.Trim.Length = 0 Then
                GetStarted()
            End If
        Else
            GetStarted()
        End If

        'get the FilmID by the IMDB code
        If SessionID IsNot Nothing Then
            Try
                FilmIDString = MovieMeterProxy.GetFilmIDByIMDB(SessionID, IMDB)
            Catch ex As Exception

            End Try
        End If

        ' Returns Nothing when no session exists or the call throws.
        Return FilmIDString
    End Function

    Public Function GetFilmDetailedData(ByVal FilmID As Integer)
        Dim DetailedFilmData As XmlRpcStruct = Nothing
        'ensure sessionid is not nothing
        If SessionID IsNot Nothing Then
            If SessionID.Trim.Length = 0 Then
                GetStarted()
            End If
        Else
            GetStarted()
        End If
        'continue if SessionID is not Nothing and either not EMPTY or FILMID is 0
        If Not SessionID Is Nothing AndAlso ((Not SessionID.Trim.Length = 0) Or FilmID = 0) Then
            Try
                DetailedFilmData = MovieMeterProxy.GetFilmDetails(SessionID, FilmID)
            Catch ex As Exception

            End Try
        End If

        ' Returns Nothing when no session exists or the call throws.
        Return DetailedFilmData
    End Function
End Class
