' Holds one record made of an integer Id; Emisor, Receptor, Folio, Serie and UUID text; a
' FechaEnvio date; three Boolean flags, Recibido, Validado and Enviado; RutaOrigen and RutaDestino
' paths; an Archivos string; and a Comentario. Every value sits in a private field behind a
' get/set property that stores and returns it unchanged. Nothing links the flags to each other or
' to the date, so callers decide which combinations make sense. The nested FieldName class
' supplies a text name for each property.
Namespace EntityObjects.Clientes.ValroNor
	Public Class CLS_Bitacora_CFDI_Info
		''' <summary>
		''' No field has an initializer: text fields start as Nothing, Id as 0, the three flags as
		''' False and FechaEnvio as the Date default. A fresh object therefore cannot tell an unset
		''' value from one explicitly set to those defaults.
		''' </summary>
		Private _Id As Integer
		Private _Emisor As String
		Private _Receptor As String
		Private _Folio As String
		Private _Serie As String
		Private _UUID As String
		''' <summary>
		''' Date is a value type, so FechaEnvio can never be Nothing; an unset value reads as
		''' Date.MinValue.
		''' </summary>
		Private _FechaEnvio As Date
		Private _Recibido As Boolean
		Private _Validado As Boolean
		Private _Enviado As Boolean
		Private _RutaOrigen As String
		Private _RutaDestino As String
		''' <summary>
		''' Archivos is a single String, and the class does no splitting or joining of its contents.
		''' </summary>
		Private _Archivos As String
		Private _Comentario As String

		Public Class FieldName
			''' <summary>
			''' Only Id differs from its property name, mapping to upper-case NUM_DOC; the thirteen
			''' other constants spell their property names exactly.
			''' </summary>
			Public Const Id As String = "NUM_DOC"
			Public Const Emisor As String = "Emisor"
			Public Const Receptor As String = "Receptor"
			Public Const Folio As String = "Folio"
			Public Const Serie As String = "Serie"
			Public Const UUID As String = "UUID"
			Public Const FechaEnvio As String = "FechaEnvio"
			Public Const Recibido As String = "Recibido"
			Public Const Validado As String = "Validado"
			Public Const Enviado As String = "Enviado"
			Public Const RutaOrigen As String = "RutaOrigen"
			Public Const RutaDestino As String = "RutaDestino"
			Public Const Archivos As String = "Archivos"
			Public Const Comentario As String = "Comentario"
		End Class

		Public Property Id As Integer
			Get
				Return _Id
			End Get
			Set(value As Integer)
				_Id = value
			End Set
		End Property
		Public Property Emisor As String
			Get
				Return _Emisor
			End Get
			Set(value As String)
				_Emisor = value
			End Set
		End Property
		Public Property Receptor As String
			Get
				Return _Receptor
			End Get
			Set(value As String)
				_Receptor = value
			End Set
		End Property
		Public Property Folio As String
			Get
				Return _Folio
			End Get
			Set(value As String)
				_Folio = value
			End Set
		End Property
		Public Property Serie As String
			Get
				Return _Serie
			End Get
			Set(value As String)
				_Serie = value
			End Set
		End Property
		Public Property UUID As String
			Get
				Return _UUID
			End Get
			Set(value As String)
				_UUID = value
			End Set
		End Property
		Public Property FechaEnvio As Date
			Get
				Return _FechaEnvio
			End Get
			Set(value As Date)
				_FechaEnvio = value
			End Set
		End Property
		''' <summary>
		''' Recibido, Validado and Enviado are set independently, and nothing here enforces any
		''' order among them.
		''' </summary>
		Public Property Recibido As Boolean
			Get
				Return _Recibido
			End Get
			Set(value As Boolean)
				_Recibido = value
			End Set
		End Property
		Public Property Validado As Boolean
			Get
				Return _Validado
			End Get
			Set(value As Boolean)
				_Validado = value
			End Set
		End Property
		Public Property Enviado As Boolean
			Get
				Return _Enviado
			End Get
			Set(value As Boolean)
				_Enviado = value
			End Set
		End Property
		Public Property RutaOrigen As String
			Get
				Return _RutaOrigen
			End Get
			Set(value As String)
				_RutaOrigen = value
			End Set
		End Property
		Public Property RutaDestino As String
			Get
				Return _RutaDestino
			End Get
			Set(value As String)
				_RutaDestino = value
			End Set
		End Property
		Public Property Archivos As String
			Get
				Return _Archivos
			End Get
			Set(value As String)
				_Archivos = value
			End Set
		End Property
		Public Property Comentario As String
			Get
				Return _Comentario
			End Get
			Set(value As String)
				_Comentario = value
			End Set
		End Property

	End Class
End Namespace
