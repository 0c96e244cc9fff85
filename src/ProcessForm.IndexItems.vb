Imports System.Runtime.InteropServices
Imports System.Linq
Imports System.Text.RegularExpressions
Imports System.Xml


Partial Public Class ProcessForm
    Inherits Form

#Region "Menu Index"

    ' ................................................................................
    ' CreateIndexItem creates a new index item (= subfolder) in an index folder and
    ' adds this item to the index-dune_folder.txt.
    Private Sub CreateIndexItem(ByVal Movie As String, ByVal Caption As String, ByVal IndexItem As String, ByVal Path As String)
        Dim ColorConvert As New ColorConverter
        Try
            ' Without a caption no folder, file or icon is created.
            If IndexItem <> "" Then                                                     ' don't create index folder if there is no index folder caption
                Dim PathName As String = My.Settings.Workspace & "\interface\" & Path   ' real path of index folder


                ' The call does nothing if the subfolder already exists, so calling again for
                ' another movie reuses it.
                System.IO.Directory.CreateDirectory(PathName & "\" & IndexItem)      ' create new subfolder in index folder


                '')))))))))))))))))))))))))))))))))00/IndexItem/dune_folder.txt((((((((((((((((((((((((((((((((((((((
                ' Here the index-dune_folders are created
                ' Basic view, additional static parameters are added
                Dim background_path As String = ""
                ' Actor and director items take one more ".." than the other index folders. The
                ' background, media_url and icon paths built from background_path then reach the
                ' same 00 and 99 folders.
                If Path.Contains("00\05") Or Path.Contains("00\06") Then
                    ' actor and director
                    background_path = "../../.."
                Else
                    background_path = "../.."
                End If
                ' A missing template node throws into the outer Catch. The subfolder from the step
                ' above then exists without a dune_folder.txt or icons.
                Dim DuneText As String = "background_order=before_all|background_path=" & background_path & "/00/background.aai|use_icon_view=yes|icon_path=icon.aai|icon_sel_path=icon_sel.aai|icon_valign=center|num_cols=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/area/columns").InnerText & "|num_rows=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/area/rows").InnerText & "|content_box_x=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/area").Attributes.GetNamedItem("x").Value & "|content_box_y=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/area").Attributes.GetNamedItem("y").Value & "|content_box_width=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/area").Attributes.GetNamedItem("width").Value & "|content_box_height=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/area").Attributes.GetNamedItem("height").Value & "|content_box_padding_left=0|content_box_padding_right=0|content_box_padding_top=0|content_box_padding_bottom=0|icon_selection_box_width=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/icon").Attributes.GetNamedItem("width").Value & "|icon_selection_box_height=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/icon").Attributes.GetNamedItem("height").Value & "|paint_captions=no|paint_help_line=no|paint_path_box=no|paint_content_box_background=no|system_files=*.aai,*.jpg"

                Dim DuneAdditionalText As String
                Try

                    ' Open index dune_folder.txt
                    Dim srFile As System.IO.StreamReader = System.IO.File.OpenText(PathName & "\" & IndexItem & "\dune_folder.txt")
                    ' Read additional index items if dune_folder.txt already exists
                    DuneAdditionalText = srFile.ReadToEnd()
                    srFile.Close()

                    ' Everything before the first "item." (the old header) is dropped, and the
                    ' item lines are joined with "|" behind a leading "|". A file without any
                    ' "item." makes IndexOf return -1, so Substring throws and the list starts
                    ' empty.
                    DuneAdditionalText = "|" & DuneAdditionalText.Substring(DuneAdditionalText.IndexOf("item.")).TrimEnd(vbCrLf).Replace(vbCrLf, "|")

                Catch ex As Exception

                    ' A missing or unreadable file, or one without items, gives an empty item
                    ' list.
                    DuneAdditionalText = ""

                End Try
                ' The last field of every item is icon_valign, so a caption is always followed by
                ' "|". A stored caption therefore always passes this check, and the item is
                ' updated instead of appended twice; only a whole caption field matches.
                If DuneAdditionalText.Contains(".caption=" & Caption & "|") = False Then

                    Dim itemIndex As Integer
                    Try
                        ' Text after the last "item." looks like "7.icon_valign=center". Val("7.")
                        ' gives 7, so the new item becomes 8. On an empty list Substring(4) throws
                        ' and numbering starts at 0.
                        Dim tmp As String = DuneAdditionalText.Substring(DuneAdditionalText.LastIndexOf("item.") + 5)
                        itemIndex = Val(tmp.Substring(0, tmp.LastIndexOf(".") + 1)) + 1
                    Catch ex As Exception
                        itemIndex = 0
                    End Try
                    ' Add new item
                    DuneAdditionalText = DuneAdditionalText & "|item." & itemIndex & ".caption=" & Caption & "|item." & itemIndex & ".media_action=browse|item." & itemIndex & ".media_url=" & background_path & "/99/" & Movie & "|item." & itemIndex & ".icon_path=" & background_path & "/99/" & Movie & "/icon.aai|item." & itemIndex & ".icon_sel_path=" & background_path & "/99/" & Movie & "/icon.aai|item." & itemIndex & ".icon_scale_factor=" & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/icon").Attributes.GetNamedItem("scale").Value & "|item." & itemIndex & ".icon_sel_scale_factor=1|item." & itemIndex & ".icon_valign=center"

                Else
                    ' if the item is already present, just update the scale factor of the icon.
                    Dim regex As New Regex("item.\d{1,5}.caption=" & Regex.Escape(Caption) & "\|")
                    Dim matchlist As MatchCollection
                    matchlist = regex.Matches(DuneAdditionalText)
                    If matchlist.Count > 0 Then
                        Try
                            Dim itemIndex As Integer
                            regex = New Regex("item.\d{1,5}.")
                            matchlist = regex.Matches(matchlist(0).Value)
                            ' The match looks like "item.12.". Substring(4) gives ".12.", removing
                            ' the dots leaves "12", so Val returns 12.
                            itemIndex = Val(matchlist(0).Value.Substring(4).Replace(".", ""))

                            regex = New Regex("item." & itemIndex & ".icon_scale_factor=[^|]+\|")
                            matchlist = regex.Matches(DuneAdditionalText)
                            ' Only the value after "=" is replaced with the template's current
                            ' scale. The "item.N." prefix keeps the replaced text specific to this
                            ' item.
                            DuneAdditionalText = DuneAdditionalText.Replace(matchlist(0).Value, matchlist(0).Value.Substring(0, matchlist(0).Value.IndexOf("=") + 1) & CurrentTemplate.Xml.SelectSingleNode("//template/movie/iconview/icon").Attributes.GetNamedItem("scale").Value & "|")

                            regex = New Regex("item." & itemIndex & ".icon_sel_scale_factor=1")
                            matchlist = regex.Matches(DuneAdditionalText)
                            ' Entries written without icon_sel_scale_factor get it inserted right
                            ' after their icon_scale_factor field. Existing entries then carry the
                            ' same fields as new ones.
                            If matchlist.Count = 0 Then
                                regex = New Regex("item." & itemIndex & ".icon_scale_factor=[^|]+\|")
                                matchlist = regex.Matches(DuneAdditionalText)
                                DuneAdditionalText = DuneAdditionalText.Replace(matchlist(0).Value, matchlist(0).Value & "item." & itemIndex & ".icon_sel_scale_factor=1|")
                            End If

                        Catch ex As Exception

                        End Try
                    End If
                End If
                ' Create index dune_folder.txt from the basic view and the items
                CreateDF(PathName & "\" & IndexItem, DuneText & DuneAdditionalText.Replace("../00", "../99"))


                '');))))))))))))))))))))))))))))))))00/IndexItem/icon.aai((((((((((((((((((((((((((((((((((((((((
                ' Here the index icons/colors are created

                ' Load settings of the actual index folder (text settings, selected text).
                Dim IconTextNode As Xml.XmlNode = Nothing

                ' "real" index folders
                If PathName.Contains("00\04") Then               ' genre index
                    IconTextNode = CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/genres/text")
                End If
                If PathName.Contains("00\05") Then               ' actor index
                    IconTextNode = CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/actors/text")
                End If
                If PathName.Contains("00\06") Then               ' director index
                    IconTextNode = CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/directors/text")
                End If
                If PathName.Contains("00\07") Then               ' duration index
                    IconTextNode = CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/durations/text")
                End If
                If PathName.Contains("00\09") Then               ' year index
                    IconTextNode = CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/years/text")
                End If
                If PathName.Contains("00\10") Then               ' rating index
                    IconTextNode = CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/ratings/text")
                End If
                If PathName.Contains("00\11") Then               ' type index
                    IconTextNode = CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/types/text")
                End If

                ' The path checks are independent and later ones override earlier ones. If none
                ' matches, IconTextNode stays Nothing, the icon steps throw into the outer Catch, and
                ' the folder gets no icons.
                If PathName.Contains("00\08") Then               ' country index
                    IconTextNode = CurrentTemplate.Xml.SelectSingleNode("//template/menu/index/countries/text")


                    ' options for flag icons
                    ' get text style from template, i.e. "Bold"
                    Dim TextStyle As FontStyle = GetTextStyle(IconTextNode)
                    ' get text case from template, i.e. "Uppercase"
                    Dim TextCase As String = GetTextCase(IconTextNode)

                    ' create font
                    Dim icon_font As New Font(GetFontFamily(IconTextNode.Attributes.GetNamedItem("font").Value), CInt(IconTextNode.Attributes.GetNamedItem("size").Value), TextStyle)

                    ' create brush for text color
                    Dim TextBrush As New SolidBrush(CType(ColorConvert.ConvertFromString(IconTextNode.Attributes.GetNamedItem("color").Value), Color))

                    ' leave enough space at the left of an aai file
                    Dim StrFormat As New StringFormat
                    ' The flag fills the left 64x64 half of the 128x64 icon. The text is
                    ' right-aligned and vertically centred in the right half.
                    StrFormat.Alignment = StringAlignment.Far
                    StrFormat.LineAlignment = StringAlignment.Center

                    Dim strIndexItem As String
                    strIndexItem = ChangeTextCase(IndexItem, TextCase)
                    ' icon.aai
                    ' generate a bitmap for aai icon
                    Dim bitmap As New Bitmap(128, 64)

                    Dim g3 As Graphics = Graphics.FromImage(bitmap)
                    g3.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                    g3.CompositingQuality = Drawing2D.CompositingQuality.Default
                    g3.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                    ' first the flag
                    Try
                        ' A missing flag image is ignored, and the icon then shows only the text.
                        g3.DrawImage(Image.FromFile(NativePath(GetImage("flag_" & IndexItem & ".png"))), 0, 0, 64, 64)
                    Catch ex As Exception
                    End Try
                    ' then the text
                    g3.DrawString(strIndexItem, icon_font, TextBrush, New Rectangle(64, 2, 64, 64), StrFormat)
                    AAImageLib.AAI.SaveAAI(bitmap, PathName & "\" & IndexItem & "\icon.aai")

                    ' selected colored icon
                    TextBrush = New SolidBrush(CType(ColorConvert.ConvertFromString(IconTextNode.Attributes.GetNamedItem("selectedcolor").Value), Color))

                    ' icon_sel.aai
                    ' generate a bitmap for aai icon_sel
                    bitmap = New Bitmap(128, 64)

                    g3 = Graphics.FromImage(bitmap)
                    g3.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                    g3.CompositingQuality = Drawing2D.CompositingQuality.Default
                    g3.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                    ' first the flag
                    Try
                        g3.DrawImage(Image.FromFile(NativePath(GetImage("flag_" & IndexItem & ".png"))), 0, 0, 64, 64)
                    Catch ex As Exception
                    End Try
                    ' then the text
                    g3.DrawString(strIndexItem, icon_font, TextBrush, New Rectangle(64, 2, 64, 64), StrFormat)
                    AAImageLib.AAI.SaveAAI(bitmap, PathName & "\" & IndexItem & "\icon_sel.aai")


                    g3.Dispose()
                    bitmap.Dispose()

                Else           ' all other index folders

                    ' get text style from template, i.e. "Bold"
                    Dim TextStyle As FontStyle = GetTextStyle(IconTextNode)
                    ' get text case from template, i.e. "Uppercase"
                    Dim TextCase As String = GetTextCase(IconTextNode)

                    ' create font
                    Dim icon_font As New Font(GetFontFamily(IconTextNode.Attributes.GetNamedItem("font").Value), CInt(IconTextNode.Attributes.GetNamedItem("size").Value), TextStyle)

                    ' create brush for text color
                    Dim TextBrush As New SolidBrush(CType(ColorConvert.ConvertFromString(IconTextNode.Attributes.GetNamedItem("color").Value), Color))

                    Dim StrFormat As New StringFormat
                    ' Text is centred horizontally within the padded width.
                    StrFormat.Alignment = StringAlignment.Center
                    Dim strIndexItem As String
                    strIndexItem = ChangeTextCase(IndexItem, TextCase)
                    ' Measure width of text
                    Dim size As SizeF = New SizeF
                    ' Measuring only needs some Graphics, so a small throwaway bitmap gives the
                    ' size before the real bitmap exists.
                    Dim g3 As Graphics = Graphics.FromImage(New Bitmap(16, 16))
                    size = g3.MeasureString(strIndexItem, icon_font)
                    ' round up to an even width
                    Dim iconWidth As Integer = size.Width + 8
                    ' Both values are stored as Integer, so the measured height is rounded to
                    ' whole pixels.
                    Dim iconHeight As Integer = size.Height
                    ' Width gets 8 px of padding and is rounded up to even. A measured 53.4 plus 8
                    ' gives 61.4, which is stored as 61 and becomes 62.
                    If iconWidth Mod 2 <> 0 Then iconWidth = iconWidth + 1
                    Dim rect As New Rectangle(0, 0, iconWidth, iconHeight)

                    ' icon.aai
                    ' generate a bitmap for aai icon
                    Dim bitmap As New Bitmap(iconWidth, iconHeight)

                    g3 = Graphics.FromImage(bitmap)
                    g3.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                    g3.CompositingQuality = Drawing2D.CompositingQuality.Default
                    g3.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                    g3.DrawString(strIndexItem, icon_font, TextBrush, rect, StrFormat)
                    ' jpg needs aai
                    AAImageLib.AAI.SaveAAI(bitmap, PathName & "\" & IndexItem & "\icon.aai")

                    ' selected colored icon
                    TextBrush = New SolidBrush(CType(ColorConvert.ConvertFromString(IconTextNode.Attributes.GetNamedItem("selectedcolor").Value), Color))

                    ' icon_sel.aai
                    ' generate a bitmap for aai icon_sel
                    g3 = Graphics.FromImage(New Bitmap(16, 16))
                    ' Font and text are unchanged, so the selected icon measures the same size as
                    ' the normal one.
                    size = g3.MeasureString(strIndexItem, icon_font)
                    ' round up to an even width
                    iconWidth = size.Width + 8
                    iconHeight = size.Height
                    If iconWidth Mod 2 <> 0 Then iconWidth = iconWidth + 1
                    rect = New Rectangle(0, 0, iconWidth, iconHeight)

                    bitmap = New Bitmap(iconWidth, iconHeight)

                    g3 = Graphics.FromImage(bitmap)
                    g3.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                    g3.CompositingQuality = Drawing2D.CompositingQuality.Default
                    g3.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                    g3.DrawString(strIndexItem, icon_font, TextBrush, rect, StrFormat)
                    ' jpg needs aai
                    AAImageLib.AAI.SaveAAI(bitmap, PathName & "\" & IndexItem & "\icon_sel.aai")

                    g3.Dispose()
                    bitmap.Dispose()

                End If           ' if filters dune folder is country folder else...

            End If           ' only create index folders with a caption

        Catch ex As Exception

        End Try

    End Sub

    ' ................................................................................
    ' RemoveIndexItem removes an item (= subfolder) from an  index folder.
    Private Sub RemoveIndexItem(ByVal Movie As String, ByVal Caption As String, ByVal IndexItem As String, ByVal Path As String)

        ' Any failure ends the call silently and leaves the files as far as they were written.
        Try
            ' An empty caption never produced a subfolder, so there is nothing to remove.
            If IndexItem <> "" Then                                             ' if there is no index folder caption then the subfolder has not been created
                Dim PathName As String = My.Settings.Workspace & "\interface\" & Path

                ' Remove item from index folder _dune_folder.txt file
                Dim DuneAdditionalText As String
                Try

                    ' Open index dune_folder.txt
                    Dim srFile As System.IO.StreamReader = System.IO.File.OpenText(PathName & "\" & IndexItem & "\dune_folder.txt")
                    ' Read dune_folder.txt if dune_folder.txt already exists
                    DuneAdditionalText = srFile.ReadLine()                          ' skip the first line with default configs
                    ' All header settings are assumed to sit on the first line, which was skipped
                    ' above. Everything after it is treated as item fields, one per CRLF-separated
                    ' line.
                    DuneAdditionalText = srFile.ReadToEnd()
                    srFile.Close()

                Catch ex As Exception

                    ' If the file cannot be read, the caption never matches and nothing is removed
                    ' or deleted.
                    DuneAdditionalText = ""

                End Try

                ' The caption has to be followed by CRLF, so only a caption line ending exactly
                ' there is matched, not a longer caption starting with the same text.
                Dim regex As New Regex("item.\d{1,5}.caption=" & Regex.Escape(Caption) & "\r\n")
                Dim matchlist As MatchCollection
                matchlist = regex.Matches(DuneAdditionalText)
                If matchlist.Count > 0 Then
                    Try
                        Dim itemIndex As Integer
                        regex = New Regex("item.\d{1,5}.")
                        matchlist = regex.Matches(matchlist(0).Value)
                        itemIndex = Val(matchlist(0).Value.Substring(4).Replace(".", ""))

                        ' Since "." does not match a line break, each match runs only to the end
                        ' of one field line. Every field of the removed item is dropped, while
                        ' other items stay intact.
                        regex = New Regex("item\." & itemIndex & "\..+")
                        matchlist = regex.Matches(DuneAdditionalText)
                        For Each match As Match In matchlist
                            DuneAdditionalText = DuneAdditionalText.Replace(match.Value, "")
                        Next

                        ' Renumbering relies on items sitting in the file in ascending index
                        ' order, which appending in CreateIndexItem keeps. Removing item 3 of 0..5
                        ' turns 4 into 3 and then 5 into 4. If 5 came before 4, both would end up
                        ' as 4. Each Replace rewrites every field of that index at once, so later
                        ' matches of the same index find nothing left to change.
                        regex = New Regex("item.\d{1,5}.")
                        matchlist = regex.Matches(DuneAdditionalText)
                        For Each match As Match In matchlist
                            Dim index As Integer = Val(match.Value.Substring(4).Replace(".", ""))
                            If index > itemIndex Then
                                DuneAdditionalText = DuneAdditionalText.Replace("item." & index & ".", "item." & index - 1 & ".")
                            End If
                        Next

                        ' After renumbering, any remaining item is item 0, so its absence means
                        ' the folder is empty. The whole index subfolder, icons included, is then
                        ' deleted rather than rewritten.
                        If DuneAdditionalText.Contains("item.0.") = True Then
                            CreateDF(PathName & "\" & IndexItem, DuneAdditionalText.TrimEnd(vbCrLf).Replace(vbCrLf, "|"))
                        Else
                            System.IO.Directory.Delete(PathName & "\" & IndexItem, True)
                        End If
                    Catch ex As Exception

                    End Try
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region

End Class
