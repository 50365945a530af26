''' <summary>
''' Holds a product key and a product description as two plain string properties with no validation,
''' and both stay Nothing until they are assigned.
''' </summary>
Public Class CLS_RenvovikOnQDetalleInfo

#Region " Propiedades "

    Private _clave_producto As String
    Private _descripcion_producto As String

    Public Property ClaveProducto() As String
        Get
            Return _clave_producto
        End Get
        Set(ByVal Value As String)
            _clave_producto = Value
        End Set
    End Property
    ''' <summary>
    ''' Descripcion reads and writes _descripcion_producto.
    ''' </summary>
    Public Property Descripcion() As String
        Get
            Return _descripcion_producto
        End Get
        Set(ByVal Value As String)
            _descripcion_producto = Value
        End Set
    End Property

#End Region

End Class
