Imports System.Collections.Specialized

Namespace EntityObjects

    ''' <summary>
    ''' Information for sending a specific e-mail
    ''' </summary>
    Public Class CLS_EmailSenderInfo

        ' - smtp server
        Public Property SmtpServer As String = Nothing

        ' - smtp port
        Public Property SmtpPort As Integer = Nothing

        ' - smtp login
        Public Property SmtpLogin As String = Nothing

        ' - smtp password
        Public Property SmtpPassword As String = Nothing

        ' - receiver list
        Public Property ReceiverList As StringCollection = Nothing


        ' - sender
        Public Property Sender As String = Nothing

        ' - display name from
        Public Property DisplayName As String = Nothing

        ' - subject
        Public Property Subject As String = Nothing

        ' - body text
        Public Property Body As String = Nothing

        ' - High Priority ?
        Public Property HighPriority As Boolean = Nothing

        ' - is Html format
        Public Property UseHtml As Boolean = Nothing

        ' - attachment list
        Public Property AttachmentList As StringCollection = Nothing

        ' - enable SSL. For gmail
        Public Property EnableSSL As Boolean = Nothing

    End Class


End Namespace
