' Event data that carries a single text message. It is set through the constructor and can be
' changed later through Message.
Namespace EventArguments
	Public Class CLS_MessageEventArgs
		Inherits EventArgs

		Private m_Message As String
		Public Property Message() As String
			Get
				Return m_Message
			End Get
			Set(value As String)
				m_Message = value
			End Set
		End Property

		Public Sub New(ByVal Message As String)
			m_Message = Message
		End Sub

	End Class
End Namespace
