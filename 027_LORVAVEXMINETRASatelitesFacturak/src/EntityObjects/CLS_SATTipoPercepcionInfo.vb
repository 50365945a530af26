' Holds one record of three text values, Clave, Descripcion and AgrupadorSAT, each in a private
' field behind a get/set property with no checks or conversion.
Namespace EntityObjects
	Public Class CLS_SATTipoPercepcionInfo
		Private _Clave As String
		Private _Descripcion As String
		Private _AgrupadorSAT As String

		Public Property Clave As String
			Get
				Return _Clave
			End Get
			Set(value As String)
				_Clave = value
			End Set
		End Property
		Public Property Descripcion As String
			Get
				Return _Descripcion
			End Get
			Set(value As String)
				_Descripcion = value
			End Set
		End Property
		Public Property AgrupadorSAT As String
			Get
				Return _AgrupadorSAT
			End Get
			Set(value As String)
				_AgrupadorSAT = value
			End Set
		End Property

		''' <summary>
		''' Every constant here, AgrupadorSAT included, equals its property's name exactly.
		''' </summary>
		Public Class FieldName
			Public Const Clave As String = "Clave"
			Public Const Descripcion As String = "Descripcion"
			Public Const AgrupadorSAT As String = "AgrupadorSAT"
		End Class

	End Class
End Namespace
