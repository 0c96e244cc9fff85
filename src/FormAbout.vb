''' <summary>
''' Small informational dialog whose handlers each act independently, with no shared state. The OK
''' button closes it, each link label opens a fixed web address, and the donate button pops up a
''' currency menu owned by the main form. A paint handler draws a horizontal separator.
''' </summary>
Public Class FormAbout

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Me.Close()
    End Sub

#Region "External Components"
    ''' <summary>
    ''' Process.Start with a web address passes it to the shell, which opens it in the user's
    ''' default browser. Every handler in this region follows this pattern with its own hard-coded
    ''' address.
    ''' </summary>
    Private Sub LinkMediaInfo_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkMediaInfo.LinkClicked
        Process.Start("http://mediainfo.sourceforge.net/")
    End Sub
    Private Sub LinkAAImageLib_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkAAImageLib.LinkClicked
        Process.Start("http://sourceforge.net/projects/aaimageviewer/")
    End Sub
    Private Sub LinkXMLRPC_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkXMLRPC.LinkClicked
        Process.Start("http://www.xml-rpc.net/")
    End Sub
    Private Sub Link7Zip_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles Link7Zip.LinkClicked
        Process.Start("http://www.7-zip.org/")
    End Sub
    Private Sub LinkTMDB_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkTMDB.LinkClicked
        Process.Start("http://www.themoviedb.org/")
    End Sub
    Private Sub LinkTVDB_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkTVDB.LinkClicked
        Process.Start("http://thetvdb.com/")
    End Sub
    Private Sub LinkOFDb_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkOFDb.LinkClicked
        Process.Start("http://www.ofdb.de/view.php?page=start")
    End Sub
    Private Sub LinkMovieMeter_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkMovieMeter.LinkClicked
        Process.Start("http://www.moviemeter.nl/")
    End Sub
    Private Sub LinkSplitButton_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkSplitButton.LinkClicked
        Process.Start("http://wyday.com/splitbutton/")
    End Sub
    Private Sub LinkLabelCP_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelCP.LinkClicked
        Process.Start("http://passion-xbmc.org/scraper/")
    End Sub
#End Region

#Region "Donate"
    Private Sub ButtonDonate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDonate.Click
        ' The menu is owned by the default MainForm instance, reached through My.Forms, so this
        ' dialog has no copy of its own. The menu appears at the cursor's screen position and
        ' opens below and to the right of it.
        My.Forms.MainForm.MenuCurrency.Show(Control.MousePosition, ToolStripDropDownDirection.BelowRight)
    End Sub
#End Region

#Region "Form"
    Private Sub FormAbout_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' The line is redrawn on every paint at a fixed y offset of 362. It does not follow layout
        ' changes, so that number must be edited if the controls it separates move. Me.Width
        ' includes the window border, so any part past the client area is simply clipped.
        e.Graphics.DrawLine(Pens.LightGray, 0, 362, Me.Width - 1, 362)
    End Sub
#End Region

End Class
