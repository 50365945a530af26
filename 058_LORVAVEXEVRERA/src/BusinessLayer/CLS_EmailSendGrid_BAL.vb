Namespace BusinessLayer
    ''' <summary>
    ''' Sends mail through the SendGrid relay: SMTP to smtp.sendgrid.net, signing in as "apikey"
    ''' with the account's API key, from the sender address given.
    ''' </summary>
    Public Class CLS_EmailSendGrid_BAL
        Public Const RelayServer As String = "smtp.sendgrid.net"
        Public Const RelayPort As Integer = 587
        Public Const RelayLogin As String = "apikey"

        Public Property ApiKey As String = String.Empty
        Public Property Sender As String = "notifications@mail.example"

        Public Sub New()
        End Sub

        Public Sub New(ByVal Sender As String)
            Me.Sender = Sender
        End Sub

        Public Sub New(ByVal ApiKey As String, ByVal Sender As String)
            Me.ApiKey = ApiKey
            Me.Sender = Sender
        End Sub

        ''' <summary>Sends the message; returns what CLS_Email.SendEmailMessage returns.</summary>
        Public Function SendMail(ByVal DisplayName As String, ByVal ToList As List(Of String), ByVal Subject As String, ByVal Body As String,
                                 ByVal HighPriority As Boolean, ByVal UseHTML As Boolean, ByVal AttachFileList As List(Of String)) As Integer
            Return CLS_Email.SendEmailMessage(RelayServer, RelayPort, RelayLogin, ApiKey, Sender, DisplayName, ToList, Subject, Body, HighPriority, UseHTML, AttachFileList, True)
        End Function
    End Class
End Namespace
