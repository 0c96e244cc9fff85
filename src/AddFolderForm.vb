''' <summary>
''' Lets the user choose a folder and a path for it, then confirm with OK. On load it reads
''' SetupForm's mode index and basic-mode checkbox to decide whether the path controls show and
''' whether the folder type can be changed. Picking a folder fills the path from GetDunePath. OK
''' stays enabled only while both the folder and path text are non-empty.
''' </summary>
Public Class AddFolderForm

    Dim Folder As String

    Private Sub AddFolderForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If SetupForm.ComboBoxMode.SelectedIndex = 0 And SetupForm.CheckBoxBasicMode.Checked = False Then
            LabelDunePath.Visible = True
            ComboBoxDunePath.Visible = True
            Me.Height = 187
        Else
            LabelDunePath.Visible = False
            ComboBoxDunePath.Visible = False
            Me.Height = 140
        End If

        ' Any mode other than index 0 forces the first folder type and locks it.
        If SetupForm.ComboBoxMode.SelectedIndex > 0 Then
            ComboBoxFolderType.SelectedIndex = 0
            ComboBoxFolderType.Enabled = False
        Else
            ComboBoxFolderType.Enabled = True
        End If

    End Sub

    Private Sub ButtonFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFolder.Click

        If MainForm.FolderBrowserDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then

            Folder = MainForm.FolderBrowserDialog.SelectedPath
            TextBoxFolder.Text = Folder
            ' Setting Text here also raises ComboBoxDunePath_TextChanged, which runs the same
            ' enable check as below.
            ComboBoxDunePath.Text = GetDunePath(Folder)

            If Not TextBoxFolder.Text = "" And Not ComboBoxDunePath.Text = "" Then
                ButtonFolderOK.Enabled = True
            Else
                ButtonFolderOK.Enabled = False
            End If

        End If

    End Sub

    Private Sub ButtonFolderOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFolderOK.Click

        ' Set before the dialog closes, so the flag is already true when the caller sees
        ' DialogResult.OK.
        FolderChanged = True

        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Sub ComboBoxDunePath_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxDunePath.TextChanged

        ' Also runs when the user types in or clears the path, so OK is disabled again whenever
        ' either box becomes empty.
        If Not TextBoxFolder.Text = "" And Not ComboBoxDunePath.Text = "" Then
            ButtonFolderOK.Enabled = True
        Else
            ButtonFolderOK.Enabled = False
        End If

    End Sub

End Class
