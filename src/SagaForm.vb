''' <summary>
''' Edits one saga in the shared XmlGroups document, the saga whose name child equals SagaToEdit. On
''' load, the form copies the saga's name, sort name, poster and fanart member names, and movie
''' members into its controls. Each picture box's Tag holds the bare member name whose image it
''' shows. Members can be reordered by dragging, removed with Delete, and clicking a picture steps
''' through the members' images. Nothing is written until OK, which removes the old saga through
''' MainForm.RemoveSaga, rebuilds it from the controls only if members remain, and saves groups.xml.
''' </summary>
Public Class SagaForm

    Private Sub SagaForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The saga is found through its name child and then its parent, so the text must match
        ' SagaToEdit exactly.
        Dim Saga As Xml.XmlNode = XmlGroups.SelectSingleNode("//saga/name[.=""" & SagaToEdit & """]").ParentNode
        TextBoxName.Text = Saga.SelectSingleNode("name").InnerText
        TextBoxSortName.Text = Saga.SelectSingleNode("sort_name").InnerText
        Dim Movie As Xml.XmlElement
        ListBoxMembers.Items.Clear()
        ' The poster element stores a member folder name rather than a path, and the image is read
        ' from Workspace\data\<member>\poster.jpg.
        PictureBoxPoster.ImageLocation = My.Settings.Workspace & "\data\" & Saga.SelectSingleNode("poster").InnerText & "\poster.jpg"
        ' Tag keeps the bare name so OK can write it back and the click handlers can find its
        ' position in the list.
        PictureBoxPoster.Tag = Saga.SelectSingleNode("poster").InnerText
        PictureBoxFanart.ImageLocation = My.Settings.Workspace & "\data\" & Saga.SelectSingleNode("fanart").InnerText & "\fanart.jpg"
        PictureBoxFanart.Tag = Saga.SelectSingleNode("fanart").InnerText
        ' Movie elements are listed in document order, and OK writes them back in list order.
        For Each Movie In Saga.SelectNodes("movie")
            ListBoxMembers.Items.Add(Movie.InnerText)
        Next

    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click

        ' The loop converts each one-character string to Char, and the name is refused if it
        ' contains any of them.
        Dim forbiddenChars() As String = {"\", "/", ":", "*", "?", """", "<", ">", "|", "&"}
        Dim aChar As Char
        For Each aChar In forbiddenChars
            If TextBoxName.Text.Contains(aChar) Then
                MessageBox.Show(GetString("190") & ":" & vbCrLf & vbCrLf & "    \ / : * ? "" < > | &", GetString("139") & " !", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
        Next

        'Remove all saga elements in XmlGroups
        Dim Saga As Xml.XmlNode = XmlGroups.SelectSingleNode("//saga/name[.=""" & SagaToEdit & """]").ParentNode
        ' The saga is deleted and rebuilt rather than edited in place, so a saga left with no
        ' members is simply removed.
        MainForm.RemoveSaga(Saga)

        If ListBoxMembers.Items.Count > 0 Then
            'Create and fill Saga if there is one at least member
            Saga = XmlGroups.CreateElement("saga")
            Dim member As Xml.XmlNode
            Dim name As Xml.XmlNode = XmlGroups.CreateElement("name")
            Dim sort_name As Xml.XmlNode = XmlGroups.CreateElement("sort_name")
            Dim poster As Xml.XmlNode = XmlGroups.CreateElement("poster")
            Dim fanart As Xml.XmlNode = XmlGroups.CreateElement("fanart")
            ' Children are appended afterwards in a fixed order: name, sort_name, poster, fanart,
            ' then one movie per list item.
            XmlGroups.SelectSingleNode("//sagas").AppendChild(Saga)
            'name
            name.InnerText = TextBoxName.Text
            'sort_name
            sort_name.InnerText = TextBoxSortName.Text
            'poster
            poster.InnerText = PictureBoxPoster.Tag
            'Fanart
            fanart.InnerText = PictureBoxFanart.Tag

            Saga.AppendChild(name)
            Saga.AppendChild(sort_name)
            Saga.AppendChild(poster)
            Saga.AppendChild(fanart)
            Dim memberName As String
            For Each memberName In ListBoxMembers.Items
                member = XmlGroups.CreateElement("movie")
                member.InnerText = memberName
                Saga.AppendChild(member)
            Next
        End If
        ' The save runs whether or not the saga was recreated, so a removal is persisted too.
        XmlGroups.Save(My.Settings.Workspace & "\groups.xml")

        Me.Close()

    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click

        ' Closing without saving discards every list and picture change, since XmlGroups is only
        ' modified in ButtonOK_Click.
        Me.Close()

    End Sub

#Region "List box movements"

    Private Sub ListBoxMembers_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBoxMembers.MouseDown

        Dim draggedIndex As Integer = ListBoxMembers.IndexFromPoint(e.Location)
        If draggedIndex <> ListBox.NoMatches Then
            ' The payload is the item's index as text, and ListBoxMembers_DragDrop parses it back.
            ListBoxMembers.DoDragDrop(draggedIndex.ToString(), DragDropEffects.Move)
        End If

    End Sub

    Private Sub ListBoxMembers_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListBoxMembers.DragOver

        If e.Data.GetDataPresent(DataFormats.Text) Then
            e.Effect = DragDropEffects.Move
            ' The selection follows the pointer to show where the item will land.
            ListBoxMembers.SelectedIndex = ListBoxMembers.IndexFromPoint(ListBoxMembers.PointToClient(New Point(e.X, e.Y)))
        End If

    End Sub

    Private Sub ListBoxMembers_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListBoxMembers.DragDrop

        ' The IsNumeric check limits drops to index payloads like those started in
        ' ListBoxMembers_MouseDown.
        If e.Data.GetDataPresent(DataFormats.Text) AndAlso IsNumeric(e.Data.GetData(DataFormats.Text)) Then
            Dim sourceIndex As Integer = CInt(e.Data.GetData(DataFormats.Text))
            Dim targetIndex As Integer = ListBoxMembers.IndexFromPoint(ListBoxMembers.PointToClient(New Point(e.X, e.Y)))
            If targetIndex <> ListBox.NoMatches Then
                Dim movedItem As Object
                ' Example: with A,B,C, dragging index 0 onto index 2 removes A to leave B,C, then
                ' inserts at 2 to give B,C,A.
                movedItem = ListBoxMembers.Items(sourceIndex)
                ListBoxMembers.Items.Remove(movedItem)
                ListBoxMembers.Items.Insert(targetIndex, movedItem)
            End If
        End If

    End Sub

    Private Sub ListBoxMembers_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBoxMembers.KeyDown

        Try
            ' If a deleted member was the poster or fanart source, that picture falls back to the
            ' first remaining member. With no members left, Items(0) throws, and the catch clears
            ' the image and sets Tag to an empty string.
            If e.KeyCode = Keys.Delete Then
                Dim Saga As Xml.XmlNode = XmlGroups.SelectSingleNode("//saga/name[.=""" & SagaToEdit & """]").ParentNode
                Dim movie As Object
                Dim memberName As String
                For Each movie In ListBoxMembers.SelectedItems
                    memberName = movie.ToString
                    ListBoxMembers.Items.Remove(movie)
                    If PictureBoxPoster.Tag = memberName Then
                        Try
                            PictureBoxPoster.ImageLocation = My.Settings.Workspace & "\data\" & ListBoxMembers.Items(0) & "\poster.jpg"
                            PictureBoxPoster.Tag = ListBoxMembers.Items(0)
                        Catch Exx As Exception
                            PictureBoxPoster.ImageLocation = Nothing
                            PictureBoxPoster.Tag = ""
                        End Try
                    End If
                    If PictureBoxFanart.Tag = memberName Then
                        Try
                            PictureBoxFanart.ImageLocation = My.Settings.Workspace & "\data\" & ListBoxMembers.Items(0) & "\fanart.jpg"
                            PictureBoxFanart.Tag = ListBoxMembers.Items(0)
                        Catch Exx As Exception
                            PictureBoxFanart.ImageLocation = Nothing
                            PictureBoxFanart.Tag = ""
                        End Try
                    End If
                Next
            End If
        Catch Ex As Exception
        End Try

    End Sub

#End Region

#Region "Image Selection"

    Private Sub PictureBoxPoster_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBoxPoster.Click

        ' id tracks X's position because For Each gives no index.
        Dim id As Integer = 0
        Dim X As String
        ' Each click shows the member after the current one and wraps around. With A,B,C and Tag
        ' B, it shows C; with Tag C, Items(3) throws and the catch picks A. If Tag matches no
        ' member, for example an empty string, nothing changes.
        For Each X In ListBoxMembers.Items
            If PictureBoxPoster.Tag = X Then
                Try
                    PictureBoxPoster.ImageLocation = My.Settings.Workspace & "\data\" & ListBoxMembers.Items(id + 1) & "\poster.jpg"
                    PictureBoxPoster.Tag = ListBoxMembers.Items(id + 1)
                    Exit For
                Catch ex As Exception
                    PictureBoxPoster.ImageLocation = My.Settings.Workspace & "\data\" & ListBoxMembers.Items(0) & "\poster.jpg"
                    PictureBoxPoster.Tag = ListBoxMembers.Items(0)
                    Exit For
                End Try
            End If
            id = id + 1
        Next

    End Sub

    Private Sub PictureBoxFanart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBoxFanart.Click

        ' The fanart picture follows the same next-member cycle as the poster, using fanart.jpg.
        Dim id As Integer = 0
        Dim X As String
        For Each X In ListBoxMembers.Items
            If PictureBoxFanart.Tag = X Then
                Try
                    PictureBoxFanart.ImageLocation = My.Settings.Workspace & "\data\" & ListBoxMembers.Items(id + 1) & "\fanart.jpg"
                    PictureBoxFanart.Tag = ListBoxMembers.Items(id + 1)
                    Exit For
                Catch ex As Exception
                    PictureBoxFanart.ImageLocation = My.Settings.Workspace & "\data\" & ListBoxMembers.Items(0) & "\fanart.jpg"
                    PictureBoxFanart.Tag = ListBoxMembers.Items(0)
                    Exit For
                End Try
            End If
            id = id + 1
        Next

    End Sub

#End Region

End Class
