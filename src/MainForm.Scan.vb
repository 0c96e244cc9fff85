' Runs a background scan that syncs a per-title XML record store with the media folders listed in
' folders.xml, then rebuilds the in-memory media list from that store. The DoWork handler walks
' each configured folder and creates or updates workspace\data\<name>\data.xml for each visible
' subdirectory and, in some modes, for each video file. It folds older item.xml, movie.xml and
' tv.xml leftovers into that record, and it applies pending selection flags to XmlGroups. After
' every folder is processed, it clears Medias and refills it from every stored record that still
' belongs to a configured folder. RunWorkerCompleted then redraws the list view for the current
' view status and re-enables the controls.
#Region "  Imports  "

Imports System.IO
Imports System.Xml
Imports wyDay.Controls
Imports CookComputing.XmlRpc
Imports System.Threading

#End Region

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "  bgwScanMedias Event(s)  "

    ''' <summary>
    ''' Runs on the BackgroundWorker thread. An exception not caught inside, such as one from a
    ''' folder path in folders.xml that GetDirectories cannot read, ends the whole scan and is
    ''' handed to RunWorkerCompleted. Each record is keyed only by the child directory or file name.
    ''' A name that appears under two configured folders therefore maps to one record, and the
    ''' folder processed later overwrites its path, dunepath and type. The single objXmlItem
    ''' document is reused for every record, and each Load or LoadXml replaces its contents.
    ''' </summary>
    Private Sub bgwScanMedias_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwScanMedias.DoWork
        Dim objXmlItem As New XmlDocument
        Dim objXmlMovie As New XmlDocument
        Dim xmlFolders As New XmlDocument
        Dim objXmlElement As XmlElement
        Dim objFolder As Object
        Dim folderPath As String
        Dim dunePath As String
        Dim selname As String
        Dim foldername As String
        Dim videoExtension As String
        ' Matched against the file's extension lowercased, including the leading dot. For example,
        ' "Film.MKV" gives ".mkv", which is listed, while "Film.mkv.part" gives ".part", which is
        ' not.
        Dim videoExtensions As String() = {".iso", ".mkv", ".mk3d", ".ts", ".ps", ".mpg", ".mpeg", ".m2ts", ".mts", _
                               ".vob", ".avi", ".mov", ".m4v", ".mp4", ".qt", ".asf", ".wmv", ".divx", _
                               ".ogg", ".ogm", ".ogv", ".img"}

        ' A pending reset removes the cached interface folder and genres.xml once, then clears the
        ' flag and saves the settings so the reset does not run on the next scan. Failure to
        ' delete the interface folder, for example because it is missing, is ignored.
        If My.Settings.DoReset = 1 Then
            Try
                Directory.Delete(My.Settings.Workspace & "\interface\00\", True)
            Catch ex As Exception

            End Try
            File.Delete(My.Settings.Workspace & "\genres.xml")
            My.Settings.DoReset = 0
            My.Settings.Save()
        End If

        ' With folders.xml missing or malformed, the scan stops here before Medias is cleared, so
        ' the previous list remains. RunWorkerCompleted still runs.
        Try
            xmlFolders.Load(My.Settings.Workspace & "\folders.xml")
        Catch ex As Exception
            Return
        End Try

        ' objFolder is an Object, so these SelectSingleNode calls are late-bound. A folder entry
        ' lacking a path, dunepath or type child throws outside the per-item Try, which ends the
        ' scan.
        For Each objFolder In xmlFolders.GetElementsByTagName("folder")
            folderPath = objFolder.SelectSingleNode("path").InnerText
            dunePath = objFolder.SelectSingleNode("dunepath").InnerText
            Dim objParentDir As New DirectoryInfo(folderPath)

            ' A folder that does not exist is skipped entirely. Its existing records are left on
            ' disk and later get status 2 in the rebuild step, because their path still matches
            ' this folder.
            If objParentDir.Exists Then
                Dim objChildDir As DirectoryInfo
                For Each objChildDir In objParentDir.GetDirectories
                    Try
                        ' Skips system and hidden directories and any name containing "~" or
                        ' starting with "_", so these never get a record.
                        If Not ((objChildDir.Attributes And FileAttributes.System) = FileAttributes.System) _
                        And Not ((objChildDir.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden) _
                        And Not objChildDir.Name.Contains("~") And Not objChildDir.Name.StartsWith("_") Then
                            ' A missing data.xml means the record is built from scratch. Otherwise
                            ' the existing record is synced with the folder settings in the Else
                            ' branch.
                            If Not File.Exists(My.Settings.Workspace & "\data\" & objChildDir.Name & "\data.xml") Then
                                Directory.CreateDirectory(My.Settings.Workspace & "\data\" & objChildDir.Name)
                                ' A leftover item.xml is migrated by wrapping its root element
                                ' inside a new <data> root. In this case path, dunepath and type
                                ' come from item.xml rather than from the folder entry.
                                If File.Exists(My.Settings.Workspace & "\data\" & objChildDir.Name & "\item.xml") Then
                                    objXmlItem.Load(My.Settings.Workspace & "\data\" & objChildDir.Name & "\item.xml")
                                    ' The old root must be captured before LoadXml replaces the
                                    ' document. ImportNode then deep-copies it into the new
                                    ' document.
                                    objXmlElement = objXmlItem.DocumentElement
                                    objXmlItem.LoadXml("<?xml version='1.0' encoding='utf-8'?><data></data>")
                                    objXmlItem.DocumentElement.AppendChild(objXmlItem.ImportNode(objXmlElement, True))
                                    File.Delete(My.Settings.Workspace & "\data\" & objChildDir.Name & "\item.xml")
                                Else
                                    ' Default record for a subdirectory: folder is "yes", status
                                    ' starts at 3, and selection is "no".
                                    objXmlItem.LoadXml("<?xml version='1.0' encoding='utf-8'?>" & _
                                    "<data>" & _
                                        "<item>" & _
                                            "<filename></filename>" & _
                                            "<path></path>" & _
                                            "<dunepath></dunepath>" & _
                                            "<folder>yes</folder>" & _
                                            "<type></type>" & _
                                            "<status>3</status>" & _
                                            "<date></date>" & _
                                            "<selection>no</selection>" & _
                                        "</item>" & _
                                    "</data>")
                                    objXmlItem.SelectSingleNode("//item/filename").InnerText = objChildDir.Name
                                    objXmlItem.SelectSingleNode("//item/path").InnerText = folderPath
                                    objXmlItem.SelectSingleNode("//item/dunepath").InnerText = dunePath
                                    objXmlItem.SelectSingleNode("//item/type").InnerText = objFolder.SelectSingleNode("type").InnerText
                                End If
                                ' A leftover movie.xml is converted by CreateMovieXML, appended
                                ' beside <item> under <data>, and then deleted so the conversion
                                ' happens only once.
                                If File.Exists(My.Settings.Workspace & "\data\" & objChildDir.Name & "\movie.xml") Then
                                    objXmlMovie.Load(My.Settings.Workspace & "\data\" & objChildDir.Name & "\movie.xml")
                                    objXmlItem.DocumentElement.AppendChild(objXmlItem.ImportNode(CreateMovieXML(objXmlMovie), True))
                                    File.Delete(My.Settings.Workspace & "\data\" & objChildDir.Name & "\movie.xml")
                                End If
                                ' A leftover tv.xml forces status 3, even on a migrated item.xml.
                                ' Both tv.xml and banners.xml are removed, and File.Delete does
                                ' not throw when banners.xml is absent.
                                If File.Exists(My.Settings.Workspace & "\data\" & objChildDir.Name & "\tv.xml") Then
                                    objXmlItem.SelectSingleNode("//item/status").InnerText = "3"
                                    File.Delete(My.Settings.Workspace & "\data\" & objChildDir.Name & "\tv.xml")
                                    File.Delete(My.Settings.Workspace & "\data\" & objChildDir.Name & "\banners.xml")
                                End If
                                Thread.Sleep(1)
                                objXmlItem.Save(My.Settings.Workspace & "\data\" & objChildDir.Name & "\data.xml")
                            Else
                                ' Syncs the stored record with the folder entry. A type or
                                ' dunepath change resets status to 3, while a path change only
                                ' updates the value. For example, a folder whose dunepath changes
                                ' from A to B gets dunepath B and status 3 on each of its records.
                                objXmlItem.Load(My.Settings.Workspace & "\data\" & objChildDir.Name & "\data.xml")
                                If objXmlItem.SelectSingleNode("//item/type").InnerText _
                                    <> objFolder.SelectSingleNode("type").InnerText Then
                                    objXmlItem.SelectSingleNode("//item/type").InnerText = objFolder.SelectSingleNode("type").InnerText
                                    objXmlItem.SelectSingleNode("//item/status").InnerText = "3"
                                End If
                                If objXmlItem.SelectSingleNode("//item/path").InnerText _
                                    <> objFolder.SelectSingleNode("path").InnerText Then
                                    objXmlItem.SelectSingleNode("//item/path").InnerText = objFolder.SelectSingleNode("path").InnerText
                                End If
                                If objXmlItem.SelectSingleNode("//item/dunepath").InnerText _
                                    <> objFolder.SelectSingleNode("dunepath").InnerText Then
                                    objXmlItem.SelectSingleNode("//item/dunepath").InnerText = objFolder.SelectSingleNode("dunepath").InnerText
                                    objXmlItem.SelectSingleNode("//item/status").InnerText = "3"
                                End If

                                ' A selection element with "yes" adds the title to the auto-select
                                ' group. That group is named by the AutoSelectName setting, or by
                                ' GetString("41") when that setting is empty. The group is created
                                ' when no selection of that name exists in XmlGroups. Otherwise
                                ' the title is added to the existing group's parent node.
                                objXmlElement = objXmlItem.SelectSingleNode("//item/selection")
                                If objXmlElement IsNot Nothing Then
                                    If objXmlElement.InnerText = "yes" Then
                                        selname = My.Settings.AutoSelectName
                                        If selname = "" Then
                                            selname = GetString("41")
                                        End If
                                        If XmlGroups.SelectSingleNode("//selection/name[.=""" & selname & """]") Is Nothing Then
                                            CreateSelection(selname, objXmlItem.SelectSingleNode("//item/filename").InnerText)
                                        Else
                                            AddToSelection(XmlGroups.SelectSingleNode("//selection/name[.=""" & selname & """]").ParentNode, _
                                                           objXmlItem.SelectSingleNode("//item/filename").InnerText)
                                        End If
                                    End If
                                    ' The selection element is removed whatever its value, so the
                                    ' title joins the group at most once. Later scans of this
                                    ' record find no element and skip the step.
                                    objXmlItem.SelectSingleNode("//item").RemoveChild(objXmlElement)
                                End If
                                Thread.Sleep(1)
                                objXmlItem.Save(My.Settings.Workspace & "\data\" & objChildDir.Name & "\data.xml")
                            End If
                        End If
                    Catch ex As XmlException
                        ' A data.xml that fails to parse is replaced with a fresh default. An
                        ' exception inside this handler is not caught.
                        Directory.CreateDirectory(My.Settings.Workspace & "\data\" & objChildDir.Name)
                        objXmlItem.LoadXml("<?xml version='1.0' encoding='utf-8'?>" & _
                        "<data>" & _
                            "<item>" & _
                                "<filename></filename>" & _
                                "<path></path>" & _
                                "<dunepath></dunepath>" & _
                                "<folder>yes</folder>" & _
                                "<type></type>" & _
                                "<status>3</status>" & _
                                "<date></date>" & _
                                "<selection>no</selection>" & _
                            "</item>" & _
                        "</data>")
                        objXmlItem.SelectSingleNode("//item/filename").InnerText = objChildDir.Name
                        objXmlItem.SelectSingleNode("//item/path").InnerText = folderPath
                        objXmlItem.SelectSingleNode("//item/dunepath").InnerText = dunePath
                        objXmlItem.SelectSingleNode("//item/type").InnerText = objFolder.SelectSingleNode("type").InnerText
                        Thread.Sleep(1)
                        objXmlItem.Save(My.Settings.Workspace & "\data\" & objChildDir.Name & "\data.xml")
                    Catch ex As Exception
                        ' Any other failure, such as a locked file or a missing element, leaves
                        ' the stored record as it is.
                    End Try
                Next

                ' Loose video files are recorded only in profile 0, outside basic mode, and for
                ' folders whose type compares equal to 0. In all other cases only subdirectories
                ' become records.
                If My.Settings.Profile = 0 And Not My.Settings.BasicMode _
                And objFolder.SelectSingleNode("type").InnerText = 0 Then
                    For Each objChildFile As FileInfo In objParentDir.GetFiles
                        Try
                            If Not ((objChildFile.Attributes And FileAttributes.System) = FileAttributes.System) _
                            And Not ((objChildFile.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden) _
                            And Not objChildFile.Name.Contains("~") And Not objChildFile.Name.StartsWith("_") Then
                                For Each videoExtension In videoExtensions
                                    ' The lowercased extension must equal a listed entry.
                                    If videoExtension = LCase(objChildFile.Extension) Then
                                        ' The record directory is named after the full file name,
                                        ' extension included. For example, "Film.MKV" is stored
                                        ' under data\Film.MKV\data.xml, so a file and a
                                        ' subdirectory with the same name would share a record.
                                        If Not File.Exists(My.Settings.Workspace & "\data\" & objChildFile.Name & "\data.xml") Then
                                            Directory.CreateDirectory(My.Settings.Workspace & "\data\" & objChildFile.Name)
                                            If File.Exists(My.Settings.Workspace & "\data\" & objChildFile.Name & "\item.xml") Then
                                                objXmlItem.Load(My.Settings.Workspace & "\data\" & objChildFile.Name & "\item.xml")
                                                objXmlElement = objXmlItem.DocumentElement
                                                objXmlItem.LoadXml("<?xml version='1.0' encoding='utf-8'?><data></data>")
                                                objXmlItem.DocumentElement.AppendChild(objXmlItem.ImportNode(objXmlElement, True))
                                                File.Delete(My.Settings.Workspace & "\data\" & objChildFile.Name & "\item.xml")
                                            Else
                                                ' Default record for a file: identical to the
                                                ' directory template except that folder is "no",
                                                ' which the rebuild step uses to filter by profile.
                                                objXmlItem.LoadXml("<?xml version='1.0' encoding='utf-8'?>" & _
                                                "<data>" & _
                                                    "<item>" & _
                                                        "<filename></filename>" & _
                                                        "<path></path>" & _
                                                        "<dunepath></dunepath>" & _
                                                        "<folder>no</folder>" & _
                                                        "<type></type>" & _
                                                        "<status>3</status>" & _
                                                        "<date></date>" & _
                                                        "<selection>no</selection>" & _
                                                    "</item>" & _
                                                "</data>")
                                                objXmlItem.SelectSingleNode("//item/filename").InnerText = objChildFile.Name
                                                objXmlItem.SelectSingleNode("//item/path").InnerText = folderPath
                                                objXmlItem.SelectSingleNode("//item/dunepath").InnerText = dunePath
                                                objXmlItem.SelectSingleNode("//item/type").InnerText = objFolder.SelectSingleNode("type").InnerText
                                            End If
                                            ' Files get the same movie.xml conversion as
                                            ' directories, but no tv.xml handling.
                                            If File.Exists(My.Settings.Workspace & "\data\" & objChildFile.Name & "\movie.xml") Then
                                                objXmlMovie.Load(My.Settings.Workspace & "\data\" & objChildFile.Name & "\movie.xml")
                                                objXmlItem.DocumentElement.AppendChild(objXmlItem.ImportNode(CreateMovieXML(objXmlMovie), True))
                                                File.Delete(My.Settings.Workspace & "\data\" & objChildFile.Name & "\movie.xml")
                                            End If
                                            Thread.Sleep(1)
                                            objXmlItem.Save(My.Settings.Workspace & "\data\" & objChildFile.Name & "\data.xml")
                                            ' Once an extension has matched and the record is
                                            ' saved, the extension loop stops, so each file is
                                            ' processed once.
                                            Exit For
                                        Else
                                            ' Same sync as for directories: a type or dunepath
                                            ' change resets status to 3, a path change does not,
                                            ' and a pending selection flag is applied and removed.
                                            objXmlItem.Load(My.Settings.Workspace & "\data\" & objChildFile.Name & "\data.xml")
                                            If objXmlItem.SelectSingleNode("//item/type").InnerText _
                                                <> objFolder.SelectSingleNode("type").InnerText Then
                                                objXmlItem.SelectSingleNode("//item/type").InnerText = objFolder.SelectSingleNode("type").InnerText
                                                objXmlItem.SelectSingleNode("//item/status").InnerText = "3"
                                            End If
                                            If objXmlItem.SelectSingleNode("//item/path").InnerText _
                                                <> objFolder.SelectSingleNode("path").InnerText Then
                                                objXmlItem.SelectSingleNode("//item/path").InnerText = objFolder.SelectSingleNode("path").InnerText
                                            End If
                                            If objXmlItem.SelectSingleNode("//item/dunepath").InnerText _
                                                <> objFolder.SelectSingleNode("dunepath").InnerText Then
                                                objXmlItem.SelectSingleNode("//item/dunepath").InnerText = objFolder.SelectSingleNode("dunepath").InnerText
                                                objXmlItem.SelectSingleNode("//item/status").InnerText = "3"
                                            End If

                                            objXmlElement = objXmlItem.SelectSingleNode("//item/selection")
                                            If objXmlElement IsNot Nothing Then
                                                If objXmlElement.InnerText = "yes" Then
                                                    selname = My.Settings.AutoSelectName
                                                    If selname = "" Then
                                                        selname = GetString("41")
                                                    End If
                                                    If XmlGroups.SelectSingleNode("//selection/name[.=""" & selname & """]") Is Nothing Then
                                                        CreateSelection(selname, objXmlItem.SelectSingleNode("//item/filename").InnerText)
                                                    Else
                                                        AddToSelection(XmlGroups.SelectSingleNode("//selection/name[.=""" & selname & """]").ParentNode, _
                                                                       objXmlItem.SelectSingleNode("//item/filename").InnerText)
                                                    End If
                                                End If
                                                objXmlItem.SelectSingleNode("//item").RemoveChild(objXmlElement)
                                            End If
                                            Thread.Sleep(1)
                                            objXmlItem.Save(My.Settings.Workspace & "\data\" & objChildFile.Name & "\data.xml")
                                            ' Leaves the extension loop after an existing record
                                            ' has been updated, mirroring the new-record path.
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                        Catch ex As XmlException
                            ' A file's data.xml that fails to parse is replaced with the default
                            ' file template, with folder set to "no". An exception inside this
                            ' handler is not caught.
                            Directory.CreateDirectory(My.Settings.Workspace & "\data\" & objChildFile.Name)
                            objXmlItem.LoadXml("<?xml version='1.0' encoding='utf-8'?>" & _
                            "<data>" & _
                                "<item>" & _
                                    "<filename></filename>" & _
                                    "<path></path>" & _
                                    "<dunepath></dunepath>" & _
                                    "<folder>no</folder>" & _
                                    "<type></type>" & _
                                    "<status>3</status>" & _
                                    "<date></date>" & _
                                    "<selection>no</selection>" & _
                                "</item>" & _
                            "</data>")
                            objXmlItem.SelectSingleNode("//item/filename").InnerText = objChildFile.Name
                            objXmlItem.SelectSingleNode("//item/path").InnerText = folderPath
                            objXmlItem.SelectSingleNode("//item/dunepath").InnerText = dunePath
                            objXmlItem.SelectSingleNode("//item/type").InnerText = objFolder.SelectSingleNode("type").InnerText
                            Thread.Sleep(1)
                            objXmlItem.Save(My.Settings.Workspace & "\data\" & objChildFile.Name & "\data.xml")
                        Catch ex As Exception
                        End Try
                    Next
                End If
            End If
        Next

        ' XmlGroups is written once, after all folders, so every selection change made during the
        ' scan is saved together.
        XmlGroups.Save(My.Settings.Workspace & "\groups.xml")

        ' From here the list is rebuilt from every record directory on disk, including those not
        ' touched in this run. Records whose directory or file has disappeared are still found
        ' here.
        Medias.Clear()

        Dim rootDir As New DirectoryInfo(My.Settings.Workspace & "\data")
        Dim childDir As DirectoryInfo
        ' A workspace without a data directory makes GetDirectories throw outside any Try, which
        ' ends the scan with Medias empty.
        For Each childDir In rootDir.GetDirectories
            Try
                If File.Exists(childDir.FullName & "\data.xml") Then
                    objXmlItem.Load(childDir.FullName & "\data.xml")
                    objXmlElement = objXmlItem.DocumentElement
                    folderPath = objXmlElement.SelectSingleNode("//item/path").InnerText
                    foldername = objXmlElement.SelectSingleNode("//item/filename").InnerText
                    ' A record is listed only when its stored path exactly matches the path of a
                    ' configured folder. Records left from a removed folder stay on disk but are
                    ' not shown. The path is placed inside double quotes in the XPath.
                    If xmlFolders.SelectSingleNode("//folder[path=""" & folderPath & """]") IsNot Nothing Then
                        ' TrimEnd avoids a doubled separator. For example, "D:\Movies\" and "Film"
                        ' give "D:\Movies\Film". Status 2 is set only on the loaded element and is
                        ' never saved back to data.xml, so it is recomputed on each scan.
                        If Not Directory.Exists(folderPath.TrimEnd("\"c) & "\" & foldername) _
                        And Not File.Exists(folderPath.TrimEnd("\"c) & "\" & foldername) Then
                            objXmlElement.SelectSingleNode("//item/status").InnerText = "2"
                        End If
                        ' And binds tighter than Or, so the type test reads as Movie, or TVShow
                        ' only in profile 0. Example: a file record (folder "no") in profile 1
                        ' fails the first part. A directory record of type TVShow in profile 1
                        ' passes the first part but fails the second, so it is not listed.
                        If ((objXmlElement.SelectSingleNode("//item/folder").InnerText = "no" _
                             And My.Settings.Profile = 0 And Not My.Settings.BasicMode) Or _
                            objXmlElement.SelectSingleNode("//item/folder").InnerText = "yes") _
                            AndAlso (objXmlElement.SelectSingleNode("//item/type").InnerText = MediaType.Movie Or _
                                     objXmlElement.SelectSingleNode("//item/type").InnerText = MediaType.TVShow And _
                                     My.Settings.Profile = 0) Then
                            ' The loaded root element itself is stored, with the record's filename
                            ' as the second argument. objXmlItem is loaded again on the next pass.
                            Medias.Add(objXmlElement, objXmlElement.SelectSingleNode("//item/filename").InnerText, Nothing, Nothing)
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Only a record that fails to parse has its whole directory deleted; any other
                ' failure leaves it on disk, out of the list.
                If TypeOf ex Is XmlException Then Directory.Delete(childDir.FullName, True)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Runs after DoWork returns, stops early or throws. e.Error is not read, so the list is
    ''' redrawn from whatever Medias holds.
    ''' </summary>
    Private Sub bgwScanMedias_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwScanMedias.RunWorkerCompleted
        ' Status 5 to 7 redraws one saga, selection or genre named by the split button's text.
        ' Status 8 and 9 list all sagas or all selections. Any other value redraws the full list.
        Select Case My.Settings.Status
            Case 5
                RefreshMediaListSaga(SplitButtonStatus.Text)
            Case 6
                RefreshMediaListSelection(SplitButtonStatus.Text)
            Case 7
                RefreshMediaListGenre(SplitButtonStatus.Text)
            Case 8
                RefreshMediaListAllSagas()
            Case 9
                RefreshMediaListAllSelections()
            Case Else
                RefreshMediaList(True)
        End Select

        ' Selects the first row. When the list is empty, the failed index access is swallowed.
        Try
            ListViewMedias.Items(0).Selected = True
        Catch ex As Exception

        End Try

        ' Controls are re-enabled last, after the list has been redrawn, whatever happened in the
        ' scan.
        ActivateControls()
    End Sub

#End Region

End Class
