' Carries one text message as event data, passed in through the constructor and exposed by
' Message.
Namespace EventArguments

    ''' <summary>
    ''' CLS_MessageEventArgs
    ''' </summary>
    Public Class CLS_MessageEventArgs
        Inherits System.EventArgs

        Public Sub New(ByVal Message As String)
            ' Stored unchanged, so a Nothing argument leaves Message as Nothing.
            Me.Message = Message
        End Sub

        Public Property Message As String

    End Class

End Namespace
