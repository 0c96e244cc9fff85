' Builds the Workspace\interface menu tree: page backgrounds, letter icons and the settings of
' each menu folder. CreateMenus drives the work. It empties the folders it rebuilds and gathers
' the movies that have a page in 00\99. It then writes the recent, index, saga and selection pages
' through CreateMovieList, CreateAlphabet, CreateMenuBackground and CreateSagaBackground, and
' finishes with the 00 page and the root page. Each page's settings are one pipe-separated string
' built from MenuSettings, MenuItem and template values and passed to CreateDF, while
' CurrentTemplate.Xml supplies all layout, fonts and colors and My.Settings picks AAI or JPG
' output, the categories shown and the recent window.
Imports CookComputing.XmlRpc
Imports AAImageLib.AAI
Imports System.Xml
Imports System.IO
Imports System.Drawing.Text
Imports System.Drawing.Drawing2D

Partial Public Class ProcessForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Makes one subfolder per index letter under Path, each with a normal and a selected text icon
    ''' drawn from the template's menu/index/text settings. For the 00\03, 00\05 and 00\06 pages it
    ''' also writes that letter's folder settings. The loop maps 1 to 26 onto "A" to "Z" through
    ''' Chr(64 + LetterCount). Only under 00\03 does it start at 0 and add a "0-9" folder.
    ''' </summary>
    Private Sub CreateAlphabet(ByVal Path As String)
        Dim LetterBitmap As Bitmap
        Dim LetterGraphics As Graphics
        Dim TextBrush As SolidBrush
        Dim TextFont As Font
        Dim TextStyle As New StringFormat
        Dim ColorConvert As New ColorConverter
        Dim LetterRectangle As Rectangle
        Dim TextWidth As Integer
        Dim TextHeight As Integer
        Dim TextSize As New SizeF
        Dim Index As XmlNode
        Dim CaseIndicator As String
        Dim Letter As String
        Dim FirstLetter As Integer
        Dim FontStyle As FontStyle

        '##### get text settings for index letters #####
        Index = CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/text")
        ' GetTextCase returns the case indicator that ChangeTextCase later applies to each letter,
        ' not the text itself.
        FontStyle = GetTextStyle(Index)
        CaseIndicator = GetTextCase(Index)
        ' The size attribute goes through CInt, so it must be a number; the same font serves every
        ' letter.
        TextFont = New Font(GetFontFamily(Index.Attributes.GetNamedItem("font").Value), CInt(Index.Attributes.GetNamedItem("size").Value), FontStyle)
        TextStyle.Alignment = StringAlignment.Center

        ' Only the title index gets the "0-9" folder, matching CreateMenus, which files titles
        ' that do not start with A to Z under "0-9".
        If Path.Contains("\00\03") = True Then
            FirstLetter = 0
        Else
            FirstLetter = 1
        End If

        For LetterCount As Integer = FirstLetter To 26
            If LetterCount = 0 Then
                Letter = "0-9"
            Else
                Letter = Chr(64 + LetterCount)
            End If

            ' The folder is created from the letter before its case is changed; the icon and
            ' settings paths below use the case-changed letter.
            Directory.CreateDirectory(Path & "\" & Letter)
            TextBrush = New SolidBrush(ColorConvert.ConvertFromString(Index.Attributes.GetNamedItem("color").Value))
            Letter = ChangeTextCase(Letter, CaseIndicator)

            ' A throwaway 16x16 bitmap only supplies a Graphics to measure with, and the real
            ' bitmap is then sized to fit the text. Example: a measured width of 23.4 gives
            ' CInt(31.4) = 31, which is odd and becomes 32. The 8 pixels pad the letter and the
            ' width is kept even.
            LetterGraphics = Graphics.FromImage(New Bitmap(16, 16))
            TextSize = LetterGraphics.MeasureString(Letter, TextFont)
            TextWidth = CInt(TextSize.Width + 8)
            TextHeight = CInt(TextSize.Height)
            If TextWidth Mod 2 <> 0 Then TextWidth += 1
            LetterRectangle = New Rectangle(0, 0, TextWidth, TextHeight)

            LetterBitmap = New Bitmap(TextWidth, TextHeight)
            LetterGraphics = Graphics.FromImage(LetterBitmap)
            LetterGraphics.InterpolationMode = InterpolationMode.HighQualityBicubic
            LetterGraphics.CompositingQuality = CompositingQuality.Default
            LetterGraphics.TextRenderingHint = TextRenderingHint.AntiAlias
            ' The letter is centered horizontally in a rectangle as large as the bitmap; the new
            ' bitmap is not filled first, so the area around the text stays transparent.
            LetterGraphics.DrawString(Letter, TextFont, TextBrush, LetterRectangle, TextStyle)
            SaveAAI(LetterBitmap, Path & "\" & Letter & "\icon.aai")

            ' The selected icon repeats the same measuring and drawing with the selectedcolor
            ' brush, so for a given letter and font both icons come out the same size.
            TextBrush = New SolidBrush(ColorConvert.ConvertFromString(Index.Attributes.GetNamedItem("selectedcolor").Value))
            LetterGraphics = Graphics.FromImage(New Bitmap(16, 16))
            TextSize = LetterGraphics.MeasureString(Letter, TextFont)
            TextWidth = CInt(TextSize.Width + 8)
            TextHeight = CInt(TextSize.Height)
            If TextWidth Mod 2 <> 0 Then TextWidth += 1
            LetterRectangle = New Rectangle(0, 0, TextWidth, TextHeight)

            LetterBitmap = New Bitmap(TextWidth, TextHeight)
            LetterGraphics = Graphics.FromImage(LetterBitmap)
            LetterGraphics.InterpolationMode = InterpolationMode.HighQualityBicubic
            LetterGraphics.CompositingQuality = CompositingQuality.Default
            LetterGraphics.TextRenderingHint = TextRenderingHint.AntiAlias
            LetterGraphics.DrawString(Letter, TextFont, TextBrush, LetterRectangle, TextStyle)
            SaveAAI(LetterBitmap, Path & "\" & Letter & "\icon_sel.aai")

            LetterGraphics.Dispose()
            LetterBitmap.Dispose()

            Dim Reader As StreamReader
            Dim dune_folder As String

            ' CreateMenus writes the index items into 00\03 before it calls this method, so here
            ' the letter pages already hold entries. They are read back and appended, so the
            ' rewritten settings keep them.
            If Path.Contains("\00\03") = True Then
                'append the item entries of an existing dune_folder.txt
                Try
                    ' The first line is skipped and the rest is trimmed of trailing CR/LF. From
                    ' the first "item.0." on, each CRLF becomes "|" so the entries join the
                    ' pipe-separated Content. A missing or unreadable file, or one without
                    ' "item.0.", adds no entries.
                    Reader = File.OpenText(Path & "\" & Letter & "\dune_folder.txt")
                    dune_folder = Reader.ReadLine
                    dune_folder = Reader.ReadToEnd().TrimEnd(ControlChars.Cr, ControlChars.Lf)
                    Reader.Close()
                    If dune_folder.Contains("item.0.") = True Then
                        dune_folder = "|" & dune_folder.Substring(dune_folder.IndexOf("item.0.")).Replace(vbCrLf, "|")
                    Else
                        dune_folder = ""
                    End If
                Catch ex As Exception
                    dune_folder = ""
                End Try

                Dim Content As String
                ' Title letter pages are icon views laid out by the template's movie iconview area
                ' and icon size, the same grid CreateMovieList uses. background_path climbs two
                ' levels from 00\03\<letter> to reach the shared background in 00\00.
                Content = "background_order=before_all|background_path=../../00/background.aai|use_icon_view=yes|icon_path=icon.aai|icon_sel_path=icon_sel.aai|icon_valign=center"
                Content &= "|num_cols=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/area/columns").InnerText
                Content &= "|num_rows=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/area/rows").InnerText
                Content &= "|content_box_x=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/area").Attributes.GetNamedItem("x").Value
                Content &= "|content_box_y=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/area").Attributes.GetNamedItem("y").Value
                Content &= "|content_box_width=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/area").Attributes.GetNamedItem("width").Value
                Content &= "|content_box_height=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/area").Attributes.GetNamedItem("height").Value
                Content &= "|content_box_padding_left=0|content_box_padding_right=0|content_box_padding_top=0|content_box_padding_bottom=0"
                Content &= "|icon_selection_box_width=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/icon").Attributes.GetNamedItem("width").Value
                Content &= "|icon_selection_box_height=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/icon").Attributes.GetNamedItem("height").Value
                Content &= "|paint_captions=no|paint_help_line=no|paint_path_box=no|paint_content_box_background=no"
                Content &= "|system_files=*.aai,*.jpg"
                ' The settings come first and the carried-over item entries, if any, follow after
                ' a leading "|".
                CreateDF(Path & "\" & Letter, Content & dune_folder)
            End If

            ' Actor letter pages use their own area from menu/index/actors, shrunk by the margin
            ' on every side. Example: x=100, y=50, width=800, height=600 and margin=10 give
            ' content_box_x=110, y=60, width=780 and height=580. The background is background2 one
            ' level up, which CreateMenus copies from that folder's own background.
            If Path.Contains("\00\05") = True Then
                Dim Content As String
                Content = "background_order=before_all|background_path=../background2.aai|use_icon_view=yes|icon_path=icon.aai|icon_sel_path=icon_sel.aai|icon_valign=center"
                Content &= "|num_cols=" & CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/actors/area/columns").InnerText
                Content &= "|num_rows=" & CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/actors/area/rows").InnerText
                Content &= "|content_box_x=" & CInt(CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/actors/area").Attributes.GetNamedItem("x").Value) + CInt(CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/actors/area").Attributes.GetNamedItem("margin").Value)
                Content &= "|content_box_y=" & CInt(CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/actors/area").Attributes.GetNamedItem("y").Value) + CInt(CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/actors/area").Attributes.GetNamedItem("margin").Value)
                Content &= "|content_box_width=" & CInt(CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/actors/area").Attributes.GetNamedItem("width").Value) - (CInt(CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/actors/area").Attributes.GetNamedItem("margin").Value) * 2)
                Content &= "|content_box_height=" & CInt(CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/actors/area").Attributes.GetNamedItem("height").Value) - (CInt(CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/actors/area").Attributes.GetNamedItem("margin").Value) * 2)
                Content &= "|content_box_padding_left=0|content_box_padding_right=0|content_box_padding_top=0|content_box_padding_bottom=0"
                Content &= "|paint_captions=no|paint_help_line=no|paint_path_box=no|paint_content_box_background=no|paint_scrollbar=no"
                Content &= "|system_files=*.aai,*.jpg"
                CreateDF(Path & "\" & Letter, Content)
            End If

            ' Built the same way as the actor pages, with every value read from
            ' menu/index/directors.
            If Path.Contains("\00\06") = True Then
                Dim Content As String
                Content = "background_order=before_all|background_path=../background2.aai|use_icon_view=yes|icon_path=icon.aai|icon_sel_path=icon_sel.aai|icon_valign=center"
                Content &= "|num_cols=" & CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/directors/area/columns").InnerText
                Content &= "|num_rows=" & CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/directors/area/rows").InnerText
                Content &= "|content_box_x=" & CInt(CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/directors/area").Attributes.GetNamedItem("x").Value) + CInt(CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/directors/area").Attributes.GetNamedItem("margin").Value)
                Content &= "|content_box_y=" & CInt(CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/directors/area").Attributes.GetNamedItem("y").Value) + CInt(CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/directors/area").Attributes.GetNamedItem("margin").Value)
                Content &= "|content_box_width=" & CInt(CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/directors/area").Attributes.GetNamedItem("width").Value) - (CInt(CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/directors/area").Attributes.GetNamedItem("margin").Value) * 2)
                Content &= "|content_box_height=" & CInt(CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/directors/area").Attributes.GetNamedItem("height").Value) - (CInt(CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/directors/area").Attributes.GetNamedItem("margin").Value) * 2)
                Content &= "|content_box_padding_left=0|content_box_padding_right=0|content_box_padding_top=0|content_box_padding_bottom=0"
                Content &= "|paint_captions=no|paint_help_line=no|paint_path_box=no|paint_content_box_background=no|paint_scrollbar=no"
                Content &= "|system_files=*.aai,*.jpg"
                CreateDF(Path & "\" & Letter, Content)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Composes a 1920x1080 background and saves it into Path. It first stretches the template
    ''' background over the whole canvas, then draws the static images and texts listed under
    ''' SourceNode's background element. Each image or text node sits in its own Try, so a node with
    ''' a missing attribute, a bad number or a missing file is skipped and the rest still draw.
    ''' </summary>
    Private Sub CreateMenuBackground(ByVal Background As String, ByVal SourceNode As XmlNode, ByVal Path As String)
        Dim BackgroundBitmap As New Bitmap(1920, 1080)
        Dim BackgroundGraphics As Graphics = Graphics.FromImage(BackgroundBitmap)
        Dim X, Y, Width, Height As Integer
        Dim TextBrush As SolidBrush
        Dim TextFont As Font
        Dim TextStyle As New StringFormat
        Dim ColorConvert As New ColorConverter
        Dim TextRectangle As Rectangle
        Dim FontStyle As FontStyle
        Dim Text As String

        BackgroundGraphics.InterpolationMode = InterpolationMode.HighQualityBicubic
        BackgroundGraphics.CompositingQuality = CompositingQuality.Default
        BackgroundGraphics.TextRenderingHint = TextRenderingHint.AntiAlias

        ' The base picture is loaded from the template folder, and a failure here is not caught
        ' inside this method, so it reaches the caller before anything is saved.
        BackgroundGraphics.DrawImage(Image.FromFile(NativePath(CurrentTemplate.Path & "\" & Background)), 0, 0, 1920, 1080)

        For Each N As XmlNode In SourceNode.SelectNodes("background/image")
            Try
                X = CInt(N.Attributes.GetNamedItem("x").Value)
                Y = CInt(N.Attributes.GetNamedItem("y").Value)
                Width = CInt(N.Attributes.GetNamedItem("width").Value)
                Height = CInt(N.Attributes.GetNamedItem("height").Value)

                ' Only "static" images are drawn; other types fall through and are ignored.
                Select Case LCase(N.Attributes.GetNamedItem("type").Value)
                    Case "static"
                        Try
                            BackgroundGraphics.DrawImage(Image.FromFile(NativePath(CurrentTemplate.Path & "\" & N.InnerText)), X, Y, Width, Height)
                        Catch ex As Exception
                        End Try
                End Select
            Catch ex As Exception
            End Try
        Next

        For Each N As XmlNode In SourceNode.SelectNodes("background/text")
            Try
                X = CInt(N.Attributes.GetNamedItem("x").Value)
                Y = CInt(N.Attributes.GetNamedItem("y").Value)
                Width = CInt(N.Attributes.GetNamedItem("width").Value)
                Height = CInt(N.Attributes.GetNamedItem("height").Value)

                ' Text holds the case indicator from GetTextCase until it is replaced by the
                ' case-changed string at drawing time.
                FontStyle = GetTextStyle(N)
                Text = GetTextCase(N)
                TextStyle = GetTextAlignment(N)
                TextFont = New Font(GetFontFamily(N.Attributes.GetNamedItem("font").Value), CInt(N.Attributes.GetNamedItem("size").Value), FontStyle)
                TextBrush = New SolidBrush(ColorConvert.ConvertFromString(N.Attributes.GetNamedItem("color").Value))
                TextRectangle = New Rectangle(X, Y, Width, Height)

                Select Case LCase(N.Attributes.GetNamedItem("type").Value)
                    Case "static"
                        Try
                            ' A static text is drawn only when its lowercased language attribute
                            ' equals GetString("0"), so a template can carry one text per language
                            ' and only the matching one appears.
                            If GetString("0") = LCase(N.Attributes.GetNamedItem("language").Value) Then
                                Text = ChangeTextCase(N.InnerText, Text)
                                BackgroundGraphics.DrawString(Text, TextFont, TextBrush, TextRectangle, TextStyle)
                            End If
                        Catch ex As Exception
                        End Try
                End Select
            Catch ex As Exception
            End Try
        Next

        ' Only one of background.aai and background.jpg stays in Path: the chosen format is
        ' written and the other file is deleted, so no file from the previous setting remains.
        If My.Settings.UseAAI = True Then
            SaveAAI(BackgroundBitmap, Path & "\background.aai")
            File.Delete(Path & "\background.jpg")
        Else
            SaveJPG(BackgroundBitmap, Path & "\background.jpg", My.Settings.JPGQuality)
            File.Delete(Path & "\background.aai")
        End If
        BackgroundBitmap.Dispose()
        BackgroundGraphics.Dispose()
    End Sub

    ''' <summary>
    ''' Uses the same composition as CreateMenuBackground for a saga page, but draws no full-size
    ''' base image. It adds two node types: "fanart" draws Workspace\data\&lt;fanart&gt;\fanart.jpg
    ''' and "title" writes the saga's name. The result goes into interface\00\98\&lt;name&gt;, which
    ''' CreateMovieList must have created first.
    ''' </summary>
    Private Sub CreateSagaBackground(ByVal Saga As XmlNode)
        Dim BackgroundBitmap As New Bitmap(1920, 1080)
        Dim BackgroundGraphics As Graphics = Graphics.FromImage(BackgroundBitmap)
        Dim X, Y, Width, Height As Integer
        Dim TextBrush As SolidBrush
        Dim TextFont As Font
        Dim TextStyle As New StringFormat
        Dim ColorConvert As New ColorConverter
        Dim TextRectangle As Rectangle
        Dim FontStyle As FontStyle
        Dim Text As String
        Dim Fanart As FileStream

        BackgroundGraphics.InterpolationMode = InterpolationMode.HighQualityBicubic
        BackgroundGraphics.CompositingQuality = CompositingQuality.Default
        BackgroundGraphics.TextRenderingHint = TextRenderingHint.AntiAlias

        For Each N As XmlNode In CurrentTemplate.Xml.SelectNodes("//template/movie/saga/iconview/background/image")
            Try
                X = CInt(N.Attributes.GetNamedItem("x").Value)
                Y = CInt(N.Attributes.GetNamedItem("y").Value)
                Width = CInt(N.Attributes.GetNamedItem("width").Value)
                Height = CInt(N.Attributes.GetNamedItem("height").Value)

                Select Case LCase(N.Attributes.GetNamedItem("type").Value)
                    Case "static"
                        Try
                            BackgroundGraphics.DrawImage(Image.FromFile(NativePath(CurrentTemplate.Path & "\" & N.InnerText)), X, Y, Width, Height)
                        Catch ex As Exception
                        End Try
                    Case "fanart"
                        Try
                            ' The fanart is read through a FileStream that is closed right after
                            ' drawing. If the file is missing, the node is skipped and that area
                            ' keeps what was drawn before it.
                            Fanart = New FileStream(My.Settings.Workspace & "\data\" & Saga.SelectSingleNode("fanart").InnerText & "\fanart.jpg", FileMode.Open)
                            BackgroundGraphics.DrawImage(Image.FromStream(Fanart), X, Y, Width, Height)
                            Fanart.Close()
                        Catch ex As Exception
                        End Try
                End Select
            Catch ex As Exception
            End Try
        Next

        For Each N As XmlNode In CurrentTemplate.Xml.SelectNodes("//template/movie/saga/iconview/background/text")
            Try
                X = CInt(N.Attributes.GetNamedItem("x").Value)
                Y = CInt(N.Attributes.GetNamedItem("y").Value)
                Width = CInt(N.Attributes.GetNamedItem("width").Value)
                Height = CInt(N.Attributes.GetNamedItem("height").Value)

                FontStyle = GetTextStyle(N)
                Text = GetTextCase(N)
                TextStyle = GetTextAlignment(N)
                TextFont = New Font(GetFontFamily(N.Attributes.GetNamedItem("font").Value), CInt(N.Attributes.GetNamedItem("size").Value), FontStyle)
                TextBrush = New SolidBrush(ColorConvert.ConvertFromString(N.Attributes.GetNamedItem("color").Value))
                TextRectangle = New Rectangle(X, Y, Width, Height)

                Select Case LCase(N.Attributes.GetNamedItem("type").Value)
                    Case "static"
                        Try
                            If GetString("0") = LCase(N.Attributes.GetNamedItem("language").Value) Then
                                Text = ChangeTextCase(N.InnerText, Text)
                                BackgroundGraphics.DrawString(Text, TextFont, TextBrush, TextRectangle, TextStyle)
                            End If
                        Catch ex As Exception
                        End Try
                    Case "title"
                        Try
                            Text = ChangeTextCase(Saga.SelectSingleNode("name").InnerText, Text)
                            ' Word trimming with an ellipsis keeps a long saga name inside its
                            ' rectangle instead of cutting it mid-word.
                            TextStyle.Trimming = StringTrimming.EllipsisWord
                            BackgroundGraphics.DrawString(Text, TextFont, TextBrush, TextRectangle, TextStyle)
                        Catch ex As Exception
                        End Try
                End Select
            Catch ex As Exception
            End Try
        Next

        If My.Settings.UseAAI = True Then
            SaveAAI(BackgroundBitmap, My.Settings.Workspace & "\interface\00\98\" & Saga.SelectSingleNode("name").InnerText & "\background.aai")
            File.Delete(My.Settings.Workspace & "\interface\00\98\" & Saga.SelectSingleNode("name").InnerText & "\background.jpg")
        Else
            SaveJPG(BackgroundBitmap, My.Settings.Workspace & "\interface\00\98\" & Saga.SelectSingleNode("name").InnerText & "\background.jpg", My.Settings.JPGQuality)
            File.Delete(My.Settings.Workspace & "\interface\00\98\" & Saga.SelectSingleNode("name").InnerText & "\background.aai")
        End If
        BackgroundBitmap.Dispose()
        BackgroundGraphics.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the menu layer of Workspace\interface above the pages that processing writes, from
    ''' the settings, shortcuts and groups that Setup saves. The parts rebuilt here are emptied
    ''' first, so a removed movie, saga or selection goes with them. The recent movies go to 00\02
    ''' and the selections to 00\01.
    ''' </summary>
    Private Sub CreateMenus()
        Dim Root As String = My.Settings.Workspace & "\interface"
        Dim Background As String = CurrentTemplate.Xml.SelectSingleNode("//template/movie").Attributes.GetNamedItem("background").Value
        ' The extension matches the format CreateMenuBackground writes, so the copy to background2
        ' below finds the file.
        Dim Extension As String = If(My.Settings.UseAAI, ".aai", ".jpg")
        ' Pages is keyed by movie file name, and Pages.Add throws if two movies share the same
        ' file name.
        Dim Pages As New Dictionary(Of String, XmlNode)
        Dim Processed, Members As List(Of XmlNode)
        Dim Menu As String = ""
        Dim Groups As String
        Dim Folder, Letter, Name, PageBackground As String
        Dim Count, GroupCount As Integer
        Dim Shortcuts As New XmlDocument

        ' 00\04, 00\05, 00\06 and 00\99 are not in this list, so the pages already there stay in
        ' place.
        For Each Folder In {"00\00", "00\01", "00\02", "00\03", "00\98"}
            If Directory.Exists(Root & "\" & Folder) Then Directory.Delete(Root & "\" & Folder, True)
        Next

        ' Only the movies with a page in 00\99 are listed, in the order of their sort titles.
        For Each Item As XmlNode In Medias
            If Item.SelectSingleNode("//item/type").InnerText = MediaType.Movie AndAlso Directory.Exists(Root & "\00\99\" & Item.SelectSingleNode("//item/filename").InnerText) Then
                Pages.Add(Item.SelectSingleNode("//item/filename").InnerText, Item)
            End If
        Next
        ' Processed is the sorted list every category below starts from, so each one keeps the
        ' sort-title order unless it reorders.
        Processed = Pages.Values.OrderBy(Function(Item) Item.SelectSingleNode("//info/sort_title").InnerText).ToList()
        ' Listed maps a saga or selection to those of its movie entries that have a page, in the
        ' group's own order, and drops the rest.
        Dim Listed = Function(Group As XmlNode) Group.SelectNodes("movie").Cast(Of XmlNode).Where(Function(Movie) Pages.ContainsKey(Movie.InnerText)).Select(Function(Movie) Pages(Movie.InnerText)).ToList()

        ' 00\00 holds the shared background that the other pages point to as ../00/background.aai
        ' or ../../00/background.aai.
        Directory.CreateDirectory(Root & "\00\00")
        CreateMenuBackground(Background, CurrentTemplate.Xml.SelectSingleNode("//template/menu/index"), Root & "\00\00")

        ' Categories is a string of 0/1 flags. Its first character controls the recent movies;
        ' character i, counting from 2, controls folder 00\(i+1).
        If My.Settings.Categories.Substring(0, 1) = "1" Then
            ' Keeps movies whose date parses and is no older than LastDays days before today.
            ' Example: LastDays "30" keeps a movie dated 30 days ago but drops one dated 31 days
            ' ago. IsDate guards CDate against unparsable dates.
            Members = Processed.FindAll(Function(Item) IsDate(Item.SelectSingleNode("//item/date").InnerText) AndAlso CDate(Item.SelectSingleNode("//item/date").InnerText) >= Date.Today.AddDays(-Val(My.Settings.LastDays)))
            ' RecentSorting 0 puts the newest first; 1 keeps the title order.
            If My.Settings.RecentSorting = 0 Then Members = Members.OrderByDescending(Function(Item) CDate(Item.SelectSingleNode("//item/date").InnerText)).ToList()
            If Members.Count > 0 Then
                CreateMovieList(Root & "\00\02", "../00/background.aai", "..", Members)
                ' Count numbers the entries of the 00 page, and MenuItem moves it on after each
                ' one.
                Menu &= MenuItem(Count, GetString("42"), "02")
            End If
        End If

        ' Example: Categories "11011" writes the recent page and 00\03 (i=2), skips 00\04 (i=3),
        ' and writes 00\05 and 00\06 (i=4, 5). GetString(41 + i) supplies each category's caption.
        For i As Integer = 2 To My.Settings.Categories.Length
            Folder = Root & "\00\" & Format(i + 1, "00")
            If My.Settings.Categories.Substring(i - 1, 1) = "1" Then
                ' The title index is the only category whose items are written here, and they are
                ' written before CreateAlphabet so its letter pages pick them up.
                If i = 2 Then
                    For Each Item As XmlNode In Processed
                        ' A title that does not start with a letter from A to Z goes under "0-9".
                        Letter = UCase(Item.SelectSingleNode("//info/sort_title").InnerText.Substring(0, 1))
                        If Letter < "A" Or Letter > "Z" Then Letter = "0-9"
                        CreateIndexItem(Item.SelectSingleNode("//item/filename").InnerText, Item.SelectSingleNode("//info/sort_title").InnerText, Letter, "00\03")
                    Next
                End If
                ' A category whose folder does not exist gets neither a page nor an entry on the
                ' 00 page.
                If Directory.Exists(Folder) Then
                    PageBackground = "../00/background.aai"
                    ' Letter folders are made for the title, actor and director indexes; 00\04
                    ' (i=3) only gets its folder settings.
                    If i = 2 Or i = 4 Or i = 5 Then CreateAlphabet(Folder)
                    If i = 4 Or i = 5 Then
                        CreateMenuBackground(Background, CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/" & If(i = 4, "actors", "directors")), Folder)
                        ' The letter pages below take the same picture as background2.
                        File.Copy(Folder & "\background" & Extension, Folder & "\background2" & Extension, True)
                        ' Actor and director pages use the background written into their own
                        ' folder just above instead of the shared one.
                        PageBackground = "background.aai"
                    End If
                    CreateDF(Folder, MenuSettings(PageBackground, "icon_sel.aai"))
                    Menu &= MenuItem(Count, GetString(41 + i), Format(i + 1, "00"))
                End If
            End If
        Next

        ' Sagas in the order of their sort names, each a page of its movies in member order over the
        ' saga background, with the icon of the saga's poster movie.
        Groups = ""
        GroupCount = 0
        ' Each MenuItem call moves GroupCount on, so GroupCount - 1 right after it is the index of
        ' the entry just added. Example: when two sagas are listed, the second gets item.1.caption
        ' and item.1.icon_path=../99/<poster>/icon.aai.
        For Each Saga As XmlNode In XmlGroups.SelectNodes("//sagas/saga").Cast(Of XmlNode).OrderBy(Function(Group) Group.SelectSingleNode("sort_name").InnerText)
            Members = Listed(Saga)
            If Members.Count > 0 Then
                Name = Saga.SelectSingleNode("name").InnerText
                ' The page folder has to be created before CreateSagaBackground runs, because that
                ' method saves into it.
                CreateMovieList(Root & "\00\98\" & Name, "background.aai", "../..", Members)
                CreateSagaBackground(Saga)
                Groups &= MenuItem(GroupCount, Name, Name) & "|item." & GroupCount - 1 & ".icon_path=../99/" & Saga.SelectSingleNode("poster").InnerText & "/icon.aai|item." & GroupCount - 1 & ".icon_sel_path=../99/" & Saga.SelectSingleNode("poster").InnerText & "/icon.aai"
            End If
        Next
        ' GroupCount > 0 means at least one saga had a listed movie; otherwise there is no 00\98
        ' page and no entry for it.
        If GroupCount > 0 Then
            CreateDF(Root & "\00\98", MenuSettings("../00/background.aai", "icon.aai") & Groups)
            Menu &= MenuItem(Count, GetString("185"), "98")
        End If

        Groups = ""
        GroupCount = 0
        ' Only selections with enabled='yes' are used, in document order, and they become caption
        ' lists rather than icon views.
        For Each Selection As XmlNode In XmlGroups.SelectNodes("//selections/selection[@enabled='yes']")
            Members = Listed(Selection)
            If Members.Count > 0 Then
                Name = Selection.SelectSingleNode("name").InnerText
                CreateMovieList(Root & "\00\01\" & Name, "../../00/background.aai", "../..", Members)
                Groups &= MenuItem(GroupCount, Name, Name)
            End If
        Next
        If GroupCount > 0 Then
            CreateDF(Root & "\00\01", MenuSettings("../00/background.aai", "") & Groups)
            Menu &= MenuItem(Count, GetString("59"), "01")
        End If
        ' The 00 page lists, in this order, the recent movies, the enabled category folders, the
        ' sagas and the selections, each only if it was written above.
        CreateDF(Root & "\00", MenuSettings("00/background.aai", "") & Menu)

        ' The main menu: the movies, the TV shows (a page of the shows' folders with their icons) and
        ' the shortcuts, 0 to a selection, 1 to a genre, 2 to a path of the player's own.
        Count = 0
        ' Count restarts so the root page numbers its entries from item.0; the movies entry leads
        ' to 00.
        Menu = MenuItem(Count, GetString("63"), "00")
        ' TV shows appear only when interface\01 already exists, since this method does not create
        ' that folder.
        If Directory.Exists(Root & "\01") Then
            CreateMenuBackground(CurrentTemplate.Xml.SelectSingleNode("//template/tv").Attributes.GetNamedItem("background").Value, CurrentTemplate.Xml.SelectSingleNode("//template/tv"), Root & "\01")
            CreateDF(Root & "\01", MenuSettings("background.aai", "icon.aai"))
            Menu &= MenuItem(Count, GetString("64"), "01")
        End If
        ' A missing or malformed shortcuts.xml, or a shortcut without a needed attribute, ends the
        ' loop silently; entries added before that point remain.
        Try
            Shortcuts.Load(My.Settings.Workspace & "\shortcuts.xml")
            For Each Shortcut As XmlNode In Shortcuts.SelectNodes("//shortcut")
                Select Case Shortcut.Attributes.GetNamedItem("type").Value
                    Case "0"
                        Folder = "00/01/" & Shortcut.InnerText
                    Case "1"
                        Folder = "00/04/" & Shortcut.InnerText
                    Case Else
                        ' Path shortcuts are used as given, and the check below passes them
                        ' without a folder test because they need not start with "00/".
                        Folder = Shortcut.Attributes.GetNamedItem("path").Value
                End Select
                ' A shortcut to a selection or genre that has no page is left out.
                If Not Folder.StartsWith("00/") OrElse Directory.Exists(Root & "\" & Folder.Replace("/", "\")) Then Menu &= MenuItem(Count, Shortcut.InnerText, Folder)
            Next
        Catch ex As Exception
        End Try
        ' The root page uses the 00\00 background and ends the rebuild; every page it lists was
        ' written above.
        CreateDF(Root, MenuSettings("00/00/background.aai", "") & Menu)
    End Sub

    ''' <summary>
    ''' A page listing movies in the form of the index pages (CreateIndexItem); Up leads from the
    ''' page to interface\00.
    ''' </summary>
    Private Sub CreateMovieList(ByVal Path As String, ByVal Background As String, ByVal Up As String, ByVal Movies As List(Of XmlNode))
        ' Builds the page content from MenuSettings for an icon view, then adds the grid and icon
        ' box from the template's movie iconview, then one entry per movie, numbered from 0 in
        ' list order.
        Dim IconView As XmlNode = CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview")
        Dim Content As String = MenuSettings(Background, "icon.aai")
        Dim Movie As String

        Content &= "|num_cols=" & IconView.SelectSingleNode("area/columns").InnerText & "|num_rows=" & IconView.SelectSingleNode("area/rows").InnerText
        For Each Setting As String In {"x", "y", "width", "height"}
            Content &= "|content_box_" & Setting & "=" & IconView.SelectSingleNode("area").Attributes.GetNamedItem(Setting).Value
        Next
        Content &= "|icon_selection_box_width=" & IconView.SelectSingleNode("icon").Attributes.GetNamedItem("width").Value & "|icon_selection_box_height=" & IconView.SelectSingleNode("icon").Attributes.GetNamedItem("height").Value
        ' Example: Up ".." and file name X give media_url ../99/X and icons ../99/X/icon.aai. The
        ' normal icon uses the template's scale, and the selected icon uses a factor of 1.
        For i As Integer = 0 To Movies.Count - 1
            Movie = Up & "/99/" & Movies(i).SelectSingleNode("//item/filename").InnerText
            Content &= "|item." & i & ".caption=" & Movies(i).SelectSingleNode("//info/sort_title").InnerText & "|item." & i & ".media_action=browse|item." & i & ".media_url=" & Movie & "|item." & i & ".icon_path=" & Movie & "/icon.aai|item." & i & ".icon_sel_path=" & Movie & "/icon.aai|item." & i & ".icon_scale_factor=" & IconView.SelectSingleNode("icon").Attributes.GetNamedItem("scale").Value & "|item." & i & ".icon_sel_scale_factor=1|item." & i & ".icon_valign=center"
        Next
        ' The folder is created here, so callers can pass a path that does not exist yet.
        Directory.CreateDirectory(Path)
        CreateDF(Path, Content)
    End Sub

    ''' <summary>
    ''' The settings of a menu page as the index pages write them: an icon view when SelectedIcon is
    ''' given, a list of captions when it is empty. Setup's SelectionBox and Scrollbar show or hide
    ''' the icon selection box and the scrollbar.
    ''' </summary>
    Private Function MenuSettings(ByVal Background As String, ByVal SelectedIcon As String) As String
        ' Example: MenuSettings("../00/background.aai", "") begins
        ' background_order=before_all|background_path=../00/background.aai|use_icon_view=no|paint_captions=yes
        ' and then adds the shared paint and system_files settings.
        Return "background_order=before_all|background_path=" & Background & If(SelectedIcon = "", "|use_icon_view=no|paint_captions=yes", "|use_icon_view=yes|icon_path=icon.aai|icon_sel_path=" & SelectedIcon & "|icon_valign=center|paint_captions=no") & _
            "|paint_help_line=no|paint_path_box=no|paint_content_box_background=no|paint_icon_selection_box=" & If(My.Settings.SelectionBox, "yes", "no") & "|paint_scrollbar=" & If(My.Settings.Scrollbar, "yes", "no") & "|system_files=*.aai,*.jpg"
    End Function

    ''' <summary>An entry of a menu page, numbered by Count, which it moves on.</summary>
    Private Function MenuItem(ByRef Count As Integer, ByVal Caption As String, ByVal Url As String) As String
        ' Count is raised first and Count - 1 is used as the index, so the caller's Count ends
        ' equal to the number of entries written. Example: Count 2 gives item.2.caption=… and
        ' leaves Count at 3.
        Count += 1
        Return "|item." & Count - 1 & ".caption=" & Caption & "|item." & Count - 1 & ".media_action=browse|item." & Count - 1 & ".media_url=" & Url
    End Function
End Class
