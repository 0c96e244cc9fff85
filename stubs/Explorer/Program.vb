' Stand-in for the Windows file manager (explorer.exe), written from the program's calls to it in
' src/MainForm.Menus.vb: Process.Start("explorer.exe", folder) for "Open the data folder" and "Open the
' media folder", where folder is a Windows-style path such as <workspace>\data\<filename>.
' It only reports which folder it was asked to open: one line "explorer: open <folder>" on standard
' output, which the launcher "explorer.exe" beside this file also appends to the file named by
' EXPLORER_LOG when that is set. Exit code 0.
'
' What arrives: Mono 6.8's Process.Start (UseShellExecute) glues "explorer.exe" and the argument
' string into one command line and splits it like a shell (g_shell_parse_argv) before exec. The
' program quotes the folder, so it arrives whole as one argument, spaces and backslashes kept, and
' is reported as it came (arguments that a caller left unquoted are joined with single spaces).

Module Program

    Function Main(ByVal args As String()) As Integer
        Dim utf8 As New UTF8Encoding(False)
        Dim folder As String = String.Join(" ", args)
        Dim line As String = "explorer: open " & folder
        Using stdout As New StreamWriter(Console.OpenStandardOutput(), utf8)
            stdout.Write(line & vbLf)
        End Using
        Return 0
    End Function

End Module
