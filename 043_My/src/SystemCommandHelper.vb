''' <summary>
''' Small commands of the main window that answer the user with a system message.
''' </summary>
Public NotInheritable Class SystemCommandHelper

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Shows Prompt in a message box; Buttons takes the MsgBox style (0 is OK only).
    ''' </summary>
    Public Shared Function Estril(ByVal Prompt As String, ByVal Buttons As Integer) As MsgBoxResult
        Return MsgBox(Prompt, CType(Buttons, MsgBoxStyle))
    End Function

End Class
