''' <summary>The Tools menu's reset and flush, and moving the workspace chosen in Setup.</summary>
Public Class ToolTests

    <Fact>
    Public Sub FlushEmptiesTheCacheAndResetEmptiesTheInterface()
        NewLibrary(0, "Harbour Lights")
        ' An empty stale file in the cache folder gives the flush something to remove.
        Directory.CreateDirectory(Path.Combine(My.Settings.Workspace, "cache"))
        File.WriteAllText(Path.Combine(My.Settings.Workspace, "cache", "poster-1-old.jpg"), "")
        Dim messages As New List(Of String)
        RunProgram(
            Sub(form)
                SelectItems(form)
                Assert.Empty(ProcessSelected(form))
                ' The handler is registered before each click; the list collects the message each
                ' tool shows and is checked after the run ends.
                WhenMessage(AddressOf messages.Add)
                form.ItemFlushCache.PerformClick()
                ' The tools run on background workers, so the test waits for each one before
                ' looking at the folders.
                WaitFor(form.bgwFlushCache)
                Assert.Empty(Directory.GetFiles(Path.Combine(My.Settings.Workspace, "cache")))
                WhenMessage(AddressOf messages.Add)
                form.ItemResetInterface.PerformClick()
                WaitFor(form.bgwResetInterface)
                Assert.Empty(Directory.GetFileSystemEntries(Path.Combine(My.Settings.Workspace, "interface")))
                ' Reset empties the interface folder but leaves the show's data record in place.
                Assert.True(File.Exists(Path.Combine(My.Settings.Workspace, "data", "Harbour Lights", "data.xml")))
            End Sub)
        ' The reset message repeats the flush text and adds a second sentence after a blank line.
        Assert.Equal({GetString("77") & ".", GetString("77") & "." & vbCrLf & vbCrLf & GetString("78") & "."}, messages)
    End Sub

    <Fact>
    Public Sub TheWorkspaceChosenInSetupIsCopiedAndUsed()
        NewLibrary(0, "Harbour Lights")
        ' A folder that is not empty gets a "workspace" folder of its own.
        Dim chosen As String = Path.Combine(Path.GetDirectoryName(My.Settings.Workspace), "Chosen")
        Directory.CreateDirectory(chosen)
        File.WriteAllText(Path.Combine(chosen, "notes.txt"), "")
        Dim message As String = ""
        RunProgram(
            Sub(form)
                SelectItems(form)
                Assert.Empty(ProcessSelected(form))
                ' The Setup handler is set up before the click that opens the form, and inside it
                ' the folder picker and the message are primed before the buttons that use them.
                WhenReady(Of SetupForm)(Function(setup) True,
                    Sub(setup)
                        setup.TabControlSetup.SelectedTab = setup.TabGeneral
                        PickFolder(chosen)
                        WhenMessage(Sub(text) message = text)
                        setup.ButtonWorkspace.PerformClick()
                        setup.ButtonSetupOK.PerformClick()
                    End Sub)
                form.SplitButtonSetup.PerformClick()
                WaitFor(form.bgwMoveWorkspace)
                Assert.Equal(Path.Combine(chosen, "workspace"), My.Settings.Workspace.Replace("\", "/"))
                Assert.True(File.Exists(Path.Combine(chosen, "workspace", "data", "Harbour Lights", "data.xml")))
                ' The show's interface pages move along with its data.
                Assert.True(File.Exists(Path.Combine(chosen, "workspace", "interface", "00", "99", "Harbour Lights", "dune_folder.txt")))
                Assert.Equal({"Harbour Lights"}, form.ListViewMedias.Items.Cast(Of ListViewItem).Select(Function(item) item.Text).ToArray())
            End Sub)
        ' The move shows one message of two sentences.
        Assert.Equal(GetString("140") & ". " & GetString("141") & ".", message)
    End Sub

End Class
