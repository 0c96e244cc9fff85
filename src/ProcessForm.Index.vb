' Indexes a media item under category paths, or removes it from them, using fields read from the
' XML document held in XmlInfo. AddToIndex and RemoveFromIndex run the same steps: for genre,
' actors, directors, runtime, country, year, rating and container format they derive a value and
' pass it with the item's filename and sort title to CreateIndexItem or RemoveIndexItem under a
' key such as "00\04". Each category sits in its own Try with an empty Catch, so a missing node or
' bad value skips only that category. The two methods must derive values the same way, or removal
' will not match the entries that adding created.
Imports System.Xml

Partial Public Class ProcessForm
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Reads whatever document XmlInfo currently holds. If item/filename or info/sort_title is
    ''' absent, every call below throws and is silently skipped.
    ''' </summary>
    Private Sub AddToIndex()

        SetLabelTask(GetString("81"))

        'Insert in Index
        'GENRE
        Try
            Dim strInfo As String
            ' Every genre node gets an entry under "00\04". Unlike actors, there is no count
            ' limit.
            For Each itm As XmlNode In XmlInfo.SelectNodes("//genre")
                strInfo = itm.InnerText
                CreateIndexItem(XmlInfo.SelectSingleNode("//item/filename").InnerText, XmlInfo.SelectSingleNode("//info/sort_title").InnerText, strInfo, "00" & "\" & "04")
            Next
        Catch ex As Exception
        End Try

        'ACTOR
        Try
            Dim strInfo As String
            Dim actorCount As Integer = 0
            For Each itm As XmlNode In XmlInfo.SelectNodes("//actor")
                strInfo = itm.InnerText
                actorCount = actorCount + 1
                Try
                    ' The subfolder is the first character after the last space. For example,
                    ' "John Smith" gives "S". For a one-word name, LastIndexOf returns -1, so
                    ' index 0 is used and "Cher" gives "C". An empty name makes Substring throw,
                    ' and the inner Try lets the loop go on.
                    CreateIndexItem(XmlInfo.SelectSingleNode("//item/filename").InnerText, XmlInfo.SelectSingleNode("//info/sort_title").InnerText, strInfo, "00" & "\" & "05" & "\" & strInfo.Substring(strInfo.LastIndexOf(" ") + 1, 1))
                Catch ex As Exception
                End Try
                ' Only the first five actor nodes are indexed. Nodes whose entry failed still
                ' count toward the five.
                If (actorCount = 5) Then Exit For
            Next
        Catch ex As Exception
        End Try

        'DIRECTOR
        Try
            Dim strInfo As String
            ' Directors are bucketed by last-name initial, like actors, but with no count limit.
            For Each itm As XmlNode In XmlInfo.SelectNodes("//director")
                strInfo = itm.InnerText
                Try
                    CreateIndexItem(XmlInfo.SelectSingleNode("//item/filename").InnerText, XmlInfo.SelectSingleNode("//info/sort_title").InnerText, strInfo, "00" & "\" & "06" & "\" & strInfo.Substring(strInfo.LastIndexOf(" ") + 1, 1))
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try

        'RUNTIME
        Dim sTime As String
        Dim runtimeHours As Integer
        Dim runtimeMinutes As Integer
        Try
            ' Val takes the leading number of the text, so text that is not a number gives 0. A
            ' missing runtime node throws and is caught.
            runtimeMinutes = Val(XmlInfo.SelectSingleNode("//info/runtime").InnerText)
            runtimeHours = Fix(runtimeMinutes / 60)
            runtimeMinutes = runtimeMinutes Mod 60
            ' Leftover minutes of 31 to 59 round up to the next hour, and 1 to 30 become a half
            ' hour. For example, 100 gives 1h 40, which becomes 2h 00, and 135 gives 2h 15, which
            ' becomes 2h 30.
            If runtimeMinutes > 30 Then
                runtimeHours = runtimeHours + 1
                runtimeMinutes = 0
            ElseIf runtimeMinutes > 0 Then
                runtimeMinutes = 30
            End If
            ' A runtime of zero produces no entry.
            If (runtimeHours + runtimeMinutes) > 0 Then
                ' The format pads minutes to two digits, so keys look like "2h 00" or "2h 30".
                sTime = runtimeHours & "h " & String.Format("{0:00}", runtimeMinutes)
                CreateIndexItem(XmlInfo.SelectSingleNode("//item/filename").InnerText, XmlInfo.SelectSingleNode("//info/sort_title").InnerText, sTime, "00" & "\" & "07")
            End If
        Catch ex As Exception
        End Try

        'COUNTRY 
        Try
            Dim strInfo As String
            ' Each country has its own Try, so one bad node does not stop the rest.
            For Each itm As XmlNode In XmlInfo.SelectNodes("//country")
                Try
                    strInfo = itm.InnerText
                    CreateIndexItem(XmlInfo.SelectSingleNode("//item/filename").InnerText, XmlInfo.SelectSingleNode("//info/sort_title").InnerText, strInfo, "00" & "\" & "08")
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try

        'YEAR
        Try
            Dim strInfo As String
            strInfo = XmlInfo.SelectSingleNode("//info/year").InnerText
            ' Reduces the year to its decade, so "1987" becomes "1980". Values that are not
            ' exactly four characters long are skipped.
            If Len(strInfo) = 4 Then
                strInfo = strInfo.Substring(0, 3) & "0"
                CreateIndexItem(XmlInfo.SelectSingleNode("//item/filename").InnerText, XmlInfo.SelectSingleNode("//info/sort_title").InnerText, strInfo, "00" & "\" & "09")
            End If
        Catch ex As Exception
        End Try

        'RATING
        Try
            Dim strInfo As String
            strInfo = XmlInfo.SelectSingleNode("//info/rating").InnerText
            ' Ratings starting with "10" map to "10". Any other rating keeps only its first
            ' character, so "7.5" gives "7". An empty rating throws in Substring and is caught.
            If strInfo.StartsWith("10") Then
                strInfo = "10"
            Else
                strInfo = strInfo.Substring(0, 1)
            End If
            ' A rating that starts with "0" is not indexed.
            If strInfo <> "0" Then
                CreateIndexItem(XmlInfo.SelectSingleNode("//item/filename").InnerText, XmlInfo.SelectSingleNode("//info/sort_title").InnerText, strInfo, "00" & "\" & "10")
            End If
        Catch ex As Exception
        End Try


        'CONTAINER FORMAT
        Try
            Dim strInfo As String
            strInfo = XmlInfo.SelectSingleNode("//mediainfo/format").InnerText
            ' The container format is indexed with "BDAV" shown as "M2TS".
            CreateIndexItem(XmlInfo.SelectSingleNode("//item/filename").InnerText, XmlInfo.SelectSingleNode("//info/sort_title").InnerText, strInfo.Replace("BDAV", "M2TS"), "00" & "\" & "11")
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Undoes AddToIndex by building the same keys and passing them to RemoveIndexItem. Any change
    ''' to how AddToIndex derives a value must be made here as well.
    ''' </summary>
    Sub RemoveFromIndex(Optional ByVal Element As XmlElement = Nothing)

        ' When an element is passed, XmlInfo is replaced by a new document holding only that
        ' element. The "//" queries below then search just that item. The shared XmlInfo also
        ' stays replaced after this method returns. Without an element, the current XmlInfo is
        ' used.
        If Not Element Is Nothing Then
            XmlInfo = New XmlDocument
            ' The element's outer XML is joined to an XML declaration so LoadXml parses it as a
            ' full document.
            XmlInfo.LoadXml("<?xml version='1.0' encoding='utf-8'?>" & Element.OuterXml)
        End If

        'Remove from Index
        Try
            'GENRE
            Try
                Dim strInfo As String
                For Each itm As XmlNode In XmlInfo.SelectNodes("//genre")
                    strInfo = itm.InnerText
                    RemoveIndexItem(XmlInfo.SelectSingleNode("//item/filename").InnerText, XmlInfo.SelectSingleNode("//info/sort_title").InnerText, strInfo, "00" & "\" & "04")
                Next
            Catch ex As Exception
            End Try

            'ACTOR
            Try
                Dim strInfo As String
                Dim actorCount As Integer = 0
                For Each itm As XmlNode In XmlInfo.SelectNodes("//actor")
                    strInfo = itm.InnerText
                    actorCount = actorCount + 1
                    Try
                        ' Builds the same initial-letter key as AddToIndex, so the removal matches
                        ' the added entry.
                        RemoveIndexItem(XmlInfo.SelectSingleNode("//item/filename").InnerText, XmlInfo.SelectSingleNode("//info/sort_title").InnerText, strInfo, "00" & "\" & "05" & "\" & strInfo.Substring(strInfo.LastIndexOf(" ") + 1, 1))
                    Catch ex As Exception
                    End Try
                    ' Keeps the same five-actor limit, so only entries that AddToIndex created are
                    ' targeted.
                    If (actorCount = 5) Then Exit For
                Next
            Catch ex As Exception
            End Try

            'DIRECTOR
            Try
                Dim strInfo As String
                For Each itm As XmlNode In XmlInfo.SelectNodes("//director")
                    strInfo = itm.InnerText
                    Try
                        RemoveIndexItem(XmlInfo.SelectSingleNode("//item/filename").InnerText, XmlInfo.SelectSingleNode("//info/sort_title").InnerText, strInfo, "00" & "\" & "06" & "\" & strInfo.Substring(strInfo.LastIndexOf(" ") + 1, 1))
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
            End Try

            'RUNTIME
            Dim sTime As String
            Dim runtimeHours As Integer
            Dim runtimeMinutes As Integer
            Try
                ' Applies the same half-hour rounding, so the "Nh MM" key matches the one that was
                ' added.
                runtimeMinutes = Val(XmlInfo.SelectSingleNode("//info/runtime").InnerText)
                runtimeHours = Fix(runtimeMinutes / 60)
                runtimeMinutes = runtimeMinutes Mod 60
                If runtimeMinutes > 30 Then
                    runtimeHours = runtimeHours + 1
                    runtimeMinutes = 0
                ElseIf runtimeMinutes > 0 Then
                    runtimeMinutes = 30
                End If
                If (runtimeHours + runtimeMinutes) > 0 Then
                    sTime = runtimeHours & "h " & String.Format("{0:00}", runtimeMinutes)
                    RemoveIndexItem(XmlInfo.SelectSingleNode("//item/filename").InnerText, XmlInfo.SelectSingleNode("//info/sort_title").InnerText, sTime, "00" & "\" & "07")
                End If
            Catch ex As Exception
            End Try

            'COUNTRY 
            Try
                Dim strInfo As String
                For Each itm As XmlNode In XmlInfo.SelectNodes("//country")
                    Try
                        strInfo = itm.InnerText
                        RemoveIndexItem(XmlInfo.SelectSingleNode("//item/filename").InnerText, XmlInfo.SelectSingleNode("//info/sort_title").InnerText, strInfo, "00" & "\" & "08")
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
            End Try

            'YEAR
            Try
                Dim strInfo As String
                strInfo = XmlInfo.SelectSingleNode("//info/year").InnerText
                If Len(strInfo) = 4 Then
                    ' Uses the same decade key, for example "1987" gives "1980".
                    strInfo = strInfo.Substring(0, 3) & "0"
                    RemoveIndexItem(XmlInfo.SelectSingleNode("//item/filename").InnerText, XmlInfo.SelectSingleNode("//info/sort_title").InnerText, strInfo, "00" & "\" & "09")
                End If
            Catch ex As Exception
            End Try

            'RATING
            Try
                Dim strInfo As String
                strInfo = XmlInfo.SelectSingleNode("//info/rating").InnerText
                ' Uses the same rating reduction, so "10" and first-digit keys line up with those
                ' added.
                If strInfo.StartsWith("10") Then
                    strInfo = "10"
                Else
                    strInfo = strInfo.Substring(0, 1)
                End If
                If strInfo <> "0" Then
                    RemoveIndexItem(XmlInfo.SelectSingleNode("//item/filename").InnerText, XmlInfo.SelectSingleNode("//info/sort_title").InnerText, strInfo, "00" & "\" & "10")
                End If
            Catch ex As Exception
            End Try


            'CONTAINER FORMAT
            Try
                Dim strInfo As String
                strInfo = XmlInfo.SelectSingleNode("//mediainfo/format").InnerText
                ' The "BDAV" to "M2TS" replacement must match AddToIndex, or the format entry is
                ' not found.
                RemoveIndexItem(XmlInfo.SelectSingleNode("//item/filename").InnerText, XmlInfo.SelectSingleNode("//info/sort_title").InnerText, strInfo.Replace("BDAV", "M2TS"), "00" & "\" & "11")
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try

    End Sub

End Class
