' Holds one record of four text values, Clave, Descripcion, Fisica and Moral, each in a private
' field behind a get/set property with no checks or conversion.
Namespace EntityObjects
	Public Class CLS_SATRegimenFiscalInfo
		Private _Clave As String
		Private _Descripcion As String
		''' <summary>
		''' Fisica and Moral are typed as String, so any text can be stored in them; like the other
		''' fields, they read Nothing until set.
		''' </summary>
		Private _Fisica As String
		Private _Moral As String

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
		Public Property Fisica As String
			Get
				Return _Fisica
			End Get
			Set(value As String)
				_Fisica = value
			End Set
		End Property
		Public Property Moral As String
			Get
				Return _Moral
			End Get
			Set(value As String)
				_Moral = value
			End Set
		End Property

		Public Class FieldName
			Public Const Clave As String = "Clave"
			Public Const Descripcion As String = "Descripcion"
			Public Const Fisica As String = "Fisica"
			Public Const Moral As String = "Moral"
		End Class

	End Class
End Namespace
