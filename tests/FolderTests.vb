''' <summary>The list's menu items that open an item's folders in the file manager.</summary>
Public Class FolderTests

    <Fact>
    Public Sub TheMediaAndDataFoldersOpenInTheFileManager()
        Dim library As String = NewLibrary(0, "Harbour Lights")
        Dim log As String = Path.Combine(Path.GetDirectoryName(My.Settings.Workspace), "explorer.log")
        Environment.SetEnvironmentVariable("EXPLORER_LOG", log)
        RunProgram(
            Sub(form)
                SelectItems(form)
                form.ItemMediaFolder.PerformClick()
                form.ItemDataFolder.PerformClick()
            End Sub)
        ' The file manager starts on its own; its report comes a moment later.
        Dim waited As Integer = 0
        Do Until (File.Exists(log) AndAlso File.ReadAllLines(log).Length = 2) OrElse waited > 100
            Threading.Thread.Sleep(100)
            waited += 1
        Loop
        ' The whole folders, as the program names them (the two start apart, in either order).
        Assert.Equal({"explorer: open " & library & "\Harbour Lights", "explorer: open " & My.Settings.Workspace & "\data\Harbour Lights"}, File.ReadAllLines(log).OrderBy(Function(line) line))
    End Sub

End Class
