Imports LORVAVEX.EVRERA.BusinessLayer

Namespace EntityObjects.TcpSocket

#Region "ClientInfo"

	''' <summary>
	''' Información de Cliente
	''' </summary>
	Public Class ClientInfo
		Implements ICloneable

		''' <summary>
		''' Written as the leading ObjectId member by GetJsonString.
		''' </summary>
		Public Const ObjectId As String = "ce63dc9b-7512-4dc6-b510-5e7c62bbae6a"

		''' <summary>
		''' Identificador
		''' </summary>
		Public Property Id As String
		''' <summary>
		''' Módulo
		''' </summary>
		Public Property [Module] As String
		''' <summary>
		''' Nombre
		''' </summary>
		Public Property Name As String

		''' <summary>
		''' Descripción
		''' </summary>
		Public Property Description As String

		''' <summary>
		''' Alias
		''' </summary>
		Public Property [Alias] As String

		''' <summary>
		''' Datos de conexión
		''' </summary>
		Public Property Data As String

		''' <summary>
		''' Json
		''' </summary>
		Public Function GetJsonString() As String
			Dim Result As String = CLS_Json.SerializeObject(Me)
			' Drops the first character (the opening brace) and prepends ObjectId. For {"Id":"7"},
			' Substring(1, 9) gives "Id":"7"}, which then follows the ObjectId member and a comma.
			' A null or whitespace result is returned unchanged.
			If Not String.IsNullOrWhiteSpace(Result) Then Result = String.Format("{{""ObjectId"":""{0}"",{1}", ObjectId, Result.Substring(1, Result.Length - 1))
			Return Result
		End Function

		''' <summary>
		''' Every member is a string, so the copy and the original share no mutable state.
		''' </summary>
		Public Function Clone() As Object Implements ICloneable.Clone
			Return Me.MemberwiseClone
		End Function

	End Class

#End Region

#Region "Request"

	''' <summary>
	''' Información de solicitud
	''' </summary>
	Public Class Request

		Public Const ObjectId As String = "40c89ac1-e558-4941-b8a6-c1f399a73c0f"

		''' <summary>
		''' Each request gets a new GUID Id, which a Response can carry back through RequestId.
		''' </summary>
		Public Sub New()
			Id = Guid.NewGuid.ToString
		End Sub

		''' <summary>
		''' Identificador
		''' </summary>
		Public Property Id As String
		''' <summary>
		''' Opcion
		''' </summary>
		Public Property [Option] As String
		''' <summary>
		''' Data
		''' </summary>
		Public Property Data As String

		Private m_RequestDate As Date = Date.UtcNow
		''' <summary>
		''' Fecha de solicitud
		''' </summary>
		Public Property RequestDate As Date
			Get
				' Each read and write forces Kind to Utc without shifting the clock value, so a
				' deserialized date keeps the UTC mark.
				Return Date.SpecifyKind(m_RequestDate, DateTimeKind.Utc)
			End Get
			Set(value As Date)
				m_RequestDate = Date.SpecifyKind(value, DateTimeKind.Utc)
			End Set
		End Property

		''' <summary>
		''' Json
		''' </summary>
		Public Function GetJsonString() As String
			Dim Result As String = CLS_Json.SerializeObject(Me)
			' Same ObjectId prefixing as ClientInfo.GetJsonString.
			If Not String.IsNullOrWhiteSpace(Result) Then Result = String.Format("{{""ObjectId"":""{0}"",{1}", ObjectId, Result.Substring(1, Result.Length - 1))
			Return Result
		End Function

	End Class

#End Region

#Region "Response"

	''' <summary>
	''' Información de respuesta
	''' </summary>
	Public Class Response

		Public Const ObjectId As String = "308edff9-9e20-48b3-a654-1c4cebaac82e"

		Public Sub New()
			Id = Guid.NewGuid.ToString
		End Sub

		''' <summary>
		''' This overload links a reply to its request; the parameterless one leaves RequestId as
		''' Nothing.
		''' </summary>
		Public Sub New(RequestId As String)
			Id = Guid.NewGuid.ToString
			Me.RequestId = RequestId
		End Sub

		''' <summary>
		''' Identificador
		''' </summary>
		Public Property Id As String
		''' <summary>
		''' Identificador de solicitud
		''' </summary>
		Public Property RequestId As String
		''' <summary>
		''' Información de respuesta
		''' </summary>
		Public Property Data As String

		Private m_ResponseDate As Date = Date.UtcNow
		''' <summary>
		''' Fecha de Respuesta
		''' </summary>
		Public Property ResponseDate As Date
			Get
				' Kind is forced to Utc on every read and write, as with RequestDate; the ticks
				' are not converted.
				Return Date.SpecifyKind(m_ResponseDate, DateTimeKind.Utc)
			End Get
			Set(value As Date)
				m_ResponseDate = Date.SpecifyKind(value, DateTimeKind.Utc)
			End Set
		End Property

		''' <summary>
		''' Json
		''' </summary>
		Public Function GetJsonString() As String
			Dim Result As String = CLS_Json.SerializeObject(Me)
			' Same ObjectId prefixing as ClientInfo.GetJsonString.
			If Not String.IsNullOrWhiteSpace(Result) Then Result = String.Format("{{""ObjectId"":""{0}"",{1}", ObjectId, Result.Substring(1, Result.Length - 1))
			Return Result
		End Function

	End Class

#End Region

#Region "ConnectionStatus"

	''' <summary>
	''' Información de estado de conexión
	''' </summary>
	Public Class ConnectionStatus

		''' <summary>
		''' IsConnected and Status are set independently; nothing here keeps them in agreement.
		''' </summary>
		Public Property IsConnected As Boolean
		Public Property Status As eStatus
		Public Property MessageResult As String

		''' <summary>
		''' Values are explicit and skip 2, so new members should not reuse 0, 1 or 3.
		''' </summary>
		Public Enum eStatus

			''' <summary>
			''' Desconectado
			''' </summary>
			DISCONNECTED = 0
			''' <summary>
			''' Conectado
			''' </summary>
			CONNECTED = 1
			''' <summary>
			''' Error de conexión
			''' </summary>
			CONNECTION_ERROR = 3
		End Enum

	End Class

#End Region

End Namespace
