Imports System.Xml
Imports System.Xml.XPath
Imports CookComputing.XmlRpc
Partial Public Class SetupForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on the worker thread and hands its result back only through CPCredits and CPError,
    ''' which bgwGetCredits_RunWorkerCompleted reads once the work ends.
    ''' </summary>
    Private Sub bgwGetCredits_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwGetCredits.DoWork
        'get CP credits:
        Dim Usr, Pwd As String
        Dim XmlDoc = New XmlDocument
        ' The account boxes are read on the UI thread by the caller and come in as the argument.
        Try
            ' The argument is the two-item array {user, password} from the callers; when both are
            ' empty, the saved credentials are used instead.
            If e.Argument(0) = "" And e.Argument(1) = "" Then
                Usr = My.Settings.DBUser
                Pwd = My.Settings.DBPassword
            Else
                Usr = e.Argument(0)
                Pwd = e.Argument(1)
            End If
            ' EncodeCredentials is called first because the request path below is built from
            ' base64_UserName and sha1_Password.
            EncodeCredentials(Usr, Pwd)
            XmlDoc.Load("http://passion-xbmc.org/scraper/API/1/User.GetInfos/" & base64_UserName & "/" & sha1_Password & "/fr/XML/YOUR_API_KEY")
            ' Val reads the leading number, so "25" gives 25 and text with no leading digits gives
            ' 0; a reply without a quota node throws and ends in the Catch.
            CPCredits = CInt(Val(XmlDoc.SelectSingleNode("//quota").InnerText))
            CPError = False
        Catch ex As Exception
            ' Leaving CPCredits at 0 lets ComboBoxDatabase start another automatic fetch later.
            CPCredits = 0
            CPError = True
            Exit Sub
        End Try
    End Sub
    Private Sub bgwGetCredits_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwGetCredits.RunWorkerCompleted
        ' The labels change only when ButtonTestCP started the check, because that click disables
        ' the button; an automatic fetch leaves the button enabled, so its result only updates the
        ' fields.
        If ButtonTestCP.Enabled = False Then
            If CPError Then
                LabelTestCP.Text = GetString("160") & " !"
                LabelCredits.Text = ""
            Else
                LabelTestCP.Text = GetString("159")
                LabelCredits.Text = GetString("183") & ": " & CPCredits
            End If
            ButtonTestCP.Enabled = True
            ButtonSetupOK.Enabled = True
            ButtonSetupCancel.Enabled = True
            Cursor = Cursors.Default
        End If
        If Not MainForm.bgwScanMedias.IsBusy Then MainForm.UpdateStatus()
    End Sub
    Private Sub TextBoxUser_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxUser.TextChanged
        ' The test button needs both fields filled; the password handler below applies the same
        ' rule.
        If TextBoxUser.Text <> "" And TextBoxPassword.Text <> "" Then
            ButtonTestCP.Enabled = True
        Else
            ButtonTestCP.Enabled = False
        End If
    End Sub
    Private Sub TextBoxPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxPassword.TextChanged
        If TextBoxUser.Text <> "" And TextBoxPassword.Text <> "" Then
            ButtonTestCP.Enabled = True
        Else
            ButtonTestCP.Enabled = False
        End If
    End Sub
    Private Sub CheckBoxIgnoreArticles_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxIgnoreArticles.CheckedChanged
        TextBoxArticles.Visible = CheckBoxIgnoreArticles.Checked
    End Sub
    Private Sub RadioButtonJPG_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonJPG.CheckedChanged
        If RadioButtonJPG.Checked Then
            TextBoxQuality.Visible = True
            LabelQuality.Visible = True
        Else
            TextBoxQuality.Visible = False
            LabelQuality.Visible = False
        End If
    End Sub
    Private Sub TextBoxQuality_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxQuality.KeyPress
        ' Only the codes 48 to 57 (digits 0 to 9) get through; the next test must come after this
        ' one to let backspace (8) through again.
        If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
            e.Handled = True
        End If
        If Asc(e.KeyChar) = 8 Then
            e.Handled = False
        End If
    End Sub
    Private Sub TextBoxQuality_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxQuality.LostFocus
        ' An empty box gives Val 0, so it is reset to the saved quality, as is 150.
        If Val(TextBoxQuality.Text) < 1 Or Val(TextBoxQuality.Text) > 100 Then TextBoxQuality.Text = My.Settings.JPGQuality
    End Sub
    Private Sub CheckBoxAutoSelection_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAutoSelection.CheckedChanged
        ComboBoxAutoSelection.Visible = CheckBoxAutoSelection.Checked
    End Sub
End Class
