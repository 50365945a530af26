''' <summary>
''' Holds one payment-status record: Id maps to the Num_Doc column, and Nombre and Descripcion map
''' to columns of the same name. DataBaseFieldNames keeps those column names in one place, so the
''' data layer reads rows and builds field lists from the same constants.
''' </summary>
Public Class ClS_EstatusPagadoInfo

#Region " Constructors "
    Public Sub New()

    End Sub
#End Region

    Public Class DataBaseFieldNames
        Public Const Id As String = "Num_Doc"
        Public Const Nombre As String = "Nombre"
        Public Const Descripcion As String = "Descripcion"
    End Class

#Region " Properties "
    Private _Id As Integer
    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    Private _Nombre As String
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal value As String)
            _Nombre = value
        End Set
    End Property

    Private _Descripcion As String
    Public Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal value As String)
            _Descripcion = value
        End Set
    End Property
#End Region

End Class
