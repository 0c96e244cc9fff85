''' <summary>The list's menu items that open an item's folders in the file manager.</summary>
Public Class FolderTests

    <Fact>
    Public Sub TheMediaAndDataFoldersOpenInTheFileManager()
        NewLibrary(0, "Harbour Lights")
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
        Assert.All(File.ReadAllLines(log), Sub(line) Assert.Matches("^explorer: open .*Harbour Lights$", line))
        Assert.Equal(2, File.ReadAllLines(log).Length)
    End Sub

End Class
