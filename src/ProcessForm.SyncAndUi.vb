Imports System.IO
Imports System.Collections.Specialized

Partial Public Class ProcessForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This signature matches the String setters, which re-invoke themselves through it.
    ''' </summary>
    Private Delegate Sub ProcessFormDelegate(ByVal Text As String)

#Region "Sync Folders"

    ' FONCTION SYNCINTERFACE
    ' permet de synchroniser deux dossiers.
    ' srcDir : le dossier d'où proviennent les fichiers à synchroniser
    ' dstDir : le dossier où seront synchronisés les fichiers sources
    Private Sub SyncInterface(ByVal srcDir As DirectoryInfo, ByVal dstDir As DirectoryInfo, ByVal Dircount As Integer, ByRef e As System.ComponentModel.DoWorkEventArgs)

        ' try to avoid future crash -_-'...
        Try

            ' Cancellation is checked once per folder. Deeper calls return at once while the flag
            ' stays set.
            If bgwExport.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If

            ' dim: dstByName=HybridDictionary ; destName=string ; dstEntries = array ; srcEntries = array
            Dim dstByName As IDictionary
            Dim destName As String = dstDir.FullName

            If Not dstDir.Exists Then
                ' The folder is created first so listing its contents cannot fail.
                dstDir.Create() ' wow trop simple ! Ca crée le dossier dans la foulée !
            End If

            ' variabilise la liste de fichiers d'un dossier source et la liste de fichiers d'un dossier de destination
            Dim srcEntries As Array = srcDir.GetFileSystemInfos()
            Dim dstEntries As Array = dstDir.GetFileSystemInfos()

            ' dstByName est chargé d'accueillir le contenu de dstDir
            dstByName = New HybridDictionary()

            Dim srcEnt, dstEnt As FileSystemInfo

            ' Pour chaque entrée dstEnt dans dstEntries
            For Each dstEnt In dstEntries
                ' Destination entries are keyed by name. Each one matched by the source is removed
                ' below, so whatever is left after the source loop exists only in the destination
                ' and gets deleted.
                dstByName(dstEnt.Name) = dstEnt
            Next

            ' Pour chaque entrée srcEnt dans srcEntries
            For Each srcEnt In srcEntries

                ' Files are copied whatever their name. Subfolders starting with "_" are not
                ' mirrored, and a destination folder with that name stays in dstByName, so it is
                ' deleted below.
                If TypeOf (srcEnt) Is FileInfo Then

                    ' dim: destExists (Boolean) ; destRewrite (Boolean) ; destinEnt (FileSystemInfo) ; differ (integer)
                    Dim destExists As Boolean = False
                    Dim destRewrite As Boolean = False
                    Dim destinEnt As FileSystemInfo = Nothing
                    Dim differ As Integer

                    ' Si dstByName contient une entrée du même nom que srcEnt
                    If dstByName.Contains(srcEnt.Name) Then

                        destExists = True

                        destinEnt = dstByName(srcEnt.Name)

                        ' la différence entre la destination et la source, en secondes
                        differ = Fix(destinEnt.LastWriteTimeUtc.Subtract(srcEnt.LastWriteTimeUtc).TotalSeconds)

                        ' si la différence ci-dessus ne donne pas zéro
                        '  destRewrite passe à true
                        If differ <> 0 Then
                            destRewrite = True
                        End If
                        ' on retire toute correspondance
                        dstByName.Remove(srcEnt.Name)
                    End If

                    ' si la destination n'existe pas ou si destRewrite est vrai
                    If Not destExists Or destRewrite Then

                        ' essayer 
                        Try

                            ' Overwriting a read-only file fails, so the flag is cleared first.
                            If destExists AndAlso _
                                (destinEnt.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                                ' on retire l'attribut lecture seule de la destination
                                destinEnt.Attributes = (destinEnt.Attributes And Not FileAttributes.ReadOnly)
                            End If

                            ' A failed copy is kept for the export's completion to report, and the
                            ' loop goes on with the next entry.
                            CType(srcEnt, FileInfo).CopyTo(destName & "\" & srcEnt.Name, True)

                            'si une erreur intervient, affecte l'erreur à ex
                        Catch ex As Exception
                            ExportError = True
                            ExportErrorText = ex.Message
                        End Try

                    End If

                ElseIf TypeOf (srcEnt) Is DirectoryInfo AndAlso Not srcEnt.Name.StartsWith("_") Then

                    ' on se synchronise récursivement
                    SyncInterface(CType(srcEnt, DirectoryInfo), New DirectoryInfo(destName & "\" & srcEnt.Name), Dircount, e)

                    ' on retire toute correspondance...
                    dstByName.Remove(srcEnt.Name)


                End If

            Next

            Dim dele As DictionaryEntry

            ' Pour chaque entrée dele restant dans dstByName 
            For Each dele In dstByName

                ' implémentation d'un code qui permet de supprimer un fichier en lecture seule au lieu de planter !
                If TypeOf (dele.Value) Is FileInfo Then

                    Dim _destFile As FileInfo = CType(dele.Value, FileInfo)

                    Try
                        If (_destFile.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                            'les attributs de destination sont remplacés
                            _destFile.Attributes = (_destFile.Attributes And Not FileAttributes.ReadOnly)
                        End If

                        _destFile.Delete()

                    Catch ex As Exception

                    End Try

                ElseIf TypeOf (dele.Value) Is DirectoryInfo Then
                    Dim _destDir As DirectoryInfo = CType(dele.Value, DirectoryInfo)
                    ' supprime le dossier qui n'existe plus dans la source
                    If _destDir.Exists Then
                        ' This is a recursive delete, so the whole subtree goes; read-only files
                        ' lose the flag first, as above.
                        For Each _destFile As FileInfo In _destDir.GetFiles("*", SearchOption.AllDirectories)
                            _destFile.Attributes = FileAttributes.Normal
                        Next
                        Directory.Delete(_destDir.FullName, True)
                    End If

                End If

            Next

            ' Percentage of directories finished so far. Position is bumped only after this line,
            ' so Position + 1 counts the current one. For example, with Dircount = 4 and Position
            ' = 0, this gives 100 - 75 = 25; with Position = 3 it gives 100.
            Percentage = 100 - CType(((CDec(Dircount) - (Position + 1)) / Dircount) * 100, Integer)
            bgwExport.ReportProgress(Percentage)

            SetTitle(CStr(Percentage) & "%")

            ' Recursion runs before this point, so each folder counts as done only after all of
            ' its subfolders are done.
            Position += 1

        Catch ex As Exception
            ' sort d'une erreur au moment de répliquer l'interface sur le support amovible
            ' The failure is kept for the export's completion to report.
            ExportError = True
            ExportErrorText = ex.Message
        End Try


    End Sub

#End Region

    Private Sub ProcessForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim xmldoc As New Xml.XmlDocument

        LabelTopBar.Parent = PictureBoxTopBar
        LabelTopBar.BackColor = Color.Transparent

        ' The template is loaded here, before either worker starts.
        xmldoc.Load(CurrentTemplate.Path & "\" & "template.xml")
        CurrentTemplate.Xml = xmldoc

        ' ici on doit avoir une liste de medias avec un état (processed ou rien)
        Select Case Task
            Case Tasks.Process
                LabelTopBar.Text = GetString("11")
                ProgressBarProcess.Style = ProgressBarStyle.Continuous
                bgwProcessMedias.RunWorkerAsync()
            Case Tasks.Export
                LabelTopBar.Text = GetString("12")
                ProgressBarProcess.Style = ProgressBarStyle.Marquee
                bgwExport.RunWorkerAsync()
        End Select

    End Sub

    Private Sub ProcessForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' A hidden Close button means work is still running, so closing becomes a cancel.
        If Not ButtonProcessClose.Visible Then
            e.Cancel = True
            ButtonProcessCancel.PerformClick()
        End If

    End Sub


    Private Sub ButtonProcessClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonProcessClose.Click
        Me.Close()

        EmptyTempFolder()

        ' The media list is refreshed only after media processing.
        If Task = Tasks.Process Then
            MainForm.RefreshMediaList(False)
        End If

    End Sub

    Private Sub ButtonProcessCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonProcessCancel.Click

        Select Case Task
            Case Tasks.Process
                bgwProcessMedias.CancelAsync()
            Case Tasks.Export
                bgwExport.CancelAsync()
        End Select

        ' SetLabelTask will no longer overwrite this text, so the cancel message stays visible.
        LabelCurrentTask.Text = GetString("103")

    End Sub

    Private Sub ProcessForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        e.Graphics.DrawLine(Pens.LightGray, 0, 162, Me.Width - 1, 162)
    End Sub

    Private Sub SetTitle(ByVal Text As String)
        ' why it is usefull : when VB run a thread beside the main thread of the application
        ' They don't have access to the normal controls and properties.
        ' If you need them you have to use delegate !
        If LabelCurrentItem.InvokeRequired Then
            Dim d As New ProcessFormDelegate(AddressOf SetTitle)
            ' Invoke blocks the worker until the UI thread has run the call. The label serves only
            ' for the thread check; the form title is what changes.
            LabelCurrentItem.Invoke(d, New Object() {Text})
        Else
            Me.Text = Text
        End If
    End Sub

    Private Sub SetLabelItem(ByVal Text As String)
        If LabelCurrentItem.InvokeRequired Then
            Dim d As New ProcessFormDelegate(AddressOf SetLabelItem)
            LabelCurrentItem.Invoke(d, New Object() {Text})
        Else
            LabelCurrentItem.Text = Text
        End If
    End Sub

    Private Sub SetLabelTask(ByVal Text As String)
        If LabelCurrentTask.InvokeRequired Then
            Dim d As New ProcessFormDelegate(AddressOf SetLabelTask)
            LabelCurrentTask.Invoke(d, New Object() {Text})
        Else
            ' canceling only once
            If LabelCurrentTask.Text <> GetString("103") Then LabelCurrentTask.Text = Text
        End If
    End Sub

    Private Sub DisplayError(ByVal Text As String)
        If ListViewErrors.InvokeRequired Then
            Dim d As New ProcessFormDelegate(AddressOf DisplayError)
            ListViewErrors.Invoke(d, New Object() {Text})
        Else
            Dim newlvi As ListViewItem
            ' Text must be "first|rest". It splits at the first pipe into two columns. Without a
            ' pipe, IndexOf gives -1 and Substring throws.
            newlvi = ListViewErrors.Items.Add(Text.Substring(0, Text.IndexOf("|")))
            newlvi.SubItems.Add(Text.Substring(Text.IndexOf("|") + 1))
        End If
    End Sub

End Class
