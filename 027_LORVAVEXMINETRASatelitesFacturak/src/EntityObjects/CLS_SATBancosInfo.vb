' Holds one record of three text values, Clave, Descripcion and RazonSocial, each in a private
' field behind a get/set property that stores and returns the value unchanged.
Namespace EntityObjects
	Public Class CLS_SATBancosInfo
		''' <summary>
		''' No field has an initializer, so each property reads Nothing until its setter runs.
		''' </summary>
		Private _Clave As String
		Private _Descripcion As String
		Private _RazonSocial As String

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
		Public Property RazonSocial As String
			Get
				Return _RazonSocial
			End Get
			Set(value As String)
				_RazonSocial = value
			End Set
		End Property

		''' <summary>
		''' Each constant's text is the exact name of the property it stands for.
		''' </summary>
		Public Class FieldName
			Public Const Clave As String = "Clave"
			Public Const Descripcion As String = "Descripcion"
			Public Const RazonSocial As String = "RazonSocial"
		End Class

	End Class
End Namespace
