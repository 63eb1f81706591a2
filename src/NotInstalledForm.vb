''' <summary>
''' Closes and disposes this form when its close button is clicked, and passes a download web
''' address to Process.Start when its link is clicked.
''' </summary>
Public Class NotInstalledForm

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        Me.Close()
        ' A form shown with ShowDialog is not disposed by Close alone, so Dispose releases it
        ' explicitly.
        Me.Dispose()
    End Sub

    Private Sub LinkLabelMicrosoftEdge_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabelMicrosoftEdge.LinkClicked
        Process.Start("https://www.microsoftedgeinsider.com/ja-jp/download")
    End Sub
End Class
