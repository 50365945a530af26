' Holds an integer Id, a text IdUsuario, an integer IdAgrupacion and a text NombreAgrupacion, each
' behind a plain get/set property, with a nested FieldName class naming each one.
Namespace EntityObjects
	Public Class CLS_UsuarioAgrupacion_Info
		Private _Id As Integer
		''' <summary>
		''' IdUsuario is a String while IdAgrupacion is an Integer, so the two identifiers are not
		''' interchangeable in type; no field has an initializer.
		''' </summary>
		Private _IdUsuario As String
		Private _IdAgrupacion As Integer
		Private _NombreAgrupacion As String

		Public Class FieldName
			''' <summary>
			''' Id maps to upper-case NUM_DOC; the other three constants equal their property names.
			''' </summary>
			Public Const Id As String = "NUM_DOC"
			Public Const IdUsuario As String = "IdUsuario"
			Public Const IdAgrupacion As String = "IdAgrupacion"
			Public Const NombreAgrupacion As String = "NombreAgrupacion"
		End Class

		Public Property Id As Integer
			Get
				Return _Id
			End Get
			Set(value As Integer)
				_Id = value
			End Set
		End Property
		Public Property IdUsuario As String
			Get
				Return _IdUsuario
			End Get
			Set(value As String)
				_IdUsuario = value
			End Set
		End Property
		Public Property IdAgrupacion As Integer
			Get
				Return _IdAgrupacion
			End Get
			Set(value As Integer)
				_IdAgrupacion = value
			End Set
		End Property
		Public Property NombreAgrupacion As String
			Get
				Return _NombreAgrupacion
			End Get
			Set(value As String)
				_NombreAgrupacion = value
			End Set
		End Property

	    ''' <summary>
	    ''' These constants sit on the outer class, outside FieldName, and each holds its own
	    ''' identifier as its text, for example m_BookPrefix equals "m_BookPrefix".
	    ''' </summary>
	    Public Const m_BookPrefix As String = "m_BookPrefix"
	    Public Const m_FieldName_IdAgrupacion As String = "m_FieldName_IdAgrupacion"
	    Public Const m_FieldName_IdUsuario As String = "m_FieldName_IdUsuario"
	    Public Const m_FieldName_nombreAgrupacion As String = "m_FieldName_nombreAgrupacion"
	End Class
End Namespace
