' Stand-in web server for yaDIS's online services, written from the program's callers (see
' shared notes hosts.md, B: MainForm.WorkersAndMediaList.vb bgwDuneIP, MainForm.Toolbar.vb remote buttons, SetupForm.LoadSave.vb
' bgwTest). This file is the Dune HD player's HTTP control. The DuneIP setting names this server
' (127.0.0.1:port or localhost:port), so requests come in origin form:
'   /cgi-bin/do?cmd=nothing                                  → reports the state
'   /cgi-bin/do?cmd=start_file_playback|start_dvd_playback|start_bluray_playback
'               &media_url={url}[&action_on_finish=..]       → file_playback / dvd_playback / bluray_playback
'   /cgi-bin/do?cmd=black_screen | main_screen               → black_screen / navigator
'   /cgi-bin/do?cmd=ir_code&ir_code={hex}                    → power (BC43BF00) toggles standby and
'               navigator; the playback keys (pause E11EBF00, prev B649BF00, next E21DBF00, slow
'               E51ABF00, rew E31CBF00, ff E41BBF00, B748BF00) keep the state, pause toggles speed 0/256
' In standby the player takes only "nothing" and the power key, and refuses every other command.
' Every answer is status 200 and a <command_result> of <param name=".." value=".."/>: command_status
' (ok|failed), player_state, while playing playback_url and playback_speed, and for a refused
' command error_kind and error_description. One player per server, starting in navigator.

Public Class DuneHandler

    Public Const HostName As String = "127.0.0.1"
    Public Const LocalHostName As String = "localhost"

    Private Const PowerCode As String = "BC43BF00"
    Private Const PauseCode As String = "E11EBF00"
    Private Shared ReadOnly PlaybackCodes As String() = {PauseCode, "B649BF00", "E21DBF00", "E51ABF00", "E31CBF00", "E41BBF00", "B748BF00"}

    Private ReadOnly _lock As New Object()
    Private _state As String = "navigator"
    Private _mediaUrl As String
    Private _speed As Integer = 256

    ''' <summary>navigator, standby, black_screen, file_playback, dvd_playback or bluray_playback.</summary>
    Public ReadOnly Property PlayerState As String
        Get
            SyncLock _lock
                Return _state
            End SyncLock
        End Get
    End Property

    ''' <summary>The media_url of the last accepted start command (decoded), or Nothing.</summary>
    Public ReadOnly Property LastMediaUrl As String
        Get
            SyncLock _lock
                Return _mediaUrl
            End SyncLock
        End Get
    End Property

    ''' <summary>Back to navigator with no media_url.</summary>
    Public Sub Reset()
        SyncLock _lock
            _state = "navigator"
            _mediaUrl = Nothing
            _speed = 256
        End SyncLock
    End Sub

    Public Function Handle(request As StandInRequest) As StandInResponse
        If request.RawPath <> "/cgi-bin/do" Then Return Nothing
        Dim cmd = If(request.Query("cmd"), "")
        SyncLock _lock
            If _state = "standby" AndAlso cmd <> "nothing" AndAlso Not (cmd = "ir_code" AndAlso If(request.Query("ir_code"), "").ToUpperInvariant() = PowerCode) Then
                Return Answer("operation_failed", "the player is in standby")
            End If
            Select Case cmd
                Case "nothing"
                    Return Answer()
                Case "start_file_playback", "start_dvd_playback", "start_bluray_playback"
                    ' media_url is decoded from the raw query without "+" → space: the program
                    ' escapes only & $ ? [ ], so a "+" there is part of the file name.
                    Dim url = RawParam(request.RawQuery, "media_url")
                    If String.IsNullOrEmpty(url) Then Return Answer("illegal_param", "media_url is missing")
                    _state = cmd.Substring("start_".Length)
                    _mediaUrl = url
                    _speed = 256
                    Return Answer()
                Case "black_screen"
                    _state = "black_screen"
                    Return Answer()
                Case "main_screen"
                    _state = "navigator"
                    Return Answer()
                Case "ir_code"
                    Dim code = If(request.Query("ir_code"), "").ToUpperInvariant()
                    If code = PowerCode Then
                        _state = If(_state = "standby", "navigator", "standby")
                    ElseIf Not PlaybackCodes.Contains(code) Then
                        Return Answer("illegal_param", "unknown ir_code " & code)
                    ElseIf code = PauseCode AndAlso IsPlaying() Then
                        _speed = If(_speed = 0, 256, 0)
                    End If
                    Return Answer()
                Case Else
                    Return Answer("unknown_command", "unknown command '" & cmd & "'")
            End Select
        End SyncLock
    End Function

    Private Function IsPlaying() As Boolean
        Return _state.EndsWith("_playback")
    End Function

    ' The answer for the current state; with an error kind, a failed one.
    Private Function Answer(Optional errorKind As String = Nothing, Optional errorDescription As String = Nothing) As StandInResponse
        Dim doc = NewDocument("command_result")
        Dim root = doc.DocumentElement
        Dim param = Sub(name As String, value As String)
                        Dim p = Add(root, "param")
                        p.SetAttribute("name", name)
                        p.SetAttribute("value", value)
                    End Sub
        param("command_status", If(errorKind Is Nothing, "ok", "failed"))
        If errorKind IsNot Nothing Then
            param("error_kind", errorKind)
            param("error_description", errorDescription)
        End If
        param("player_state", _state)
        If IsPlaying() Then
            param("playback_url", _mediaUrl)
            param("playback_speed", _speed.ToString())
        End If
        Return StandInResponse.Xml(doc)
    End Function

    ' The first value of name in the raw query, percent-decoded with "+" kept.
    Private Shared Function RawParam(rawQuery As String, name As String) As String
        If rawQuery Is Nothing Then Return Nothing
        For Each pair In rawQuery.Split("&"c)
            Dim eq = pair.IndexOf("="c)
            If eq > 0 AndAlso StandInRequest.Decode(pair.Substring(0, eq), True).Equals(name, StringComparison.OrdinalIgnoreCase) Then
                Return StandInRequest.Decode(pair.Substring(eq + 1), False)
            End If
        Next
        Return Nothing
    End Function

End Class
