Imports System.Diagnostics

''' <summary>
''' What the tests set up as a user would have it: media folders with short videos made by
''' ffmpeg, a workspace whose folders.xml lists them, and the stand-in server on the port that
''' http_proxy names (tests/run sets it).
''' </summary>
Friend Module Media

    ''' <summary>The stand-in server, which also plays the Dune player at 127.0.0.1 on its port.</summary>
    Public StandIn As Server.StandInServer

    Public Sub StartServer()
        If StandIn Is Nothing Then
            StandIn = Global.Server.StandInServer.Start(New Uri(Environment.GetEnvironmentVariable("http_proxy")).Port, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' A new folder holding a subfolder per title, each with a two-second video, and a new
    ''' workspace whose folders.xml lists it with the given type (0 movies); the settings are
    ''' the defaults.
    ''' </summary>
    Public Function NewLibrary(ByVal type As Integer, ByVal ParamArray titles As String()) As String
        StartServer()
        Dim root As String = Path.Combine(Path.GetTempPath(), "yadis-" & Guid.NewGuid().ToString("N"))
        Dim library As String = Path.Combine(root, "Library")
        Directory.CreateDirectory(library)
        For Each title As String In titles
            ' A title with a "/" is the path of a video in the folder, as "Show/Season 1/S01E01.mkv".
            Dim video As String = If(title.Contains("/"), Path.Combine(library, title), Path.Combine(library, title, title & ".mkv"))
            Directory.CreateDirectory(Path.GetDirectoryName(video))
            MakeVideo(video)
        Next
        Dim workspace As String = Path.Combine(root, "workspace")
        Directory.CreateDirectory(workspace)
        File.WriteAllText(Path.Combine(workspace, "folders.xml"),
            "<?xml version=""1.0"" encoding=""utf-8""?><folders><folder><path>" & library & "</path><type>" & type &
            "</type><dunepath>smb://player/Library</dunepath></folder></folders>")
        My.Settings.Reset()
        My.Settings.Workspace = workspace
        My.Settings.Type = type
        ' Saved, as the first start reloads the settings from their file (Upgrade).
        My.Settings.Save()
        Return library
    End Function

    Public Sub MakeVideo(ByVal file As String)
        Run("ffmpeg", "-v error -y -f lavfi -i testsrc=size=320x180:rate=25 -f lavfi -i sine=frequency=440 -t 2 -c:v libx264 -c:a aac -shortest """ & file & """")
    End Sub

    ''' <summary>A DVD's VIDEO_TS folder in the folder, made by ffmpeg and dvdauthor.</summary>
    Public Sub MakeDvd(ByVal folder As String)
        Directory.CreateDirectory(folder)
        Dim video As String = Path.Combine(folder, "dvd.mpg")
        Run("ffmpeg", "-v error -y -f lavfi -i testsrc=size=720x576:rate=25 -f lavfi -i sine -t 2 -target pal-dvd """ & video & """")
        Run("dvdauthor", "-o """ & folder & """ -t """ & video & """")
        Run("dvdauthor", "-o """ & folder & """ -T")
        File.Delete(video)
    End Sub

    ''' <summary>A DVD image of a new VIDEO_TS folder, made by genisoimage.</summary>
    Public Sub MakeDvdImage(ByVal file As String)
        Dim dvd As String = file & ".dvd"
        MakeDvd(dvd)
        Run("genisoimage", "-quiet -dvd-video -o """ & file & """ """ & dvd & """")
        Directory.Delete(dvd, True)
    End Sub

    Private Sub Run(ByVal program As String, ByVal arguments As String)
        Dim info As New ProcessStartInfo(program, arguments) With {.UseShellExecute = False}
        info.EnvironmentVariables("VIDEO_FORMAT") = "PAL"
        Dim started As Process = Process.Start(info)
        started.WaitForExit()
        Assert.Equal(0, started.ExitCode)
    End Sub

    ''' <summary>The record the program keeps for an item.</summary>
    Public Function Record(ByVal filename As String) As XmlDocument
        Dim doc As New XmlDocument
        doc.Load(Path.Combine(My.Settings.Workspace, "data", filename, "data.xml"))
        Return doc
    End Function

    ''' <summary>Selects the listed items whose text is one of the names (all when none given).</summary>
    Public Sub SelectItems(ByVal form As MainForm, ByVal ParamArray names As String())
        For Each item As ListViewItem In form.ListViewMedias.Items
            item.Selected = names.Length = 0 OrElse Array.IndexOf(names, item.Text) >= 0
        Next
        ' As after a click in the list, which sets the buttons for the selection.
        form.ListViewMedias_MouseUp(form, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Runs an action on the UI thread once an open dialog of type T is ready, e.g. ProcessForm
    ''' with its Close button shown, or ChangeForm with its candidates listed. The timer is
    ''' returned, to be stopped when the dialog may have closed without being ready.
    ''' </summary>
    ''' <summary>What failed in an action of WhenReady; RunProgram reports it.</summary>
    Public DialogFailure As Exception

    Public Function WhenReady(Of T As Form)(ByVal ready As Func(Of T, Boolean), ByVal action As Action(Of T)) As Timer
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each open As Form In Application.OpenForms
                    If TypeOf open Is T AndAlso open.Visible AndAlso ready(DirectCast(open, T)) Then
                        timer.Stop()
                        Try
                            action(DirectCast(open, T))
                        Catch ex As Exception
                            ' The dialog is closed so that the program goes on to the test's end.
                            DialogFailure = ex
                            open.Close()
                        End Try
                        Return
                    End If
                Next
            End Sub
        timer.Start()
        Return timer
    End Function

    ''' <summary>Processes the selected items as the Process button does; returns the error list.</summary>
    Public Function ProcessSelected(ByVal form As MainForm) As List(Of String)
        Dim errors As New List(Of String)
        Dim waiting As Timer = WhenReady(Of ProcessForm)(Function(dialog) dialog.ButtonProcessClose.Visible,
            Sub(dialog)
                For Each item As ListViewItem In dialog.ListViewErrors.Items
                    errors.Add(item.Text & "|" & item.SubItems(1).Text)
                Next
                dialog.ButtonProcessClose.PerformClick()
            End Sub)
        form.SplitButtonProcess.PerformClick()
        ' With no error the dialog closes itself.
        waiting.Stop()
        ' With Ciné-Passion the credits are fetched after each run; they update the main window.
        WaitFor(My.MyProject.Forms.SetupForm.bgwGetCredits)
        Return errors
    End Function

    ''' <summary>Lets the window run until the worker has ended and its completion has run.</summary>
    Public Sub WaitFor(ByVal worker As System.ComponentModel.BackgroundWorker)
        Do While worker.IsBusy
            Application.DoEvents()
        Loop
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Changes the selected item's match as the Change title dialog does: a search for the text,
    ''' then the first candidate; a tt-id search applies its match at once.
    ''' </summary>
    Public Sub ChangeTitle(ByVal form As MainForm, ByVal search As String)
        WhenReady(Of ChangeForm)(Function(dialog) True,
            Sub(dialog)
                dialog.TextBoxManualSearch.Text = search
                dialog.ButtonSearch.PerformClick()
                If Not search.StartsWith("tt") Then
                    dialog.ListViewResults.Items(0).Selected = True
                    dialog.ButtonSelect.PerformClick()
                End If
            End Sub)
        form.ItemProcessChange.PerformClick()
    End Sub

    ''' <summary>
    ''' Reads the next message box's text, then closes it with the answer;
    ''' Mono shows a message box as a form of its own.
    ''' </summary>
    Public Sub WhenMessage(ByVal read As Action(Of String), Optional ByVal answer As DialogResult = DialogResult.OK)
        WhenReady(Of Form)(Function(box) box.GetType().Name = "MessageBoxForm",
            Sub(box)
                read(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                box.DialogResult = answer
            End Sub)
    End Sub

    ''' <summary>
    ''' Runs the action once the dialog is shown. Mono draws its file and folder dialogs itself,
    ''' on a form the dialog keeps; the action fills that form and presses its button.
    ''' </summary>
    Private Sub WhenShown(ByVal dialog As CommonDialog, ByVal action As Action)
        Dim shown As Form = Field(Of Form)(GetType(CommonDialog), dialog, "form")
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                If shown.Visible Then
                    timer.Stop()
                    action()
                End If
            End Sub
        timer.Start()
    End Sub

    Private Function Field(Of T)(ByVal owner As Type, ByVal dialog As CommonDialog, ByVal name As String) As T
        Return owner.GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dialog)
    End Function

    ''' <summary>Chooses the folder in the main window's folder dialog when it is next shown.</summary>
    Public Sub PickFolder(ByVal folder As String)
        Dim dialog As FolderBrowserDialog = My.MyProject.Forms.MainForm.FolderBrowserDialog
        WhenShown(dialog,
            Sub()
                dialog.SelectedPath = folder
                Field(Of Button)(GetType(FolderBrowserDialog), dialog, "okButton").PerformClick()
            End Sub)
    End Sub

    ''' <summary>Opens the file in the file dialog when it is next shown.</summary>
    Public Sub PickFile(ByVal dialog As FileDialog, ByVal file As String)
        WhenShown(dialog,
            Sub()
                Field(Of ComboBox)(GetType(FileDialog), dialog, "fileNameComboBox").Text = file
                Field(Of Button)(GetType(FileDialog), dialog, "openSaveButton").PerformClick()
            End Sub)
    End Sub

    ''' <summary>A saga of one title, Harbour Lights, which also gives its poster and fanart.</summary>
    Public Const HarboursSaga As String = "<saga><name>Harbours</name><sort_name>Harbours</sort_name><poster>Harbour Lights</poster><fanart>Harbour Lights</fanart><movie>Harbour Lights</movie></saga>"

    ''' <summary>Writes the workspace's groups.xml with these sagas and selections.</summary>
    Public Sub WriteGroups(ByVal sagas As String, ByVal selections As String)
        File.WriteAllText(Path.Combine(My.Settings.Workspace, "groups.xml"),
            "<?xml version=""1.0"" encoding=""utf-8""?><groups><sagas>" & sagas & "</sagas><selections>" & selections & "</selections></groups>")
    End Sub

    ''' <summary>The workspace's groups.xml, as saved.</summary>
    Public Function SavedGroups() As XmlDocument
        Dim groups As New XmlDocument
        groups.Load(Path.Combine(My.Settings.Workspace, "groups.xml"))
        Return groups
    End Function

    ''' <summary>
    ''' Runs the program with badge layers at 0,0 in the template: a rating on the movie and show
    ''' synopsis, a rating and, at 300,0, a resolution on the episode icons; 6.png is red, 7.png blue,
    ''' 8.png green and 180p.png white. Ratings are written with a decimal comma, as on a German system.
    ''' </summary>
    Public Sub RunWithBadges(ByVal check As Action(Of MainForm))
        Dim template As String = Path.Combine(Path.GetDirectoryName(GetType(MainForm).Assembly.Location), "templates", "Origins")
        Dim xml As String = File.ReadAllText(Path.Combine(template, "template.xml"))
        Dim badges As New Dictionary(Of String, Color) From {{"6", Color.Red}, {"7", Color.Blue}, {"8", Color.Lime}, {"180p", Color.White}}
        Dim number As Globalization.NumberFormatInfo = NumberFormat
        Dim thumbnail As String = "<image type=""thumbnail"" x=""0"" y=""0"" width=""400"" height=""225""/>"
        Try
            File.WriteAllText(Path.Combine(template, "template.xml"), xml.Replace("<image type=""poster""", "<image type=""rating"" x=""0"" y=""0"" width=""100"" height=""100""/><image type=""poster""").Replace(thumbnail, thumbnail & "<image type=""rating"" x=""0"" y=""0"" width=""100"" height=""100""/><image type=""resolution"" x=""300"" y=""0"" width=""100"" height=""100""/>"))
            For Each badge As KeyValuePair(Of String, Color) In badges
                Using picture As New Bitmap(100, 100)
                    Graphics.FromImage(picture).Clear(badge.Value)
                    picture.Save(Path.Combine(template, badge.Key & ".png"), Imaging.ImageFormat.Png)
                End Using
            Next
            NumberFormat = New Globalization.CultureInfo("de-DE").NumberFormat
            RunProgram(check)
        Finally
            NumberFormat = number
            File.WriteAllText(Path.Combine(template, "template.xml"), xml)
            For Each badge As String In badges.Keys
                File.Delete(Path.Combine(template, badge & ".png"))
            Next
        End Try
    End Sub

End Module
