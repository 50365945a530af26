''' <summary>
''' Objeto de Transporte de Datos CLS_Impuesto (Impuesto_Emisor)
''' </summary>
''' <remarks>Código generado automáticamente, por favor, eviter modificarlo.</remarks>
Public Class CLS_ImpuestoInfo
#Region " "

#End Region

    ''' <summary>
    ''' No initializers are given, so Impuesto starts as Nothing and the numeric fields start at
    ''' zero.
    ''' </summary>
    Private _impuesto_id As Integer
    Private _impuesto As String
    ''' <summary>
    ''' Tasa and Importe use Decimal, which keeps base-ten amounts exact. Importe is stored as given
    ''' and is not computed from Tasa.
    ''' </summary>
    Private _tasa As Decimal
    Private _importe As Decimal

#Region " Propiedades "

    Public Property Id() As Integer
        Get
            Return _impuesto_id
        End Get
        Set(ByVal Value As Integer)
            _impuesto_id = Value
        End Set
    End Property
    Public Property Impuesto() As String
        Get
            Return _impuesto
        End Get
        Set(ByVal Value As String)
            _impuesto = Value
        End Set
    End Property
    Public Property Tasa() As Decimal
        Get
            Return _tasa
        End Get
        Set(ByVal Value As Decimal)
            _tasa = Value
        End Set
    End Property
    Public Property Importe() As Decimal
        Get
            Return _importe
        End Get
        Set(ByVal Value As Decimal)
            _importe = Value
        End Set
    End Property

#End Region

End Class
