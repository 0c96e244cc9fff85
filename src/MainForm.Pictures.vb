' Fills the cover and fanart panels with thumbnails for the media in CurrentMedia, then lets the
' user pick or preview one. LoadCovers and LoadFanarts read image entries from the media XML and
' keep a download cache in the workspace cache folder. Each cached file goes into a PictureBox
' whose Tag holds the full-size image URL. The Add*Picture methods move onto the UI thread when
' needed and place each box by counting the panel's children, so the order of additions sets the
' layout. A click moves the panel's highlight Panel behind a picture and copies its Tag, a
' double-click opens ImageForm on that URL, and StopImageLoading aborts LoadImagesThread and waits
' for it to end.
Imports System.IO
Imports CookComputing.XmlRpc
Imports System.Drawing.Imaging
Imports System.Xml
Imports AAImageLib
Imports System.Threading

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one thumbnail per poster entry of CurrentMedia. For series with a banner node in the
    ''' current template, it builds banners instead, and these also go into PanelCovers.
    ''' </summary>
    Private Sub LoadCovers()

        Dim WebClient As New Net.WebClient
        Dim Source As XmlElement
        Dim CachedFile As String
        Dim FileInfo As IO.FileInfo
        Dim File As String
        Dim ID As String
        Dim URL As String
        Dim Picture As PictureBox

        Source = CurrentMedia
        ' An XPath starting with "//" searches the whole owner document, not only the Source
        ' subtree. A missing filename or type node raises NullReferenceException here, outside the
        ' per-image Try blocks.
        File = My.Settings.Workspace & "\data\" & Source.SelectSingleNode("//filename").InnerText


        ' The media type text picks the source of images: attributed preview entries for movies,
        ' plain banner or poster elements for series.
        Select Case Source.SelectSingleNode("//type").InnerText
            Case Constants.MovieDb.Type.Movie
                ' Nothing is loaded until an info node exists anywhere in the document.
                If Not Source.SelectSingleNode("//info") Is Nothing Then
                    For Each Cover As Xml.XmlNode In Source.SelectNodes("//*[@type='poster' and @size='preview']")
                        URL = Cover.Attributes.GetNamedItem("url").Value
                        ID = Cover.Attributes.GetNamedItem("id").Value
                        ' The cache name joins the entry id with the last URL segment, so id 12
                        ' and a URL ending "/abc.jpg" give "poster-12-abc.jpg". The id keeps files
                        ' with the same name apart.
                        CachedFile = My.Settings.Workspace & "\cache\poster-" & ID & "-" & URL.Substring(URL.LastIndexOf("/") + 1)
                        Try
                            ' A zero-length cached file is deleted so the next step downloads it
                            ' again instead of showing an empty image.
                            If IO.File.Exists(CachedFile) Then
                                FileInfo = New FileInfo(CachedFile)
                                If FileInfo.Length = 0 Then
                                    IO.File.Delete(CachedFile)
                                End If
                            End If
                            If Not IO.File.Exists(CachedFile) Then
                                ' The loop waits until the async download has finished, so the
                                ' Exists check below sees the result. Errors of an async download
                                ' go to its completion event rather than being thrown here, so
                                ' that check decides whether a picture is added.
                                WebClient.DownloadFileAsync(New Uri(URL), CachedFile)
                                Do While WebClient.IsBusy
                                    Continue Do
                                Loop
                            End If
                            If IO.File.Exists(CachedFile) Then
                                Picture = New PictureBox
                                Picture.ErrorImage = My.Resources.delete_image_small
                                Picture.InitialImage = My.Resources.download_image_small
                                Picture.BackColor = SystemColors.ActiveBorder
                                ' The 126 by 168 size matches the 126 pixel column step used by
                                ' AddCoverPicture.
                                Picture.Size = New Size(126, 168)
                                Picture.ImageLocation = CachedFile
                                Picture.BorderStyle = BorderStyle.FixedSingle
                                Picture.SizeMode = PictureBoxSizeMode.StretchImage
                                ' The Tag holds the URL with "w185" and "preview" replaced by
                                ' "original"; SelectCover and PreviewCover use it as the full-size
                                ' image address.
                                Picture.Tag = URL.Replace("w185", "original").Replace("preview", "original")
                                Picture.ContextMenuStrip = MenuAddImage

                                AddCoverPicture(Picture)

                            End If
                        Catch ex As Exception
                            ' Any failure for one entry, such as a missing url or id attribute or
                            ' a bad URI, skips only that entry.
                            Continue For
                        End Try
                    Next
                End If

            Case Constants.MovieDb.Type.Serie
                If Not Source.SelectSingleNode("//info") Is Nothing Then
                    ' The current template decides the series layout: with a tv banner node, wide
                    ' banners are shown; otherwise posters are shown.
                    If Not CurrentTemplate.Xml.SelectSingleNode("//template/tv/banner") Is Nothing Then

                        For Each Cover As Xml.XmlNode In Source.GetElementsByTagName("banner")
                            ' Each banner element holds a path relative to the site's cached
                            ' banners folder, and it is appended to that base.
                            URL = "http://www.thetvdb.com/banners/_cache/" & Cover.InnerText
                            ' Banner cache names carry only the "banner-" prefix and the last URL
                            ' segment, with no id.
                            CachedFile = My.Settings.Workspace & "\cache\banner-" & URL.Substring(URL.LastIndexOf("/") + 1)
                            Try
                                If IO.File.Exists(CachedFile) Then
                                    FileInfo = New FileInfo(CachedFile)
                                    If FileInfo.Length = 0 Then
                                        IO.File.Delete(CachedFile)
                                    End If
                                End If
                                If Not IO.File.Exists(CachedFile) Then
                                    WebClient.DownloadFileAsync(New Uri(URL), CachedFile)
                                    Do While WebClient.IsBusy
                                        Continue Do
                                    Loop
                                End If
                                If IO.File.Exists(CachedFile) Then
                                    Picture = New PictureBox
                                    Picture.ErrorImage = My.Resources.delete_image_small
                                    Picture.InitialImage = My.Resources.download_image_small
                                    Picture.BackColor = SystemColors.ActiveBorder
                                    Picture.Size = New Size(300, 55)
                                    Picture.ImageLocation = CachedFile
                                    Picture.BorderStyle = BorderStyle.FixedSingle
                                    Picture.SizeMode = PictureBoxSizeMode.StretchImage
                                    ' Removing "_cache/" turns the thumbnail address into the
                                    ' full-size one, which is kept for preview and selection.
                                    Picture.Tag = URL.Replace("_cache/", "")
                                    Picture.ContextMenuStrip = MenuAddImage

                                    AddBannerPicture(Picture)

                                End If
                            Catch ex As Exception
                                Continue For
                            End Try
                        Next
                    Else
                        ' Series posters use the same "_cache/" base and Tag rule as banners, but
                        ' take the cover size and column layout.
                        For Each Cover As Xml.XmlNode In Source.GetElementsByTagName("poster")
                            URL = "http://www.thetvdb.com/banners/_cache/" & Cover.InnerText
                            CachedFile = My.Settings.Workspace & "\cache\poster-" & URL.Substring(URL.LastIndexOf("/") + 1)
                            Try
                                If IO.File.Exists(CachedFile) Then
                                    FileInfo = New FileInfo(CachedFile)
                                    If FileInfo.Length = 0 Then
                                        IO.File.Delete(CachedFile)
                                    End If
                                End If
                                If Not IO.File.Exists(CachedFile) Then
                                    WebClient.DownloadFileAsync(New Uri(URL), CachedFile)
                                    Do While WebClient.IsBusy
                                        Continue Do
                                    Loop
                                End If
                                If IO.File.Exists(CachedFile) Then
                                    Picture = New PictureBox
                                    Picture.ErrorImage = My.Resources.delete_image_small
                                    Picture.InitialImage = My.Resources.download_image_small
                                    Picture.BackColor = SystemColors.ActiveBorder
                                    Picture.Size = New Size(126, 168)
                                    Picture.ImageLocation = CachedFile
                                    Picture.BorderStyle = BorderStyle.FixedSingle
                                    Picture.SizeMode = PictureBoxSizeMode.StretchImage
                                    Picture.Tag = URL.Replace("_cache/", "")
                                    Picture.ContextMenuStrip = MenuAddImage

                                    AddCoverPicture(Picture)

                                End If
                            Catch ex As Exception
                                Continue For
                            End Try
                        Next
                    End If
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Builds fanart thumbnails in the same way as LoadCovers, but reads filename and type under an
    ''' item element and always adds to PanelFanarts.
    ''' </summary>
    Private Sub LoadFanarts()

        Dim WebClient As New Net.WebClient
        Dim Source As XmlElement
        Dim CachedFile As String
        Dim FileInfo As IO.FileInfo
        Dim File As String
        Dim ID As String
        Dim URL As String
        Dim Picture As PictureBox

        Source = CurrentMedia
        File = My.Settings.Workspace & "\data\" & Source.SelectSingleNode("//item/filename").InnerText


        Select Case Source.SelectSingleNode("//item/type").InnerText
            Case Constants.MovieDb.Type.Movie
                If Not Source.SelectSingleNode("//info") Is Nothing Then
                    ' Only fanart entries marked as preview size are shown; their width is 300,
                    ' matching AddFanartPicture's step.
                    For Each Fanart As Xml.XmlNode In Source.SelectNodes("//*[@type='fanart' and @size='preview']")
                        URL = Fanart.Attributes.GetNamedItem("url").Value
                        ID = Fanart.Attributes.GetNamedItem("id").Value
                        CachedFile = My.Settings.Workspace & "\cache\fanart-" & ID & "-" & URL.Substring(URL.LastIndexOf("/") + 1)
                        Try
                            If IO.File.Exists(CachedFile) Then
                                FileInfo = New FileInfo(CachedFile)
                                If FileInfo.Length = 0 Then
                                    IO.File.Delete(CachedFile)
                                End If
                            End If
                            If Not IO.File.Exists(CachedFile) Then
                                WebClient.DownloadFileAsync(New Uri(URL), CachedFile)
                                Do While WebClient.IsBusy
                                    Continue Do
                                Loop
                            End If
                            If IO.File.Exists(CachedFile) Then
                                Picture = New PictureBox
                                Picture.ErrorImage = My.Resources.delete_image_small
                                Picture.InitialImage = My.Resources.download_image_small
                                Picture.BackColor = SystemColors.ActiveBorder
                                Picture.Size = New Size(300, 168)
                                Picture.ImageLocation = CachedFile
                                Picture.BorderStyle = BorderStyle.FixedSingle
                                Picture.SizeMode = PictureBoxSizeMode.StretchImage
                                ' For movie fanart, "w300" and "preview" are replaced by
                                ' "original" to form the full-size URL.
                                Picture.Tag = URL.Replace("w300", "original").Replace("preview", "original")
                                Picture.ContextMenuStrip = MenuAddImage

                                AddFanartPicture(Picture)

                            End If
                        Catch ex As Exception
                            Continue For
                        End Try
                    Next
                End If

            Case Constants.MovieDb.Type.Serie
                If Not Source.SelectSingleNode("//info") Is Nothing Then
                    For Each FanartEl As Xml.XmlNode In Source.GetElementsByTagName("fanart")
                        URL = "http://www.thetvdb.com/banners/_cache/" & FanartEl.InnerText
                        ' Series fanart is cached under its bare file name, with no prefix or id.
                        CachedFile = My.Settings.Workspace & "\cache\" & URL.Substring(URL.LastIndexOf("/") + 1)
                        Try
                            If IO.File.Exists(CachedFile) Then
                                FileInfo = New FileInfo(CachedFile)
                                If FileInfo.Length = 0 Then
                                    IO.File.Delete(CachedFile)
                                End If
                            End If
                            If Not IO.File.Exists(CachedFile) Then
                                WebClient.DownloadFileAsync(New Uri(URL), CachedFile)
                                Do While WebClient.IsBusy
                                    Continue Do
                                Loop
                            End If
                            If IO.File.Exists(CachedFile) Then
                                Picture = New PictureBox
                                ' Series fanart uses the full-size error and loading images, while
                                ' the other cases use the small ones.
                                Picture.ErrorImage = My.Resources.delete_image
                                Picture.InitialImage = My.Resources.download_image
                                Picture.BackColor = SystemColors.ActiveBorder
                                Picture.Size = New Size(300, 168)
                                Picture.ImageLocation = CachedFile
                                Picture.BorderStyle = BorderStyle.FixedSingle
                                Picture.SizeMode = PictureBoxSizeMode.StretchImage
                                Picture.Tag = URL.Replace("_cache/", "")
                                Picture.ContextMenuStrip = MenuAddImage

                                AddFanartPicture(Picture)

                            End If
                        Catch ex As Exception
                            Continue For
                        End Try
                    Next
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Places a cover in the next column of PanelCovers, calling itself through Invoke when running
    ''' off the UI thread. Invoke blocks until the UI thread has added the box.
    ''' </summary>
    Private Sub AddCoverPicture(ByRef Picture As PictureBox)

        If PanelCovers.InvokeRequired Then
            Dim d As New LoadImagesDelegate(AddressOf AddCoverPicture)
            Me.Invoke(d, Picture)
        Else
            ' Count minus one treats one child as not a picture; the select handlers expect a
            ' Panel among the children. With Count 3 and no scroll, X = 2 * 138 + 6 = 282.
            ' AutoScrollPosition.X is zero or negative, so adding it maps the column to scrolled
            ' client coordinates.
            Picture.Location = New Point(PanelCovers.AutoScrollPosition.X + ((PanelCovers.Controls.Count - 1) * (126 + 12)) + 6, 12)
            AddHandler Picture.Click, AddressOf SelectCover
            AddHandler Picture.DoubleClick, AddressOf PreviewCover

            PanelCovers.Controls.Add(Picture)
        End If

    End Sub

    ''' <summary>
    ''' Adds a banner to PanelCovers in the two-row layout, moving onto the UI thread first when
    ''' needed.
    ''' </summary>
    Private Sub AddBannerPicture(ByRef Picture As PictureBox)

        If PanelCovers.InvokeRequired Then
            Dim d As New LoadImagesDelegate(AddressOf AddBannerPicture)
            Me.Invoke(d, Picture)
        Else
            ' Banners fill two rows column by column. Index 0 gives Left 6 and Top 24, index 1
            ' gives Left 6 and Top 112, and index 2 gives Left 318 and Top 24, with no scroll. As
            ' for covers, AutoScrollPosition.X is added.
            Picture.Left = PanelCovers.AutoScrollPosition.X + Fix((PanelCovers.Controls.Count - 1) / 2) * (300 + 12) + 6
            ' A nonzero Mod result converts to True, so odd indexes go to the lower row.
            If (PanelCovers.Controls.Count - 1) Mod 2 Then
                Picture.Top = 112
            Else
                Picture.Top = 24
            End If
            AddHandler Picture.Click, AddressOf SelectBanner
            AddHandler Picture.DoubleClick, AddressOf PreviewBanner

            PanelCovers.Controls.Add(Picture)
        End If

    End Sub

    Private Sub AddFanartPicture(ByRef Picture As PictureBox)

        If PanelFanarts.InvokeRequired Then
            Dim d As New LoadImagesDelegate(AddressOf AddFanartPicture)
            Me.Invoke(d, Picture)
        Else
            Picture.Location = New Point(PanelFanarts.AutoScrollPosition.X + ((PanelFanarts.Controls.Count - 1) * (300 + 12)) + 6, 12)
            AddHandler Picture.Click, AddressOf SelectFanart
            AddHandler Picture.DoubleClick, AddressOf PreviewFanart

            PanelFanarts.Controls.Add(Picture)
        End If

    End Sub

    ''' <summary>
    ''' Aborts LoadImagesThread if it is running and blocks the caller until it has ended.
    ''' </summary>
    Private Sub StopImageLoading()

        If Not LoadImagesThread Is Nothing Then
            If LoadImagesThread.IsAlive Then
                ' Abort raises ThreadAbortException on that thread. A Catch of Exception there
                ' sees it, but the runtime raises it again when the Catch block ends, so the
                ' loading loop still stops.
                LoadImagesThread.Abort()
                LoadImagesThread.Join()
                Do Until LoadImagesThread.IsAlive = False
                Loop
            End If
        End If

    End Sub

    ''' <summary>
    ''' Marks the clicked cover as the choice by framing it with the first Panel child of
    ''' PanelCovers.
    ''' </summary>
    Private Sub SelectCover(ByVal sender As Object, ByVal e As EventArgs)

        Dim Cover As PictureBox = sender

        For Each Element In PanelCovers.Controls
            If TypeOf Element Is Panel Then
                ' The highlight is 6 pixels up and to the left of the picture, and SendToBack
                ' keeps it behind the box so only its edge shows.
                Element.Left = Cover.Left - 6
                Element.Top = Cover.Top - 6
                Element.SendToBack()
                Element.Visible = True
                ' The highlight's Tag takes the picture's full-size URL, so the chosen image can
                ' be read from the highlight.
                Element.Tag = Cover.Tag
                PanelCovers.ScrollControlIntoView(Element)
                Exit For
            End If
        Next

        ' Once a choice exists, the apply button is updated.
        DisplayApplyButton()

    End Sub

    ''' <summary>
    ''' Same as SelectCover for banners, which share PanelCovers and its highlight Panel.
    ''' </summary>
    Private Sub SelectBanner(ByVal sender As Object, ByVal e As EventArgs)

        Dim Banner As PictureBox = sender

        For Each Element In PanelCovers.Controls
            If TypeOf Element Is Panel Then
                Element.Left = Banner.Left - 6
                Element.Top = Banner.Top - 6
                Element.SendToBack()
                Element.Visible = True
                Element.Tag = Banner.Tag
                PanelCovers.ScrollControlIntoView(Element)
                Exit For
            End If
        Next

        DisplayApplyButton()

    End Sub

    ''' <summary>
    ''' Same as SelectCover, using the highlight Panel inside PanelFanarts.
    ''' </summary>
    Private Sub SelectFanart(ByVal sender As Object, ByVal e As EventArgs)

        Dim Fanart As PictureBox = sender

        For Each Element In PanelFanarts.Controls
            If TypeOf Element Is Panel Then
                Element.Left = Fanart.Left - 6
                Element.Top = Fanart.Top - 6
                Element.SendToBack()
                Element.Visible = True
                Element.Tag = Fanart.Tag
                PanelFanarts.ScrollControlIntoView(Element)
                Exit For
            End If
        Next

        DisplayApplyButton()

    End Sub

    Private Sub PreviewCover(ByVal sender As Object, ByVal e As EventArgs)
        Dim Cover As PictureBox = sender

        ' Loads the full-size URL from the Tag into the modal preview form.
        ImageForm.PicturePreview.ImageLocation = Cover.Tag
        ImageForm.Height = Screen.FromControl(Me).Bounds.Height - 64
        ' The preview is as tall as the screen less 64 pixels, and its width is that height
        ' divided by 1.347. On a 1080 pixel screen, the height is 1016 and the width is 1016 /
        ' 1.347, about 754.
        ImageForm.Width = (Screen.FromControl(Me).Bounds.Height - 64) / 1.347
        ImageForm.Cursor = Cursors.AppStarting
        ImageForm.ShowDialog()

    End Sub

    Private Sub PreviewBanner(ByVal sender As Object, ByVal e As EventArgs)
        Dim Banner As PictureBox = sender

        ImageForm.PicturePreview.ImageLocation = Banner.Tag
        ' Banners are previewed at a fixed 788 by 192 size, whatever the screen.
        ImageForm.Height = 192
        ImageForm.Width = 788
        ImageForm.Cursor = Cursors.AppStarting
        ImageForm.ShowDialog()

    End Sub

    Sub PreviewFanart(ByVal sender As Object, ByVal e As EventArgs)
        Dim Fanart As PictureBox = sender

        ImageForm.PicturePreview.ImageLocation = Fanart.Tag
        ImageForm.Width = Screen.FromControl(Me).Bounds.Width - 64
        ' The preview is as wide as the screen less 64 pixels, and its height is that width
        ' divided by 1.72. On a 1920 pixel screen, the width is 1856 and the height is about 1079.
        ImageForm.Height = (Screen.FromControl(Me).Bounds.Width - 64) / 1.72
        ImageForm.Cursor = Cursors.AppStarting
        ImageForm.ShowDialog()

    End Sub

End Class
