' Keeps the saga and selection groups in the XmlGroups document and builds the menu for browsing
' or editing selections. Sagas and selections are elements under //sagas and //selections, each
' with a name child and one movie child per title. Removing the last movie from either group also
' removes the group itself. The selection menu is rebuilt each time it opens. In status mode a
' click filters the list to that selection; otherwise the entries show check states for the
' selected list items, and a mouse down toggles membership and saves groups.xml in the workspace.
Imports System.ComponentModel
Imports System.Xml
Imports System.IO
Imports AAImageLib
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Delegate signature for a routine that takes a PictureBox by reference.
    ''' </summary>
    Private Delegate Sub LoadImagesDelegate(ByRef Picture As PictureBox)

#Region "Sagas"

    '###############
    ' CreateSaga ()
    '###############
    Private Sub CreateSaga(Saga As String, Title As String)
        ' Builds a saga whose sort_name equals its name and whose poster and fanart both hold
        ' Title. Any exception is swallowed, so if //sagas is missing the new saga is never
        ' attached and the document stays unchanged.
        Try
            Dim XmlSaga As XmlNode = XmlGroups.CreateElement("saga")
            Dim XmlSagaName As XmlNode = XmlGroups.CreateElement("name")
            Dim XmlSort As XmlNode = XmlGroups.CreateElement("sort_name")
            Dim XmlPoster As XmlNode = XmlGroups.CreateElement("poster")
            Dim XmlFanart As XmlNode = XmlGroups.CreateElement("fanart")
            ' Searches every saga for Title, and the first match in document order wins. A title
            ' that sits in several sagas is therefore moved only out of the first one.
            Dim XmlMovie As XmlNode = XmlGroups.SelectSingleNode("//saga/movie[.=""" & Title & """]")
            Dim OldSaga As XmlNode

            If XmlMovie Is Nothing Then
                OldSaga = Nothing
                XmlMovie = XmlGroups.CreateElement("movie")
                XmlMovie.InnerText = Title
            Else
                ' The old parent marks a movie that already sits in a saga.
                OldSaga = XmlMovie.ParentNode
            End If

            XmlGroups.SelectSingleNode("//sagas").AppendChild(XmlSaga)
            XmlSagaName.InnerText = Saga
            XmlSort.InnerText = Saga
            ' Covers are keyed by movie title. For example, CreateSaga("Trilogy", "Part 1") yields
            ' poster "Part 1" and fanart "Part 1".
            XmlPoster.InnerText = XmlMovie.InnerText
            XmlFanart.InnerText = XmlMovie.InnerText

            XmlSaga.AppendChild(XmlSagaName)
            XmlSaga.AppendChild(XmlSort)
            XmlSaga.AppendChild(XmlPoster)
            XmlSaga.AppendChild(XmlFanart)
            ' An existing node is moved by MoveToSaga, which deletes the old saga once it is left
            ' with no movies, or else gives it the covers of its first remaining movie.
            If OldSaga Is Nothing Then
                XmlSaga.AppendChild(XmlMovie)
            Else
                MoveToSaga(XmlSaga, XmlMovie)
            End If
        Catch ex As Exception

        End Try

    End Sub

    '###############
    ' RemoveSaga ()
    '###############
    Sub RemoveSaga(Saga As XmlNode)
        Try
            Try
                ' Recursively deletes a folder named after the saga under the workspace. The inner
                ' Try lets the XML node still be removed when the folder is missing or cannot be
                ' deleted.
                Directory.Delete(My.Settings.Workspace & "\interface\00\98\" & Saga.SelectSingleNode("name").InnerText, True)
            Catch ex As Exception

            End Try

            ' If the saga has already been detached, ParentNode is Nothing and the outer Catch
            ' silently ignores the failure.
            Saga.ParentNode.RemoveChild(Saga)
        Catch ex As Exception

        End Try
    End Sub

    '###########################
    ' AddToSaga ( Saga , Title )
    '###########################
    Private Sub AddToSaga(Saga As XmlNode, Title As String)
        Try
            ' No duplicate check is made, so a title already in the saga gains a second movie
            ' element. The poster and fanart are left as they were.
            Dim NewMovie As XmlNode = XmlGroups.CreateElement("movie")
            NewMovie.InnerText = Title
            Saga.AppendChild(NewMovie)
        Catch ex As Exception

        End Try
    End Sub

    '###########################
    ' MoveToSaga ( Saga , Movie )
    '###########################
    Private Sub MoveToSaga(Saga As XmlNode, Movie As XmlNode)
        Try
            ' The origin must be captured first, because AppendChild on a node that is already in
            ' the document moves it and changes its ParentNode.
            Dim OriginSaga As XmlNode = Movie.ParentNode
            Saga.AppendChild(Movie)

            ' An origin left without movies is deleted through RemoveSaga, which also removes its
            ' interface folder.
            If OriginSaga.SelectSingleNode("movie") Is Nothing Then
                RemoveSaga(OriginSaga)
            Else
                ' A cover that pointed at the moved title switches to the first remaining movie.
                ' For example, with origin movies A and B and poster A, moving A leaves the poster
                ' set to "B".
                If OriginSaga.SelectSingleNode("poster").InnerText = Movie.InnerText Then OriginSaga.SelectSingleNode("poster").InnerText = OriginSaga.SelectSingleNode("movie").InnerText
                If OriginSaga.SelectSingleNode("fanart").InnerText = Movie.InnerText Then OriginSaga.SelectSingleNode("fanart").InnerText = OriginSaga.SelectSingleNode("movie").InnerText
            End If
        Catch ex As Exception

        End Try
    End Sub

    '############################
    ' RemoveFromSaga ( Saga , Movie )
    '############################
    Private Sub RemoveFromSaga(Saga As XmlNode, Movie As XmlNode)
        Try
            ' The title is kept so it can be compared against the covers after the node has left
            ' the saga.
            Dim OldCoverName As String = Movie.InnerText
            Saga.RemoveChild(Movie)

            ' Follows the same rule as MoveToSaga: an empty saga is deleted, otherwise stale
            ' covers pass to the first remaining movie.
            If Saga.SelectSingleNode("movie") Is Nothing Then
                RemoveSaga(Saga)
            Else
                If Saga.SelectSingleNode("poster").InnerText = OldCoverName Then Saga.SelectSingleNode("poster").InnerText = Saga.SelectSingleNode("movie").InnerText
                If Saga.SelectSingleNode("fanart").InnerText = OldCoverName Then Saga.SelectSingleNode("fanart").InnerText = Saga.SelectSingleNode("movie").InnerText
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Selections"

    ''' <summary>
    ''' Runs before every display, so the entries always reflect the current XML and list selection.
    ''' </summary>
    Private Sub MenuSelections_Opening(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles MenuSelections.Opening
        ' Shared by ItemSelections and ItemSelectionList: Mono closes the menus through OwnerItem.
        MenuSelections.OwnerItem = If(MenuStatus.Visible, ItemSelectionList, ItemSelections)
        CreateMenuSelections()
    End Sub

    '############################
    ' CreateMenuSelections ()
    '############################
    Private Sub CreateMenuSelections()

        ' Rebuilds the menu from the XML. The first three items are fixed, and one entry per
        ' selection follows them, sorted by name.
        Try
            Dim sortArray() As String = Nothing
            Dim NewItem As ToolStripMenuItem
            Dim SelectState As Short
            Dim XmlSelection, XmlSelectionNode As XmlNode
            Dim tmpStr As String
            Dim item As ListViewItem

            ' Clear list, except of the first three elements
            While MenuSelections.Items.Count > 3
                ' Removes items from the end so the indexes of the three fixed items never shift.
                MenuSelections.Items.RemoveAt(MenuSelections.Items.Count - 1)
            End While

            'Build Sort Array
            For Each XmlSelectionNode In XmlGroups.SelectNodes("//selection")
                ' Grows the array by one per selection. With no selections it stays Nothing,
                ' Array.Sort throws, and the Catch shows the edit layout with no entries.
                If Not sortArray Is Nothing Then ReDim Preserve sortArray(UBound(sortArray) + 1) Else ReDim sortArray(0)
                sortArray(UBound(sortArray)) = XmlSelectionNode.SelectSingleNode("name").InnerText
            Next

            ' Sorts the names by the default culture-aware string comparison.
            Array.Sort(sortArray)

            'Create New List
            If MenuStatus.Visible Then
                ' Status mode hides the check margin and item 0 and shows item 1. Entries only
                ' navigate here and have no sub-menu.
                MenuSelections.ShowCheckMargin = False
                MenuSelections.Items(0).Visible = False
                MenuSelections.Items(1).Visible = True

                For Each tmpStr In sortArray
                    NewItem = MenuSelections.Items.Add(tmpStr)
                    NewItem.CheckOnClick = False
                    AddHandler NewItem.MouseDown, AddressOf Selection_MouseDown
                Next

            Else
                ' Edit mode shows check marks and item 0 and hides item 1.
                MenuSelections.ShowCheckMargin = True
                MenuSelections.Items(0).Visible = True
                MenuSelections.Items(1).Visible = False

                For Each tmpStr In sortArray
                    NewItem = MenuSelections.Items.Add(tmpStr)
                    NewItem.CheckOnClick = False
                    ' Every entry shares the same MenuSelection drop-down. The hover handler
                    ' records which entry opened it, for the delete command.
                    NewItem.DropDown = MenuSelection 'Add a child menuedit
                    AddHandler NewItem.MouseDown, AddressOf Selection_MouseDown
                    AddHandler NewItem.MouseHover, AddressOf Selection_MouseHover
                    ' The parent of the matching name element is the selection element itself.
                    XmlSelection = XmlGroups.SelectSingleNode("//selection/name[.=""" & tmpStr & """]").ParentNode

                    ' Resets the flags to zero for each entry.
                    SelectState = Nothing

                    'Check
                    For Each item In ListViewMedias.SelectedItems
                        ' Bit 0 marks that some selected item is in the selection, and bit 1 marks
                        ' that some item is not. For example, two items with only one in the
                        ' selection give 3, which maps to Indeterminate.
                        If Not XmlSelection.SelectSingleNode("movie[.=""" & item.Text & """]") Is Nothing Then
                            SelectState = SelectState Or 2 ^ 0
                        Else
                            SelectState = SelectState Or 2 ^ 1
                        End If
                    Next

                    'Mixed
                    Select Case SelectState
                        ' With no list items selected the flags stay 0, no case matches, and the
                        ' entry keeps its default Unchecked state.
                        Case 2 ^ 0
                            NewItem.CheckState = CheckState.Checked
                        Case 2 ^ 1
                            NewItem.CheckState = CheckState.Unchecked
                        Case 2 ^ 0 Or 2 ^ 1
                            NewItem.CheckState = CheckState.Indeterminate
                    End Select

                Next
            End If

        Catch ex As Exception
            ' On any failure the menu falls back to the edit-mode layout.
            MenuSelections.ShowCheckMargin = True
            MenuSelections.Items(0).Visible = True
            MenuSelections.Items(1).Visible = False
        End Try
    End Sub

    Private Sub Selection_MouseHover(sender As ToolStripMenuItem, e As EventArgs)
        ' Records the selection that MenuDeleteSelection_Click will remove.
        SelectionToEdit = sender.Text
        ' Under Mono, entering one item closes the shared MenuSelection for the others.
        sender.ShowDropDown()
    End Sub

    Private Sub MenuDeleteSelection_Click(sender As System.Object, e As System.EventArgs) Handles MenuDeleteSelection.Click
        Try
            ' Removes the hovered selection and writes the change to disk immediately.
            RemoveSelection(XmlGroups.SelectSingleNode("//selection/name[.=""" & SelectionToEdit & """]").ParentNode)
            XmlGroups.Save(My.Settings.Workspace & "\groups.xml")
        Catch ex As Exception

        End Try
    End Sub

    '#########################################
    ' Selection_MouseDown()
    '#########################################
    Private Sub Selection_MouseDown(sender As ToolStripMenuItem, e As MouseEventArgs)
        Try
            Dim XmlSelection As XmlNode
            Dim Title As String
            Dim item As ListViewItem

            ' Status 6 marks the single-selection view. The split button text keeps the name so
            ' CheckBoxInvertFilter can refresh the same view later.
            If MenuStatus.Visible Then
                Title = sender.Text
                StopImageLoading()
                ClearImagePanels()
                My.Settings.Status = 6
                SplitButtonStatus.Text = Title
                RefreshMediaListSelection(Title)
            Else
                For Each item In ListViewMedias.SelectedItems
                    Try
                        ' When no selection has this name, ParentNode of Nothing throws. The Catch
                        ' then creates the selection and looks it up again.
                        XmlSelection = XmlGroups.SelectSingleNode("//selection/name[.=""" & sender.Text & """]").ParentNode
                    Catch
                        CreateSelection(sender.Text)
                        XmlSelection = XmlGroups.SelectSingleNode("//selection/name[.=""" & sender.Text & """]").ParentNode
                    End Try

                    ' The check state was computed when the menu was built and is not updated
                    ' inside the loop. Checked removes every selected item, and Unchecked adds
                    ' every one. Indeterminate toggles each item on its own: with A as the only
                    ' member and B outside, A is removed, which deletes the selection, and B's
                    ' lookup then recreates it with B.
                    If sender.CheckState = CheckState.Checked Then
                        RemoveFromSelection(XmlSelection, XmlSelection.SelectSingleNode("movie[.=""" & item.Text & """]"))
                    ElseIf sender.CheckState = CheckState.Unchecked Then
                        AddToSelection(XmlSelection, item.Text)
                    Else
                        If Not XmlSelection.SelectSingleNode("movie[.=""" & item.Text & """]") Is Nothing Then
                            RemoveFromSelection(XmlSelection, XmlSelection.SelectSingleNode("movie[.=""" & item.Text & """]"))
                        Else
                            AddToSelection(XmlSelection, item.Text)
                        End If
                    End If
                Next

                ' The menu closes and the file is saved once, after all items have been processed.
                MenuMedia.Close()
                XmlGroups.Save(My.Settings.Workspace & "\groups.xml")
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TextBoxNewSelection_Click(sender As Object, e As EventArgs) Handles TextBoxNewSelection.Click
        ' Under Mono, Enter on the selected box clicks it instead of reaching KeyDown.
        TextBoxNewSelection_KeyDown(sender, New KeyEventArgs(Keys.Return))
    End Sub

    Private Sub TextBoxNewSelection_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBoxNewSelection.KeyDown
        Try
            ' A name containing any of these characters is rejected with a message that lists
            ' them, and nothing is created.
            Dim ForbiddenChars() As String = {"\", "/", ":", "*", "?", Chr(34), "<", ">", "|", "&"}
            Dim XmlSelection As XmlNode
            Dim ForbiddenChar As Char
            Dim item As ListViewItem

            If e.KeyCode = Keys.Return Then 'If press enter
                If TextBoxNewSelection.Text <> "" Then
                    For Each ForbiddenChar In ForbiddenChars
                        If TextBoxNewSelection.Text.Contains(ForbiddenChar) Then
                            MessageBox.Show(GetString("190") & ":" & vbCrLf & vbCrLf & _
                                    "    \ / : * ? "" < > | &", GetString("139") & " !", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                    Next
                    ' Only a name not yet in use creates a selection that holds all the selected
                    ' list items. An existing name is ignored apart from clearing the box.
                    If XmlGroups.SelectSingleNode("//selection/name[.=""" & TextBoxNewSelection.Text & """]") Is Nothing Then
                        CreateSelection(TextBoxNewSelection.Text)
                        XmlSelection = XmlGroups.SelectSingleNode("//selection/name[.=""" & TextBoxNewSelection.Text & """]").ParentNode

                        For Each item In ListViewMedias.SelectedItems
                            AddToSelection(XmlSelection, item.Text)
                        Next

                        XmlGroups.Save(My.Settings.Workspace & "\groups.xml")
                        ' Stops the Enter key from being processed any further once the selection
                        ' has been created.
                        e.SuppressKeyPress = True
                        MenuMedia.Close()
                    End If
                    ' The box is cleared whether or not a selection was created.
                    TextBoxNewSelection.Text = ""
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    '######################################
    ' CreateSelection ( Selection , Title )
    '######################################
    Private Sub CreateSelection(Selection As String, Optional Title As String = "")
        ' New selections carry enabled="yes". A movie child is added only for a non-empty Title,
        ' so CreateSelection(name) leaves an empty group for the caller to fill.
        Try
            Dim XmlSelection As XmlNode = XmlGroups.CreateElement("selection")
            Dim XmlSelectionAttribute As XmlAttribute = XmlGroups.CreateAttribute("enabled")
            XmlSelectionAttribute.Value = "yes"
            XmlSelection.Attributes.Append(XmlSelectionAttribute)
            Dim XmlSelectionName As XmlNode = XmlGroups.CreateElement("name")
            Dim XmlMovie As XmlNode = XmlGroups.CreateElement("movie")
            XmlMovie.InnerText = Title
            XmlSelectionName.InnerText = Selection

            XmlSelection.AppendChild(XmlSelectionName)
            If Title <> "" Then XmlSelection.AppendChild(XmlMovie)

            XmlGroups.SelectSingleNode("//selections").AppendChild(XmlSelection)
        Catch ex As Exception

        End Try
    End Sub

    '#################################
    ' RemoveSelection ( XmlSelection )
    '#################################
    Sub RemoveSelection(Selection As XmlNode)
        Try
            ' Detaching from the parent removes the selection together with all its movie
            ' children.
            Selection.ParentNode.RemoveChild(Selection)
        Catch ex As Exception

        End Try
    End Sub

    '#################################
    ' AddToSelection ( Selection , Title )
    '#################################
    Sub AddToSelection(Selection As XmlNode, Title As String)
        Try
            ' Like AddToSaga, this does not check for duplicates.
            Dim XmlMovie As XmlNode = XmlGroups.CreateElement("movie")
            XmlMovie.InnerText = Title
            Selection.AppendChild(XmlMovie)
        Catch ex As Exception

        End Try
    End Sub

    '############################
    ' RemoveFromSelection ( Selection , Movie )
    '############################
    Private Sub RemoveFromSelection(Selection As XmlNode, Movie As XmlNode)
        Try
            ' If Movie is Nothing or not a child, RemoveChild throws and the change is silently
            ' skipped.
            Selection.RemoveChild(Movie)

            ' Unlike sagas, selections have no covers to repair, so an empty selection is simply
            ' removed.
            If Selection.SelectSingleNode("movie") Is Nothing Then RemoveSelection(Selection)
        Catch ex As Exception

        End Try
    End Sub

#End Region

    Private Sub CheckBoxInvertFilter_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxInvertFilter.CheckedChanged
        ' Saves the invert setting and then reruns the refresh for the current view. Statuses 5 to
        ' 9 map to saga, selection, genre, all sagas and all selections, and any other status
        ' rebuilds the full list.
        My.Settings.InvertFilter = CheckBoxInvertFilter.Checked
        StopImageLoading()
        ClearImagePanels()

        Select Case My.Settings.Status
            Case "5"
                RefreshMediaListSaga(SplitButtonStatus.Text)
            Case "6"
                RefreshMediaListSelection(SplitButtonStatus.Text)
            Case "7"
                RefreshMediaListGenre(SplitButtonStatus.Text)
            Case "8"
                RefreshMediaListAllSagas()
            Case "9"
                RefreshMediaListAllSelections()
            Case Else
                RefreshMediaList(True)
        End Select
    End Sub

    Private Sub ItemAllSelections_Click(sender As System.Object, e As System.EventArgs) Handles ItemAllSelections.Click
        ' Image loading is stopped before the panels are cleared and the list is rebuilt, the same
        ' order every view switch here uses.
        StopImageLoading()
        ClearImagePanels()

        ' Status 9 lets a later invert-filter toggle rerun the all-selections view.
        My.Settings.Status = "9"
        SplitButtonStatus.Text = sender.text
        RefreshMediaListAllSelections()
    End Sub

    Private Sub ItemAllSagas_Click(sender As System.Object, e As System.EventArgs) Handles ItemAllSagas.Click
        StopImageLoading()
        ClearImagePanels()

        ' Status 8 lets a later invert-filter toggle rerun the all-sagas view.
        My.Settings.Status = "8"
        SplitButtonStatus.Text = sender.text
        RefreshMediaListAllSagas()
    End Sub

End Class
