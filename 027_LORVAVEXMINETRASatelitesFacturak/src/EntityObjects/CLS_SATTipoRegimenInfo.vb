' Holds a Clave and Descripcion pair in private fields behind get/set properties with no checks,
' plus FieldName constants whose text equals each property's name.
Namespace EntityObjects
	Public Class CLS_SATTipoRegimenInfo
		Private _Clave As String
		Private _Descripcion As String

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

		Public Class FieldName
			Public Const Clave As String = "Clave"
			Public Const Descripcion As String = "Descripcion"
		End Class

	End Class
End Namespace
