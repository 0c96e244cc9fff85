' Stand-in for the Windows command interpreter (cmd.exe), written from the program's calls to it in
' src/ProcessForm.TVShowInfo.vb, made through Microsoft.VisualBasic.Interaction.Shell("cmd /c ...").
' Mono's Shell runs the "cmd" found on PATH and hands it the rest of the line as argv: backslashes
' kept, quotes removed, and a redirection ">temp\file.tmp" as one literal argument. Only the forms
' the program uses are understood; anything else prints an error to stderr and exits with 1:
'
'   /c <path>\7z.exe e <archive> [<pattern>...] [-o<dir>] [-y] [>file]
'        Debian's 7z extracts flat, overwriting without asking (-y, standard input closed) and
'        matching the patterns case-insensitively (-ssc-); the extracted files are then named in
'        lower case in <dir> (the program reopens temp\vts_NN_0.ifo, while a DVD holds VTS_NN_0.IFO).
'   /c <path>\7z.exe l <archive> [<pattern>...] [>file]
'        Debian's 7z lists the archive.
'   /c dir [/os | /o-s] [<folder> | <folder>\<wildcard> | <file>] [>file]
'        Lists the matching entries the way Windows' dir does (date, time, size with thousands
'        separators, name; directories as <DIR>), sorted by size with the largest last for /os.
'        The program takes the last "vts_" or ".clpi" of that text, so the largest file's name.
'
' Paths are Windows-style: "\" becomes "/", a drive letter is dropped, a relative path is relative to
' the current directory, and each segment that does not exist with that exact case is looked up
' case-insensitively on the disk. The exit code is the command's: 7z's own, dir's 0 or 1.

Module Program

    Private ReadOnly Utf8 As New UTF8Encoding(False)

    Function Main(ByVal args As String()) As Integer
        Try
            Return Run(args)
        Catch ex As Exception
            Console.Error.WriteLine("cmd: " & ex.Message)
            Return 1
        End Try
    End Function

    Private Function Fail(ByVal message As String) As Integer
        Console.Error.WriteLine("cmd: " & message)
        Return 1
    End Function

    Private Function Run(ByVal args As String()) As Integer
        If args.Length < 2 OrElse Not String.Equals(args(0), "/c", StringComparison.OrdinalIgnoreCase) Then
            Return Fail("only 'cmd /c <command> ...' is supported by this stand-in; got: " & String.Join(" ", args))
        End If

        ' Split off the output redirection, which arrives as one argument ">file".
        Dim words As New List(Of String)
        Dim redirect As String = Nothing
        For i As Integer = 1 To args.Length - 1
            Dim a As String = args(i)
            If a.StartsWith(">") Then
                If redirect IsNot Nothing Then Return Fail("more than one output redirection")
                If a.StartsWith(">>") OrElse a.Length = 1 Then Return Fail("unsupported redirection: " & a)
                redirect = a.Substring(1)
            Else
                words.Add(a)
            End If
        Next
        If words.Count = 0 Then Return Fail("no command after /c")

        Dim program As String = words(0)
        Dim programName As String = program.Substring(program.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1).ToLowerInvariant()
        Dim isDir As Boolean = (program.ToLowerInvariant() = "dir")
        Dim isSevenZip As Boolean = (programName = "7z.exe" OrElse programName = "7z")
        If Not isDir AndAlso Not isSevenZip Then
            Return Fail("'" & program & "' is not recognized as a command this stand-in knows (only 7z.exe and dir)")
        End If

        ' Like cmd, open (create or empty) the redirection target before the command runs.
        Dim output As Stream
        If redirect IsNot Nothing Then
            Try
                output = New FileStream(ResolvePath(redirect), FileMode.Create, FileAccess.Write, FileShare.Read)
            Catch ex As Exception
                Return Fail("cannot write '" & redirect & "': " & ex.Message)
            End Try
        Else
            output = Console.OpenStandardOutput()
        End If

        Try
            If isDir Then
                Return RunDir(words, output)
            Else
                Return RunSevenZip(words, output)
            End If
        Finally
            output.Flush()
            If redirect IsNot Nothing Then output.Dispose()
        End Try
    End Function

#Region "Paths"

    ''' <summary>
    ''' Turns a Windows-style path (relative or absolute, "\" or "/") into a full Linux path, resolving
    ''' each segment case-insensitively against the disk when the exact name does not exist.
    ''' Segments past the first one that cannot be found are kept as given.
    ''' </summary>
    Friend Function ResolvePath(ByVal windowsPath As String) As String
        Dim p As String = windowsPath.Replace("\"c, "/"c)
        If p.Length >= 2 AndAlso p(1) = ":"c AndAlso Char.IsLetter(p(0)) Then p = p.Substring(2)
        Dim current As String = If(p.StartsWith("/"), "/", Environment.CurrentDirectory)
        Dim segments As String() = p.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
        For i As Integer = 0 To segments.Length - 1
            Dim segment As String = segments(i)
            If segment = "." Then Continue For
            If segment = ".." Then
                Dim parent As String = Path.GetDirectoryName(current)
                If parent IsNot Nothing Then current = parent
                Continue For
            End If
            current = Path.Combine(current, FindEntry(current, segment, i < segments.Length - 1))
        Next
        Return current
    End Function

    ''' <summary>The entry of folder named name: exactly, else ignoring case (a folder first when one is wanted), else name itself.</summary>
    Private Function FindEntry(ByVal folder As String, ByVal name As String, ByVal wantFolder As Boolean) As String
        Dim names As List(Of String)
        Try
            names = Directory.GetFileSystemEntries(folder).Select(Function(e) Path.GetFileName(e)).ToList()
        Catch
            Return name
        End Try
        If names.Contains(name) Then Return name
        Dim matches As List(Of String) = names.Where(Function(n) String.Equals(n, name, StringComparison.OrdinalIgnoreCase)) _
                                              .OrderBy(Function(n) n, StringComparer.Ordinal).ToList()
        If matches.Count = 0 Then Return name
        If wantFolder Then
            For Each m As String In matches
                If Directory.Exists(Path.Combine(folder, m)) Then Return m
            Next
        End If
        Return matches(0)
    End Function

    ''' <summary>A Windows wildcard (* and ?) as a case-insensitive regular expression; "*.*" is "*".</summary>
    Private Function WildcardRegex(ByVal pattern As String) As Regex
        If pattern = "*.*" Then pattern = "*"
        Dim body As String = Regex.Escape(pattern).Replace("\*", ".*").Replace("\?", ".")
        Return New Regex("^" & body & "$", RegexOptions.IgnoreCase Or RegexOptions.CultureInvariant Or RegexOptions.Singleline)
    End Function

#End Region

#Region "dir"

    Private Function RunDir(ByVal words As List(Of String), ByVal output As Stream) As Integer
        Dim sortBySize As Boolean = False
        Dim largestFirst As Boolean = False
        Dim target As String = Nothing
        Dim sortSwitch As New Regex("^/o:?(-?)s$", RegexOptions.IgnoreCase)

        For i As Integer = 1 To words.Count - 1
            Dim w As String = words(i)
            Dim m As Match = sortSwitch.Match(w)
            If m.Success Then
                ' A switch; any other word starting with "/" is taken as a Linux absolute path.
                sortBySize = True
                largestFirst = (m.Groups(1).Value = "-")
            ElseIf Regex.IsMatch(w, "^/[a-z]:?-?[a-z]?$", RegexOptions.IgnoreCase) AndAlso Not File.Exists(w) AndAlso Not Directory.Exists(w) Then
                Return Fail("dir: unsupported switch '" & w & "' (only /os and /o-s)")
            ElseIf target Is Nothing Then
                target = w
            Else
                Return Fail("dir: only one path is supported, got '" & target & "' and '" & w & "'")
            End If
        Next

        ' Which folder, and which names in it.
        Dim folder As String
        Dim pattern As String
        Dim given As String = If(target, ".")
        Dim full As String = ResolvePath(given)
        If given.IndexOfAny(New Char() {"*"c, "?"c}) < 0 AndAlso Directory.Exists(full) Then
            folder = full
            pattern = "*"
        Else
            Dim translated As String = given.Replace("\"c, "/"c)
            Dim cut As Integer = translated.LastIndexOf("/"c)
            pattern = translated.Substring(cut + 1)
            If cut < 0 AndAlso translated.Length >= 2 AndAlso translated(1) = ":"c Then pattern = translated.Substring(2)
            folder = If(cut < 0, Environment.CurrentDirectory, ResolvePath(translated.Substring(0, cut + 1)))
        End If
        If Not Directory.Exists(folder) Then
            Console.Error.WriteLine("The system cannot find the path specified.")
            Return 1
        End If

        ' Windows' dir leaves out hidden entries; Mono reports Linux dot-files as hidden.
        Dim matcher As Regex = WildcardRegex(pattern)
        Dim entries As List(Of FileSystemInfo) = New DirectoryInfo(folder).GetFileSystemInfos() _
            .Where(Function(e) matcher.IsMatch(e.Name) AndAlso (e.Attributes And FileAttributes.Hidden) = 0).ToList()
        If entries.Count = 0 Then
            Console.Error.WriteLine("File Not Found")
            Return 1
        End If

        Dim sizeOf As Func(Of FileSystemInfo, Long) = Function(e) If(TypeOf e Is FileInfo, DirectCast(e, FileInfo).Length, 0L)
        Dim byName As IComparer(Of String) = StringComparer.OrdinalIgnoreCase
        Dim ordered As List(Of FileSystemInfo)
        If Not sortBySize Then
            ordered = entries.OrderBy(Function(e) e.Name, byName).ToList()
        ElseIf largestFirst Then
            ordered = entries.OrderByDescending(sizeOf).ThenBy(Function(e) e.Name, byName).ToList()
        Else
            ordered = entries.OrderBy(sizeOf).ThenBy(Function(e) e.Name, byName).ToList()
        End If

        Dim inv As CultureInfo = CultureInfo.InvariantCulture
        Dim text As New StringBuilder()
        Dim nl As String = vbCrLf
        text.Append(" Directory of ").Append(folder).Append(nl).Append(nl)
        Dim files As Integer = 0, dirs As Integer = 0
        Dim bytes As Long = 0
        For Each e As FileSystemInfo In ordered
            Dim stamp As String = e.LastWriteTime.ToString("MM/dd/yyyy  hh:mm tt", inv)
            Dim sizeColumn As String
            If TypeOf e Is FileInfo Then
                files += 1
                bytes += sizeOf(e)
                sizeColumn = sizeOf(e).ToString("N0", inv)
            Else
                dirs += 1
                sizeColumn = "<DIR>         "
            End If
            text.Append(String.Format(inv, "{0}{1,18} {2}", stamp, sizeColumn, e.Name)).Append(nl)
        Next
        Dim free As Long = 0
        Try
            free = New DriveInfo(folder).AvailableFreeSpace
        Catch
        End Try
        text.Append(String.Format(inv, "{0,16} File(s) {1,14} bytes", files, bytes.ToString("N0", inv))).Append(nl)
        text.Append(String.Format(inv, "{0,16} Dir(s) {1,15} bytes free", dirs, free.ToString("N0", inv))).Append(nl)

        Dim data As Byte() = Utf8.GetBytes(text.ToString())
        output.Write(data, 0, data.Length)
        Return 0
    End Function

#End Region

#Region "7z"

    Private Function RunSevenZip(ByVal words As List(Of String), ByVal output As Stream) As Integer
        If words.Count < 2 Then Return Fail("7z: no command letter")
        Dim command As String = words(1).ToLowerInvariant()
        If command <> "e" AndAlso command <> "l" Then Return Fail("7z: only the commands e and l are supported, got '" & words(1) & "'")

        Dim archive As String = Nothing
        Dim outDir As String = Nothing
        Dim patterns As New List(Of String)
        For i As Integer = 2 To words.Count - 1
            Dim w As String = words(i)
            If w.StartsWith("-") Then
                If command = "e" AndAlso w.Length > 2 AndAlso (w(1) = "o"c OrElse w(1) = "O"c) Then
                    outDir = w.Substring(2)
                ElseIf String.Equals(w, "-y", StringComparison.OrdinalIgnoreCase) Then
                    ' always given to 7z anyway
                Else
                    Return Fail("7z: unsupported switch '" & w & "'")
                End If
            ElseIf archive Is Nothing Then
                archive = w
            Else
                patterns.Add(w)
            End If
        Next
        If archive Is Nothing Then Return Fail("7z: no archive named")

        Dim sevenZip As String = FindSevenZip()
        If sevenZip Is Nothing Then Return Fail("7z: Debian's 7z is not on PATH (apt-get install -y p7zip-full)")

        ' -ssc- matches the names inside the archive case-insensitively, as on Windows; -- ends the switches.
        Dim common As New List(Of String) From {"-bd", "-ssc-"}
        Dim inArchive As IEnumerable(Of String) = patterns.Select(Function(p) p.Replace("\"c, "/"c))
        Dim archivePath As String = ResolvePath(archive)

        If command = "l" Then
            Dim listArgs As New List(Of String) From {"l"}
            listArgs.AddRange(common)
            listArgs.Add("--")
            listArgs.Add(archivePath)
            listArgs.AddRange(inArchive)
            Return RunProcess(sevenZip, listArgs, output)
        End If

        ' e: extract flat into a hidden staging folder inside the target, then move each file out
        ' under its lower-case name, replacing any file whose name differs only in case.
        Dim target As String = ResolvePath(If(outDir, "."))
        Directory.CreateDirectory(target)
        Dim staging As String = Path.Combine(target, ".cmd-7z-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(staging)
        Try
            Dim extractArgs As New List(Of String) From {"e", "-y"}
            extractArgs.AddRange(common)
            extractArgs.Add("-o" & staging)
            extractArgs.Add("--")
            extractArgs.Add(archivePath)
            extractArgs.AddRange(inArchive)
            Dim code As Integer = RunProcess(sevenZip, extractArgs, output)

            For Each staged As String In Directory.GetFiles(staging)
                Dim lower As String = Path.GetFileName(staged).ToLowerInvariant()
                Dim blocked As Boolean = False
                For Each existing As String In Directory.GetFileSystemEntries(target)
                    If String.Equals(Path.GetFileName(existing), lower, StringComparison.OrdinalIgnoreCase) Then
                        If Directory.Exists(existing) Then
                            blocked = True
                        Else
                            File.Delete(existing)
                        End If
                    End If
                Next
                If blocked Then
                    Console.Error.WriteLine("cmd: 7z: a folder named '" & lower & "' is in the way in " & target)
                    If code = 0 Then code = 2
                Else
                    File.Move(staged, Path.Combine(target, lower))
                End If
            Next
            Return code
        Finally
            Try
                Directory.Delete(staging, True)
            Catch ex As Exception
                Console.Error.WriteLine("cmd: could not remove " & staging & ": " & ex.Message)
            End Try
        End Try
    End Function

    ''' <summary>Debian's 7z (package p7zip-full), or 7zz, on PATH; else /usr/bin/7z if present.</summary>
    Private Function FindSevenZip() As String
        Dim pathVariable As String = If(Environment.GetEnvironmentVariable("PATH"), "")
        For Each name As String In New String() {"7z", "7zz"}
            For Each folder As String In pathVariable.Split(":"c)
                Dim candidate As String = Path.Combine(If(folder = "", ".", folder), name)
                If File.Exists(candidate) Then Return candidate
            Next
        Next
        If File.Exists("/usr/bin/7z") Then Return "/usr/bin/7z"
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs a program with the given argv, its standard input closed (so that it can never wait for an
    ''' answer) and its standard output copied to output. Returns its exit code.
    ''' </summary>
    Private Function RunProcess(ByVal program As String, ByVal argv As List(Of String), ByVal output As Stream) As Integer
        Dim info As New ProcessStartInfo(program, String.Join(" ", argv.Select(AddressOf Quote)))
        info.UseShellExecute = False
        info.RedirectStandardInput = True
        info.RedirectStandardOutput = True
        info.RedirectStandardError = False
        ' 7z needs a UTF-8 locale to turn names into bytes; the program may run with none.
        If String.IsNullOrEmpty(Environment.GetEnvironmentVariable("LC_ALL")) AndAlso
           String.IsNullOrEmpty(Environment.GetEnvironmentVariable("LC_CTYPE")) AndAlso
           String.IsNullOrEmpty(Environment.GetEnvironmentVariable("LANG")) Then
            info.EnvironmentVariables("LC_ALL") = "C.UTF-8"
        End If
        Using p As Process = Process.Start(info)
            p.StandardInput.Close()
            p.StandardOutput.BaseStream.CopyTo(output)
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    ''' <summary>
    ''' One argument in double quotes for ProcessStartInfo.Arguments. Mono splits that string with
    ''' shell-like rules in which, inside double quotes, \" is a quote and \\ a backslash.
    ''' </summary>
    Private Function Quote(ByVal argument As String) As String
        Return """" & argument.Replace("\", "\\").Replace("""", "\""") & """"
    End Function

#End Region

End Module
