' Builds every display artwork file for one movie item held in XmlInfo and records the item as
' processed. Metadata is fetched when missing or when a reload is forced, and media info is added
' from the first video file. The code then waits for the poster and fanart downloads, composes a
' poster bitmap, and renders a 1920×1080 synopsis background from the image and text nodes of
' CurrentTemplate. It saves the icon, preview and background, writes Dune settings through
' CreateDF, and writes profile-specific copies into the item folder. The order of steps matters
' because preview.jpg, written mid-way, is read again by the profile branches, and the item status
' and index are updated only at the end.
Imports System.IO
Imports System.Xml
Imports AAImageLib
Imports System.Drawing
Imports System.Drawing.Drawing2D
Partial Public Class ProcessForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads and mutates shared form state: XmlInfo (the item document), XmlGroups,
    ''' CurrentTemplate, VideoFiles, ChangeID and the ForceReload flags. Almost every drawing step
    ''' is wrapped in an empty catch, so a missing file or template attribute only leaves that
    ''' element undrawn. Template lookups that sit outside any Try (case or standard size,
    ''' iconview/icon, the profile 1 poster streams) let their exception leave the method.
    ''' </summary>
    Private Sub ProcessMovie()
        Dim ColorConvert As New ColorConverter 'Converts template color values to colors
        Dim TextAlignment As New StringFormat 'Alignment used when drawing text
        Dim TextSize As New SizeF 'Textsize (float) used by measureString
        Dim ShowOriginalTitle As Boolean 'True if the original title is drawn
        ' Because this is set True right here, the runtime overwrite after the media info fetch
        ' depends only on how many video files there are.
        UseDuration = True 'uses duration information from XML MediaInfo for use in the timebar in TVIX icons
        Dim ItemText As String

        ' Folder is the per-item data folder in the workspace. It holds poster.jpg and fanart.jpg,
        ' which are read here, and receives preview.jpg, which is written here and read back by
        ' the profile branches.
        Dim Folder As String = My.Settings.Workspace & "\data\" & XmlInfo.SelectSingleNode("//item/filename").InnerText
        ' IPath is the per-item interface folder that receives icon.aai, the background file and
        ' the Dune settings written by CreateDF.
        Dim IPath As String = My.Settings.Workspace & "\interface\00\99\" & XmlInfo.SelectSingleNode("//item/filename").InnerText

        ' A forced reload keeps an identifier in ChangeID and then deletes the whole info node, so
        ' the check below finds no info and fetches it again.
        If ForceReloadInfo Then
            Try
                ' The IMDb id is kept when the configured movie database differs from the source
                ' recorded in the item, because the native id belongs to the other database. The
                ' comparison relies on implicit conversion between the setting and the node text.
                If My.Settings.MovieDB <> XmlInfo.SelectSingleNode("//info/source").InnerText Then
                    ChangeID = XmlInfo.SelectSingleNode("//info/imdb").InnerText
                Else
                    ChangeID = XmlInfo.SelectSingleNode("//info/id").InnerText
                End If
                ' If there is no info node, SelectSingleNode returns Nothing, the InnerText access
                ' throws and the empty catch leaves everything as it was. ChangeID may then keep
                ' an older value.
                XmlInfo.DocumentElement.RemoveChild(XmlInfo.SelectSingleNode("//info"))
            Catch ex As Exception
            End Try
        End If
        If ForceReloadMediaInfo Then
            Try
                XmlInfo.SelectSingleNode("//info").RemoveChild(XmlInfo.SelectSingleNode("//info/mediainfo"))
            Catch ex As Exception
            End Try
        End If
        If XmlInfo.SelectSingleNode("//info") Is Nothing Then
            SetLabelTask(GetString("104")) 'Retrieving XML information
            ' MovieDB 0 selects GetMovie and any other value selects GetMovie_CP. Whether an info
            ' node now exists is tested on the next check, not taken from these calls.
            If My.Settings.MovieDB = 0 Then
                GetMovie()
            Else
                GetMovie_CP()
            End If
        End If
        ' Only an item that has an info node gets artwork. Otherwise the final Else reports error
        ' string 174 and marks the item ToBeRevised.
        If XmlInfo.SelectSingleNode("//info") IsNot Nothing Then
            If XmlInfo.SelectSingleNode("//info/mediainfo") Is Nothing Then
                'Check xml info, if media info is present, not present then get media info
                SetLabelTask(GetString("106")) 'Retrieving media information
                ' Media info comes from VideoFiles(0) only. ImportNode with True makes a deep copy
                ' owned by XmlInfo, so the node can be appended under //info.
                XmlInfo.SelectSingleNode("//info").AppendChild(XmlInfo.ImportNode(GetMediaInfo(VideoFiles(0)), True))
                ' With exactly one video file (UBound = 0), the runtime is replaced by the
                ' measured duration divided by 60000 and converted to a whole number. A duration
                ' of 5400000 gives 90. With several files the fetched runtime is kept.
                If UseDuration And UBound(VideoFiles) = 0 Then XmlInfo.SelectSingleNode("//info/runtime").InnerText = CInt(Val(XmlInfo.SelectSingleNode("//mediainfo/duration").InnerText / 60000))
            End If
            ' Busy-wait that keeps refreshing the status label until both downloads report not
            ' busy. It must finish before poster.jpg and fanart.jpg are opened below, or they
            ' could be read while incomplete or absent.
            Do While FanartDownload.IsBusy Or PosterDownload.IsBusy
                'Wait until poster and fanart downloads have finished
                SetLabelTask(GetString("107")) '"Waiting for graphics download to finish"
            Loop

            ' CreateDirectory builds every missing level of the interface path and does nothing if
            ' the folder already exists.
            Directory.CreateDirectory(IPath)

            SetLabelTask(GetString("108")) '"Creating poster image"
            Dim Poster As Bitmap
            Dim BorderWidth As Integer 'poster/user profile case only, border in pixels, default templates: 1px
            Dim ImageX, ImageY As Integer 'position in poster image where the cover image starts (top left corner)
            Dim ImageWidth, ImageHeight As Integer 'width and height of cover image
            Dim CaseWidth, CaseHeight As Integer 'width and height of case image
            Dim ImageFile As String 'image file to draw: case image or template icon

            ' The case look is used only when UseCase is set and the profile is 0. Every other
            ' combination takes the standard masked poster path.
            If My.Settings.UseCase And My.Settings.Profile = 0 Then
                'Create poster image using case template
                BorderWidth = CurrentTemplate.Xml.SelectSingleNode("//template/movie/poster/case/size").Attributes.GetNamedItem("border").Value
                ' The case size and inner attributes are read without a Try, so a template lacking
                ' them ends the method with an exception.
                CaseWidth = CurrentTemplate.Xml.SelectSingleNode("//template/movie/poster/case/size").Attributes.GetNamedItem("width").Value
                CaseHeight = CurrentTemplate.Xml.SelectSingleNode("//template/movie/poster/case/size").Attributes.GetNamedItem("height").Value
                ImageWidth = CurrentTemplate.Xml.SelectSingleNode("//template/movie/poster/case/inner").Attributes.GetNamedItem("width").Value
                ImageHeight = CurrentTemplate.Xml.SelectSingleNode("//template/movie/poster/case/inner").Attributes.GetNamedItem("height").Value
                ImageX = CurrentTemplate.Xml.SelectSingleNode("//template/movie/poster/case/inner").Attributes.GetNamedItem("x").Value
                ImageY = CurrentTemplate.Xml.SelectSingleNode("//template/movie/poster/case/inner").Attributes.GetNamedItem("y").Value
                ' The poster canvas is the case size plus the border on each side. A 300×400 case
                ' with border 1 gives a 302×402 bitmap.
                Poster = New Bitmap(CaseWidth + (BorderWidth * 2), CaseHeight + (BorderWidth * 2))
                Dim Graphs As Graphics = Graphics.FromImage(Poster)

                Graphs.InterpolationMode = InterpolationMode.HighQualityBicubic
                Graphs.CompositingQuality = Drawing2D.CompositingQuality.Default

                ' The cover goes in first, at the inner rectangle shifted by the border, so that
                ' the case image drawn next lies on top of it. If poster.jpg is missing, the catch
                ' leaves that area blank and the case is still drawn.
                Try 'Draw cover file
                    ' The stream is closed only after DrawImage has used the image decoded from
                    ' it. The image is used nowhere else.
                    Dim FSTR As New FileStream(Folder & "\poster.jpg", FileMode.Open)
                    Graphs.DrawImage(Image.FromStream(FSTR), ImageX + BorderWidth, ImageY + BorderWidth, ImageWidth, ImageHeight)
                    FSTR.Close()
                Catch DrawErr As Exception
                End Try
                Try 'Draw case file
                    ' The case image is picked by the media source value, as case_<source>.png.
                    ' When no file exists at the path GetImage returns, case_default.png is used
                    ' instead.
                    ImageFile = GetImage("case_" & XmlInfo.SelectSingleNode("//mediainfo/source").InnerText & ".png") 'Get case file based on source from monger package
                    If Not File.Exists(ImageFile) Then ImageFile = GetImage("case_default.png")
                    Graphs.DrawImage(Image.FromFile(NativePath(ImageFile)), BorderWidth, BorderWidth, CaseWidth, CaseHeight)
                Catch DrawErr As Exception
                End Try
            Else
                ' The cover is first rendered at the inner size if the template defines one,
                ' otherwise at the full poster size. CaseWidth and CaseHeight keep this size for
                ' the later redraw into the bordered canvas.
                If Not CurrentTemplate.Xml.SelectSingleNode("//template/movie/poster/standard/inner") Is Nothing Then
                    ImageWidth = CurrentTemplate.Xml.SelectSingleNode("//template/movie/poster/standard/inner").Attributes.GetNamedItem("width").Value
                    ImageHeight = CurrentTemplate.Xml.SelectSingleNode("//template/movie/poster/standard/inner").Attributes.GetNamedItem("height").Value
                Else
                    ImageWidth = CurrentTemplate.Xml.SelectSingleNode("//template/movie/poster/standard/size").Attributes.GetNamedItem("width").Value
                    ImageHeight = CurrentTemplate.Xml.SelectSingleNode("//template/movie/poster/standard/size").Attributes.GetNamedItem("height").Value
                End If
                CaseWidth = ImageWidth
                CaseHeight = ImageHeight
                'First go with masked posters
                'Cover image is resampled to the appropriate size and is masked
                Dim PosterNoBorder As New Bitmap(ImageWidth, ImageHeight)
                ' The cover is drawn onto a separate borderless bitmap first, so MaskImage can
                ' apply the template mask to the cover alone before the border and frame are
                ' added.
                Dim GraphsBorderless As Graphics = Graphics.FromImage(PosterNoBorder)

                GraphsBorderless.InterpolationMode = InterpolationMode.HighQualityBicubic
                GraphsBorderless.CompositingQuality = Drawing2D.CompositingQuality.Default

                Try 'Draw Cover file
                    Dim FSTR As New FileStream(Folder & "\poster.jpg", FileMode.Open)
                    GraphsBorderless.DrawImage(Image.FromStream(FSTR), 0, 0, ImageWidth, ImageHeight)
                    FSTR.Close()
                Catch DrawErr As Exception
                End Try
                Try 'Draw mask image
                    ' The mask path is relative to the template folder. Without a mask entry or
                    ' mask file, the catch leaves the cover unmasked.
                    MaskImage(CurrentTemplate.Path & "\" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/poster/standard/mask").InnerText, PosterNoBorder)
                Catch DrawErr As Exception
                End Try

                'Resize poster image, depending on border present or not
                Try 'detect if border is used in template
                    ' A missing border attribute makes GetNamedItem return Nothing, and the
                    ' resulting exception selects a border of 0.
                    BorderWidth = CurrentTemplate.Xml.SelectSingleNode("//template/movie/poster/standard/size").Attributes.GetNamedItem("border").Value
                Catch ex As Exception
                    BorderWidth = 0
                End Try
                ' From here on ImageWidth and ImageHeight hold the outer size, while CaseWidth and
                ' CaseHeight still hold the cover size measured earlier. These size attributes are
                ' required because no Try surrounds them.
                ImageWidth = CurrentTemplate.Xml.SelectSingleNode("//template/movie/poster/standard/size").Attributes.GetNamedItem("width").Value
                ImageHeight = CurrentTemplate.Xml.SelectSingleNode("//template/movie/poster/standard/size").Attributes.GetNamedItem("height").Value
                Try
                    ImageX = CurrentTemplate.Xml.SelectSingleNode("//template/movie/poster/standard/inner").Attributes.GetNamedItem("x").Value
                Catch ex As Exception
                    ImageX = 0
                End Try
                Try
                    ImageY = CurrentTemplate.Xml.SelectSingleNode("//template/movie/poster/standard/inner").Attributes.GetNamedItem("y").Value
                Catch ex As Exception
                    ImageY = 0
                End Try
                ' Example with size 300×450, border 2 and inner 280×430 at (10,10): the canvas is
                ' 304×454, the masked cover lands at (12,12) with size 280×430, and the frame
                ' covers (2,2) with size 300×450.
                Poster = New Bitmap(ImageWidth + (BorderWidth * 2), ImageHeight + (BorderWidth * 2))
                Dim Graphs As Graphics = Graphics.FromImage(Poster)
                Graphs.InterpolationMode = InterpolationMode.HighQualityBicubic
                Graphs.CompositingQuality = Drawing2D.CompositingQuality.Default
                Try 'Draw resized poster image
                    Graphs.DrawImage(PosterNoBorder, ImageX + BorderWidth, ImageY + BorderWidth, CaseWidth, CaseHeight)
                    ' The frame is drawn after the cover so it overlays it. If the frame file is
                    ' missing, the cover stays without a frame, because both draws share this
                    ' catch.
                    Graphs.DrawImage(Image.FromFile(NativePath(CurrentTemplate.Path & "\" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/poster/standard/frame").InnerText)), BorderWidth, BorderWidth, ImageWidth, ImageHeight)
                Catch DrawErr As Exception
                End Try
            End If

            SetLabelTask(GetString("109")) '"Creating background image"
            ' The synopsis background is always composed at 1920×1080, whatever the profile. The
            ' profile branches later rescale the saved preview to their own sizes.
            Dim BackgroundImage As New Bitmap(1920, 1080)
            Dim GraphicsObject As Graphics = Graphics.FromImage(BackgroundImage)

            GraphicsObject.InterpolationMode = InterpolationMode.HighQualityBicubic
            GraphicsObject.CompositingQuality = Drawing2D.CompositingQuality.Default
            ' Antialiased text rendering applies to every DrawString on this canvas, including the
            ' language badges.
            GraphicsObject.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias

            ' Each template image node must give x, y, width, height and type. A missing or
            ' non-numeric value throws on assignment and the outer catch skips only that node.
            ' Nodes are drawn in document order, so later nodes paint over earlier ones.
            For Each TemplateNode As XmlNode In CurrentTemplate.Xml.SelectNodes("//template/movie/synopsis/image")

                Try
                    ImageX = TemplateNode.Attributes.GetNamedItem("x").Value
                    ImageY = TemplateNode.Attributes.GetNamedItem("y").Value
                    ImageWidth = TemplateNode.Attributes.GetNamedItem("width").Value
                    ImageHeight = TemplateNode.Attributes.GetNamedItem("height").Value
                    Select Case LCase(TemplateNode.Attributes.GetNamedItem("type").Value)
                        Case "poster" 'Cover image
                            Try
                                ' Draws the poster bitmap composed above, scaled into the node
                                ' rectangle, so this works for both the case and the standard
                                ' poster.
                                GraphicsObject.DrawImage(Poster, ImageX, ImageY, ImageWidth, ImageHeight)
                            Catch ex As Exception
                            End Try
                        Case "fanart" 'Fanart image
                            Try
                                ' The fanart is read from the data folder. If the download never
                                ' produced fanart.jpg, the open fails and the node is skipped.
                                Dim FSTR As New System.IO.FileStream(Folder & "\fanart.jpg", System.IO.FileMode.Open)
                                GraphicsObject.DrawImage(Image.FromStream(FSTR), ImageX, ImageY, ImageWidth, ImageHeight)
                                FSTR.Close()
                            Catch ex As Exception
                            End Try
                        Case "static" 'Static image
                            Try
                                ' For static images the node text is a file path relative to the
                                ' template folder.
                                GraphicsObject.DrawImage(Image.FromFile(NativePath(CurrentTemplate.Path & "\" & TemplateNode.InnerText)), ImageX, ImageY, ImageWidth, ImageHeight)
                            Catch ex As Exception
                            End Try
                        Case "vcodec" 'Video codec icon
                            Try
                                ' Media icons are looked up by the raw media info value plus .png
                                ' in the template folder. A resolution of 1080p, for example,
                                ' needs 1080p.png. If there is no such file, nothing is drawn.
                                ImageFile = CurrentTemplate.Path & "\" & XmlInfo.SelectSingleNode("//mediainfo/video/codec").InnerText & ".png"
                                Try
                                    GraphicsObject.DrawImage(Image.FromFile(NativePath(ImageFile)), ImageX, ImageY, ImageWidth, ImageHeight)
                                Catch ex As Exception
                                End Try
                            Catch ex As Exception
                            End Try
                        Case "acodec" 'Audio codec icon
                            Try
                                ImageFile = CurrentTemplate.Path & "\" & XmlInfo.SelectSingleNode("//mediainfo/audio/codec").InnerText & ".png"
                                Try
                                    GraphicsObject.DrawImage(Image.FromFile(NativePath(ImageFile)), ImageX, ImageY, ImageWidth, ImageHeight)
                                Catch ex As Exception
                                End Try
                            Catch ex As Exception
                            End Try
                        Case "format" 'File format icon
                            Try
                                ImageFile = CurrentTemplate.Path & "\" & XmlInfo.SelectSingleNode("//mediainfo/format").InnerText & ".png"
                                Try
                                    GraphicsObject.DrawImage(Image.FromFile(NativePath(ImageFile)), ImageX, ImageY, ImageWidth, ImageHeight)
                                Catch ex As Exception
                                End Try
                            Catch ex As Exception
                            End Try
                        Case "rating"
                            Try
                                ' A "," is turned into ".", the only decimal mark Val reads, and the
                                ' value is rounded to a whole number to name the icon. 7.6 and 7,6
                                ' give 8.png. Math.Round rounds halves to even, so 6.5 gives 6.png.
                                ImageFile = CurrentTemplate.Path & "\" & Math.Round(Val(XmlInfo.SelectSingleNode("//info/rating").InnerText.Replace(",", ".")), 0) & ".png"
                                Try
                                    GraphicsObject.DrawImage(Image.FromFile(NativePath(ImageFile)), ImageX, ImageY, ImageWidth, ImageHeight)
                                Catch ex As Exception
                                End Try
                            Catch ex As Exception
                            End Try
                        Case "channels" 'Nr of channels icon
                            Try
                                ImageFile = CurrentTemplate.Path & "\" & XmlInfo.SelectSingleNode("//mediainfo/audio/channels").InnerText & ".png"
                                Try
                                    GraphicsObject.DrawImage(Image.FromFile(NativePath(ImageFile)), ImageX, ImageY, ImageWidth, ImageHeight)
                                Catch ex As Exception
                                End Try
                            Catch ex As Exception
                            End Try
                        Case "resolution" 'Resolution icon
                            Try
                                ImageFile = CurrentTemplate.Path & "\" & XmlInfo.SelectSingleNode("//mediainfo/video/resolution").InnerText & ".png"
                                Try
                                    GraphicsObject.DrawImage(Image.FromFile(NativePath(ImageFile)), ImageX, ImageY, ImageWidth, ImageHeight)
                                Catch ex As Exception
                                End Try
                            Catch ex As Exception
                            End Try
                        Case "aspect" 'Video ratio icon
                            Try
                                ' The colon becomes an underscore and every "_1" is removed, so
                                ' "16:9" looks for 16_9.png and "1.85:1" looks for 1.85.png.
                                ItemText = XmlInfo.SelectSingleNode("//mediainfo/video/aspectratio").InnerText.Replace(":", "_").Replace("_1", "")
                                ImageFile = CurrentTemplate.Path & "\" & ItemText & ".png"
                                Try
                                    GraphicsObject.DrawImage(Image.FromFile(NativePath(ImageFile)), ImageX, ImageY, ImageWidth, ImageHeight)
                                Catch ex As Exception
                                End Try
                            Catch ex As Exception
                            End Try
                        Case "framerate" 'Framerate icon
                            Try
                                ImageFile = CurrentTemplate.Path & "\" & XmlInfo.SelectSingleNode("//mediainfo/video/framerate").InnerText & ".png"
                                Try
                                    GraphicsObject.DrawImage(Image.FromFile(NativePath(ImageFile)), ImageX, ImageY, ImageWidth, ImageHeight)
                                Catch ex As Exception
                                End Try
                            Catch ex As Exception
                            End Try
                        Case "frequency" 'Frequency icon
                            Try
                                ' The icon name is built from the frame rate and may be doubled
                                ' below for interlaced material.
                                ItemText = XmlInfo.SelectSingleNode("//mediainfo/video/framerate").InnerText
                                ' The bounds are compared as text, character by character, so a
                                ' value such as "29.970" falls between "25" and "30". Interlacing
                                ' is detected only by a resolution ending in "i".
                                If XmlInfo.SelectSingleNode("//mediainfo/video/resolution").InnerText.EndsWith("i") And ItemText <= "30" And ItemText >= "25" Then
                                    'If resolution type is interlaced and framerate between 25 and 30 then double to account for interlace
                                    Try
                                        ' The value is doubled and formatted with two decimals in
                                        ' the current culture. If CDbl cannot parse the text, the
                                        ' retry swaps "." for ",". With "." as the decimal mark,
                                        ' 25 becomes "50.00" and 29.97 becomes "59.94".
                                        ItemText = String.Format("{0:n2}", CDbl(ItemText) * 2)
                                    Catch ex As Exception
                                        ItemText = String.Format("{0:n2}", CDbl(ItemText.Replace(".", ",")) * 2)
                                    End Try
                                End If
                                Try
                                    ' A text ending in "00" loses its last three characters, so
                                    ' "50.00" becomes "50" and the icon is 50hz.png. Text shorter
                                    ' than three characters makes Substring throw, the catch
                                    ' ignores it and the text stays as it was.
                                    If ItemText.EndsWith("00") Then ItemText = ItemText.Substring(0, Len(ItemText) - 3) 'Ensure that only 2 zeroes are present at the end
                                Catch ex As Exception
                                End Try
                                ImageFile = CurrentTemplate.Path & "\" & ItemText & "hz.png"
                                Try
                                    GraphicsObject.DrawImage(Image.FromFile(NativePath(ImageFile)), ImageX, ImageY, ImageWidth, ImageHeight)
                                Catch ex As Exception
                                End Try
                            Catch ex As Exception
                            End Try
                        Case "certification" 'Certification/rating icon
                            ' ImageFile is cleared first so a failed lookup cannot reuse the path
                            ' from an earlier case.
                            ImageFile = Nothing
                            Try
                                ' GetString("0") is compared as a language code. For "en", the
                                ' Certification setting picks between the gb_ and us_ icon sets,
                                ' and any other language uses <code>_<certification>.png.
                                ' Trim('-'c) removes hyphens at both ends of the certification.
                                If GetString("0") = "en" Then
                                    'If language is English use either GB or US certification icon according to settings
                                    If My.Settings.Certification = 0 Then
                                        ImageFile = GetImage("gb_" & XmlInfo.SelectSingleNode("//info/certification").InnerText.Trim("-"c) & ".png")
                                    Else
                                        ImageFile = GetImage("us_" & XmlInfo.SelectSingleNode("//info/certification").InnerText.Trim("-"c) & ".png")
                                    End If
                                Else
                                    'If language is not English use language-specific certification icon
                                    ImageFile = GetImage(GetString("0") & "_" & XmlInfo.SelectSingleNode("//info/certification").InnerText.Trim("-"c) & ".png")
                                End If
                                GraphicsObject.DrawImage(Image.FromFile(NativePath(ImageFile)), ImageX, ImageY, ImageWidth, ImageHeight)
                            Catch ex As Exception
                            End Try
                        Case "country" 'Country flag
                            Try
                                Dim I As Integer
                                Dim X As XmlNode
                                Try
                                    ' The count attribute caps how many flags are drawn. When it
                                    ' is missing, 99 is used, which in practice draws every
                                    ' country.
                                    I = TemplateNode.Attributes.GetNamedItem("count").Value
                                Catch ex As Exception
                                    I = 99
                                End Try

                                ' Every country node anywhere in XmlInfo is taken in document
                                ' order. A missing flag file throws out of the loop, so the flags
                                ' after it are not drawn.
                                For Each X In XmlInfo.SelectNodes("//country")
                                    'Multiple countries may be present. Each flag is positioned one after each other according to settings.
                                    'Maximum number of flags may be selected. The "for each" exits when all selected flags have been drawn
                                    'or all the flags have been drawn. 
                                    ImageFile = GetImage("flag_" & X.InnerText.Trim() & ".png")
                                    GraphicsObject.DrawImage(Image.FromFile(NativePath(ImageFile)), ImageX, ImageY, ImageWidth, ImageHeight)
                                    Try
                                        ' Flags advance by the spacing attribute, downward when
                                        ' direction is vertical and to the right otherwise.
                                        ' Without a direction attribute, the catch advances
                                        ' horizontally. Without a spacing attribute, the catch
                                        ' throws again and drawing stops after the first flag.
                                        If LCase(TemplateNode.Attributes.GetNamedItem("direction").Value) = "vertical" Then
                                            ImageY += CDbl(TemplateNode.Attributes.GetNamedItem("spacing").Value)
                                        Else
                                            ImageX += CDbl(TemplateNode.Attributes.GetNamedItem("spacing").Value)
                                        End If
                                    Catch ex As Exception 'horizontal
                                        ImageX += CDbl(TemplateNode.Attributes.GetNamedItem("spacing").Value)
                                    End Try
                                    ' The counter is checked only after a flag has been drawn, so
                                    ' a count of 0 or less still draws one flag. A count of 2 with
                                    ' three countries draws the first two.
                                    I -= 1
                                    If I <= 0 Then Exit For
                                Next
                            Catch ex As Exception
                            End Try
                    End Select
                Catch ex As Exception
                End Try

            Next

            ' Each text node supplies a rectangle, font, size, color and type, plus optional
            ' style, case and alignment read by the helpers. A bad or missing attribute skips only
            ' that node.
            For Each TemplateNode As XmlNode In CurrentTemplate.Xml.SelectNodes("//template/movie/synopsis/text")
                'Draw eatch textual item as per template definition
                Try
                    ImageX = TemplateNode.Attributes.GetNamedItem("x").Value
                    ImageY = TemplateNode.Attributes.GetNamedItem("y").Value
                    ImageWidth = TemplateNode.Attributes.GetNamedItem("width").Value
                    ImageHeight = TemplateNode.Attributes.GetNamedItem("height").Value

                    Dim TextStyle As FontStyle = GetTextStyle(TemplateNode)
                    Dim TextCase As String = GetTextCase(TemplateNode)
                    ' TextAlignment is replaced for every node, and the Trimming set in the cases
                    ' below changes that object before it is drawn.
                    TextAlignment = GetTextAlignment(TemplateNode)
                    Dim FontObject As New Font(GetFontFamily(TemplateNode.Attributes.GetNamedItem("font").Value), CInt(TemplateNode.Attributes.GetNamedItem("size").Value), TextStyle)
                    ' ColorConverter accepts named colors and #RRGGBB strings from the template,
                    ' and the result is cast to Color for the brush.
                    Dim FontBrush As New SolidBrush(CType(ColorConvert.ConvertFromString(TemplateNode.Attributes.GetNamedItem("color").Value), System.Drawing.Color))
                    Dim TextBox As New RectangleF(ImageX, ImageY, ImageWidth, ImageHeight)
                    Select Case LCase(TemplateNode.Attributes.GetNamedItem("type").Value)
                        Case "static"
                            Try
                                ' Static text is drawn only when its language attribute matches
                                ' the current UI language code. A node without a language
                                ' attribute throws and is never drawn.
                                If GetString("0") = LCase(TemplateNode.Attributes.GetNamedItem("language").Value) Then
                                    ItemText = ChangeTextCase(TemplateNode.InnerText, TextCase)
                                    TextAlignment.Trimming = StringTrimming.EllipsisWord
                                    GraphicsObject.DrawString(ItemText, FontObject, FontBrush, TextBox, TextAlignment)
                                End If
                            Catch ex As Exception
                            End Try
                        Case "title"
                            Try
                                ItemText = ChangeTextCase(XmlInfo.SelectSingleNode("//info/title").InnerText, TextCase)
                                TextAlignment.Trimming = StringTrimming.EllipsisWord
                                GraphicsObject.DrawString(ItemText, FontObject, FontBrush, TextBox, TextAlignment)
                            Catch ex As Exception
                            End Try
                        Case "originaltitle"
                            Try
                                ItemText = ChangeTextCase(XmlInfo.SelectSingleNode("//info/original_title").InnerText, TextCase)
                                Try
                                    ' The comparison with the title applies only when a permanent
                                    ' attribute exists and is not "yes". If the attribute is
                                    ' missing, the catch sets ShowOriginalTitle to True, so the
                                    ' original title is always drawn.
                                    If TemplateNode.Attributes.GetNamedItem("permanent").Value = "yes" Then
                                        ShowOriginalTitle = True
                                    ElseIf ItemText = XmlInfo.SelectSingleNode("//info/title").InnerText Then
                                        ShowOriginalTitle = False
                                    Else
                                        ShowOriginalTitle = True
                                    End If
                                Catch ex As Exception
                                    ShowOriginalTitle = True
                                End Try
                                If ShowOriginalTitle Then
                                    TextAlignment.Trimming = StringTrimming.EllipsisWord
                                    GraphicsObject.DrawString(ItemText, FontObject, FontBrush, TextBox, TextAlignment)
                                End If
                            Catch ex As Exception
                            End Try
                        Case "genres"
                            Try
                                Dim S As String
                                Try
                                    S = TemplateNode.Attributes.GetNamedItem("separator").Value
                                Catch ex As Exception
                                    ' The default separator for genres is " / ", and the joined
                                    ' text is split on the same separator in vertical mode. The
                                    ' director, studio and cast cases below use ", " as their
                                    ' default.
                                    S = " / "
                                End Try
                                Dim D As String
                                Try
                                    D = TemplateNode.Attributes.GetNamedItem("direction").Value
                                Catch ex As Exception
                                    D = "horizontal"
                                End Try
                                Dim X As XmlNode
                                ItemText = ""
                                ' Every genre is appended followed by the separator, and the next
                                ' line cuts at the last separator to remove the trailing one. With
                                ' no genre nodes the text is empty, LastIndexOf returns -1,
                                ' Substring throws and nothing is drawn.
                                For Each X In XmlInfo.SelectNodes("//genre")
                                    ItemText &= X.InnerText.Trim() & S
                                Next
                                ItemText = ItemText.Substring(0, ItemText.LastIndexOf(S))
                                ItemText = ChangeTextCase(ItemText, TextCase)

                                Dim SPC As Integer
                                Dim MRL As Integer
                                Dim C As Integer

                                ' In vertical mode there is one entry per row, each spacing pixels
                                ' apart. MRL is the last row index that fits. Height 100 with
                                ' spacing 30 gives Fix(3.33) - 1 = 2, so at most three rows are
                                ' drawn, at y, y+30 and y+60.
                                If D = "vertical" Then
                                    SPC = TemplateNode.Attributes.GetNamedItem("spacing").Value
                                    MRL = Fix(ImageHeight / SPC) - 1
                                    TextSize.Width = ImageWidth
                                    TextSize.Height = SPC
                                    C = 0
                                    TextAlignment.Trimming = StringTrimming.EllipsisWord

                                    For Each I As String In Split(ItemText, S)
                                        GraphicsObject.DrawString(I, FontObject, FontBrush, New RectangleF(ImageX, ImageY + (C * SPC), ImageWidth, FontObject.Height), TextAlignment)
                                        C += 1
                                        If C > MRL Then
                                            Exit For
                                        End If
                                    Next
                                Else
                                    Dim CC, CL As Integer

                                    TextSize.Width = ImageWidth
                                    TextSize.Height = ImageHeight
                                    ' MeasureString reports in CC how many characters fit in the
                                    ' whole rectangle.
                                    GraphicsObject.MeasureString(ItemText, FontObject, TextSize, TextAlignment, CC, CL)
                                    ' When not everything fits, CC is cut back to the last
                                    ' separator within the fitted text, so no name is cut in half.
                                    ' For "Drama / Comedy / Horror" with 18 characters fitting,
                                    ' the cut lands at index 14 and "Drama / Comedy" is drawn. If
                                    ' the fitted part contains no separator, the index is -1,
                                    ' Substring throws and nothing is drawn.
                                    If CC < ItemText.Length Then
                                        CC = CC - (CC - ItemText.Substring(0, CC).LastIndexOf(S))
                                    End If
                                    GraphicsObject.DrawString(ItemText.Substring(0, CC), FontObject, FontBrush, TextBox, TextAlignment)
                                End If
                            Catch ex As Exception
                            End Try
                        Case "year"
                            Try
                                ItemText = XmlInfo.SelectSingleNode("//info/year").InnerText
                                TextAlignment.Trimming = StringTrimming.EllipsisWord
                                GraphicsObject.DrawString(ItemText, FontObject, FontBrush, TextBox, TextAlignment)
                            Catch ex As Exception
                            End Try
                        Case "runtime"
                            Try
                                Dim TS As TimeSpan = TimeSpan.FromMinutes(Val(XmlInfo.SelectSingleNode("//info/runtime").InnerText))
                                ItemText = TS.Hours & "h" & String.Format("{0:00}", TS.Minutes)
                                If TS.Hours + TS.Minutes Then
                                    TextAlignment.Trimming = StringTrimming.EllipsisWord
                                    GraphicsObject.DrawString(ChangeTextCase(ItemText, TextCase), FontObject, FontBrush, TextBox, TextAlignment)
                                End If
                            Catch ex As Exception
                            End Try
                        Case "rating"
                            Try
                                ItemText = XmlInfo.SelectSingleNode("//info/rating").InnerText
                                TextAlignment.Trimming = StringTrimming.EllipsisWord
                                GraphicsObject.DrawString(ItemText, FontObject, FontBrush, TextBox, TextAlignment)
                            Catch ex As Exception
                            End Try
                        ' Same joining, vertical-row and separator-cut layout as genres, built
                        ' from every director node, with ", " as the default separator.
                        Case "director"
                            Try
                                Dim S As String
                                Try
                                    S = TemplateNode.Attributes.GetNamedItem("separator").Value
                                Catch ex As Exception
                                    S = ", "
                                End Try
                                Dim D As String
                                Try
                                    D = TemplateNode.Attributes.GetNamedItem("direction").Value
                                Catch ex As Exception
                                    D = "horizontal"
                                End Try
                                Dim X As XmlNode
                                ItemText = ""
                                For Each X In XmlInfo.SelectNodes("//director")
                                    ItemText &= X.InnerText.Trim() & S
                                Next
                                ItemText = ItemText.Substring(0, ItemText.LastIndexOf(S))
                                ItemText = ChangeTextCase(ItemText, TextCase)

                                Dim SPC As Integer
                                Dim MRL As Integer
                                Dim C As Integer

                                If D = "vertical" Then
                                    SPC = TemplateNode.Attributes.GetNamedItem("spacing").Value
                                    ' Same row count rule as for genres: MRL + 1 names at most,
                                    ' one per spacing step.
                                    MRL = Fix(ImageHeight / SPC) - 1
                                    TextSize.Width = ImageWidth
                                    TextSize.Height = SPC
                                    C = 0
                                    TextAlignment.Trimming = StringTrimming.EllipsisWord

                                    For Each I As String In Split(ItemText, S)
                                        GraphicsObject.DrawString(I, FontObject, FontBrush, New RectangleF(ImageX, ImageY + (C * SPC), ImageWidth, FontObject.Height), TextAlignment)
                                        C += 1
                                        If C > MRL Then
                                            Exit For
                                        End If
                                    Next
                                Else
                                    Dim CC, CL As Integer

                                    TextSize.Width = ImageWidth
                                    TextSize.Height = ImageHeight
                                    ' As with genres, only whole names up to the last separator
                                    ' that fits are drawn.
                                    GraphicsObject.MeasureString(ItemText, FontObject, TextSize, TextAlignment, CC, CL)
                                    If CC < ItemText.Length Then
                                        CC = CC - (CC - ItemText.Substring(0, CC).LastIndexOf(S))
                                    End If
                                    GraphicsObject.DrawString(ItemText.Substring(0, CC), FontObject, FontBrush, TextBox, TextAlignment)
                                End If
                            Catch ex As Exception
                            End Try
                        ' Same layout as genres, applied to every studio node.
                        Case "studios"
                            Try
                                Dim S As String
                                Try
                                    S = TemplateNode.Attributes.GetNamedItem("separator").Value
                                Catch ex As Exception
                                    S = ", "
                                End Try
                                Dim D As String
                                Try
                                    D = TemplateNode.Attributes.GetNamedItem("direction").Value
                                Catch ex As Exception
                                    D = "horizontal"
                                End Try
                                Dim X As XmlNode
                                ItemText = ""
                                For Each X In XmlInfo.SelectNodes("//studio")
                                    ItemText &= X.InnerText.Trim() & S
                                Next
                                ItemText = ItemText.Substring(0, ItemText.LastIndexOf(S))
                                ItemText = ChangeTextCase(ItemText, TextCase)

                                Dim SPC As Integer
                                Dim MRL As Integer
                                Dim C As Integer

                                If D = "vertical" Then
                                    SPC = TemplateNode.Attributes.GetNamedItem("spacing").Value
                                    ' MRL + 1 studios at most are drawn in vertical mode.
                                    MRL = Fix(ImageHeight / SPC) - 1
                                    TextSize.Width = ImageWidth
                                    TextSize.Height = SPC
                                    C = 0
                                    TextAlignment.Trimming = StringTrimming.EllipsisWord

                                    For Each I As String In Split(ItemText, S)
                                        GraphicsObject.DrawString(I, FontObject, FontBrush, New RectangleF(ImageX, ImageY + (C * SPC), ImageWidth, FontObject.Height), TextAlignment)
                                        C += 1
                                        If C > MRL Then
                                            Exit For
                                        End If
                                    Next
                                Else
                                    Dim CC, CL As Integer

                                    TextSize.Width = ImageWidth
                                    TextSize.Height = ImageHeight
                                    ' Only whole studio names that fit before the last separator
                                    ' are drawn.
                                    GraphicsObject.MeasureString(ItemText, FontObject, TextSize, TextAlignment, CC, CL)
                                    If CC < ItemText.Length Then
                                        CC = CC - (CC - ItemText.Substring(0, CC).LastIndexOf(S))
                                    End If
                                    GraphicsObject.DrawString(ItemText.Substring(0, CC), FontObject, FontBrush, TextBox, TextAlignment)
                                End If
                            Catch ex As Exception
                            End Try
                        Case "tagline"
                            Try
                                ItemText = ChangeTextCase(XmlInfo.SelectSingleNode("//info/tagline").InnerText, TextCase)
                                TextAlignment.Trimming = StringTrimming.EllipsisWord
                                GraphicsObject.DrawString(ItemText, FontObject, FontBrush, TextBox, TextAlignment)
                            Catch ex As Exception
                            End Try
                        Case "saga"
                            Try
                                ' Finds the saga movie entry whose text equals this item's file
                                ' name and draws the name of its parent saga. If the item belongs
                                ' to no saga, ParentNode is read from Nothing, the node throws and
                                ' nothing is drawn. A file name containing a double quote also
                                ' breaks the XPath.
                                ItemText = XmlGroups.SelectSingleNode("//saga/movie[.=""" & XmlInfo.SelectSingleNode("//item/filename").InnerText & """]").ParentNode.SelectSingleNode("name").InnerText
                                TextAlignment.Trimming = StringTrimming.EllipsisWord
                                GraphicsObject.DrawString(ItemText, FontObject, FontBrush, TextBox, TextAlignment)
                            Catch ex As Exception
                            End Try
                        ' Same layout as genres, applied to every actor node, so the cast comes
                        ' out in document order.
                        Case "cast"
                            Try
                                Dim S As String
                                Try
                                    S = TemplateNode.Attributes.GetNamedItem("separator").Value
                                Catch ex As Exception
                                    S = ", "
                                End Try
                                Dim D As String
                                Try
                                    D = TemplateNode.Attributes.GetNamedItem("direction").Value
                                Catch ex As Exception
                                    D = "horizontal"
                                End Try
                                Dim X As XmlNode
                                ItemText = ""
                                For Each X In XmlInfo.SelectNodes("//actor")
                                    ItemText &= X.InnerText.Trim() & S
                                Next
                                ItemText = ItemText.Substring(0, ItemText.LastIndexOf(S))
                                ItemText = ChangeTextCase(ItemText, TextCase)

                                Dim SPC As Integer
                                Dim MRL As Integer
                                Dim C As Integer

                                If D = "vertical" Then
                                    SPC = TemplateNode.Attributes.GetNamedItem("spacing").Value
                                    ' MRL + 1 actors at most are drawn in vertical mode.
                                    MRL = Fix(ImageHeight / SPC) - 1
                                    TextSize.Width = ImageWidth
                                    TextSize.Height = SPC
                                    C = 0
                                    TextAlignment.Trimming = StringTrimming.EllipsisWord

                                    For Each I As String In Split(ItemText, S)
                                        GraphicsObject.DrawString(I, FontObject, FontBrush, New RectangleF(ImageX, ImageY + (C * SPC), ImageWidth, FontObject.Height), TextAlignment)
                                        C += 1
                                        If C > MRL Then
                                            Exit For
                                        End If
                                    Next
                                Else
                                    Dim CC, CL As Integer

                                    TextSize.Width = ImageWidth
                                    TextSize.Height = ImageHeight
                                    ' In horizontal mode, actors are cut at the last whole name
                                    ' that fits the rectangle.
                                    GraphicsObject.MeasureString(ItemText, FontObject, TextSize, TextAlignment, CC, CL)
                                    If CC < ItemText.Length Then
                                        CC = CC - (CC - ItemText.Substring(0, CC).LastIndexOf(S))
                                    End If
                                    GraphicsObject.DrawString(ItemText.Substring(0, CC), FontObject, FontBrush, TextBox, TextAlignment)
                                End If
                            Catch ex As Exception
                            End Try
                        Case "plot"
                            Try
                                ItemText = ChangeTextCase(XmlInfo.SelectSingleNode("//info/plot").InnerText, TextCase)
                                ' Trailing CR/LF characters are trimmed and every remaining LF is
                                ' removed before the text is laid out in rows.
                                ItemText = ItemText.TrimEnd(vbCrLf.ToCharArray()).Replace(vbLf, "")
                                ' Removing any space after punctuation first means the next step
                                ' leaves exactly one space after each mark, whether or not the
                                ' source had one. "Hi.there" and "Hi. there" both become "Hi.
                                ' there".
                                ItemText = ItemText.Replace(". ", ".").Replace("! ", "!").Replace("? ", "?").Replace("; ", ";").Replace(": ", ":").Replace(", ", ",")
                                ItemText = ItemText.Replace(".", ". ").Replace("!", "! ").Replace("?", "? ").Replace(";", "; ").Replace(":", ": ").Replace(",", ", ")
                                ' An ellipsis spread out by the previous step is joined again, so
                                ' "Wait...what" ends as "Wait... what".
                                ItemText = ItemText.Replace(". . . ", "... ")

                                ' The plot needs a spacing attribute, which is the row pitch. MRL
                                ' is the last row index, as in the list layouts. Each row is
                                ' measured against a box of width × spacing.
                                Dim SPC As Integer = TemplateNode.Attributes.GetNamedItem("spacing").Value
                                Dim MRL As Integer = Fix(ImageHeight / SPC) - 1
                                Dim CC, CL As Integer

                                TextSize.Width = ImageWidth
                                TextSize.Height = SPC
                                Dim CP As Integer = 0
                                For I As Integer = 0 To MRL
                                    ' CP marks where the remaining text starts. Each row measures
                                    ' how much of the rest fits on one line.
                                    GraphicsObject.MeasureString(ItemText.Substring(CP), FontObject, TextSize, TextAlignment, CC, CL)
                                    If I <> MRL Then
                                        ' If text still remains beyond the fitted part, CC is cut
                                        ' back to just after the last space in it. For "The quick
                                        ' brown fox" with 12 characters fitting, the space at
                                        ' index 9 gives CC = 10, so the row is "The quick " and
                                        ' the next row starts at "brown". If the fitted part has
                                        ' no space, CC becomes 0, the row stays empty and the same
                                        ' text is tried on the next row.
                                        If (CP + CC) < ItemText.Length - 1 Then
                                            CC = CC - (CC - ItemText.Substring(CP, CC).LastIndexOf(" ")) + 1
                                        End If
                                        GraphicsObject.DrawString(ItemText.Substring(CP, CC), FontObject, FontBrush, New RectangleF(ImageX, ImageY + (I * SPC), ImageWidth, FontObject.Height), TextAlignment)
                                    Else
                                        ' The last row receives all the remaining text with
                                        ' word-ellipsis trimming, so an overlong plot ends in "…"
                                        ' at a word boundary.
                                        TextAlignment.Trimming = StringTrimming.EllipsisWord
                                        GraphicsObject.DrawString(ItemText.Substring(CP), FontObject, FontBrush, New RectangleF(ImageX, ImageY + (I * SPC), ImageWidth, FontObject.Height), TextAlignment)
                                    End If
                                    CP += CC
                                Next
                            Catch ex As Exception
                            End Try
                        Case "channels"
                            Try
                                ItemText = XmlInfo.SelectSingleNode("//mediainfo/audio/channels").InnerText
                                GraphicsObject.DrawString(ItemText, FontObject, FontBrush, TextBox, TextAlignment)
                            Catch ex As Exception
                            End Try
                        Case "resolution"
                            Try
                                ItemText = XmlInfo.SelectSingleNode("//mediainfo/video/resolution").InnerText
                                Try
                                    ' With scantype="no", every trailing 'p' or 'i' is trimmed, so
                                    ' "1080p" is shown as "1080". A missing attribute leaves the
                                    ' text unchanged.
                                    If TemplateNode.Attributes.GetNamedItem("scantype").Value = "no" Then ItemText = ItemText.TrimEnd("pi".ToCharArray)
                                Catch ex As Exception
                                End Try
                                GraphicsObject.DrawString(ItemText, FontObject, FontBrush, TextBox, TextAlignment)
                            Catch ex As Exception
                            End Try
                        Case "aspect"
                            Try
                                ItemText = XmlInfo.SelectSingleNode("//mediainfo/video/aspectratio").InnerText
                                GraphicsObject.DrawString(ItemText, FontObject, FontBrush, TextBox, TextAlignment)
                            Catch ex As Exception
                            End Try
                        Case "framerate"
                            Try
                                ItemText = XmlInfo.SelectSingleNode("//mediainfo/video/framerate").InnerText
                                GraphicsObject.DrawString(ItemText, FontObject, FontBrush, TextBox, TextAlignment)
                            Catch ex As Exception
                            End Try
                        Case "frequency"
                            Try
                                ItemText = XmlInfo.SelectSingleNode("//mediainfo/video/framerate").InnerText
                                ' Same interlace test, doubling and "00" trimming as the frequency
                                ' icon, but the result is drawn as text.
                                If XmlInfo.SelectSingleNode("//mediainfo/video/resolution").InnerText.EndsWith("i") And ItemText <= "30" And ItemText >= "25" Then
                                    'If resolution type is interlaced and framerate between 25 and 30 then double to account for interlace
                                    Try
                                        ItemText = String.Format("{0:n2}", CDbl(ItemText) * 2)
                                    Catch ex As Exception
                                        ItemText = String.Format("{0:n2}", CDbl(ItemText.Replace(".", ",")) * 2)
                                    End Try
                                End If
                                Try
                                    If ItemText.EndsWith("00") Then ItemText = ItemText.Substring(0, Len(ItemText) - 3) 'Ensure that only 2 zeroes are present at the end
                                Catch ex As Exception
                                End Try
                                GraphicsObject.DrawString(ItemText, FontObject, FontBrush, TextBox, TextAlignment)
                            Catch ex As Exception
                            End Try
                    End Select
                Catch ex As Exception
                End Try
            Next

            'Draw language and subtitle icons
            Try
                ' The language badges need a backimage node (badge file, size and step between
                ' badges) and a text node (font, color and a vertical offset of the label within
                ' the badge). Any missing part ends the whole block, subtitles included.
                Dim X As XmlNode = CurrentTemplate.Xml.SelectSingleNode("//template/movie/synopsis/languages/backimage")
                Dim backimage As String = CurrentTemplate.Path & "\" & X.InnerText
                ImageWidth = X.Attributes.GetNamedItem("width").Value
                ImageHeight = X.Attributes.GetNamedItem("height").Value
                Dim ImageSpacing As Integer = X.Attributes.GetNamedItem("spacing").Value
                X = CurrentTemplate.Xml.SelectSingleNode("//template/movie/synopsis/languages/text")
                Dim FontObject As New Font(GetFontFamily(X.Attributes.GetNamedItem("font").Value), CInt(X.Attributes.GetNamedItem("size").Value))
                Dim FontBrush As New SolidBrush(CType(ColorConvert.ConvertFromString(X.Attributes.GetNamedItem("color").Value), System.Drawing.Color))
                Dim LTextOffset As Integer = X.Attributes.GetNamedItem("offset").Value
                ' This centers the shared TextAlignment both ways. Its earlier Trimming settings
                ' are no longer used, because the text loop has finished.
                TextAlignment.Alignment = StringAlignment.Center
                TextAlignment.LineAlignment = StringAlignment.Center
                Dim LDirection As String 'direction in which the language icons are placed
                Dim LCount As Integer 'maximum number of language icons still to draw

                X = CurrentTemplate.Xml.SelectSingleNode("//template/movie/synopsis/languages/audio")
                Try
                    LDirection = X.Attributes.GetNamedItem("direction").Value.ToLower()
                Catch ex As Exception
                    LDirection = "horizontal"
                End Try
                ' The audio node must give x and y. If the audio node is missing, this line throws
                ' and the subtitle badges are skipped as well.
                ImageX = X.Attributes.GetNamedItem("x").Value
                ImageY = X.Attributes.GetNamedItem("y").Value
                Try
                    LCount = X.Attributes.GetNamedItem("count").Value
                    ' A count below 1 becomes 0, so no audio badge is drawn. Without a count
                    ' attribute, up to 3 badges are drawn.
                    If LCount < 1 Then LCount = 0
                Catch ex As Exception
                    LCount = 3
                End Try

                Dim ShownLanguages As String = ""

                ' The audio languages are a '|'-separated list. Each entry is cut to two
                ' characters and drawn as a label on a copy of the badge image.
                For Each S As String In XmlInfo.SelectSingleNode("//mediainfo/audio/languages").InnerText.Split("|"c)
                    'Display all languages in XML AudioInfo
                    If LCount > 0 Then
                        Try
                            Dim TextBox As New RectangleF(ImageX, ImageY + LTextOffset, ImageWidth, ImageHeight)
                            If Len(S) > 2 Then S = S.Substring(0, 2)
                            ' ShownLanguages collects the codes already drawn, so duplicates are
                            ' skipped: "en|en|fr" gives two badges. An empty entry is also
                            ' skipped, because every string contains the empty string, so an empty
                            ' list draws nothing.
                            If Not ShownLanguages.Contains(S) Then
                                GraphicsObject.DrawImage(Image.FromFile(NativePath(backimage)), ImageX, ImageY, ImageWidth, ImageHeight)
                                GraphicsObject.DrawString(S, FontObject, FontBrush, TextBox, TextAlignment)
                                If LDirection = "vertical" Then
                                    ImageY += ImageSpacing
                                Else
                                    ImageX += ImageSpacing
                                End If
                                ' LCount drops only when a badge was actually drawn, so skipped
                                ' duplicates do not use up the limit.
                                LCount -= 1
                                ShownLanguages &= S & "-"
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Next

                ' Subtitle badges use the same backimage, font and offset as the audio badges, but
                ' their own position, direction and count.
                X = CurrentTemplate.Xml.SelectSingleNode("//template/movie/synopsis/languages/subtitles")
                Try
                    LDirection = X.Attributes.GetNamedItem("direction").Value.ToLower()
                Catch ex As Exception
                    LDirection = "horizontal"
                End Try
                ImageX = X.Attributes.GetNamedItem("x").Value
                ImageY = X.Attributes.GetNamedItem("y").Value
                Try
                    LCount = X.Attributes.GetNamedItem("count").Value
                    If LCount < 1 Then LCount = 0
                Catch ex As Exception
                    LCount = 3
                End Try

                ShownLanguages = ""

                ' Same dedupe and limit rules as for audio, applied to the subtitle language list.
                For Each S As String In XmlInfo.SelectSingleNode("//mediainfo/subtitles/languages").InnerText.Split("|"c)
                    'Display all languages in XML SubInfo
                    If LCount > 0 Then
                        Try
                            Dim TextBox As New RectangleF(ImageX, ImageY + LTextOffset, ImageWidth, ImageHeight)
                            If Len(S) > 2 Then S = S.Substring(0, 2)
                            If Not ShownLanguages.Contains(S) Then
                                GraphicsObject.DrawImage(Image.FromFile(NativePath(backimage)), ImageX, ImageY, ImageWidth, ImageHeight)
                                GraphicsObject.DrawString(S, FontObject, FontBrush, TextBox, TextAlignment)
                                If LDirection = "vertical" Then
                                    ImageY += ImageSpacing
                                Else
                                    ImageX += ImageSpacing
                                End If
                                LCount -= 1
                                ShownLanguages &= S & "|"
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Next
            Catch ex As Exception
            End Try

            ' The icon size is required here because no Try surrounds it. The icon is simply the
            ' composed poster scaled to that size.
            ImageWidth = CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/icon").Attributes.GetNamedItem("width").Value
            ImageHeight = CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/icon").Attributes.GetNamedItem("height").Value
            Dim Icon As New Bitmap(ImageWidth, ImageHeight)
            Dim GraphicsIcon As Graphics = Graphics.FromImage(Icon)
            GraphicsIcon.InterpolationMode = InterpolationMode.HighQualityBicubic
            GraphicsIcon.CompositingQuality = Drawing2D.CompositingQuality.Default
            GraphicsIcon.DrawImage(Poster, 0, 0, ImageWidth, ImageHeight)
            ' preview.jpg is written to the data folder before anything else, because the profile
            ' 1 and other profile branches read it back to produce their own background copies.
            SaveJPG(BackgroundImage, Folder & "\preview.jpg", My.Settings.JPGQuality)
            AAI.SaveAAI(Icon, IPath & "\icon.aai")
            ' Only one background format is kept in the interface folder: saving one format
            ' deletes a leftover file of the other.
            If My.Settings.UseAAI Then
                'Store background image in AAI format if AAI instead of JPEG is selected in settings, otherwise store it in JPEG
                AAI.SaveAAI(BackgroundImage, IPath & "\background.aai")
                If File.Exists(IPath & "\background.jpg") Then File.Delete(IPath & "\background.jpg")
            Else
                SaveJPG(BackgroundImage, IPath & "\background.jpg", My.Settings.JPGQuality)
                If File.Exists(IPath & "\background.aai") Then File.Delete(IPath & "\background.aai")
            End If
            ' These bitmaps and graphics are released here. The profile branches below create new
            ' ones in the same variables before using them.
            Poster.Dispose()
            GraphicsIcon.Dispose()
            BackgroundImage.Dispose()
            GraphicsObject.Dispose()

            ' The Dune media URL joins the player-side path and the item file name with a forward
            ' slash.
            Dim DunePath As String = XmlInfo.SelectSingleNode("//item/dunepath").InnerText & "/" & XmlInfo.SelectSingleNode("//item/filename").InnerText

            ' Pipe-separated key=value settings for the item's Dune folder view. The icon scale
            ' comes from the template, and the single Play entry points at DunePath.
            Dim DuneSettings As String = "background_order=before_all|background_path=background.aai|use_icon_view=yes|icon_path=icon.aai|icon_sel_path=icon.aai|" & _
            "icon_scale_factor=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/icon").Attributes.GetNamedItem("scale").Value & _
            "|icon_sel_scale_factor=1|icon_valign=center|" & _
            "paint_captions=no|paint_help_line=no|paint_path_box=no|paint_content_box_background=no|paint_scrollbar=no|paint_icon_selection_box=no|paint_icons=no|" & _
            "system_files=*.aai,*.jpg|item.0.caption=Play|item.0.media_url=" & DunePath
            ' For folder items, several video files point at playlist.m3u and a single file points
            ' at its own name. A BDMV or VIDEO_TS structure leaves the URL at the folder itself.
            ' Non-folder items keep DunePath unchanged.
            If XmlInfo.SelectSingleNode("//item/folder").InnerText = "yes" Then
                If VideoFiles.Count > 1 Then
                    DuneSettings &= "/" & "playlist.m3u"
                ElseIf Not VideoFiles(0).Contains("BDMV") And Not VideoFiles(0).Contains("VIDEO_TS") Then 'if video file and not VIDEO_TS/BDMV structures let Unicorn do forced mode detection
                    DuneSettings &= "/" & VideoFiles(0).Substring(VideoFiles(0).LastIndexOf("\") + 1)
                End If
            End If
            ' The settings are written into the interface folder through CreateDF.
            CreateDF(IPath, DuneSettings)
            Try
                ' A "-" subfolder of the interface folder is deleted with all its contents. If the
                ' folder is absent or the delete fails, the catch ignores it.
                Directory.Delete(IPath & "/-", True)
            Catch ex As Exception
            End Try

            ' Post-processing runs only if icon.aai and at least one background format exist.
            ' Otherwise the item gets error string 175 and the ToBeRevised status.
            If File.Exists(IPath & "\icon.aai") And (File.Exists(IPath & "\background.aai") Or File.Exists(IPath & "\background.jpg")) Then
                'If images are available continue profile specific post processing
                Select Case My.Settings.Profile
                    Case 0 '10 Foot
                        If My.Settings.BasicMode Then
                            Try 'Copy files to actual location if in basic media manager  mode
                                ' Basic mode copies the whole interface folder into the item's own
                                ' folder on disk. The last argument is passed as True.
                                CopyDirectory(IPath, XmlInfo.SelectSingleNode("//item/path").InnerText & "\" & XmlInfo.SelectSingleNode("//item/filename").InnerText, True)
                                ' These settings point the Play item at a path relative to the
                                ' item folder, and system_files=* is set. A non-folder item leaves
                                ' media_url empty.
                                DuneSettings = "background_order=before_all|background_path=background.aai|use_icon_view=yes|icon_path=icon.aai|icon_sel_path=icon.aai|" & _
                                "icon_scale_factor=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/icon").Attributes.GetNamedItem("scale").Value & _
                                "|icon_sel_scale_factor=1|icon_valign=center|" & _
                                "paint_captions=no|paint_help_line=no|paint_path_box=no|paint_content_box_background=no|paint_scrollbar=no|paint_icon_selection_box=no|paint_icons=no|" & _
                                "system_files=*|item.0.caption=Play|item.0.media_url="
                                If XmlInfo.SelectSingleNode("//item/folder").InnerText = "yes" Then
                                    If VideoFiles.Count > 1 Then
                                        DuneSettings &= "playlist.m3u"
                                    ElseIf Not VideoFiles(0).Contains("BDMV") And Not VideoFiles(0).Contains("VIDEO_TS") Then
                                        DuneSettings &= VideoFiles(0).Substring(VideoFiles(0).LastIndexOf("\") + 1)
                                    Else
                                        ' A disc structure points one level up and back into the
                                        ' item folder by name, which refers to the folder holding
                                        ' the BDMV or VIDEO_TS tree.
                                        DuneSettings &= "../" & XmlInfo.SelectSingleNode("//item/filename").InnerText
                                    End If
                                End If
                                CreateDF(XmlInfo.SelectSingleNode("//item/path").InnerText & "\" & XmlInfo.SelectSingleNode("//item/filename").InnerText, DuneSettings)
                                ' The parent folder gets the template's movie background, taken
                                ' from the background attribute of the movie node. Only one format
                                ' is kept, as in the interface folder.
                                If My.Settings.UseAAI Then
                                    'If AAI is enabled in settings convert the template background to AAI
                                    AAI.SaveAAI(System.Drawing.Image.FromFile(NativePath(CurrentTemplate.Path & "\" & CurrentTemplate.Xml.SelectSingleNode("//template/movie").Attributes.GetNamedItem("background").Value)), XmlInfo.SelectSingleNode("//item/path").InnerText & "\background.aai")
                                    If File.Exists(XmlInfo.SelectSingleNode("//item/path").InnerText & "\background.jpg") Then File.Delete(XmlInfo.SelectSingleNode("//item/path").InnerText & "\background.jpg")
                                Else
                                    'Convert Background image to Jpeg
                                    SaveJPG(System.Drawing.Image.FromFile(NativePath(CurrentTemplate.Path & "\" & CurrentTemplate.Xml.SelectSingleNode("//template/movie").Attributes.GetNamedItem("background").Value)), XmlInfo.SelectSingleNode("//item/path").InnerText & "\background.jpg", My.Settings.JPGQuality)
                                    If File.Exists(XmlInfo.SelectSingleNode("//item/path").InnerText & "\background.aai") Then File.Delete(XmlInfo.SelectSingleNode("//item/path").InnerText & "\background.aai")
                                End If
                                ' Grid settings for the parent folder. Columns, rows and the
                                ' content box come from the template's iconview area, and the
                                ' selection box size equals the icon size.
                                DuneSettings = "background_order=before_all|background_path=background.aai|use_icon_view=yes|icon_path=icon.aai|icon_valign=center|" & _
                                "num_cols=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/area/columns").InnerText & _
                                "|num_rows=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/area/rows").InnerText & _
                                "|content_box_x=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/area").Attributes.GetNamedItem("x").Value & _
                                "|content_box_y=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/area").Attributes.GetNamedItem("y").Value & _
                                "|content_box_width=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/area").Attributes.GetNamedItem("width").Value & _
                                "|content_box_height=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/area").Attributes.GetNamedItem("height").Value & _
                                "|content_box_padding_left=0|content_box_padding_right=0|" & _
                                "content_box_padding_top=0|content_box_padding_bottom=0|" & _
                                "icon_selection_box_width=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/icon").Attributes.GetNamedItem("width").Value & _
                                "|icon_selection_box_height=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/icon").Attributes.GetNamedItem("height").Value & _
                                "|paint_captions=no|paint_help_line=no|paint_path_box=no|paint_content_box_background=no|" & _
                                "system_files=*.aai,*.jpg"

                                ' Any failure in basic mode, such as a failed copy or a missing
                                ' template node, silently skips the steps after it.
                                CreateDF(XmlInfo.SelectSingleNode("//item/path").InnerText, DuneSettings)
                            Catch ex As Exception
                            End Try
                        End If
                    Case 1 'Media Manager
                        ' MedSynopsisRes 0 gives a 1280×720 about.jpg, any other value 1920×1080.
                        ' MedPosterRes 0 gives a 156×232 folder.jpg, any other value 269×400.
                        If My.Settings.MedSynopsisRes = 0 Then '0 denotes 720p and 1 1080 resolution
                            BackgroundImage = New Bitmap(1280, 720)
                        Else
                            BackgroundImage = New Bitmap(1920, 1080)
                        End If
                        If My.Settings.MedPosterRes = 0 Then
                            Poster = New Bitmap(156, 232)
                        Else
                            Poster = New Bitmap(269, 400)
                        End If
                        GraphicsObject = Graphics.FromImage(BackgroundImage)
                        GraphicsObject.InterpolationMode = InterpolationMode.HighQualityBicubic
                        GraphicsObject.CompositingQuality = Drawing2D.CompositingQuality.Default
                        ' preview.jpg was just written, but poster.jpg is opened here without a
                        ' Try, so a missing poster file ends the method with an exception before
                        ' the status update.
                        Dim FSTR As New System.IO.FileStream(Folder & "\preview.jpg", System.IO.FileMode.Open)
                        GraphicsObject.DrawImage(Image.FromStream(FSTR), 0, 0, BackgroundImage.Width, BackgroundImage.Height)
                        FSTR.Close()
                        ' about.jpg is the saved preview rescaled to the chosen resolution and
                        ' written into the item's folder.
                        SaveJPG(BackgroundImage, XmlInfo.SelectSingleNode("//item/path").InnerText & "\" & XmlInfo.SelectSingleNode("//item/filename").InnerText & "\about.jpg", My.Settings.JPGQuality)
                        GraphicsIcon = Graphics.FromImage(Poster)
                        GraphicsIcon.InterpolationMode = InterpolationMode.HighQualityBicubic
                        GraphicsIcon.CompositingQuality = Drawing2D.CompositingQuality.Default
                        FSTR = New System.IO.FileStream(Folder & "\poster.jpg", System.IO.FileMode.Open)
                        GraphicsIcon.DrawImage(Image.FromStream(FSTR), 0, 0, Poster.Width, Poster.Height)
                        FSTR.Close()
                        Try
                            'Write folder jpg file. Needed for detail and home screen
                            MaskImage(CurrentTemplate.Path & "\" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/poster/standard/mask").InnerText, Poster)
                            GraphicsIcon.DrawImage(Image.FromFile(NativePath(CurrentTemplate.Path & "\" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/poster/standard/frame").InnerText)), 0, 0, Poster.Width, Poster.Height)
                        Catch ex As Exception
                        End Try
                        SaveJPG(Poster, XmlInfo.SelectSingleNode("//item/path").InnerText & "\" & XmlInfo.SelectSingleNode("//item/filename").InnerText & "\folder.jpg", My.Settings.JPGQuality)
                        BackgroundImage.Dispose()
                        Poster.Dispose()
                        GraphicsObject.Dispose()
                        GraphicsIcon.Dispose()
                    Case Else
                        Try
                            ' Profile 2 gets a 1280×720 tvix.jpg and every other profile
                            ' 1920×1080. Both are rescaled from preview.jpg.
                            If My.Settings.Profile = 2 Then 'media center/extender corrupts poster home screen wrong proportions
                                BackgroundImage = New Bitmap(1280, 720)
                            Else 'occurs for TVIX when using AAI based poster
                                BackgroundImage = New Bitmap(1920, 1080)
                            End If
                            GraphicsObject = Graphics.FromImage(BackgroundImage)
                            GraphicsObject.InterpolationMode = InterpolationMode.HighQualityBicubic
                            GraphicsObject.CompositingQuality = Drawing2D.CompositingQuality.Default
                            Dim FSTR As New System.IO.FileStream(Folder & "\preview.jpg", System.IO.FileMode.Open)
                            GraphicsObject.DrawImage(Image.FromStream(FSTR), 0, 0, BackgroundImage.Width, BackgroundImage.Height)
                            FSTR.Close()
                            SaveJPG(BackgroundImage, XmlInfo.SelectSingleNode("//item/path").InnerText & "\" & XmlInfo.SelectSingleNode("//item/filename").InnerText & "\tvix.jpg", My.Settings.JPGQuality)
                            'For TVIX the resolution of the home screen bitmap (folder.jpg) seems to be problematic as it doesn't always loads on all TVIX players running all revisions,
                            'seems to be a buffer overflow problem. This hires version certainly gives problems
                            'Create home screen poster with a resolution that goes well on both TVIX and HD mediacenters
                            Poster = New Bitmap(138, 186)
                            GraphicsIcon = Graphics.FromImage(Poster)
                            GraphicsIcon.InterpolationMode = InterpolationMode.HighQualityBicubic
                            GraphicsIcon.CompositingQuality = Drawing2D.CompositingQuality.Default
                            FSTR = New System.IO.FileStream(Folder & "\poster.jpg", System.IO.FileMode.Open)
                            GraphicsIcon.DrawImage(Image.FromStream(FSTR), 0, 0, 138, 186)
                            FSTR.Close()
                            SaveJPG(Poster, XmlInfo.SelectSingleNode("//item/path").InnerText & "\" & XmlInfo.SelectSingleNode("//item/filename").InnerText & "\folder.jpg", My.Settings.JPGQuality)
                            ' An empty icon.tvix is created in the item path. File.Create returns
                            ' an open stream, which is closed at once.
                            System.IO.File.Create(XmlInfo.SelectSingleNode("//item/path").InnerText & "\icon.tvix").Close()
                            BackgroundImage.Dispose()
                            Poster.Dispose()
                            GraphicsObject.Dispose()
                            GraphicsIcon.Dispose()
                        Catch ex As Exception
                        End Try
                End Select
                ' Status above 2 is treated as a newly added item. It is added to the
                ' auto-selection group named in the settings only when that name is not empty.
                If XmlInfo.SelectSingleNode("//item/status").InnerText > 2 Then
                    'If item just added to library, move the item to the appropiate selection if enabled
                    If My.Settings.AutoSelect And Not My.Settings.AutoSelectName = "" Then
                        Try
                            ' If no selection has that name, ParentNode is read from Nothing and
                            ' throws, so the item is not added and groups.xml is not saved.
                            MainForm.AddToSelection(XmlGroups.SelectSingleNode("//selection/name[.=""" & My.Settings.AutoSelectName & """]").ParentNode, XmlInfo.SelectSingleNode("//item/filename").InnerText)
                            XmlGroups.Save(My.Settings.Workspace & "\groups.xml")
                        Catch ex As Exception
                        End Try
                    End If
                End If
                ' Any positive status is reset to NotChecked, and a missing date is set to today
                ' in the current culture format, before AddToIndex records the item.
                If XmlInfo.SelectSingleNode("//item/status").InnerText > 0 Then XmlInfo.SelectSingleNode("//item/status").InnerText = MediaStatus.NotChecked
                If XmlInfo.SelectSingleNode("//item/date").InnerText = "" Then XmlInfo.SelectSingleNode("//item/date").InnerText = Date.Today
                'Reflect the item as correctly processed in the index file
                AddToIndex()

            Else
                'Give error
                DisplayError(XmlInfo.SelectSingleNode("//item/filename").InnerText & "|" & GetString("175"))
                ' Reached when the icon or background file is missing after saving. The
                ' ToBeRevised status marks the item for another pass.
                XmlInfo.SelectSingleNode("//item/status").InnerText = MediaStatus.ToBeRevised
            End If

        Else
            'Give error
            DisplayError(XmlInfo.SelectSingleNode("//item/filename").InnerText & "|" & GetString("174"))
            ' Reached when no info node exists even after the fetch attempt, so no artwork is
            ' built.
            XmlInfo.SelectSingleNode("//item/status").InnerText = MediaStatus.ToBeRevised
        End If

    End Sub


End Class
