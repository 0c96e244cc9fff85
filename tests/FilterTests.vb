Imports System.Reflection

''' <summary>The main window's filters, which keep their code in the Status setting.</summary>
Public Class FilterTests

    <Fact>
    Public Sub ASagaFilterStaysOnAfterARefresh()
        NewLibrary(0, "Harbour Lights", "Copper Sky")
        WriteGroups(HarboursSaga, "")
        RunProgram(
            Sub(form)
                ' A saga entry of the status menu, picked while that menu is open.
                form.MenuStatus.Show(form, Point.Empty)
                GetType(MainForm).GetMethod("Saga_MouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {New ToolStripMenuItem("Harbours"), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
                form.MenuStatus.Close()
                Assert.Equal("5", My.Settings.Status)
                form.SplitButtonRefresh.PerformClick()
                WaitFor(form.bgwScanMedias)
                Assert.Equal({"Harbour Lights"}, form.ListViewMedias.Items.Cast(Of ListViewItem).Select(Function(item) item.Text).ToArray())
            End Sub)
    End Sub

    ''' <summary>The listed items' names, in order of name.</summary>
    Private Function Listed(ByVal form As MainForm) As String()
        Return form.ListViewMedias.Items.Cast(Of ListViewItem).Select(Function(item) item.Text).OrderBy(Function(name) name).ToArray()
    End Function

    <Fact>
    Public Sub EachFilterListsItsItemsStaysOnAfterARefreshAndInverts()
        NewLibrary(0, "Harbour Lights", "The Glass Orchard", "Copper Sky")
        WriteGroups(
            HarboursSaga,
            "<selection enabled=""yes""><name>Evenings</name><movie>The Glass Orchard</movie></selection>")
        RunProgram(
            Sub(form)
                ' The type button switches to the TV shows (none here) and back.
                form.SplitButtonType.PerformClick()
                Assert.Equal({GetString("64"), ""}, {form.SplitButtonType.Text, String.Join(", ", Listed(form))})
                form.SplitButtonType.PerformClick()
                SelectItems(form)
                Assert.Empty(ProcessSelected(form))
                ' A genre that ends another one is listed too: each Drama record gets "Period
                ' Drama" first, while Copper Sky, with neither, is shown.
                For Each title As String In {"Harbour Lights", "The Glass Orchard"}
                    Dim data As XmlDocument = Record(title)
                    data.SelectSingleNode("//genres").PrependChild(data.CreateElement("genre")).InnerText = "Period Drama"
                    data.Save(Path.Combine(My.Settings.Workspace, "data", title, "data.xml"))
                Next
                SelectItems(form, "Copper Sky")
                form.SplitButtonRefresh.PerformClick()
                WaitFor(form.bgwScanMedias)
                Assert.Contains("Drama", form.MenuGenres.Items.Cast(Of ToolStripItem).Select(Function(item) item.Text))
                SelectItems(form, "Copper Sky")
                form.ItemToggleCheckState.PerformClick()
                form.ItemChecked.PerformClick()
                Assert.Equal({"Copper Sky"}, Listed(form))
                form.ItemNotChecked.PerformClick()
                Assert.Equal({"Harbour Lights", "The Glass Orchard"}, Listed(form))
                form.CheckBoxInvertFilter.Checked = True
                Assert.Equal({"Copper Sky"}, Listed(form))
                form.CheckBoxInvertFilter.Checked = False

                ' The genre, selection and group filters, each picked from the status menu, then
                ' kept by a refresh.
                Dim filters As New List(Of String)
                Dim refreshed As Action =
                    Sub()
                        form.SplitButtonRefresh.PerformClick()
                        WaitFor(form.bgwScanMedias)
                        filters.Add(My.Settings.Status & ": " & String.Join(", ", Listed(form)))
                    End Sub
                form.MenuStatus.Show(form, Point.Empty)
                form.ItemGenreList.ShowDropDown()
                ' A click on an entry, which the menu reports as its ItemClicked.
                GetType(ToolStrip).GetMethod("OnItemClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form.MenuGenres, {New ToolStripItemClickedEventArgs(form.MenuGenres.Items.Cast(Of ToolStripItem).First(Function(item) item.Text = "Drama"))})
                refreshed()
                form.MenuStatus.Show(form, Point.Empty)
                GetType(MainForm).GetMethod("Selection_MouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {New ToolStripMenuItem("Evenings"), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
                form.MenuStatus.Close()
                refreshed()
                form.CheckBoxInvertFilter.Checked = True
                refreshed()
                form.CheckBoxInvertFilter.Checked = False
                form.ItemAllSagas.PerformClick()
                refreshed()
                form.ItemAllSelections.PerformClick()
                refreshed()
                Assert.Equal({"7: Harbour Lights, The Glass Orchard", "6: The Glass Orchard", "6: Copper Sky, Harbour Lights", "8: Harbour Lights", "9: The Glass Orchard"}, filters)
            End Sub)
    End Sub

End Class
