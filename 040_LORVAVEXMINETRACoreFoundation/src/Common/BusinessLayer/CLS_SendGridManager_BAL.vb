' Exposes the three CLS_EmailSendGrid_BAL constructors, passing no arguments, the sender, or the
' API key and sender straight to the base class.
Imports LORVAVEX.EVRERA.BusinessLayer


Namespace Common.BusinessLayer
Public Class CLS_SendGridManager_BAL
    Inherits CLS_EmailSendGrid_BAL

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(Sender As String)
        MyBase.New(Sender)
    End Sub

    Public Sub New(ApiKey As String, Sender As String)
        MyBase.New(ApiKey, Sender)
    End Sub

End Class
End Namespace
