' Holds one related-document line: IdDocumento, Serie, Folio, MonedaDR, TipoCambioDR,
' MetodoDePagoDR, NumParcialidad and the three Imp amounts, all as text, plus its own Id and the
' OperacionId that links it to an operation. Because amounts and counters are strings, this class
' does no parsing, rounding or arithmetic, and values pass through exactly as assigned. Twelve
' properties have matching column names in FieldNames and Fields. ObjetoImpDR has no entry in
' either set and, with no initializer, starts as Nothing, while every other string here starts
' empty.
Namespace Entity
Public Class CLS_DoctoRelacionado
    Private _Id As Integer = 0
    Private _IdDocumento As String = String.Empty
    Private _Serie As String = String.Empty
    Private _Folio As String = String.Empty
    Private _MonedaDR As String = String.Empty
    ''' <summary>
    ''' Text, not Decimal, so a value such as 17.2500 keeps its trailing zeros as loaded. An empty
    ''' string is the default and marks a value that was never set.
    ''' </summary>
    Private _TipoCambioDR As String = String.Empty
    Private _MetodoDePagoDR As String = String.Empty
    ''' <summary>
    ''' Kept as text, so nothing here checks that it is a positive whole number.
    ''' </summary>
    Private _NumParcialidad As String = String.Empty
    ''' <summary>
    ''' ImpSaldoAnt, ImpPagado and ImpSaldoInsoluto are independent strings. This class never
    ''' computes or checks that, for example, 1000.00 minus 400.00 gives 600.00.
    ''' </summary>
    Private _ImpSaldoAnt As String = String.Empty
    Private _ImpPagado As String = String.Empty
    Private _ImpSaldoInsoluto As String = String.Empty
    ''' <summary>
    ''' Many lines can carry the same OperacionId. A value of 0 is the default for a line that was
    ''' never linked.
    ''' </summary>
    Private _OperacionId As Integer = 0

    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    Public Property IdDocumento() As String
        Get
            Return _IdDocumento
        End Get
        Set(ByVal value As String)
            _IdDocumento = value
        End Set
    End Property

    Public Property Serie() As String
        Get
            Return _Serie
        End Get
        Set(ByVal value As String)
            _Serie = value
        End Set
    End Property

    Public Property Folio() As String
        Get
            Return _Folio
        End Get
        Set(ByVal value As String)
            _Folio = value
        End Set
    End Property

    Public Property MonedaDR() As String
        Get
            Return _MonedaDR
        End Get
        Set(ByVal value As String)
            _MonedaDR = value
        End Set
    End Property

    Public Property TipoCambioDR() As String
        Get
            Return _TipoCambioDR
        End Get
        Set(ByVal value As String)
            _TipoCambioDR = value
        End Set
    End Property

    Public Property MetodoDePagoDR() As String
        Get
            Return _MetodoDePagoDR
        End Get
        Set(ByVal value As String)
            _MetodoDePagoDR = value
        End Set
    End Property

    Public Property NumParcialidad() As String
        Get
            Return _NumParcialidad
        End Get
        Set(ByVal value As String)
            _NumParcialidad = value
        End Set
    End Property

    Public Property ImpSaldoAnt() As String
        Get
            Return _ImpSaldoAnt
        End Get
        Set(ByVal value As String)
            _ImpSaldoAnt = value
        End Set
    End Property

    Public Property ImpPagado() As String
        Get
            Return _ImpPagado
        End Get
        Set(ByVal value As String)
            _ImpPagado = value
        End Set
    End Property

    Public Property ImpSaldoInsoluto() As String
        Get
            Return _ImpSaldoInsoluto
        End Get
        Set(ByVal value As String)
            _ImpSaldoInsoluto = value
        End Set
    End Property

    Public Property OperacionId() As Integer
        Get
            Return _OperacionId
        End Get
        Set(ByVal value As Integer)
            _OperacionId = value
        End Set
    End Property

    ''' <summary>
    ''' Overridable, so a subclass can point any property at a different column. The base strings
    ''' must stay equal to the constants in Fields.
    ''' </summary>
    Public Class FieldNames
        ''' <summary>
        ''' Id maps to NUM_DOC, not to a column named Id, as in the other entities here.
        ''' </summary>
        Public Overridable ReadOnly Property ID() As String
            Get
                Return "NUM_DOC"
            End Get
        End Property

        Public Overridable ReadOnly Property IdDocumento() As String
            Get
                Return "IdDocumento"
            End Get
        End Property

        Public Overridable ReadOnly Property Serie() As String
            Get
                Return "Serie"
            End Get
        End Property
        Public Overridable ReadOnly Property Folio() As String
            Get
                Return "Folio"
            End Get
        End Property
        Public Overridable ReadOnly Property MonedaDR() As String
            Get
                Return "MonedaDR"
            End Get
        End Property
        Public Overridable ReadOnly Property TipoCambioDR() As String
            Get
                Return "TipoCambioDR"
            End Get
        End Property

        Public Overridable ReadOnly Property MetodoDePagoDR() As String
            Get
                Return "MetodoDePagoDR"
            End Get
        End Property

        Public Overridable ReadOnly Property NumParcialidad() As String
            Get
                Return "NumParcialidad"
            End Get
        End Property
        Public Overridable ReadOnly Property ImpSaldoAnt() As String
            Get
                Return "ImpSaldoAnt"
            End Get
        End Property
        Public Overridable ReadOnly Property ImpPagado() As String
            Get
                Return "ImpPagado"
            End Get
        End Property
        Public Overridable ReadOnly Property ImpSaldoInsoluto() As String
            Get
                Return "ImpSaldoInsoluto"
            End Get
        End Property

        Public Overridable ReadOnly Property OperacionId() As String
            Get
                Return "OperacionId"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The same twelve names as compile-time constants, usable without creating a FieldNames
    ''' instance. ObjetoImpDR has no constant here either.
    ''' </summary>
    Public Class Fields
        Public Const ID As String = "NUM_DOC"
        Public Const IdDocumento As String = "IdDocumento"
        Public Const Serie As String = "Serie"
        Public Const Folio As String = "Folio"
        Public Const MonedaDR As String = "MonedaDR"
        Public Const TipoCambioDR As String = "TipoCambioDR"
        Public Const MetodoDePagoDR As String = "MetodoDePagoDR"
        Public Const NumParcialidad As String = "NumParcialidad"
        Public Const ImpSaldoAnt As String = "ImpSaldoAnt"
        Public Const ImpPagado As String = "ImpPagado"
        Public Const ImpSaldoInsoluto As String = "ImpSaldoInsoluto"
        Public Const OperacionId As String = "OperacionId"

    End Class


    ''' <summary>Whether the related document's payment is subject to tax (Pagos 2.0).</summary>
    Public Property ObjetoImpDR As String
End Class
End Namespace
