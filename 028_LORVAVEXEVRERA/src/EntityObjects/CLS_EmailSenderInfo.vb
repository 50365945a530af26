' Carries what is needed to send one mail message: the SMTP server, port, login and SSL switch,
' plus the sender, display name, recipients, subject, body, priority, HTML flag and attachments.
Imports System.Collections.Specialized

Namespace EntityObjects
	Public Class CLS_EmailSenderInfo

		Public Property SmtpServer() As String
		Public Property SmtpPort() As Integer
		Public Property SmtpLogin() As String
		Public Property SmtpPassword() As String

		''' <summary>
		''' Nothing creates these StringCollections here, so ReceiverList and AttachmentList are
		''' Nothing until a caller assigns them.
		''' </summary>
		Public Property ReceiverList() As StringCollection
		Public Property Sender() As String
		Public Property DisplayName() As String
		Public Property Subject() As String
		Public Property Body() As String
		Public Property HighPriority() As Boolean
		Public Property UseHtml() As Boolean
		Public Property AttachmentList() As StringCollection

		Public Property EnableSSL() As Boolean

	End Class

End Namespace
