''' <summary>
''' The program's messages by key (X0004, X1500...). The resource file that held their texts is
''' not in the repository, so each lookup gives back its key.
''' </summary>
Friend NotInheritable Class ResourceFinder

    Private Sub New()
    End Sub

    Friend NotInheritable Class MessageTexts
        Friend Function GetString(ByVal key As String) As String
            Return key
        End Function
    End Class

    Friend Shared ReadOnly Property MessagesResource As New MessageTexts

End Class
