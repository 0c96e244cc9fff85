Imports AAImageLib

Imports System.IO
Imports System.Xml
Imports System.Drawing.Text
Imports System.Drawing.Drawing2D

Partial Public Class ProcessForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads or refreshes the show info and episode media data, then draws every interface image
    ''' and settings file for one show. Most steps swallow errors, so a bad template node usually
    ''' drops one layer rather than stopping the run.
    ''' </summary>
    Private Sub ProcessTVShow()

#Region "@ PROCESS TV SHOWS"

        ' Most of these locals are shared by every section below. X, Y, InnerWidth, InnerHeight,
        ' StringFormat, TextFont and myBrush are set again at the start of each layer. A new layer
        ' type must therefore set every one it reads, rather than rely on what the previous layer
        ' left in them.
        Dim LayoutSize As SizeF
        ' ImageBannerOuter holds the bordered banner or poster until the show icon is made from
        ' it. ImageEpisodeOuter has three roles in turn: the 1920×1080 common canvas, then each
        ' season icon, then each episode thumbnail. ImageEpisode is a fresh copy of the common
        ' canvas for each background, and ImageEpisodeInner is one episode's icon.
        Dim ImageIcon, ImageBannerOuter, ImageBanner, ImageEpisodeInner, ImageEpisodeOuter, ImageEpisode As Bitmap
        ' TextLength and TextHeight receive the charactersFitted and linesFilled outputs of
        ' MeasureString, so TextHeight is a count of lines, not a height in pixels. TextStart is
        ' the read position in the plot text while it is split into lines.
        Dim BorderSize, InnerWidth, InnerHeight, TextLength, TextHeight, TextStart As Integer
        ' Parses the color attribute of the template text nodes, such as a known color name or a
        ' "#RRGGBB" value.
        Dim MyConverter As New ColorConverter
        ' TitleSeparator is the join string for genre and cast lists, and also the separator
        ' between episode number and title. Each of those cases sets its own default when the
        ' template gives none.
        Dim TempString, ItemPath, DuneSettings, TextDirection, TextCase, TitleSeparator As String
        ' grxIconInner draws first on ImageBannerOuter and later on ImageIcon. grxEpisodeBackImage
        ' follows ImageEpisodeOuter through its roles, grxEpisodeInfo draws on each ImageEpisode
        ' copy, and grxEpisodeIcon draws on ImageEpisodeInner.
        Dim grxIconInner, grxEpisodeIcon, grxBanner, grxEpisodeInfo, grxEpisodeBackImage As Graphics
        ' Counter is the zero-based line or item index and MaxLines is the last index allowed. A
        ' block therefore draws at most MaxLines + 1 lines.
        Dim Counter, MaxLines As Integer
        Dim ImagePath As String
        ' Source art from the data folder is read through a FileStream, and the stream is closed
        ' right after a successful draw.
        Dim ImageStream As FileStream
        Dim X, Y As Integer
        Dim FontStyle As FontStyle
        Dim LanguageArray() As String
        ' Language badge layout: each badge is ImageWidth × ImageHeight at (LanguageX, LanguageY),
        ' and the position moves by ImageSpacing after each badge is drawn. MaxLanguageCount
        ' counts down the badges still allowed in the current row.
        Dim MaxLanguageCount, ImageWidth, ImageHeight, ImageSpacing, LanguageX, LanguageY As Integer
        ' LanguagesNode points in turn at the backimage, text, audio and subtitles nodes of the
        ' languages block.
        Dim SeasonIconNode, LanguagesNode As XmlNode
        Dim Line As String
        ' LabelOffset moves a text box down by that many pixels, or up when negative, relative to
        ' the image it labels. It is used for the season number and for the language codes.
        Dim LabelOffset As Integer
        Dim LanguageDirection As String
        ' TextOffset is the spacing attribute: the pixel step from the top of one line to the top
        ' of the next, in vertical lists and in plots.
        Dim TextOffset As Integer
        ' DunePath is the prefix put before each episode's relative file path in the media_url of
        ' its settings file.
        Dim DunePath As String

        Dim TVShowDirectory As String
        Dim InterfaceDirectory As String

        Dim myBrush As SolidBrush
        Dim TextFont As Font
        Dim StringFormat As StringFormat
        Dim MyRec As Rectangle

        ' A New Color equals Color.Empty. It is used only as the fallback brush color when the
        ' color conversion gives Nothing.
        Dim ForegroundColor As New Color

        ' Holds the two-letter codes already drawn in the current badge row. It is cleared before
        ' each row.
        Dim ShownLanguages As String
        Dim Runtime As TimeSpan

        ' EpisodesNode is the loop variable of each episode loop, and at the end it holds the
        ' first episode for the preview.
        Dim EpisodesNode As XmlNode


        ' Cached show data (data.xml and downloaded images) lives under the workspace, keyed by
        ' the item's filename.
        TVShowDirectory = My.Settings.Workspace & "\data\" & _
            XmlInfo.SelectSingleNode("//item/filename").InnerText

        ' Every generated image and settings file for the show goes under this folder. The
        ' show-level files sit directly inside it, then comes a two-character season folder, and
        ' inside that one folder per episode key. The data folder above keeps the source art and
        ' data.xml apart from this output.
        InterfaceDirectory = My.Settings.Workspace & "\interface\01\" & _
            XmlInfo.SelectSingleNode("//item/filename").InnerText

        ' Keeps the show id in ChangeID before dropping the info block, so the next test sees no
        ' info and downloads it fresh. The Catch covers a document that has no info block yet.
        If ForceReloadInfo = True Then
            Try
                ChangeID = XmlInfo.SelectSingleNode("//info/id").InnerText
                ' RemoveChild succeeds only when the info element is a direct child of the
                ' document element. Otherwise it throws, the Catch swallows the error, the block
                ' stays, and the refresh path below is taken instead of a full download.
                XmlInfo.DocumentElement.RemoveChild(XmlInfo.SelectSingleNode("//info"))
            Catch ex As Exception
            End Try
        End If

        ' With no info block the show is fetched whole; otherwise the existing data is refreshed.
        If XmlInfo.SelectSingleNode("//info") Is Nothing Then
            ' GetTVShow is expected to add an info block to XmlInfo. The test further down checks
            ' again, so if no block was added the show goes straight to the error branch at the
            ' end.
            SetLabelTask(GetString("104")) 'Downloading info.xml
            GetTVShow()
        Else
            SetLabelTask(GetString("117"))
            ' Reached when an info block exists, either because no reload was asked for or because
            ' removing the block threw.
            UpdateTVShow()
        End If

        '; Process Interface
        '; =========================================================================
        If Not XmlInfo.SelectSingleNode("//info") Is Nothing Then

            '; Get Episodes MediaInfo Nodes
            For Each EpisodesNode In XmlInfo.GetElementsByTagName("episode")
                ' Dropping mediainfo makes the check below read it again. The Catch covers
                ' episodes that have none yet.
                If ForceReloadMediaInfo Then
                    Try
                        EpisodesNode.RemoveChild(EpisodesNode.SelectSingleNode("mediainfo"))
                    Catch ex As Exception
                    End Try
                End If
                ' This is tested for each episode on every run, so an episode added since the last
                ' run gets media info without a forced reload.
                If EpisodesNode.SelectSingleNode("mediainfo") Is Nothing Then

                    ' This loop has no Try. An episode without a season or episode attribute, or
                    ' without a file child, throws out of the method before data.xml is saved.
                    SetLabelTask(GetString("106") & " (" _
                                    & EpisodesNode.Attributes.GetNamedItem("season").Value & "x" _
                                        & EpisodesNode.Attributes.GetNamedItem("episode").Value & ")")
                    ' ImportNode makes a copy owned by XmlInfo; AppendChild rejects a node that
                    ' belongs to another document.
                    EpisodesNode.AppendChild(XmlInfo.ImportNode(GetMediaInfo(EpisodesNode.SelectSingleNode("file").InnerText), True))
                End If
            Next

            ' Saved before any drawing, so the refreshed info and media data are kept even if
            ' drawing later fails.
            XmlInfo.Save(TVShowDirectory & "\data.xml")

            ' Blocks until neither FanartDownload nor PosterDownload is busy, so the image files
            ' are not read before both finish.
            While FanartDownload.IsBusy Or PosterDownload.IsBusy
                SetLabelTask(GetString("107")) 'Downloading images
            End While

            '; Create Interface directory
            Directory.CreateDirectory(InterfaceDirectory)

            '; ProcessBanner
            SetLabelTask(GetString("108")) 'Processing banner/poster
            ' A template with a banner node builds a banner; otherwise it builds a poster. The
            ' result goes into ImageBannerOuter either way.
            If CurrentTemplate.Xml.SelectSingleNode("//template/tv/banner") Is Nothing = False Then 'Banner

                ' Without an inner node, the image fills the whole size area.
                If CurrentTemplate.Xml.SelectSingleNode("//template/tv/banner/inner") Is Nothing = False Then
                    ' Template sizes are attribute strings that are converted to Integer on
                    ' assignment. This part has no Try, so a width or height that is absent or not
                    ' a number throws out of the method. That happens after data.xml was saved and
                    ' before any interface file is written.
                    InnerWidth = CurrentTemplate.Xml.SelectSingleNode("//template/tv/banner/inner").Attributes.GetNamedItem("width").Value
                    InnerHeight = CurrentTemplate.Xml.SelectSingleNode("//template/tv/banner/inner").Attributes.GetNamedItem("height").Value
                Else
                    ' With no inner node the inner box equals the size box. The x and y lookups
                    ' further down then fail into their Catch and become 0, so the art fills the
                    ' frame area exactly.
                    InnerWidth = CurrentTemplate.Xml.SelectSingleNode("//template/tv/banner/size").Attributes.GetNamedItem("width").Value
                    InnerHeight = CurrentTemplate.Xml.SelectSingleNode("//template/tv/banner/size").Attributes.GetNamedItem("height").Value
                End If

                Dim TempWidth, TempHeight As Integer
                ' Keeps the inner size, because InnerWidth and InnerHeight are reused below for
                ' the outer size.
                TempWidth = InnerWidth : TempHeight = InnerHeight

                ' ImageBanner is sized to the inner box, so the art is scaled to the inner size
                ' before it is placed in the bordered composite.
                ImageBanner = New Bitmap(InnerWidth, InnerHeight)
                ' Bicubic interpolation is used because the source art is almost always scaled to
                ' a different size here.
                grxBanner = Graphics.FromImage(ImageBanner)
                grxBanner.InterpolationMode = InterpolationMode.HighQualityBicubic
                grxBanner.CompositingQuality = CompositingQuality.Default

                Try
                    ' If banner.jpg cannot be opened, ImageBanner stays a blank transparent
                    ' bitmap.
                    ImageStream = New FileStream(TVShowDirectory & "\banner.jpg", FileMode.Open)
                    ' The art is stretched to exactly the inner box, with no aspect ratio kept. A
                    ' 758×140 banner drawn into 400×100 is scaled by about 0.53 across and 0.71
                    ' down.
                    grxBanner.DrawImage(System.Drawing.Image.FromStream(ImageStream), 0, 0, InnerWidth, InnerHeight)
                    ImageStream.Close()
                Catch ex As Exception
                End Try
                Try
                    ' A missing mask node or mask file leaves the banner unmasked.
                    MaskImage(CurrentTemplate.Path & "\" & CurrentTemplate.Xml.SelectSingleNode("//template/tv/banner/mask").InnerText, ImageBanner)
                Catch ex As Exception

                End Try

                Try
                    ' border is read from the size node. When the attribute is missing or the text
                    ' is not a number, it becomes 0 and the outer bitmap is exactly the size box.
                    BorderSize = CurrentTemplate.Xml.SelectSingleNode("//template/tv/banner/size").Attributes.GetNamedItem("border").Value
                Catch ex As Exception
                    BorderSize = 0
                End Try

                ' From here on, InnerWidth and InnerHeight hold the size box, which is the box the
                ' frame is drawn to. The inner image keeps its own size through TempWidth and
                ' TempHeight.
                InnerWidth = CurrentTemplate.Xml.SelectSingleNode("//template/tv/banner/size").Attributes.GetNamedItem("width").Value
                InnerHeight = CurrentTemplate.Xml.SelectSingleNode("//template/tv/banner/size").Attributes.GetNamedItem("height").Value

                Try
                    ' x and y are offsets of the inner image inside the size box. A missing inner
                    ' node makes SelectSingleNode return Nothing and the attribute read throw, so
                    ' both fall back to 0.
                    X = CurrentTemplate.Xml.SelectSingleNode("//template/tv/banner/inner").Attributes.GetNamedItem("x").Value
                Catch ex As Exception
                    X = 0
                End Try
                Try
                    Y = CurrentTemplate.Xml.SelectSingleNode("//template/tv/banner/inner").Attributes.GetNamedItem("y").Value
                Catch ex As Exception
                    Y = 0
                End Try
                ' The outer bitmap adds the border on every side. Example: size 400×100 with
                ' border 5 gives 410×110.
                ImageBannerOuter = New Bitmap(InnerWidth + (BorderSize * 2), InnerHeight + (BorderSize * 2))

                ' grxIconInner builds the bordered composite. The same variable is later pointed
                ' at the show icon.
                grxIconInner = Graphics.FromImage(ImageBannerOuter)
                grxIconInner.InterpolationMode = InterpolationMode.HighQualityBicubic
                grxIconInner.CompositingQuality = CompositingQuality.Default
                Try
                    ' The inner image goes at its template offset inside the border, and the frame
                    ' is drawn after it so the frame overlays the edges. If the first draw fails,
                    ' the frame is skipped.
                    grxIconInner.DrawImage(ImageBanner, X + BorderSize, Y + BorderSize, TempWidth, TempHeight)
                    ' The frame covers the size box at the border offset. Example: size 400×100,
                    ' border 5, inner 380×90 at x 10, y 5. The outer bitmap is 410×110, the art is
                    ' drawn at (15, 10) as 380×90, and the frame at (5, 5) as 400×100. The 5-pixel
                    ' band around the frame stays transparent.
                    grxIconInner.DrawImage(Image.FromFile(NativePath(CurrentTemplate.Path & "\" & CurrentTemplate.Xml.SelectSingleNode("//template/tv/banner/frame").InnerText)), BorderSize, BorderSize, InnerWidth, InnerHeight)
                Catch ex As Exception
                End Try
            Else 'Poster
                ' The poster branch mirrors the banner branch step for step, reading the poster
                ' nodes and poster.jpg instead. The same rules apply, including the size lookups
                ' that are not inside a Try.
                If CurrentTemplate.Xml.SelectSingleNode("//template/tv/poster/inner") Is Nothing = False Then
                    InnerWidth = CurrentTemplate.Xml.SelectSingleNode("//template/tv/poster/inner").Attributes.GetNamedItem("width").Value
                    InnerHeight = CurrentTemplate.Xml.SelectSingleNode("//template/tv/poster/inner").Attributes.GetNamedItem("height").Value
                Else
                    InnerWidth = CurrentTemplate.Xml.SelectSingleNode("//template/tv/poster/size").Attributes.GetNamedItem("width").Value
                    InnerHeight = CurrentTemplate.Xml.SelectSingleNode("//template/tv/poster/size").Attributes.GetNamedItem("height").Value
                End If

                ' Keeps the inner size, because InnerWidth and InnerHeight are reused below for
                ' the outer size.
                Dim TempWidth, TempHeight As Integer
                TempWidth = InnerWidth : TempHeight = InnerHeight

                ImageBanner = New Bitmap(InnerWidth, InnerHeight)
                grxBanner = Graphics.FromImage(ImageBanner)
                grxBanner.InterpolationMode = InterpolationMode.HighQualityBicubic
                grxBanner.CompositingQuality = CompositingQuality.Default

                Try
                    ' If poster.jpg cannot be opened, ImageBanner stays a blank transparent
                    ' bitmap.
                    ImageStream = New FileStream(TVShowDirectory & "\poster.jpg", FileMode.Open)
                    ' Stretched to the inner box like the banner, with no aspect ratio kept.
                    grxBanner.DrawImage(System.Drawing.Image.FromStream(ImageStream), 0, 0, InnerWidth, InnerHeight)
                    ImageStream.Close()
                Catch ex As Exception
                End Try
                Try
                    ' A missing mask node or mask file leaves the poster unmasked, as for the
                    ' banner.
                    MaskImage(CurrentTemplate.Path & "\" & CurrentTemplate.Xml.SelectSingleNode("//template/tv/poster/mask").InnerText, ImageBanner)
                Catch ex As Exception

                End Try

                Try
                    ' Defaults to 0 when the size node has no usable border attribute.
                    BorderSize = CurrentTemplate.Xml.SelectSingleNode("//template/tv/poster/size").Attributes.GetNamedItem("border").Value
                Catch ex As Exception
                    BorderSize = 0
                End Try

                InnerWidth = CurrentTemplate.Xml.SelectSingleNode("//template/tv/poster/size").Attributes.GetNamedItem("width").Value
                InnerHeight = CurrentTemplate.Xml.SelectSingleNode("//template/tv/poster/size").Attributes.GetNamedItem("height").Value

                Try
                    ' Offsets of the poster inside the size box. They are 0 when there is no inner
                    ' node.
                    X = CurrentTemplate.Xml.SelectSingleNode("//template/tv/poster/inner").Attributes.GetNamedItem("x").Value
                Catch ex As Exception
                    X = 0
                End Try
                Try
                    Y = CurrentTemplate.Xml.SelectSingleNode("//template/tv/poster/inner").Attributes.GetNamedItem("y").Value
                Catch ex As Exception
                    Y = 0
                End Try
                ' The outer bitmap adds the border on every side, as for the banner.
                ImageBannerOuter = New Bitmap(InnerWidth + (BorderSize * 2), InnerHeight + (BorderSize * 2))

                grxIconInner = Graphics.FromImage(ImageBannerOuter)
                grxIconInner.InterpolationMode = InterpolationMode.HighQualityBicubic
                grxIconInner.CompositingQuality = CompositingQuality.Default
                Try
                    ' The frame is drawn after the inner image so it overlays the edges.
                    grxIconInner.DrawImage(ImageBanner, X + BorderSize, Y + BorderSize, TempWidth, TempHeight)
                    ' The frame covers the size box at the border offset, leaving a band of
                    ' BorderSize pixels around it untouched.
                    grxIconInner.DrawImage(Image.FromFile(NativePath(CurrentTemplate.Path & "\" & CurrentTemplate.Xml.SelectSingleNode("//template/tv/poster/frame").InnerText)), BorderSize, BorderSize, InnerWidth, InnerHeight)
                Catch ex As Exception
                End Try
            End If

            ' Fixed 1920×1080 canvas; every x, y, width and height in the synopsis sections of the
            ' template is in this space.
            ImageEpisodeOuter = New Bitmap(1920, 1080)
            ' The canvas uses bicubic scaling for image layers and antialiased text for text
            ' layers. The bitmap starts fully transparent, so any spot no layer covers stays
            ' transparent.
            grxEpisodeBackImage = Graphics.FromImage(ImageEpisodeOuter)
            grxEpisodeBackImage.InterpolationMode = InterpolationMode.HighQualityBicubic
            grxEpisodeBackImage.CompositingQuality = CompositingQuality.Default
            grxEpisodeBackImage.TextRenderingHint = TextRenderingHint.AntiAlias

            ' Layers are drawn in template order, so later image nodes cover earlier ones. A node
            ' missing any of x, y, width, height or type is skipped.
            For Each TempNode As XmlNode In CurrentTemplate.Xml.SelectNodes("//template/tv/synopsis/common/image")
                Try
                    ' Layer geometry is in canvas pixels. GetNamedItem returns Nothing for a
                    ' missing attribute, and reading .Value then throws into the outer Catch, so
                    ' the layer is skipped. A value that is not a number throws on conversion in
                    ' the same way.
                    X = TempNode.Attributes.GetNamedItem("x").Value
                    Y = TempNode.Attributes.GetNamedItem("y").Value
                    InnerWidth = TempNode.Attributes.GetNamedItem("width").Value
                    InnerHeight = TempNode.Attributes.GetNamedItem("height").Value

                    ' The type is lowercased, so "Banner" and "banner" match alike. A type not
                    ' listed here falls through the Select and draws nothing.
                    Select Case LCase(TempNode.Attributes.GetNamedItem("type").Value)
                        Case "banner" '; Draw Banner on Background Image
                            Try
                                ' Draws the bordered composite scaled to the node box. For
                                ' example, a 410×110 composite in a 205×55 box is drawn at half
                                ' size.
                                grxEpisodeBackImage.DrawImage(ImageBannerOuter, X, Y, InnerWidth, InnerHeight)
                            Catch ex As Exception
                            End Try
                        ' Draws the same ImageBannerOuter as "banner"; which one it holds depends
                        ' on the template branch above.
                        Case "poster"
                            Try
                                grxEpisodeBackImage.DrawImage(ImageBannerOuter, X, Y, InnerWidth, InnerHeight)
                            Catch ex As Exception
                            End Try
                        Case "fanart"
                            Try
                                ' fanart.jpg is opened from the data folder each time a fanart
                                ' node appears. If the file is absent, the layer is skipped and
                                ' the layers drawn earlier show through.
                                ImageStream = New FileStream(TVShowDirectory & "\fanart.jpg", FileMode.Open)
                                grxEpisodeBackImage.DrawImage(System.Drawing.Image.FromStream(ImageStream), X, Y, InnerWidth, InnerHeight)
                                ImageStream.Close()
                            Catch ex As Exception
                            End Try
                        Case "rating"
                            ' Val accepts only a period as the decimal mark, whatever the culture,
                            ' and stops at the first character it cannot read. That is why a comma
                            ' is replaced first: "7,8" reads as 7.8 and gives "8.png".
                            Try
                                ' The rating is rounded to a whole number to pick "<n>.png" from
                                ' the template folder. Math.Round rounds halves to even, so 6.5
                                ' gives "6.png" and 7.5 gives "8.png".
                                ImagePath = CurrentTemplate.Path & "\" & Math.Round(Val(XmlInfo.SelectSingleNode _
                                           ("//info/rating").InnerText.Replace _
                                           (",", ".")), 0) & ".png"
                                grxEpisodeBackImage.DrawImage(Image.FromFile(NativePath(ImagePath)), X, Y, InnerWidth, InnerHeight)
                            Catch ex As Exception
                            End Try
                        Case "static"
                            Try
                                ' The node text is a file name relative to the template folder,
                                ' and the image is scaled to the node box.
                                grxEpisodeBackImage.DrawImage(Image.FromFile(NativePath(CurrentTemplate.Path & "\" & TempNode.InnerText)), X, Y, InnerWidth, InnerHeight)
                            Catch
                            End Try
                    End Select
                Catch ex As Exception
                End Try
            Next

            For Each TempNode As XmlNode In CurrentTemplate.Xml.SelectNodes("//template/tv/synopsis/common/text")
                Try
                    ' StringFormat is replaced by GetTextAlignment a few lines down, and
                    ' LayoutSize is reset to 0×0, so nothing set by the previous text node carries
                    ' over.
                    StringFormat = New StringFormat
                    LayoutSize = Nothing

                    X = TempNode.Attributes.GetNamedItem("x").Value
                    Y = TempNode.Attributes.GetNamedItem("y").Value
                    InnerWidth = TempNode.Attributes.GetNamedItem("width").Value
                    InnerHeight = TempNode.Attributes.GetNamedItem("height").Value
                    FontStyle = GetTextStyle(TempNode)
                    TextCase = GetTextCase(TempNode)
                    StringFormat = GetTextAlignment(TempNode)

                    ' The size is in points, the default unit of this Font constructor. CInt
                    ' rounds a fractional size half to even, so "12.5" gives 12. A missing font,
                    ' size or color attribute throws, and the whole node is skipped.
                    TextFont = New Font(GetFontFamily(TempNode.Attributes.GetNamedItem("font").Value), CInt(TempNode.Attributes.GetNamedItem("size").Value), FontStyle)
                    ' Falls back to ForegroundColor when the conversion returns Nothing.
                    myBrush = New SolidBrush(If(MyConverter.ConvertFromString(TempNode.Attributes.GetNamedItem("color").Value), ForegroundColor))
                    ' MyRec is the layout box: DrawString wraps inside it and clips at its edges,
                    ' following the node's StringFormat.
                    MyRec = New Rectangle(X, Y, InnerWidth, InnerHeight)


                    ' Every text type draws inside its own Try, so a missing info value drops only
                    ' that text and the loop goes on with the next node.
                    Select Case LCase(TempNode.Attributes.GetNamedItem("type").Value)
                        Case "static"

                            Try
                                ' Static text is drawn only when its language attribute matches
                                ' GetString("0"), so a template can hold one static node per
                                ' language.
                                If GetString("0") = LCase(TempNode.Attributes.GetNamedItem("language").Value) Then
                                    TempString = ChangeTextCase(TempNode.InnerText, TextCase)
                                    grxEpisodeBackImage.DrawString(TempString, TextFont, myBrush, MyRec, StringFormat)
                                End If
                            Catch
                            End Try
                        Case "title"
                            Try
                                ' The show title comes from //info/title with only its case
                                ' changed. Long titles wrap inside MyRec.
                                TempString = ChangeTextCase(XmlInfo.SelectSingleNode("//info/title").InnerText, TextCase)
                                grxEpisodeBackImage.DrawString(TempString, TextFont, myBrush, MyRec, StringFormat)
                            Catch
                            End Try

                        Case "genres"

                            Try
                                Try
                                    ' Genres default to " / " as separator and to the horizontal
                                    ' layout.
                                    TitleSeparator = TempNode.Attributes.GetNamedItem("separator").Value
                                Catch ex As Exception
                                    TitleSeparator = " / "
                                End Try
                                Try
                                    ' The direction is compared as written, with no lowercasing,
                                    ' so only "vertical" selects the line layout. "Vertical" falls
                                    ' back to the horizontal branch.
                                    TextDirection = TempNode.Attributes.GetNamedItem("direction").Value
                                Catch ex As Exception
                                    TextDirection = "horizontal"
                                End Try

                                TempString = ""

                                ' The XPath "//genre" collects genre elements from the whole
                                ' document in document order, not only those under info. Each one
                                ' is trimmed and followed by the separator.
                                For Each genreNode As XmlNode In XmlInfo.SelectNodes("//genre")
                                    TempString = TempString & genreNode.InnerText.Trim & TitleSeparator
                                Next
                                ' Drops the trailing separator. With no genres the string is
                                ' empty, LastIndexOf returns -1, Substring throws, and nothing is
                                ' drawn.
                                TempString = TempString.Substring(0, TempString.LastIndexOf(TitleSeparator))
                                TempString = ChangeTextCase(TempString, TextCase)

                                If TextDirection = "vertical" Then

                                    ' spacing is required for the vertical layout. Without it the
                                    ' read throws and no genre is drawn.
                                    TextOffset = TempNode.Attributes.GetNamedItem("spacing").Value

                                    ' Lines drawn are MaxLines + 1. Example: height 100 and
                                    ' spacing 30 give 3 lines. A spacing of 0 throws and the block
                                    ' is skipped.
                                    MaxLines = Fix(InnerHeight / TextOffset) - 1
                                    LayoutSize.Width = InnerWidth
                                    LayoutSize.Height = TextOffset

                                    ' EllipsisWord makes a genre wider than the box end in an
                                    ' ellipsis at a word boundary, so it never spills into the
                                    ' next line's space.
                                    Counter = 0 : StringFormat.Trimming = StringTrimming.EllipsisWord
                                    ' Splitting on the separator that was used to join them gives
                                    ' one genre per line, in document order.
                                    For Each Line In Split(TempString, TitleSeparator)
                                        ' Each line box is one font height tall at a step of the
                                        ' given spacing, so a spacing smaller than the font height
                                        ' makes lines overlap.
                                        grxEpisodeBackImage.DrawString(Line, TextFont, myBrush, New Rectangle(X, Y + (Counter * TextOffset), InnerWidth, TextFont.Height), StringFormat)
                                        Counter += 1
                                        If Counter > MaxLines Then Exit For
                                    Next
                                Else

                                    LayoutSize.Width = InnerWidth : LayoutSize.Height = InnerHeight
                                    ' MeasureString with the whole box as layout size reports how
                                    ' many characters fit across all wrapped lines. The count is
                                    ' used to cut the list before a separator.
                                    grxEpisodeBackImage.MeasureString(TempString, TextFont, LayoutSize, StringFormat, TextLength, TextHeight)
                                    ' charactersFitted counts how many characters fit. When the
                                    ' list is cut short, the cut moves back to the start of the
                                    ' last separator so no item is drawn half. Example: in "Drama
                                    ' / Crime / Thriller" with 18 characters fitting, the
                                    ' separator is at 13, so "Drama / Crime" is drawn. With no
                                    ' separator inside the fitted part the index is -1, Substring
                                    ' throws, and nothing is drawn.
                                    If TextLength < TempString.Length Then TextLength = TextLength - (TextLength - TempString.Substring(0, TextLength).LastIndexOf(TitleSeparator))
                                    ' Draws the whole list when it fits; otherwise it draws the
                                    ' part that ends before the last separator that fitted.
                                    grxEpisodeBackImage.DrawString(TempString.Substring(0, TextLength), TextFont, myBrush, MyRec, StringFormat)
                                End If
                            Catch
                            End Try

                        Case "year"

                            Try
                                ' Only the first four characters are kept. A value shorter than
                                ' four characters throws, and nothing is drawn.
                                TempString = XmlInfo.SelectSingleNode("//info/year").InnerText.Substring(0, 4)
                                grxEpisodeBackImage.DrawString(TempString, TextFont, myBrush, MyRec, StringFormat)
                            Catch
                            End Try

                        Case "rating"

                            Try
                                ' The rating text is drawn as stored, without the rounding used to
                                ' pick the rating image.
                                TempString = XmlInfo.SelectSingleNode("//info/rating").InnerText
                                grxEpisodeBackImage.DrawString(TempString, TextFont, myBrush, MyRec, StringFormat)
                            Catch

                            End Try

                        Case "network"

                            Try
                                ' The network name comes from //info/network, with its case
                                ' changed like the title.
                                TempString = ChangeTextCase(XmlInfo.SelectSingleNode("//info/network").InnerText, TextCase)
                                grxEpisodeBackImage.DrawString(TempString, TextFont, myBrush, MyRec, StringFormat)
                            Catch
                            End Try

                        Case "cast"

                            Try
                                Try
                                    ' Cast names default to ", " as separator and to the
                                    ' horizontal layout.
                                    TitleSeparator = TempNode.Attributes.GetNamedItem("separator").Value
                                Catch ex As Exception
                                    TitleSeparator = ", "
                                End Try
                                Try
                                    TextDirection = TempNode.Attributes.GetNamedItem("direction").Value
                                Catch ex As Exception
                                    TextDirection = "horizontal"
                                End Try

                                TempString = ""

                                ' The XPath "//actor" gathers actor elements from anywhere in the
                                ' document, in document order. This order is the order the names
                                ' are drawn in.
                                For Each actorNode As XmlNode In XmlInfo.SelectNodes("//actor")
                                    TempString = TempString & actorNode.InnerText.Trim & TitleSeparator
                                Next
                                ' Drops the trailing separator. With no actors, Substring throws
                                ' and nothing is drawn.
                                TempString = TempString.Substring(0, TempString.LastIndexOf(TitleSeparator))
                                TempString = ChangeTextCase(TempString, TextCase)

                                If TextDirection = "vertical" Then

                                    ' Vertical cast lists follow the genre rules: one name per
                                    ' line, spacing required, at most MaxLines + 1 names, and long
                                    ' names ended with an ellipsis.
                                    TextOffset = TempNode.Attributes.GetNamedItem("spacing").Value

                                    MaxLines = Fix(InnerHeight / TextOffset) - 1
                                    LayoutSize.Width = InnerWidth
                                    LayoutSize.Height = TextOffset

                                    Counter = 0 : StringFormat.Trimming = StringTrimming.EllipsisWord
                                    For Each Line In Split(TempString, TitleSeparator)
                                        grxEpisodeBackImage.DrawString(Line, TextFont, myBrush, New Rectangle(X, Y + (Counter * TextOffset), InnerWidth, TextFont.Height), StringFormat)
                                        Counter += 1
                                        If Counter > MaxLines Then Exit For
                                    Next
                                Else

                                    LayoutSize.Width = InnerWidth : LayoutSize.Height = InnerHeight
                                    ' Measures the joined names in the full box to find how many
                                    ' characters fit before the list is cut.
                                    grxEpisodeBackImage.MeasureString(TempString, TextFont, LayoutSize, StringFormat, TextLength, TextHeight)
                                    ' Cuts back to the last whole name, in the same way as genres.
                                    If TextLength < TempString.Length Then TextLength = TextLength - (TextLength - TempString.Substring(0, TextLength).LastIndexOf(TitleSeparator))
                                    grxEpisodeBackImage.DrawString(TempString.Substring(0, TextLength), TextFont, myBrush, MyRec, StringFormat)
                                End If
                            Catch
                            End Try
                    End Select
                Catch ex As Exception
                End Try
            Next

            ' Season layers go on a copy, so ImageEpisodeOuter keeps only the common layers for
            ' the second background built below.
            ImageEpisode = New Bitmap(ImageEpisodeOuter)
            ' grxEpisodeInfo draws the season layers onto this first copy only, leaving the common
            ' canvas untouched.
            grxEpisodeInfo = Graphics.FromImage(ImageEpisode)
            grxEpisodeInfo.InterpolationMode = InterpolationMode.HighQualityBicubic
            grxEpisodeInfo.CompositingQuality = CompositingQuality.Default
            grxEpisodeInfo.TextRenderingHint = TextRenderingHint.AntiAlias

            ' Season image nodes support only the static type; any other type draws nothing.
            For Each TempNode As XmlNode In CurrentTemplate.Xml.SelectNodes("//template/tv/synopsis/season/image")
                Try
                    X = TempNode.Attributes.GetNamedItem("x").Value
                    Y = TempNode.Attributes.GetNamedItem("y").Value
                    InnerWidth = TempNode.Attributes.GetNamedItem("width").Value
                    InnerHeight = TempNode.Attributes.GetNamedItem("height").Value
                    Select Case LCase(TempNode.Attributes.GetNamedItem("type").Value)
                        Case "static"
                            Try
                                grxEpisodeInfo.DrawImage(Image.FromFile(NativePath(CurrentTemplate.Path & "\" & TempNode.InnerText)), X, Y, InnerWidth, InnerHeight)
                            Catch
                            End Try
                    End Select
                Catch ex As Exception
                End Try
            Next

            ' Season text nodes support static and plot types, and the plot is the show's
            ' //info/plot.
            For Each TempNode As XmlNode In CurrentTemplate.Xml.SelectNodes("//template/tv/synopsis/season/text")
                Try

                    StringFormat = New StringFormat
                    LayoutSize = Nothing

                    X = TempNode.Attributes.GetNamedItem("x").Value
                    Y = TempNode.Attributes.GetNamedItem("y").Value
                    InnerWidth = TempNode.Attributes.GetNamedItem("width").Value
                    InnerHeight = TempNode.Attributes.GetNamedItem("height").Value
                    FontStyle = GetTextStyle(TempNode)
                    TextCase = GetTextCase(TempNode)
                    StringFormat = GetTextAlignment(TempNode)

                    TextFont = New Font(GetFontFamily(TempNode.Attributes.GetNamedItem("font").Value), CInt(TempNode.Attributes.GetNamedItem("size").Value), FontStyle)
                    myBrush = New SolidBrush(If(MyConverter.ConvertFromString(TempNode.Attributes.GetNamedItem("color").Value), ForegroundColor))
                    MyRec = New Rectangle(X, Y, InnerWidth, InnerHeight)

                    Select Case LCase(TempNode.Attributes.GetNamedItem("type").Value)

                        Case "static"

                            Try
                                If GetString("0") = LCase(TempNode.Attributes.GetNamedItem("language").Value) Then
                                    TempString = ChangeTextCase(TempNode.InnerText, TextCase)
                                    grxEpisodeInfo.DrawString(TempString, TextFont, myBrush, MyRec, StringFormat)
                                End If
                            Catch
                            End Try

                        Case "plot"
                            Try
                                TempString = ChangeTextCase(XmlInfo.SelectSingleNode("//info/plot").InnerText, TextCase)
                                ' Spacing after punctuation is made uniform: existing spaces after
                                ' . ! ? ; : , are removed, then exactly one is added. "He left.She
                                ' stayed" becomes "He left. She stayed".
                                TempString = TempString.TrimEnd(vbCr, vbLf)
                                ' Line feeds inside the text are removed without adding a space.
                                ' So "end.\nNext" first becomes "end.Next", and the punctuation
                                ' pass below turns it into "end. Next".
                                TempString = TempString.Replace(vbLf, "")
                                TempString = TempString.Replace(". ", ".")
                                TempString = TempString.Replace("! ", "!")
                                TempString = TempString.Replace("? ", "?")
                                TempString = TempString.Replace("; ", ";")
                                TempString = TempString.Replace(": ", ":")
                                TempString = TempString.Replace(", ", ",")
                                TempString = TempString.Replace(".", ". ")
                                TempString = TempString.Replace("!", "! ")
                                TempString = TempString.Replace("?", "? ")
                                TempString = TempString.Replace(";", "; ")
                                TempString = TempString.Replace(":", ": ")
                                TempString = TempString.Replace(",", ", ")
                                ' Restores an ellipsis split by the step above. "Wait... what"
                                ' passes through "Wait. . . what" and comes back as "Wait...
                                ' what".
                                TempString = TempString.Replace(". . . ", "... ")

                                ' spacing is required. Without it the read throws and the plot is
                                ' not drawn.
                                TextOffset = TempNode.Attributes.GetNamedItem("spacing").Value

                                MaxLines = Fix(InnerHeight / TextOffset) - 1
                                LayoutSize.Width = InnerWidth
                                ' The measure box is one spacing step tall, so charactersFitted
                                ' covers only the lines that fit in that step. With a spacing
                                ' under two font heights, that is one line.
                                LayoutSize.Height = TextOffset

                                ' TextStart is where the next line begins in TempString, and
                                ' Counter is the index of the line being drawn.
                                TextStart = 0 : Counter = 0
                                Do Until Counter > MaxLines
                                    ' Measures the rest of the plot from TextStart, trimmed, to
                                    ' learn how many characters fit in one line step.
                                    grxEpisodeInfo.MeasureString(TempString.Substring(TextStart).Trim, TextFont, LayoutSize, StringFormat, TextLength, TextHeight)
                                    ' Every line except the last is cut at a word boundary; the
                                    ' last one takes whatever text remains.
                                    If Counter <> MaxLines Then
                                        If TextStart + TextLength < TempString.Length - 1 Then
                                            ' Moves the line end back to just past the last space,
                                            ' so a word is never split across lines. Example: if
                                            ' 25 characters fit and the last space is at index 20,
                                            ' TextLength becomes 21 and the next line starts right
                                            ' after the space. The last text character is not
                                            ' checked, so the tail of the plot is drawn as
                                            ' measured.
                                            TextLength = TextLength - (TextLength - TempString.Substring(TextStart, TextLength).LastIndexOf(" ")) + 1
                                        End If
                                        ' Each line gets a box one font height tall, placed
                                        ' Counter spacing steps below Y, so its trimmed piece is
                                        ' drawn on a single row.
                                        grxEpisodeInfo.DrawString(TempString.Substring(TextStart, TextLength).Trim, TextFont, myBrush, New Rectangle(X, Y + (Counter * TextOffset), InnerWidth, TextFont.Height), StringFormat)
                                    Else
                                        ' Only the last allowed line gets all the remaining text,
                                        ' with word ellipsis trimming. The text is cut where it
                                        ' overflows rather than wrapped again.
                                        StringFormat.Trimming = StringTrimming.EllipsisWord
                                        grxEpisodeInfo.DrawString(TempString.Substring(TextStart).Trim, TextFont, myBrush, New Rectangle(X, Y + (Counter * TextOffset), InnerWidth, TextFont.Height), StringFormat)
                                    End If
                                    Counter += 1
                                    ' TextStart moves past the drawn piece, so the next
                                    ' measurement begins with the next word.
                                    TextStart += TextLength
                                Loop
                                StringFormat.Trimming = StringTrimming.None
                            Catch
                            End Try

                    End Select
                Catch ex As Exception
                End Try
            Next

            ' Only one format is written, and the other file is deleted, so the folder never keeps
            ' an old background in the other format. File.Delete does not throw when the file is
            ' absent.
            If My.Settings.UseAAI Then
                AAI.SaveAAI(ImageEpisode, InterfaceDirectory & "\background.aai")
                File.Delete(InterfaceDirectory & "\background.jpg")
            Else
                SaveJPG(ImageEpisode, InterfaceDirectory & "\background.jpg", CInt(My.Settings.JPGQuality))
                File.Delete(InterfaceDirectory & "\background.aai")
            End If

            '; Create Icon
            InnerWidth = CurrentTemplate.Xml.SelectSingleNode("//template/tv/iconview/icon").Attributes.GetNamedItem("width").Value
            InnerHeight = CurrentTemplate.Xml.SelectSingleNode("//template/tv/iconview/icon").Attributes.GetNamedItem("height").Value
            ' The icon size comes from iconview/icon. This part has no Try, so a template without
            ' that node throws out of the method before icon.aai and background2 are written, and
            ' the item status stays as it was.
            ImageIcon = New Bitmap(InnerWidth, InnerHeight)
            grxIconInner = Graphics.FromImage(ImageIcon)
            grxIconInner.InterpolationMode = InterpolationMode.HighQualityBicubic
            grxIconInner.CompositingQuality = CompositingQuality.Default
            ' The show icon is ImageBannerOuter scaled to the iconview size. ImageBannerOuter is
            ' disposed right after, so every use of the banner or poster must come before this
            ' point.
            grxIconInner.DrawImage(ImageBannerOuter, 0, 0, InnerWidth, InnerHeight)
            ' The icon is written as AAI whatever UseAAI is set to, and the final success check
            ' looks for icon.aai alone.
            AAI.SaveAAI(ImageIcon, InterfaceDirectory & "\icon.aai")
            ImageIcon.Dispose()
            ImageBannerOuter.Dispose()
            grxIconInner.Dispose()

            ' A fresh copy of the common-only canvas serves as the episode-level background2.
            ImageEpisode = New Bitmap(ImageEpisodeOuter)
            ' grxEpisodeInfo now draws on this second copy. It stays open after background2 is
            ' saved, because the preview step at the end adds the first episode's icon to it.
            grxEpisodeInfo = Graphics.FromImage(ImageEpisode)
            grxEpisodeInfo.InterpolationMode = InterpolationMode.HighQualityBicubic
            grxEpisodeInfo.CompositingQuality = CompositingQuality.Default
            grxEpisodeInfo.TextRenderingHint = TextRenderingHint.AntiAlias

            ' Episode-level image nodes support only the static type, and they go on the
            ' background2 copy.
            For Each TempNode As XmlNode In CurrentTemplate.Xml.SelectNodes("//template/tv/synopsis/episode/image")
                Try
                    X = TempNode.Attributes.GetNamedItem("x").Value
                    Y = TempNode.Attributes.GetNamedItem("y").Value
                    InnerWidth = TempNode.Attributes.GetNamedItem("width").Value
                    InnerHeight = TempNode.Attributes.GetNamedItem("height").Value
                    Select Case LCase(TempNode.Attributes.GetNamedItem("type").Value)
                        Case "static"
                            Try
                                grxEpisodeInfo.DrawImage(Image.FromFile(NativePath(CurrentTemplate.Path & "\" & TempNode.InnerText)), X, Y, InnerWidth, InnerHeight)
                            Catch
                            End Try
                    End Select
                Catch ex As Exception
                End Try
            Next

            ' Episode-level text nodes support only static text. Values that change per episode
            ' are drawn into each episode icon instead.
            For Each TempNode As XmlNode In CurrentTemplate.Xml.SelectNodes("//template/tv/synopsis/episode/text")
                Try

                    StringFormat = New StringFormat
                    LayoutSize = Nothing

                    X = TempNode.Attributes.GetNamedItem("x").Value
                    Y = TempNode.Attributes.GetNamedItem("y").Value
                    InnerWidth = TempNode.Attributes.GetNamedItem("width").Value
                    InnerHeight = TempNode.Attributes.GetNamedItem("height").Value
                    FontStyle = GetTextStyle(TempNode)
                    TextCase = GetTextCase(TempNode)
                    StringFormat = GetTextAlignment(TempNode)

                    TextFont = New Font(GetFontFamily(TempNode.Attributes.GetNamedItem("font").Value), CInt(TempNode.Attributes.GetNamedItem("size").Value), FontStyle)
                    myBrush = New SolidBrush(If(MyConverter.ConvertFromString(TempNode.Attributes.GetNamedItem("color").Value), ForegroundColor))
                    MyRec = New Rectangle(X, Y, InnerWidth, InnerHeight)

                    Select Case LCase(TempNode.Attributes.GetNamedItem("type").Value)

                        Case "static"

                            Try
                                If GetString("0") = LCase(TempNode.Attributes.GetNamedItem("language").Value) Then
                                    TempString = ChangeTextCase(TempNode.InnerText, TextCase)
                                    grxEpisodeInfo.DrawString(TempString, TextFont, myBrush, MyRec, StringFormat)
                                End If
                            Catch
                            End Try

                    End Select
                Catch ex As Exception
                End Try
            Next

            ' background2 follows the same one-format rule as background.
            If My.Settings.UseAAI Then
                AAI.SaveAAI(ImageEpisode, InterfaceDirectory & "\background2.aai")
                File.Delete(InterfaceDirectory & "\background2.jpg")
            Else
                SaveJPG(ImageEpisode, InterfaceDirectory & "\background2.jpg", CInt(My.Settings.JPGQuality))
                File.Delete(InterfaceDirectory & "\background2.aai")
            End If

            ' Read once for all episodes. A show without a dunepath node throws out of the method
            ' here, after both backgrounds and the icon were saved.
            DunePath = XmlInfo.SelectSingleNode("//item/dunepath").InnerText

            '; Create .directory
            '; Create Page Tv Show
            DuneSettings = "background_order=before_all|background_path=background.aai" & _
                        "|use_icon_view=yes" & _
                        "|icon_path=icon.aai" & _
                        "|icon_sel_path=icon.aai" & _
                        "|icon_scale_factor=" & _
                        CurrentTemplate.Xml.SelectSingleNode("//template/tv/iconview/icon").Attributes.GetNamedItem("scale").Value & _
                        "|icon_sel_scale_factor=1" & _
                        "|icon_valign=center" & _
                        "|num_cols=" & _
                        CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/season/seasonicon/area/columns").InnerText & _
                        "|num_rows=" & _
                        CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/season/seasonicon/area/rows").InnerText & _
                        "|content_box_x=" & _
                        CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/season/seasonicon/area").Attributes.GetNamedItem("x").Value & _
                        "|content_box_y=" & _
                        CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/season/seasonicon/area").Attributes.GetNamedItem("y").Value & _
                        "|content_box_width=" & _
                        CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/season/seasonicon/area").Attributes.GetNamedItem("width").Value & _
                        "|content_box_height=" & _
                        CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/season/seasonicon/area").Attributes.GetNamedItem("height").Value & _
                        "|content_box_padding_left=0|content_box_padding_right=0|content_box_padding_top=0|content_box_padding_bottom=0" & _
                        "|icon_selection_box_width=" & CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/season/seasonicon/icon").Attributes.GetNamedItem("width").Value & _
                        "|icon_selection_box_height=" & CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/season/seasonicon/icon").Attributes.GetNamedItem("height").Value & _
                        "|paint_captions=no" & _
                        "|paint_help_line=no|paint_path_box=no|paint_content_box_background=no|paint_scrollbar=no" & _
                        "|system_files=*.aai,*.jpg"
            ' The settings go into the interface folder, whose children are the season folders
            ' built below. Its grid size and content box come from the seasonicon area, its
            ' selection box from the seasonicon icon, and its icon scale from iconview. None of
            ' these lookups is inside a Try.
            CreateDF(InterfaceDirectory, DuneSettings)

            ' Each episode runs in its own Try, so a failure ends only that episode's work and the
            ' loop goes on with the next one.
            For Each EpisodesNode In XmlInfo.GetElementsByTagName("episode")
                Try

                    ' The first two characters of the episode key name the season folder, so key
                    ' "0105" is built in "<interface>\01\0105". An existing folder is skipped
                    ' unless ForceReloadInfo or ProcessAllEpisodes is set.
                    If Not Directory.Exists(InterfaceDirectory & "\" & EpisodesNode.Attributes.GetNamedItem("key").Value.Substring(0, 2) & "\" & EpisodesNode.Attributes.GetNamedItem("key").Value) Or ForceReloadInfo = True Or ProcessAllEpisodes = True Then

                        ' CreateDirectory makes the season folder and the key folder together, and
                        ' does nothing when they already exist.
                        Directory.CreateDirectory(InterfaceDirectory & "\" & EpisodesNode.Attributes.GetNamedItem("key").Value.Substring(0, 2) & "\" & EpisodesNode.Attributes.GetNamedItem("key").Value)

                        '; Create Seasonicon
                        If EpisodesNode.Attributes.GetNamedItem("season").Value > 0 Then

                            ' Only seasons above 0 reach here. The season string is compared as a
                            ' number, so "00" counts as 0 too, and a text that is not a number
                            ' throws and skips the rest of the episode.
                            StringFormat = New StringFormat

                            InnerWidth = CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/season/seasonicon/icon").Attributes.GetNamedItem("width").Value
                            InnerHeight = CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/season/seasonicon/icon").Attributes.GetNamedItem("height").Value
                            ' ImageEpisodeOuter is reassigned to a bitmap of season-icon size. The
                            ' 1920×1080 canvas is no longer needed, because both backgrounds were
                            ' copied from it.
                            ImageEpisodeOuter = New Bitmap(InnerWidth, InnerHeight)
                            grxEpisodeBackImage = Graphics.FromImage(ImageEpisodeOuter)
                            grxEpisodeBackImage.InterpolationMode = InterpolationMode.HighQualityBicubic
                            grxEpisodeBackImage.CompositingQuality = CompositingQuality.Default
                            grxEpisodeBackImage.TextRenderingHint = TextRenderingHint.AntiAlias

                            SeasonIconNode = CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/season/seasonicon/text")

                            ' No style is passed, so the season number is drawn in the regular
                            ' style of the template font.
                            TextFont = New Font(GetFontFamily(SeasonIconNode.Attributes.GetNamedItem("font").Value), CInt(SeasonIconNode.Attributes.GetNamedItem("size").Value))
                            myBrush = New SolidBrush(If(MyConverter.ConvertFromString(SeasonIconNode.Attributes.GetNamedItem("color").Value), ForegroundColor))
                            ' offset is required; a missing attribute throws and the rest of the
                            ' episode's work is skipped.
                            LabelOffset = CInt(SeasonIconNode.Attributes.GetNamedItem("offset").Value)

                            StringFormat.Alignment = StringAlignment.Center : StringFormat.LineAlignment = StringAlignment.Center
                            ' The number box covers the whole icon, shifted down by LabelOffset,
                            ' so with center alignment the number sits LabelOffset pixels below
                            ' the icon center.
                            MyRec = New Rectangle(0, LabelOffset, InnerWidth, InnerHeight)
                            Try
                                ImagePath = CurrentTemplate.Path & "\" & CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/season/seasonicon/icon").InnerText
                                grxEpisodeBackImage.DrawImage(Image.FromFile(NativePath(ImagePath)), 0, 0, InnerWidth, InnerHeight)
                                ' The season attribute is drawn as stored, so a season stored as
                                ' "01" shows as "01".
                                grxEpisodeBackImage.DrawString(EpisodesNode.Attributes.GetNamedItem("season").Value, TextFont, myBrush, MyRec, StringFormat)
                            Catch
                            End Try
                            ' The season icon is rewritten once for every episode of that season;
                            ' every write goes to the same file.
                            AAI.SaveAAI(ImageEpisodeOuter, InterfaceDirectory & "\" & EpisodesNode.Attributes.GetNamedItem("key").Value.Substring(0, 2) & "\icon.aai")
                        End If

                        ' The season folder's page uses the episode-level background one folder
                        ' up, and a 1×1 grid, so the single selected episode icon fills the
                        ' content area.
                        DuneSettings = "background_order=before_all|background_path=../background2.aai" & _
                                    "|use_icon_view=yes" & _
                                    "|icon_path=icon.aai" & _
                                    "|icon_sel_path=icon.aai" & _
                                    "|icon_scale_factor=" & CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/season/seasonicon/icon").Attributes.GetNamedItem("scale").Value & _
                                    "|icon_sel_scale_factor=1" & _
                                    "|icon_valign=center" & _
                                    "|num_cols=1|num_rows=1" & _
                                    "|content_box_x=" & CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/episode/episodeicon/area").Attributes.GetNamedItem("x").Value & _
                                    "|content_box_y=" & CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/episode/episodeicon/area").Attributes.GetNamedItem("y").Value & _
                                    "|content_box_width=" & CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/episode/episodeicon/area").Attributes.GetNamedItem("width").Value & _
                                    "|content_box_height=" & CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/episode/episodeicon/area").Attributes.GetNamedItem("height").Value & _
                                    "|content_box_padding_left=0|content_box_padding_right=0|content_box_padding_top=0|content_box_padding_bottom=0" & _
                                    "|paint_captions=no" & _
                                    "|paint_help_line=no|paint_path_box=no|paint_content_box_background=no|paint_scrollbar=no|paint_icon_selection_box=no" & _
                                    "|system_files=*.aai,*.jpg"
                        ' Written into the season folder once for each rebuilt episode of that
                        ' season, each time with the same content.
                        CreateDF(InterfaceDirectory & "\" & EpisodesNode.Attributes.GetNamedItem("key").Value.Substring(0, 2), DuneSettings)

                        SetLabelTask(GetString("108") & " (" & EpisodesNode.Attributes.GetNamedItem("season").Value & "x" & EpisodesNode.Attributes.GetNamedItem("episode").Value & ")")

                        ' The episode thumbnail uses the episode size node, and ImageEpisodeOuter
                        ' is reassigned again to a bitmap of that size.
                        InnerWidth = CurrentTemplate.Xml.SelectSingleNode("//template/tv/episode/size").Attributes.GetNamedItem("width").Value
                        InnerHeight = CurrentTemplate.Xml.SelectSingleNode("//template/tv/episode/size").Attributes.GetNamedItem("height").Value
                        ImageEpisodeOuter = New Bitmap(InnerWidth, InnerHeight)
                        grxEpisodeBackImage = Graphics.FromImage(ImageEpisodeOuter)
                        grxEpisodeBackImage.InterpolationMode = InterpolationMode.HighQualityBicubic
                        grxEpisodeBackImage.CompositingQuality = CompositingQuality.Default
                        ' One Try covers the thumbnail, mask and frame. If
                        ' "<season>x<episode>.jpg" cannot be opened, the mask and frame are
                        ' skipped too and the thumbnail stays blank.
                        Try
                            ' The file name is built from the raw attribute text, so season "1"
                            ' with episode "05" looks for "1x05.jpg" in the data folder.
                            ImageStream = New FileStream(TVShowDirectory & "\" & EpisodesNode.Attributes.GetNamedItem("season").Value & "x" & EpisodesNode.Attributes.GetNamedItem("episode").Value & ".jpg", FileMode.Open)
                            grxEpisodeBackImage.DrawImage(Image.FromStream(ImageStream), 0, 0, InnerWidth, InnerHeight)
                            ImageStream.Close()
                            MaskImage(CurrentTemplate.Path & "\" & CurrentTemplate.Xml.SelectSingleNode("//template/tv/episode/mask").InnerText, ImageEpisodeOuter)
                            grxEpisodeBackImage.DrawImage(Image.FromFile(NativePath(CurrentTemplate.Path & "\" & CurrentTemplate.Xml.SelectSingleNode("//template/tv/episode/frame").InnerText)), 0, 0, InnerWidth, InnerHeight)
                        Catch ex As Exception
                        End Try
                        ' Create Background Image Episode
                        InnerWidth = CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/episode/episodeicon/area").Attributes.GetNamedItem("width").Value
                        ' The episode icon bitmap is the size of the episodeicon area. Every x and
                        ' y in the episodeicon nodes is measured from its top-left corner, not
                        ' from the 1920×1080 canvas.
                        InnerHeight = CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/episode/episodeicon/area").Attributes.GetNamedItem("height").Value
                        ImageEpisodeInner = New Bitmap(InnerWidth, InnerHeight)
                        grxEpisodeIcon = Graphics.FromImage(ImageEpisodeInner)
                        grxEpisodeIcon.InterpolationMode = InterpolationMode.HighQualityBicubic
                        grxEpisodeIcon.CompositingQuality = CompositingQuality.Default
                        grxEpisodeIcon.TextRenderingHint = TextRenderingHint.AntiAlias

                        ' Image layers are drawn in template order, and each type has its own Try,
                        ' so a missing media value or icon file drops just that layer.
                        For Each TempNode As XmlNode In CurrentTemplate.Xml.SelectNodes("//template/tv/synopsis/episode/episodeicon/image")
                            Try
                                X = TempNode.Attributes.GetNamedItem("x").Value
                                Y = TempNode.Attributes.GetNamedItem("y").Value
                                InnerWidth = TempNode.Attributes.GetNamedItem("width").Value
                                InnerHeight = TempNode.Attributes.GetNamedItem("height").Value
                                Select Case LCase(TempNode.Attributes.GetNamedItem("type").Value)
                                    Case "static"
                                        Try
                                            grxEpisodeIcon.DrawImage(Image.FromFile(NativePath(CurrentTemplate.Path & "\" & TempNode.InnerText)), X, Y, InnerWidth, InnerHeight)
                                        Catch
                                        End Try
                                    Case "special"
                                        ' "special" layers are drawn only for season 0 episodes.
                                        If EpisodesNode.Attributes.GetNamedItem("season").Value = 0 Then
                                            Try
                                                grxEpisodeIcon.DrawImage(Image.FromFile(NativePath(CurrentTemplate.Path & "\" & TempNode.InnerText)), X, Y, InnerWidth, InnerHeight)
                                            Catch
                                            End Try
                                        End If
                                    Case "thumbnail"
                                        Try
                                            ' Draws the masked and framed thumbnail built just
                                            ' above into the icon area.
                                            grxEpisodeIcon.DrawImage(ImageEpisodeOuter, X, Y, InnerWidth, InnerHeight)
                                        Catch
                                        End Try
                                    Case "vcodec"
                                        Try
                                            ' Media values name icon files in the template folder,
                                            ' so a codec text of "h264" looks for "h264.png". An
                                            ' episode with no such mediainfo node throws here and
                                            ' the layer is skipped.
                                            ImagePath = CurrentTemplate.Path & "\" & EpisodesNode.SelectSingleNode("mediainfo/video/codec").InnerText & ".png"
                                            grxEpisodeIcon.DrawImage(Image.FromFile(NativePath(ImagePath)), X, Y, InnerWidth, InnerHeight)
                                        Catch
                                        End Try
                                    Case "acodec"
                                        Try
                                            ' The audio codec, format, channels, resolution and
                                            ' framerate cases below use the same "<value>.png"
                                            ' lookup, each from its own mediainfo child.
                                            ImagePath = CurrentTemplate.Path & "\" & EpisodesNode.SelectSingleNode("mediainfo/audio/codec").InnerText & ".png"
                                            grxEpisodeIcon.DrawImage(Image.FromFile(NativePath(ImagePath)), X, Y, InnerWidth, InnerHeight)
                                        Catch
                                        End Try
                                    Case "format"
                                        Try
                                            ImagePath = CurrentTemplate.Path & "\" & EpisodesNode.SelectSingleNode("mediainfo/format").InnerText & ".png"
                                            grxEpisodeIcon.DrawImage(Image.FromFile(NativePath(ImagePath)), X, Y, InnerWidth, InnerHeight)
                                        Catch
                                        End Try
                                    Case "rating"
                                        Try
                                            ' Episode ratings pick their icon the same way as the
                                            ' show rating, using the episode's own rating child.
                                            ImagePath = CurrentTemplate.Path & "\" & Math.Round(Val(EpisodesNode.SelectSingleNode _
                                                        ("rating").InnerText.Replace _
                                                        (",", ".")), 0) & ".png"

                                            grxEpisodeIcon.DrawImage(Image.FromFile(NativePath(ImagePath)), X, Y, InnerWidth, InnerHeight)
                                        Catch
                                        End Try
                                    Case "channels"
                                        Try
                                            ImagePath = CurrentTemplate.Path & "\" & EpisodesNode.SelectSingleNode("mediainfo/audio/channels").InnerText & ".png"
                                            grxEpisodeIcon.DrawImage(Image.FromFile(NativePath(ImagePath)), X, Y, InnerWidth, InnerHeight)
                                        Catch
                                        End Try
                                    Case "resolution"
                                        Try
                                            ImagePath = CurrentTemplate.Path & "\" & EpisodesNode.SelectSingleNode("mediainfo/video/resolution").InnerText & ".png"
                                            grxEpisodeIcon.DrawImage(Image.FromFile(NativePath(ImagePath)), X, Y, InnerWidth, InnerHeight)
                                        Catch
                                        End Try
                                    Case "aspect"
                                        Try
                                            ' Builds the icon name from the ratio. "16:9" becomes
                                            ' "16_9.png", and "2.35:1" becomes "2.35_1", then
                                            ' "2.35.png".
                                            TempString = EpisodesNode.SelectSingleNode("mediainfo/video/aspectratio").InnerText.Replace(":", "_").Replace("_1", "")
                                            ImagePath = CurrentTemplate.Path & "\" & TempString & ".png"
                                            grxEpisodeIcon.DrawImage(Image.FromFile(NativePath(ImagePath)), X, Y, InnerWidth, InnerHeight)
                                        Catch
                                        End Try
                                    Case "framerate"
                                        Try
                                            ImagePath = CurrentTemplate.Path & "\" & EpisodesNode.SelectSingleNode("mediainfo/video/framerate").InnerText & ".png"
                                            grxEpisodeIcon.DrawImage(Image.FromFile(NativePath(ImagePath)), X, Y, InnerWidth, InnerHeight)
                                        Catch
                                        End Try
                                    Case "frequency"
                                        Try
                                            ' The frame rate text is the starting value; for
                                            ' progressive sources it is used as it is.
                                            TempString = EpisodesNode.SelectSingleNode("mediainfo/video/framerate").InnerText
                                            ' The frame rate is compared as a string, not a
                                            ' number. For interlaced sources ("i" suffix) whose
                                            ' rate string falls between "25" and "30", the field
                                            ' rate is twice the frame rate: 25 gives 50.00 and
                                            ' 29.97 gives 59.94.
                                            If EpisodesNode.SelectSingleNode("mediainfo/video/resolution").InnerText.EndsWith("i") And TempString <= "30" And TempString >= "25" Then
                                                Try
                                                    ' The "n2" format uses the current culture's
                                                    ' separators. Under a culture with a period decimal
                                                    ' mark, 25 doubles to "50.00"; under a comma culture
                                                    ' it gives "50,00".
                                                    TempString = String.Format("{0:n2}", CDbl(TempString) * 2)
                                                Catch ex As Exception
                                                    ' Second try for cultures where CDbl rejects "." as
                                                    ' the decimal mark.
                                                    TempString = String.Format("{0:n2}", CDbl(TempString.Replace(".", ",")) * 2)
                                                End Try
                                            End If
                                            Try
                                                ' Drops a ".00" or ",00" tail, so "50.00" becomes
                                                ' "50" and the file looked up is "50hz.png". "59.94"
                                                ' is kept as it is.
                                                If TempString.EndsWith("00") Then
                                                    ' Three characters are removed, the two zeros and
                                                    ' the decimal mark before them. A value ending in
                                                    ' "00" that is shorter than three characters makes
                                                    ' Substring throw, and the inner Catch keeps the
                                                    ' value unchanged.
                                                    TempString = TempString.Substring(0, Len(TempString) - 3)
                                                End If
                                            Catch ex As Exception
                                            End Try
                                            ' The final text plus "hz.png" names the icon, so a
                                            ' doubled 25 looks for "50hz.png".
                                            ImagePath = CurrentTemplate.Path & "\" & TempString & "hz.png"
                                            grxEpisodeIcon.DrawImage(Image.FromFile(NativePath(ImagePath)), X, Y, InnerWidth, InnerHeight)
                                        Catch
                                        End Try
                                End Select
                            Catch ex As Exception
                            End Try
                        Next

                        ' Text layers for the episode icon. As with the image layers, each type
                        ' draws inside its own Try.
                        For Each TempNode As XmlNode In CurrentTemplate.Xml.SelectNodes("//template/tv/synopsis/episode/episodeicon/text")
                            Try
                                StringFormat = New StringFormat
                                LayoutSize = Nothing

                                X = TempNode.Attributes.GetNamedItem("x").Value
                                Y = TempNode.Attributes.GetNamedItem("y").Value
                                InnerWidth = TempNode.Attributes.GetNamedItem("width").Value
                                InnerHeight = TempNode.Attributes.GetNamedItem("height").Value
                                FontStyle = GetTextStyle(TempNode)
                                TextCase = GetTextCase(TempNode)
                                StringFormat = GetTextAlignment(TempNode)

                                TextFont = New Font(GetFontFamily(TempNode.Attributes.GetNamedItem("font").Value), CInt(TempNode.Attributes.GetNamedItem("size").Value), FontStyle)
                                myBrush = New SolidBrush(If(MyConverter.ConvertFromString(TempNode.Attributes.GetNamedItem("color").Value), ForegroundColor))
                                MyRec = New Rectangle(X, Y, InnerWidth, InnerHeight)

                                Select Case LCase(TempNode.Attributes.GetNamedItem("type").Value)

                                    Case "static"

                                        Try
                                            If GetString("0") = LCase(TempNode.Attributes.GetNamedItem("language").Value) Then
                                                TempString = ChangeTextCase(TempNode.InnerText, TextCase)
                                                grxEpisodeIcon.DrawString(TempString, TextFont, myBrush, MyRec, StringFormat)
                                            End If
                                        Catch
                                        End Try

                                    ' "special" text is drawn only for season 0 episodes.
                                    Case "special" ' Avoid Specials Episodes Titles

                                        If EpisodesNode.Attributes.GetNamedItem("season").Value = 0 Then
                                            Try
                                                TempString = ChangeTextCase(TempNode.InnerText, TextCase)
                                                grxEpisodeIcon.DrawString(TempString, TextFont, myBrush, MyRec, StringFormat)
                                            Catch ex As Exception
                                            End Try
                                        End If

                                    Case "title"
                                        Try
                                            ' The title comes from the episode's title child, and
                                            ' its case is changed before any number prefix is
                                            ' added.
                                            TempString = ChangeTextCase(EpisodesNode.SelectSingleNode("title").InnerText, TextCase)
                                            Try
                                                TitleSeparator = TempNode.Attributes.GetNamedItem("separator").Value
                                            Catch ex As Exception
                                                ' Used as the separator between number and title
                                                ' when the node gives none.
                                                TitleSeparator = ". "
                                            End Try

                                            Try
                                                ' A prefix goes on only when episodenumber is "yes"
                                                ' and the season is not 0. Val drops leading zeros,
                                                ' so episode "05" gives "5. Title".
                                                If TempNode.Attributes.GetNamedItem("episodenumber").Value = "yes" And Not EpisodesNode.Attributes.GetNamedItem("season").Value = 0 Then TempString = Val(EpisodesNode.Attributes.GetNamedItem("episode").Value) & TitleSeparator & TempString
                                            Catch ex As Exception
                                                ' Reached when the episodenumber attribute is
                                                ' missing, because GetNamedItem returns Nothing and
                                                ' .Value throws. The season number is used as the
                                                ' prefix instead.
                                                If EpisodesNode.Attributes.GetNamedItem("season").Value <> 0 Then TempString = Val(EpisodesNode.Attributes.GetNamedItem("season").Value) & TitleSeparator & TempString
                                            End Try

                                            grxEpisodeIcon.DrawString(TempString, TextFont, myBrush, MyRec, StringFormat)
                                        Catch
                                        End Try

                                    Case "rating"

                                        Try
                                            ' The episode rating is drawn as stored, without the
                                            ' rounding used for the rating icon.
                                            TempString = EpisodesNode.SelectSingleNode("rating").InnerText
                                            grxEpisodeIcon.DrawString(TempString, TextFont, myBrush, MyRec, StringFormat)
                                        Catch

                                        End Try

                                    Case "season"
                                        Try
                                            ' The season attribute is drawn exactly as stored.
                                            TempString = EpisodesNode.Attributes.GetNamedItem("season").Value
                                            grxEpisodeIcon.DrawString(TempString, TextFont, myBrush, MyRec, StringFormat)
                                        Catch
                                        End Try

                                    Case "runtime"
                                        Try
                                            ' The duration is in milliseconds. More than 30
                                            ' leftover seconds round the minute up: 45:45 shows as
                                            ' "46mn", while 45:30 stays "45mn".
                                            Runtime = TimeSpan.FromMilliseconds(Val(EpisodesNode.SelectSingleNode("mediainfo/duration").InnerText))
                                            ' Seconds is the seconds part, from 0 to 59, not a
                                            ' total. Adding a minute leaves the seconds as they
                                            ' are, so 59:45 becomes 1:00:45 and is shown as
                                            ' "1h00".
                                            If Runtime.Seconds > 30 Then Runtime = Runtime.Add(TimeSpan.FromMinutes(1))
                                            If Runtime.Hours = 0 Then
                                                ' Under one hour the leading zero is trimmed, so
                                                ' "05mn" becomes "5mn". From one hour on the format
                                                ' is "1h06". A runtime that rounds to zero hours and
                                                ' zero minutes is not drawn.
                                                TempString = (String.Format("{0:00}", Runtime.Minutes) & "mn")
                                                TempString = TempString.TrimStart(CChar("0"))
                                            Else
                                                TempString = (Runtime.Hours & "h" & String.Format("{0:00}", Runtime.Minutes))
                                            End If
                                            If Runtime.Hours + Runtime.Minutes <> 0 Then
                                                ' EllipsisWord ends the runtime with an ellipsis
                                                ' when it does not fit the box.
                                                StringFormat.Trimming = StringTrimming.EllipsisWord
                                                grxEpisodeIcon.DrawString(ChangeTextCase(TempString, TextCase), TextFont, myBrush, MyRec, StringFormat)
                                            End If
                                        Catch
                                        End Try

                                    Case "director"
                                        Try
                                            ' Director holds pipe-separated names. Outer pipes are
                                            ' trimmed and only the first name is kept, so "|A|B|"
                                            ' becomes "A".
                                            TempString = ChangeTextCase(EpisodesNode.SelectSingleNode("director").InnerText.Trim(CChar("|")), TextCase)
                                            If TempString.Contains("|") Then TempString = TempString.Substring(0, TempString.IndexOf("|"))
                                            grxEpisodeIcon.DrawString(TempString, TextFont, myBrush, MyRec, StringFormat)
                                        Catch
                                        End Try

                                    Case "aired"
                                        Try
                                            ' Only when GetString("0") is "fr" is the aired text
                                            ' parsed with CDate under the current culture and
                                            ' rewritten as dd-MM-yyyy. Otherwise the stored text
                                            ' is drawn with only its case changed. A value CDate
                                            ' cannot parse skips the field.
                                            If GetString("0") = "fr" Then
                                                TempString = CDate(EpisodesNode.SelectSingleNode("aired").InnerText).ToString("dd-MM-yyyy")
                                            Else
                                                TempString = ChangeTextCase(EpisodesNode.SelectSingleNode("aired").InnerText, TextCase)
                                            End If
                                            grxEpisodeIcon.DrawString(TempString, TextFont, myBrush, MyRec, StringFormat)
                                        Catch
                                        End Try

                                    Case "plot"
                                        Try
                                            ' The episode plot gets the same case change and
                                            ' punctuation spacing as the show plot.
                                            TempString = ChangeTextCase(EpisodesNode.SelectSingleNode("plot").InnerText, TextCase)
                                            TempString = TempString.TrimEnd(vbCr, vbLf)
                                            TempString = TempString.Replace(vbLf, "")
                                            TempString = TempString.Replace(". ", ".")
                                            TempString = TempString.Replace("! ", "!")
                                            TempString = TempString.Replace("? ", "?")
                                            TempString = TempString.Replace("; ", ";")
                                            TempString = TempString.Replace(": ", ":")
                                            TempString = TempString.Replace(", ", ",")
                                            TempString = TempString.Replace(".", ". ")
                                            TempString = TempString.Replace("!", "! ")
                                            TempString = TempString.Replace("?", "? ")
                                            TempString = TempString.Replace(";", "; ")
                                            TempString = TempString.Replace(":", ": ")
                                            TempString = TempString.Replace(",", ", ")
                                            ' Restores an ellipsis split by the punctuation
                                            ' spacing above.
                                            TempString = TempString.Replace(". . . ", "... ")

                                            TextOffset = TempNode.Attributes.GetNamedItem("spacing").Value

                                            ' Example: height 75 and spacing 25 give Fix(3) - 1 =
                                            ' 2, so three lines are drawn and the third one
                                            ' carries the ellipsis.
                                            MaxLines = Fix(InnerHeight / TextOffset) - 1
                                            LayoutSize.Width = InnerWidth
                                            LayoutSize.Height = TextOffset

                                            TextStart = 0 : Counter = 0
                                            Do Until Counter > MaxLines
                                                ' Same wrapping as the season plot: measure the
                                                ' rest, cut back to a space, and on the last allowed
                                                ' line draw all the remaining text with ellipsis
                                                ' trimming.
                                                grxEpisodeIcon.MeasureString(TempString.Substring(TextStart).Trim, TextFont, LayoutSize, StringFormat, TextLength, TextHeight)
                                                If Counter <> MaxLines Then
                                                    If TextStart + TextLength < TempString.Length - 1 Then
                                                        TextLength = TextLength - (TextLength - TempString.Substring(TextStart, TextLength).LastIndexOf(" ")) + 1
                                                    End If
                                                    grxEpisodeIcon.DrawString(TempString.Substring(TextStart, TextLength).Trim, TextFont, myBrush, New Rectangle(X, Y + (Counter * TextOffset), InnerWidth, TextFont.Height), StringFormat)
                                                Else
                                                    StringFormat.Trimming = StringTrimming.EllipsisWord
                                                    grxEpisodeIcon.DrawString(TempString.Substring(TextStart).Trim, TextFont, myBrush, New Rectangle(X, Y + (Counter * TextOffset), InnerWidth, TextFont.Height), StringFormat)
                                                End If
                                                Counter += 1
                                                TextStart += TextLength
                                            Loop
                                            StringFormat.Trimming = StringTrimming.None
                                        Catch
                                        End Try

                                    Case "resolution"
                                        Try
                                            ' The resolution is drawn as stored unless scantype is
                                            ' "no".
                                            TempString = EpisodesNode.SelectSingleNode("mediainfo/video/resolution").InnerText
                                            Try
                                                If TempNode.Attributes.GetNamedItem("scantype").Value = "no" Then
                                                    ' scantype="no" strips the trailing scan letter, so
                                                    ' "1080p" becomes "1080".
                                                    TempString = TempString.TrimEnd(CChar("p"), CChar("i"))
                                                End If
                                            Catch
                                            End Try
                                            grxEpisodeIcon.DrawString(TempString, TextFont, myBrush, MyRec, StringFormat)
                                        Catch
                                        End Try

                                    Case "channels"
                                        Try
                                            ' The channel value is drawn as stored.
                                            TempString = EpisodesNode.SelectSingleNode("mediainfo/audio/channels").InnerText
                                            grxEpisodeIcon.DrawString(TempString, TextFont, myBrush, MyRec, StringFormat)
                                        Catch
                                        End Try

                                    Case "aspect"
                                        Try
                                            ' The aspect ratio text is drawn as stored. The aspect
                                            ' icon, by contrast, rewrites it into a file name.
                                            TempString = EpisodesNode.SelectSingleNode("mediainfo/video/aspectratio").InnerText
                                            grxEpisodeIcon.DrawString(TempString, TextFont, myBrush, MyRec, StringFormat)
                                        Catch
                                        End Try

                                    Case "framerate"
                                        Try
                                            ' The frame rate is drawn as stored, with no doubling.
                                            TempString = EpisodesNode.SelectSingleNode("mediainfo/video/framerate").InnerText
                                            grxEpisodeIcon.DrawString(TempString, TextFont, myBrush, MyRec, StringFormat)
                                        Catch
                                        End Try

                                    Case "frequency"
                                        Try
                                            TempString = EpisodesNode.SelectSingleNode("mediainfo/video/framerate").InnerText
                                            ' Unlike the frequency icon, the text form doubles the
                                            ' rate for every interlaced source, with no 25–30
                                            ' range check.
                                            If EpisodesNode.SelectSingleNode("mediainfo/video/resolution").InnerText.EndsWith("i") Then
                                                Try
                                                    ' Example: an interlaced 23.976 doubles to 47.952
                                                    ' and is shown as "47.95".
                                                    TempString = String.Format("{0:n2}", CDbl(TempString) * 2)
                                                Catch ex As Exception
                                                    TempString = String.Format("{0:n2}", CDbl(TempString.Replace(".", ",")) * 2)
                                                End Try
                                            End If
                                            Try
                                                If TempString.EndsWith("00") Then
                                                    TempString = TempString.Substring(0, Len(TempString) - 3)
                                                End If
                                            Catch ex As Exception
                                            End Try
                                            grxEpisodeIcon.DrawString(TempString, TextFont, myBrush, MyRec, StringFormat)
                                        Catch
                                        End Try

                                End Select
                            Catch ex As Exception
                            End Try
                        Next

                        ' A single Try covers both badge rows. A missing backimage, text, audio or
                        ' subtitles node, or an episode with no audio language list, skips every
                        ' badge after that point, including the subtitles.
                        Try

                            ' Language Texts
                            StringFormat = New StringFormat

                            ' The badge image, its size and its step come from backimage. Font,
                            ' colour and text offset come from text, and both audio and subtitle
                            ' rows share them.
                            LanguagesNode = CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/episode/episodeicon/languages/backimage")

                            ' The badge image path is built once, and the file is loaded again for
                            ' each badge drawn.
                            ImagePath = CurrentTemplate.Path & "\" & LanguagesNode.InnerText
                            ImageWidth = LanguagesNode.Attributes.GetNamedItem("width").Value
                            ImageHeight = LanguagesNode.Attributes.GetNamedItem("height").Value
                            ' spacing is the step from one badge's origin to the next, not the gap
                            ' between them. With width 40 and spacing 45, a 5-pixel gap is left.
                            ImageSpacing = LanguagesNode.Attributes.GetNamedItem("spacing").Value

                            LanguagesNode = CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/episode/episodeicon/languages/text")
                            ' Audio and subtitle codes share this font and color. No style is
                            ' passed, so the text is regular.
                            TextFont = New Font(GetFontFamily(LanguagesNode.Attributes.GetNamedItem("font").Value), CInt(LanguagesNode.Attributes.GetNamedItem("size").Value))
                            myBrush = New SolidBrush(If(MyConverter.ConvertFromString(LanguagesNode.Attributes.GetNamedItem("color").Value), ForegroundColor))
                            ' The code's text box is shifted by this offset relative to its badge
                            ' image.
                            LabelOffset = CInt(LanguagesNode.Attributes.GetNamedItem("offset").Value)

                            ' Codes are centered in the badge box.
                            StringFormat.Alignment = StringAlignment.Center : StringFormat.LineAlignment = StringAlignment.Center

                            LanguagesNode = CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/episode/episodeicon/languages/audio")
                            Try
                                ' The direction is lowercased here, so "Vertical" and "vertical"
                                ' both stack the badges downward.
                                LanguageDirection = LanguagesNode.Attributes.GetNamedItem("direction").Value.ToLower
                            Catch ex As Exception
                                LanguageDirection = "horizontal"
                            End Try

                            ' The audio row starts at the audio node's x and y; a missing
                            ' attribute throws and no badge in either row is drawn.
                            LanguageX = LanguagesNode.Attributes.GetNamedItem("x").Value
                            LanguageY = LanguagesNode.Attributes.GetNamedItem("y").Value

                            Try
                                MaxLanguageCount = LanguagesNode.Attributes.GetNamedItem("count").Value
                                ' A count of 0 or below turns this badge row off. A missing count
                                ' attribute allows 3 badges.
                                If MaxLanguageCount < 1 Then MaxLanguageCount = 0
                            Catch
                                MaxLanguageCount = 3
                            End Try
                            ' Cleared at the start of the audio row.
                            ShownLanguages = ""

                            'Audio Languages
                            LanguageArray = EpisodesNode.SelectSingleNode("mediainfo/audio/languages").InnerText.Split(CChar("|"))
                            ' An empty languages text splits into one empty entry. Any string
                            ' contains the empty string, so that entry draws no badge.
                            For Each TempString In LanguageArray
                                If MaxLanguageCount > 0 Then
                                    Try

                                        ' The text box is built from the current badge position
                                        ' before the code is cut, so the text follows its badge.
                                        MyRec = New Rectangle(LanguageX, LanguageY + LabelOffset, ImageWidth, ImageHeight)
                                        ' Codes are cut to two characters before the duplicate
                                        ' check, so "eng" and "en" count as the same language.
                                        If Len(TempString) > 2 Then TempString = TempString.Substring(0, 2)

                                        ' Codes already drawn are tracked in ShownLanguages, so a
                                        ' repeated code gets one badge: "en|en|fr" draws "en" and
                                        ' "fr". The count is reduced only when a badge is drawn.
                                        If Not ShownLanguages.Contains(TempString) Then
                                            grxEpisodeIcon.DrawImage(Image.FromFile(NativePath(ImagePath)), LanguageX, LanguageY, ImageWidth, ImageHeight)
                                            grxEpisodeIcon.DrawString(TempString, TextFont, myBrush, MyRec, StringFormat)
                                            ' Each badge moves the next one by the backimage
                                            ' spacing, down for "vertical" and right for any other
                                            ' direction.
                                            If LanguageDirection = "vertical" Then LanguageY = LanguageY + ImageSpacing Else LanguageX = LanguageX + ImageSpacing
                                            MaxLanguageCount = MaxLanguageCount - 1
                                            ShownLanguages = ShownLanguages & TempString & "-"
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                            Next

                            'Subtitles Languages
                            LanguagesNode = CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/episode/episodeicon/languages/subtitles")
                            ' The subtitle direction is read and lowercased on its own, so the two
                            ' rows can run in different directions.
                            Try
                                LanguageDirection = LanguagesNode.Attributes.GetNamedItem("direction").Value.ToLower
                            Catch ex As Exception
                                LanguageDirection = "horizontal"
                            End Try
                            ' The subtitle row starts at its own x and y, not where the audio row
                            ' ended.
                            LanguageX = LanguagesNode.Attributes.GetNamedItem("x").Value
                            LanguageY = LanguagesNode.Attributes.GetNamedItem("y").Value

                            ' The subtitle count is read separately, with the same rules and
                            ' default as the audio count.
                            Try
                                MaxLanguageCount = LanguagesNode.Attributes.GetNamedItem("count").Value
                                If MaxLanguageCount < 1 Then MaxLanguageCount = 0
                            Catch
                                MaxLanguageCount = 3
                            End Try
                            ' Cleared so a code already shown as audio can still get a subtitle
                            ' badge.
                            ShownLanguages = ""

                            ' An episode with no subtitles languages node throws into the outer
                            ' Catch, and the audio badges already drawn stay on the icon.
                            LanguageArray = EpisodesNode.SelectSingleNode("mediainfo/subtitles/languages").InnerText.Split(CChar("|"))
                            For Each TempString In LanguageArray
                                If MaxLanguageCount > 0 Then
                                    Try

                                        MyRec = New Rectangle(LanguageX, LanguageY + LabelOffset, ImageWidth, ImageHeight)
                                        If Len(TempString) > 2 Then TempString = TempString.Substring(0, 2)

                                        If Not ShownLanguages.Contains(TempString) Then
                                            grxEpisodeIcon.DrawImage(Image.FromFile(NativePath(ImagePath)), LanguageX, LanguageY, ImageWidth, ImageHeight)
                                            grxEpisodeIcon.DrawString(TempString, TextFont, myBrush, MyRec, StringFormat)
                                            If LanguageDirection = "vertical" Then LanguageY = LanguageY + ImageSpacing Else LanguageX = LanguageX + ImageSpacing
                                            MaxLanguageCount = MaxLanguageCount - 1
                                            ShownLanguages = ShownLanguages & TempString & "|"
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                            Next
                        Catch ex As Exception

                        End Try

                        ' Save Episode Icon
                        AAI.SaveAAI(ImageEpisodeInner, InterfaceDirectory & "\" & EpisodesNode.Attributes.GetNamedItem("key").Value.Substring(0, 2) & "\" & EpisodesNode.Attributes.GetNamedItem("key").Value & "\icon.aai")


                        ' The item path is removed from each episode's file path to give the part
                        ' after dunepath.
                        ItemPath = XmlInfo.SelectSingleNode("//item/path").InnerText
                        ' A drive-root path such as "D:\" is cut to "D:". Removing it from the
                        ' file path then leaves the leading backslash, which becomes the "/" that
                        ' joins the relative path to DunePath.
                        If ItemPath.EndsWith(":\") Then ItemPath = ItemPath.Replace(":\", ":")
                        ' Example: item path "D:\TV" and file "D:\TV\Show\E01.mkv" leave
                        ' "\Show\E01.mkv", which becomes "/Show/E01.mkv" and is appended to the
                        ' dunepath text.
                        DuneSettings = "icon_path=icon.aai" & _
                                    "|icon_valign=center" & _
                                    "|media_url=" & _
                                    DunePath & EpisodesNode.SelectSingleNode("file").InnerText.Replace(ItemPath, "").Replace("\", "/")
                        ' Written into the episode key folder, next to its icon.
                        CreateDF(InterfaceDirectory & "\" & EpisodesNode.Attributes.GetNamedItem("key").Value.Substring(0, 2) & "\" & EpisodesNode.Attributes.GetNamedItem("key").Value, DuneSettings)

                        ' Per-episode bitmaps and graphics are released on each pass, since every
                        ' rebuilt episode allocates new ones.
                        ImageEpisodeInner.Dispose()
                        grxEpisodeIcon.Dispose()
                        ImageEpisodeOuter.Dispose()
                        grxEpisodeBackImage.Dispose()
                    End If
                Catch ex As Exception
                End Try
            Next

            ' Puts the first episode's saved icon on the episode background and writes preview.jpg
            ' to the data folder. Any failure, such as that icon being absent, skips the preview.
            Try
                ' "//episode" picks the first episode in document order. Its icon may be one kept
                ' from an earlier run if its folder already existed.
                EpisodesNode = XmlInfo.SelectSingleNode("//episode")

                ' This is the same area given as the content box in the season folder settings, in
                ' 1920×1080 canvas pixels.
                InnerWidth = CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/episode/episodeicon/area").Attributes.GetNamedItem("width").Value
                InnerHeight = CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/episode/episodeicon/area").Attributes.GetNamedItem("height").Value
                X = CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/episode/episodeicon/area").Attributes.GetNamedItem("x").Value
                Y = CurrentTemplate.Xml.SelectSingleNode("//template/tv/synopsis/episode/episodeicon/area").Attributes.GetNamedItem("y").Value
                ' OpenAAI reads back the icon saved for that episode and draws it onto the
                ' background2 copy, which was already saved without it.
                grxEpisodeInfo.DrawImage(AAI.OpenAAI(InterfaceDirectory & "\" & EpisodesNode.Attributes.GetNamedItem("key").Value.Substring(0, 2) & "\" & EpisodesNode.Attributes.GetNamedItem("key").Value & "\icon.aai"), X, Y, InnerWidth, InnerHeight)
                ' The preview is always written as JPG, into the data folder rather than the
                ' interface folder.
                SaveJPG(ImageEpisode, TVShowDirectory & "\preview.jpg", CInt(My.Settings.JPGQuality))
            Catch ex As Exception
            End Try

            ImageEpisode.Dispose()
            grxEpisodeInfo.Dispose()

            ' Success requires the show icon and both backgrounds, each in either format.
            ' Otherwise the item is marked status 3.
            If File.Exists(InterfaceDirectory & "\icon.aai") _
                And (File.Exists(InterfaceDirectory & "\background.aai") Or File.Exists(InterfaceDirectory & "\background.jpg")) _
                And (File.Exists(InterfaceDirectory & "\background2.aai") Or File.Exists(InterfaceDirectory & "\background2.jpg")) Then

                '; Create .directory
                '; Create Page Tv Show
                If (My.Settings.Profile = 0 And My.Settings.BasicMode = True) Then
                    ' A failure in the copy or in the settings steps skips the rest of this block,
                    ' but the status update below still runs, because the check above already
                    ' passed.
                    Try
                        ' The finished interface tree, including episodes kept from earlier runs,
                        ' is copied into "_interface" inside the show folder under the item path.
                        CopyDirectory(InterfaceDirectory, XmlInfo.SelectSingleNode("//item/path").InnerText & "\" & XmlInfo.SelectSingleNode("//item/filename").InnerText & "\_interface", True)

                        If My.Settings.UseAAI Then
                            ' The tv node's background attribute names a template image that is
                            ' written into the item path itself, one level above the show folder.
                            ' The other format is deleted, as for the show backgrounds.
                            AAI.SaveAAI(Bitmap.FromFile(NativePath(CurrentTemplate.Path & "\" & CurrentTemplate.Xml.SelectSingleNode("//template/tv").Attributes.GetNamedItem("background").Value)), XmlInfo.SelectSingleNode("//item/path").InnerText & "\background.aai")
                            File.Delete(XmlInfo.SelectSingleNode("//item/path").InnerText & "\background.jpg")
                        Else
                            SaveJPG(Bitmap.FromFile(NativePath(CurrentTemplate.Path & "\" & CurrentTemplate.Xml.SelectSingleNode("//template/tv").Attributes.GetNamedItem("background").Value)), XmlInfo.SelectSingleNode("//item/path").InnerText & "\background.jpg", CInt(My.Settings.JPGQuality))
                            File.Delete(XmlInfo.SelectSingleNode("//item/path").InnerText & "\background.aai")
                        End If

                        ' Settings for the item path folder: a grid laid out by the iconview
                        ' area's rows, columns and box, with the selection box sized by the
                        ' iconview icon node.
                        DuneSettings = "background_order=before_all|background_path=background.aai" & _
                                    "|use_icon_view=yes" & _
                                    "|icon_path=icon.aai" & _
                                    "|icon_valign=center" & _
                                    "|num_cols=" & CurrentTemplate.Xml.SelectSingleNode("//template/tv/iconview/area/columns").InnerText & _
                                    "|num_rows=" & CurrentTemplate.Xml.SelectSingleNode("//template/tv/iconview/area/rows").InnerText & _
                                    "|content_box_x=" & CurrentTemplate.Xml.SelectSingleNode("//template/tv/iconview/area").Attributes.GetNamedItem("x").Value & _
                                    "|content_box_y=" & CurrentTemplate.Xml.SelectSingleNode("//template/tv/iconview/area").Attributes.GetNamedItem("y").Value & _
                                    "|content_box_width=" & CurrentTemplate.Xml.SelectSingleNode("//template/tv/iconview/area").Attributes.GetNamedItem("width").Value & _
                                    "|content_box_height=" & CurrentTemplate.Xml.SelectSingleNode("//template/tv/iconview/area").Attributes.GetNamedItem("height").Value & _
                                    "|content_box_padding_left=0|content_box_padding_right=0|content_box_padding_top=0|content_box_padding_bottom=0" & _
                                    "|icon_selection_box_width=" & CurrentTemplate.Xml.SelectSingleNode("//template/tv/iconview/icon").Attributes.GetNamedItem("width").Value & _
                                    "|icon_selection_box_height=" & CurrentTemplate.Xml.SelectSingleNode("//template/tv/iconview/icon").Attributes.GetNamedItem("height").Value & _
                                    "|paint_captions=no" & _
                                    "|paint_help_line=no|paint_path_box=no|paint_content_box_background=no" & _
                                    "|system_files=*.aai,*.jpg"
                        ' Written into the item path folder, which holds the show folder.
                        CreateDF(XmlInfo.SelectSingleNode("//item/path").InnerText, DuneSettings)

                        ' The show folder's entry shows the copied icon and opens "_interface"
                        ' when selected.
                        DuneSettings = "icon_path=_interface/icon.aai" & _
                                    "|icon_sel_path=_interface/icon.aai" & _
                                    "|icon_valign=center" & _
                                    "|icon_scale_factor=" & _
                                    CurrentTemplate.Xml.SelectSingleNode("//template/tv/iconview/icon").Attributes.GetNamedItem("scale").Value & _
                                    "|icon_sel_scale_factor=1" & _
                                    "|media_action=browse" & _
                                    "|media_url=_interface"
                        ' Written into the show folder itself, so selecting it browses the copied
                        ' "_interface" tree.
                        CreateDF(XmlInfo.SelectSingleNode("//item/path").InnerText & "\" & XmlInfo.SelectSingleNode("//item/filename").InnerText, DuneSettings)

                        ' Create Episode 
                        For Each EpisodesNode In XmlInfo.GetElementsByTagName("episode")
                            ' This file sits three folders below the show folder (_interface, then
                            ' the season folder, then the key folder), so the URL climbs
                            ' "../../.." back to it. Example: file "<path>\<filename>\S01\E01.mkv"
                            ' becomes "../../../S01/E01.mkv".
                            DuneSettings = "icon_path=icon.aai" & _
                                        "|icon_valign=center" & _
                                        "|media_url=../../.." & EpisodesNode.SelectSingleNode("file").InnerText.Replace(XmlInfo.SelectSingleNode("//item/path").InnerText & "\" & XmlInfo.SelectSingleNode("//item/filename").InnerText, "").Replace("\", "/")
                            ' Written for each episode into the copied tree, whether or not the
                            ' episode was rebuilt in this run. These URLs are relative and do not
                            ' use dunepath.
                            CreateDF(XmlInfo.SelectSingleNode("//item/path").InnerText & "\" & XmlInfo.SelectSingleNode("//item/filename").InnerText & "\_interface\" & EpisodesNode.Attributes.GetNamedItem("key").Value.Substring(0, 2) & "\" & EpisodesNode.Attributes.GetNamedItem("key").Value, DuneSettings)
                        Next
                    Catch ex As Exception
                    End Try
                End If

                ' Status is set to 1 only when it was above 0, so a status of 0 is left unchanged.
                If CDbl(XmlInfo.SelectSingleNode("//item/status").InnerText) > 0 Then
                    XmlInfo.SelectSingleNode("//item/status").InnerText = MediaStatus.NotChecked
                End If
            Else
                DisplayError(XmlInfo.SelectSingleNode("//item/filename").InnerText & "|" & GetString("175"))
                ' Status 3 marks the item failed when a required output file is missing.
                XmlInfo.SelectSingleNode("//item/status").InnerText = MediaStatus.ToBeRevised
            End If
        Else
            DisplayError(XmlInfo.SelectSingleNode("//item/filename").InnerText & "|" & GetString("174"))
            ' Status 3 marks the item failed when no show info could be loaded.
            XmlInfo.SelectSingleNode("//item/status").InnerText = MediaStatus.ToBeRevised
        End If

#End Region
    End Sub

End Class
