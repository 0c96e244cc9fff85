''' <summary>TV shows, from the TV database's search and series file.</summary>
Public Class ShowTests

    ''' <summary>
    ''' Three episodes in two season folders: the tests below expect three episodes with files in
    ''' the record and two folders under the show's interface pages.
    ''' </summary>
    Private Shared ReadOnly FirstEpisodes As String() = {"Lantern Coast/Season 1/Lantern Coast S01E01.mkv", "Lantern Coast/Season 1/Lantern Coast S01E02.mkv", "Lantern Coast/Season 2/Lantern Coast S02E01.mkv"}

    <Fact>
    Public Sub ProcessingAShowWritesItsEpisodesPicturesAndInterface()
        NewLibrary(1, FirstEpisodes)
        RunWithBadges(
            Sub(form)
                SelectItems(form)
                ' ProcessSelected returns the error entries, each as "name|message", so an empty
                ' result means no selected item was listed as an error.
                Assert.Empty(ProcessSelected(form))
                Dim data As XmlDocument = Record("Lantern Coast")
                Assert.Equal("80001", data.SelectSingleNode("//info/id").InnerText)
                ' Only episode nodes that have a file child are counted, which gives one per video
                ' in FirstEpisodes.
                Assert.Equal(3, data.SelectNodes("//episode[file]").Count)
                Dim item As String = Path.Combine(My.Settings.Workspace, "data", "Lantern Coast")
                For Each picture As String In {"poster.jpg", "fanart.jpg", "preview.jpg", "1x1.jpg"}
                    Assert.True(File.Exists(Path.Combine(item, picture)), picture)
                Next
                Dim show As String = Path.Combine(My.Settings.Workspace, "interface", "01", "Lantern Coast")
                Assert.True(File.Exists(Path.Combine(show, "icon.aai")))
                ' Two subfolders, as many as the season folders in FirstEpisodes.
                Assert.Equal(2, Directory.GetDirectories(show).Length)
                ' The icon of 1x02, rated 7,9, carries the 8 and the resolution badges.
                Using icon As Bitmap = AAImageLib.AAI.OpenAAI(Path.Combine(show, "01", "01_002_000", "icon.aai"))
                    ' Both pixels are wrapped in arrays so that one assertion compares them
                    ' together and reports both on failure.
                    Assert.Equal({Color.Lime.ToArgb(), Color.White.ToArgb()}, {icon.GetPixel(50, 50).ToArgb(), icon.GetPixel(350, 50).ToArgb()})
                End Using
                SelectItems(form, "Lantern Coast")
                form.UpdateStatus()
                ' The right label's text is put before the left one's, and the expected run of
                ' counts and words must appear somewhere in that joined string.
                Assert.Contains("3 " & GetString("203") & " " & GetString("204") & " 2 " & GetString("201"), form.RightStatusLabel.Text & form.LeftStatusLabel.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub AnAddedEpisodeIsAddedAtTheNextRun()
        Dim library As String = NewLibrary(1, FirstEpisodes)
        RunProgram(
            Sub(form)
                SelectItems(form)
                ProcessSelected(form)
                ' A fourth video is added to the library after the first run, in the existing
                ' season 2 folder.
                MakeVideo(Path.Combine(library, "Lantern Coast", "Season 2", "Lantern Coast S02E02.mkv"))
                ' The same form processes again, and the record now counts the new file as well:
                ' three plus one.
                Assert.Empty(ProcessSelected(form))
                Assert.Equal(4, Record("Lantern Coast").SelectNodes("//episode[file]").Count)
                ' Basic mode with AAI pictures: the folder's settings name the background written.
                My.Settings.BasicMode = True
                My.Settings.UseAAI = True
                Assert.Empty(ProcessSelected(form))
                ' The folder settings file is read from the library root itself.
                Assert.Contains("background_path=background.aai", File.ReadAllText(Path.Combine(library, "dune_folder.txt")))
                Assert.True(File.Exists(Path.Combine(library, "background.aai")))
            End Sub)
    End Sub

    <Fact>
    Public Sub ChangeTitlePicksAnotherShow()
        NewLibrary(1, FirstEpisodes)
        RunWithBadges(
            Sub(form)
                SelectItems(form)
                ProcessSelected(form)
                ' The old show's pages are dated back, so that any one that survives shows.
                Dim show As String = Path.Combine(My.Settings.Workspace, "interface", "01", "Lantern Coast")
                ' A fixed time long past; any page whose write time is still not later than this
                ' was not rewritten by ChangeTitle.
                Dim old As New DateTime(2000, 1, 1)
                For Each page As String In Directory.GetFiles(show, "*", SearchOption.AllDirectories)
                    File.SetLastWriteTimeUtc(page, old)
                Next
                ChangeTitle(form, "Lantern Coast Rescue")
                ' The record stays under the folder name, while its id now belongs to the other
                ' show.
                Assert.Equal("80003", Record("Lantern Coast").SelectSingleNode("//info/id").InnerText)
                Assert.All(Directory.GetFiles(show, "*", SearchOption.AllDirectories), Sub(page) Assert.True(File.GetLastWriteTimeUtc(page) > old, page))
                ' Its rating, 6,9, is drawn as 7.
                Using preview As New Bitmap(Path.Combine(My.Settings.Workspace, "data", "Lantern Coast", "preview.jpg"))
                    ' Only the blue channel of one pixel is checked, and the whole colour is
                    ' printed on failure.
                    Assert.True(preview.GetPixel(50, 50).B > 200, preview.GetPixel(50, 50).ToString())
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub AShowUnknownToTheDatabaseIsListedAsAnError()
        NewLibrary(1, "Nowhere Known/Season 1/Nowhere Known S01E01.mkv")
        RunProgram(
            Sub(form)
                SelectItems(form)
                ' An unknown show is reported as its folder name and the message text, joined by a
                ' bar.
                Assert.Contains("Nowhere Known|" & GetString("111"), ProcessSelected(form))
                ' A record is still written for the failing show, with its status node set.
                Assert.Equal("3", Record("Nowhere Known").SelectSingleNode("//item/status").InnerText)
            End Sub)
    End Sub

    <Fact>
    Public Sub ATemplateWithABannerGivesTheShowABanner()
        NewLibrary(1, FirstEpisodes)
        RunProgram(
            Sub(form)
                ' The template in banner mode: a tv/banner node beside tv/poster, in a copy of it.
                Dim template As String = Path.Combine(Path.GetDirectoryName(My.Settings.Workspace), "Banner")
                Directory.CreateDirectory(template)
                ' Inside this loop the variable file hides the File class, since Visual Basic
                ' names are case-insensitive, so the copy goes through IO.File.
                For Each file As String In Directory.GetFiles(CurrentTemplate.Path)
                    IO.File.Copy(file, Path.Combine(template, Path.GetFileName(file)))
                Next
                Dim xml As New XmlDocument
                xml.Load(Path.Combine(template, "template.xml"))
                Dim poster As XmlNode = xml.SelectSingleNode("//template/tv/poster")
                Dim banner As XmlElement = xml.CreateElement("banner")
                banner.InnerXml = "<size width=""758"" height=""140"" border=""0""/>"
                ' The banner node goes into the same tv node, just before poster.
                poster.ParentNode.InsertBefore(banner, poster)
                xml.Save(Path.Combine(template, "template.xml"))
                ' Pointing the current template at the edited copy before processing makes this
                ' run use the banner node.
                CurrentTemplate.Path = template
                SelectItems(form)
                Assert.Empty(ProcessSelected(form))
                Dim show As String = Path.Combine(My.Settings.Workspace, "data", "Lantern Coast")
                ' The banner takes its 758 width from its size node, and no poster is written
                ' beside it.
                Assert.Equal(758, Image.FromFile(Path.Combine(show, "banner.jpg")).Width)
                Assert.False(File.Exists(Path.Combine(show, "poster.jpg")))
            End Sub)
    End Sub

End Class
