' Holds an integer Id and two text values, Usuario and Sucursal, behind plain get/set properties;
' the text fields start as String.Empty and Id at 0.
Namespace EntityObjects
	Public Class CLS_UserSucursalInfo
		Private _Id As Integer
		Private _Usuario As String = String.Empty
		Private _Sucursal As String = String.Empty

		Public Class FieldName
			''' <summary>
			''' Id maps to num_doc and Usuario to AsignadoAUsuario, while Sucursal keeps its own
			''' property name.
			''' </summary>
			Public Const Id As String = "num_doc"
			Public Const Usuario As String = "AsignadoAUsuario"
			Public Const Sucursal As String = "Sucursal"
		End Class

		Public Property Id As Integer
			Get
				Return _Id
			End Get
			Set(value As Integer)
				_Id = value
			End Set
		End Property
		Public Property Usuario As String
			Get
				Return _Usuario
			End Get
			Set(value As String)
				_Usuario = value
			End Set
		End Property
		Public Property Sucursal As String
			Get
				Return _Sucursal
			End Get
			Set(value As String)
				_Sucursal = value
			End Set
		End Property

	End Class
End Namespace
