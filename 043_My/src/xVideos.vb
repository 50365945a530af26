''' <summary>
''' Shows the address of a training video or page; the link opens it in the system's browser.
''' </summary>
Public Class xVideos
    Inherits Form

    Private WithEvents UrlLinkLabel As LinkLabel

    Public Property Url As String

    Public Sub New()
        UrlLinkLabel = New LinkLabel() With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}
        Controls.Add(UrlLinkLabel)
        StartPosition = FormStartPosition.CenterParent
        Size = New Size(480, 160)
        Name = "xVideos"
    End Sub

    Private Sub xVideos_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        UrlLinkLabel.Text = Url
    End Sub

    Private Sub UrlLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles UrlLinkLabel.LinkClicked
        If Not String.IsNullOrWhiteSpace(Url) Then
            Process.Start(Url)
        End If
    End Sub

End Class
