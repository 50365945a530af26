''' <summary>
''' Holds the data of one imported invoice file. The constructor creates the series, branch, client
''' and list members, so a new instance can be filled without null checks on them.
''' </summary>
Public Class CLS_FileInfo

    ''' <summary>
    ''' Identificador unico del archivo
    ''' </summary>
    Public Property ID As Int32 = 0
    ''' <summary>
    ''' Nombre del archivo
    ''' </summary>
    Public Property FileName As String = String.Empty
    ''' <summary>
    ''' Nombre del archivo de encabezados
    ''' </summary>
    Public Property FileEncabezado As String = String.Empty
    ''' <summary>
    ''' Nombre del archivo de detalle
    ''' </summary>
    Public Property FileDetalle As String = String.Empty
    ''' <summary>
    ''' Nombre del archivo de complemento comercio exterior
    ''' </summary>
    Public Property FileCCE As String = String.Empty
    ''' <summary>
    ''' Identifica si el archivo fue importado(generado) previamente
    ''' </summary>
    Public Property IsGenerated As Boolean = False
    ''' <summary>
    ''' Identifica si el archivo de importacion ya fue procesado
    ''' </summary>
    Public Property IsProcessed As Boolean = False
    ''' <summary>
    ''' Importacion de la operacion cuando el archivo ya ha sido procesado
    ''' </summary>
    Public Property OperationID As Int32 = 0
    ''' <summary>
    ''' Identificador del comprobante
    ''' </summary>
    Public Property ComprobanteID As Int32 = 0
    ''' <summary>
    ''' Identifica si hubo algun error al procesar el archivo
    ''' </summary>
    Public Property IsError As Boolean = False
    ''' <summary>
    ''' Mensaje de error al procesar el archivo
    ''' </summary>
    Public Property ErrorMessage As String = String.Empty
    ''' <summary>
    ''' Hora de importacion del archivo
    ''' </summary>
    Public Property Hora As String = DateAndTime.Now.ToString("hh:mm:ss tt")
    ''' <summary>
    ''' Folio del comprobante en la serie que se esta facturando
    ''' </summary>
    Public Property FolioSerie As String = String.Empty
    ''' <summary>
    ''' Numero del folio del comprobante que se esta facturando 
    ''' </summary>
    Public Property FolioNumber As Integer = 0
    ''' <summary>
    ''' Nombre de la persona importada del archivo de importación
    ''' </summary>
    Public Property EntregarNombre As String
    ''' <summary>
    ''' Razon Social del cliente importado del archivo de importacion
    ''' </summary>
    Public Property EntregarRazonSocial As String
    ''' <summary>
    ''' Colonia de la persona importada del archivo de importacion
    ''' </summary>
    Public Property EntregarColonia As String
    ''' <summary>
    ''' Estado de la persona importada del archivo de importacion
    ''' </summary>
    Public Property EntregarEstado As String
    ''' <summary>
    ''' Fecha del comprobante definida dentro del archivo de importacion
    ''' </summary>
    Public Property Fecha As DateTime = DateTime.Now
    ''' <summary>
    ''' Forma de pago del comprobante definida dentro del archivo de importacion
    ''' </summary>
    Public Property FormaPago As String = String.Empty
    ''' <summary>
    ''' Condiciones de pago del comprobante definidas dentro del archivo de importacion
    ''' </summary>
    Public Property CondicionesPago As String = String.Empty
    ''' <summary>
    ''' Metodo de pago del comprobante definido dentro del archivo de importacion
    ''' </summary>
    Public Property MetodoPago As String = String.Empty
    ''' <summary>Motivo de descuento del comprobante definido dentro de ela rchivo de importacion
    ''' </summary>
    Public Property MotivoDescuento As String = String.Empty
    ''' <summary>
    ''' Moneda utilizada en el comprobante defindia dentro del archivo de imorpatcion
    ''' </summary>
    Public Property Moneda As String = "PESOS"
    ''' <summary>
    ''' Paridad de la moneda utilizada en el comprobante, este valor esta definido en el archivo de importacion
    ''' </summary>
    Public Property Paridad As Decimal = 1
    ''' <summary>
    ''' Numero de Orden definido dentro del sitema de importacion, no tiene relacion con el programa y es definido por el usuario que importa
    ''' </summary>
    Public Property NumeroOrden As String = String.Empty
    ''' <summary>
    ''' Numero de Control utilizado dentro del archivo de importacion
    ''' </summary>
    Public Property NumeroControl As String
    ''' <summary>
    ''' Numero de Remsion utilizado dentro del archivo de importacion
    ''' </summary>
    Public Property NumeroRemision As String
    ''' <summary>
    ''' Suma de las Hojas definidadas dentro del documeno de importacion
    ''' </summary>
    Public Property SumaHoja As Decimal

    ''' <summary>
    ''' Número de Cuenta de pago definido dentro del archivo de importacion
    ''' </summary>
    Public Property NumCtaPago As String = String.Empty
    ''' <summary>
    ''' Not null after New, but a caller can still assign Nothing.
    ''' </summary>
    Public Property Receptor As CLS_ClienteInfo
    Public Property EntregarA As CLS_ClienteInfo
    Public Property Sucursal As CLS_SurcursalInfo
    Public Property Subtotal As Decimal

    Private _DescuentoPorciento As Decimal = 0
    ''' <summary>
    ''' Exposed as Double but stored as Decimal, so every read and write converts. A NaN, infinite
    ''' or out-of-range Double throws OverflowException on set. Reads come back as Double and may
    ''' lose Decimal digits.
    ''' </summary>
    Public Property DescuentoPorciento As Double
        Get
            Return _DescuentoPorciento
        End Get
        Set(value As Double)
            _DescuentoPorciento = value
        End Set
    End Property

    Private _Descuento As Decimal = 0
    ''' <summary>
    ''' Same Double-over-Decimal storage as DescuentoPorciento, with the same overflow on set and
    ''' precision loss on read.
    ''' </summary>
    Public Property Descuento As Double
        Get
            Return _Descuento
        End Get
        Set(value As Double)
            _Descuento = value
        End Set
    End Property

    ''' <summary>
    ''' Decimal totals without an initializer start at 0.
    ''' </summary>
    Public Property IvaRetenido As Decimal
    Public Property IsrRetenido As Decimal
    Public Property IvaPorciento As Decimal
    Public Property TotalIva As Decimal
    Public Property IepsPorciento As Decimal
    Public Property IEPS As Decimal
    Public Property Total As Decimal
    Public Property Observaciones1 As String = String.Empty
    Public Property Observaciones2 As String = String.Empty
    Public Property Observaciones3 As String = String.Empty
    Public Property Observaciones4 As String = String.Empty
    Public Property Observaciones5 As String = String.Empty
    Public Property Observaciones6 As String = String.Empty
    Public Property Observaciones7 As String = String.Empty
    Public Property Observaciones8 As String = String.Empty
    Public Property Observaciones9 As String = String.Empty
    Public Property Observaciones10 As String = String.Empty
    Public Property ExtraNumerico1 As Decimal
    Public Property ExtraNumerico2 As Decimal
    Public Property ExtraNumerico3 As Decimal
    Public Property ExtraNumerico4 As Decimal
    Public Property ExtraNumerico5 As Decimal
    Public Property ExtraNumerico6 As Decimal
    Public Property ExtraNumerico7 As Decimal
    Public Property ExtraNumerico8 As Decimal
    Public Property ExtraNumerico9 As Decimal
    Public Property ExtraNumerico10 As Decimal
    ''' <summary>
    ''' Not created in New, so it stays Nothing until assigned.
    ''' </summary>
    Public Property TipoComprobante As CLS_TipoComprobanteInfo
    Public Property Estatus As String = String.Empty
    Public Property TypeOperacion As TypeCFD
    Public Property Ruta As String = String.Empty
    Public Property AgenteClave As String = String.Empty
    Public Property AgenteNombre As String = String.Empty
    Public Property TotalGravable00 As Decimal
    Public Property TotalGravable10 As Decimal
    Public Property TotalGravable15 As Decimal
    Public Property TotalIva10 As Decimal
    Public Property TotalIva15 As Decimal
    Public Property GranTotal As Decimal

    Private _DescuentoEspecial As Decimal = 0
    ''' <summary>
    ''' Same Double-over-Decimal storage as Descuento, with the same overflow on set and precision
    ''' loss on read.
    ''' </summary>
    Public Property DescuentoEspecial As Double
        Get
            Return _DescuentoEspecial
        End Get
        Set(value As Double)
            _DescuentoEspecial = value
        End Set
    End Property

    Public Property DescuentoEspecialPorciento As Decimal
    Public Property Castigo As Decimal
    Public Property CastigoPorciento As Decimal
    Public Property FalsoManejo As Decimal
    Public Property FalsoManejoPorciento As Decimal
    Public Property SumaOfertas As Decimal
    ''' <summary>
    ''' NumeroSolicitud, TipoDevolucion and MotivoDevolucion have no initializer and start as
    ''' Nothing, not String.Empty.
    ''' </summary>
    Public Property NumeroSolicitud As String
    Public Property TipoDevolucion As String
    Public Property MotivoDevolucion As String
    ''' <summary>
    ''' Starts at 0 for a newly imported file.
    ''' </summary>
    Public Property Impresiones As Integer = 0

    Private _EsEditable As Boolean
    ''' <summary>
    ''' Accepts any value that CBool can convert. Nothing gives False, numbers give True when
    ''' nonzero, and "True", "False" or numeric strings parse. Other strings throw
    ''' InvalidCastException. Reads always return a boxed Boolean.
    ''' </summary>
    Public Property EsEditable As Object
        Get
            Return _EsEditable
        End Get
        Set(value As Object)
            _EsEditable = CBool(value)
        End Set
    End Property

    Public Property Serie As CLS_SerieInfo
    Public Property Detalle As List(Of CLS_OperacionDetalleInfo)
    Public Property IsEspecial As Boolean

    ''' <summary>
    ''' Starts as an empty list, never Nothing, after New.
    ''' </summary>
    Public Property CCE As List(Of Entity.CLS_ComercioExteriorInfo)


    ''' <summary>
    ''' Creates the nested objects and lists. Items can be added to Detalle and CCE, and Serie,
    ''' Sucursal, Receptor and EntregarA can be read, without null checks.
    ''' </summary>
    Public Sub New()
        Serie = New CLS_SerieInfo
        Sucursal = New CLS_SurcursalInfo
        Receptor = New CLS_ClienteInfo
        EntregarA = New CLS_ClienteInfo
        Detalle = New List(Of CLS_OperacionDetalleInfo)
        CCE = New List(Of Entity.CLS_ComercioExteriorInfo)
    End Sub

End Class
