''' <summary>
''' Objeto de Transporte de Datos CLS_FoliosControlDetalle (Control_Folios_Detalle)
''' </summary>
''' <remarks>Código generado automáticamente, por favor, eviter modificarlo.</remarks>
Public Class CLS_FoliosControlDetalleInfo

#Region " "

    ''' <summary>
    ''' Each constant holds exactly the name of the property of the same name, so values can be
    ''' referred to by name without retyping the literal.
    ''' </summary>
    Public Class FieldNames
        Public Const FechaCompra As String = "FechaCompra"
        Public Const Cantidad As String = "Cantidad"
        Public Const SerialKeyDET As String = "SerialKeyDET"

    End Class

#End Region

    ''' <summary>
    ''' Until set, FechaCompra is DateTime.MinValue, Cantidad is 0 and SerialKeyDET is Nothing.
    ''' </summary>
    Private _fecha_compra As DateTime
    ''' <summary>
    ''' The quantity is a Double, so fractional values are accepted as they are.
    ''' </summary>
    Private _cantidad As Double
    Private _serial_det As String

#Region " Propiedades "

    Public Property FechaCompra() As DateTime
        Get
            Return _fecha_compra
        End Get
        Set(ByVal Value As DateTime)
            _fecha_compra = Value
        End Set
    End Property
    Public Property Cantidad() As Double
        Get
            Return _cantidad
        End Get
        Set(ByVal Value As Double)
            _cantidad = Value
        End Set
    End Property
    Public Property SerialKeyDET() As String
        Get
            Return _serial_det
        End Get
        Set(ByVal Value As String)
            _serial_det = Value
        End Set
    End Property
#End Region

End Class
