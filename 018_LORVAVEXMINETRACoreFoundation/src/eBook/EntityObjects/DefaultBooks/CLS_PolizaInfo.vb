Namespace eBook.EntityObjects.DefaultBooks
''' <summary>
''' An accounting policy (póliza) of the accounting system: its header and its entries.
''' </summary>
Public Class CLS_PolizaInfo
    Public Property IdCapturaContable As Integer
    Public Property NumPoliza As String = String.Empty
    Public Property FolioPoliza As Integer
    Public Property FechaPoliza As Date
    Public Property ReferPoliza As String = String.Empty
    Public Property versPoliza As String = String.Empty
    Public Property Estatus As String = String.Empty
    Public Property MesProceso As Integer
    Public Property AnioProceso As Integer
    Public Property NumMovimiento As Integer
    Public Property FechaMovto As Date
    Public Property CveCtaContable As String = String.Empty
    Public Property DescripCuenta As String = String.Empty
    Public Property CveDepartamento As String = String.Empty
    Public Property Cargo As Double
    Public Property Credito As Double
    Public Property ReferenciaMovto As String = String.Empty
    Public Property NumReferencia As String = String.Empty
    Public Property SerieReferencia As String = String.Empty
    Public Property CveBusqueda1 As String = String.Empty
    Public Property CveBusqueda2 As String = String.Empty
    Public Property EstatusDet As Integer
    Public Property TipoMovimiento As String = String.Empty
    Public Property Moneda As String = String.Empty
    Public Property Paridad As String = String.Empty
    Public Property FechaDocumento As Date
    Public Property UUIDxml As String = String.Empty
    Public Property RFCxml As String = String.Empty
    Public Property MontoXML As Double
    Public Property CopaConceptoServicio As String = String.Empty
    Public Property IdGuardata As Integer
End Class
End Namespace
