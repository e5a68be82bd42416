''' <summary>
''' An about dialog whose buttons open two web pages in the default browser through the shell and
''' close the form; if a page fails to launch, the error is shown in a message box rather than
''' raised.
''' </summary>
Public Class About
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub ButtonAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAbout.Click
        Try
            Process.Start("https://author-site.example/")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Open Error!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub ButtonDonate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDonate.Click
        Try
            Process.Start("https://www.paypal.com/cgi-bin/webscr?cmd=_s-xclick&hosted_button_id=YOUR_BUTTON_ID")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Open Error!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Me.Close()
    End Sub

    Private Sub About_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Repaints the whole form on every resize, so the layout is redrawn instead of only the
        ' newly exposed areas.
        Me.ResizeRedraw = True
    End Sub
End Class
