' Holds one record of three text values, Clave, Pais and Estado, each in a private field behind a
' plain get/set property with no checks or conversion.
Namespace EntityObjects
	Public Class CLS_SATEstadosInfo
		Private _Clave As String
		Private _Pais As String
		Private _Estado As String

		Public Property Clave As String
			Get
				Return _Clave
			End Get
			Set(value As String)
				_Clave = value
			End Set
		End Property
		Public Property Pais As String
			Get
				Return _Pais
			End Get
			Set(value As String)
				_Pais = value
			End Set
		End Property
		Public Property Estado As String
			Get
				Return _Estado
			End Get
			Set(value As String)
				_Estado = value
			End Set
		End Property

		''' <summary>
		''' Each constant's text matches the name of its property letter for letter.
		''' </summary>
		Public Class FieldName
			Public Const Clave As String = "Clave"
			Public Const Pais As String = "Pais"
			Public Const Estado As String = "Estado"
		End Class

	End Class
End Namespace
