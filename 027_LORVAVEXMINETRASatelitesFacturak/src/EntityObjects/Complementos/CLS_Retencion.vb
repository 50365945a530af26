' Holds one entry with Impuesto and Importe text and the OperacionId integer that ties it to an
' operation record, with Id keyed as NUM_DOC and both integers starting at 0.
Namespace EntityObjects.Complementos
Public Class CLS_Retencion
    Private _Id As Integer = 0
    Private _Impuesto As String = String.Empty
    ''' <summary>
    ''' Importe is kept as a String, unlike the Decimal Importe of CLS_RetencionTerceros, so any
    ''' number formatting or parsing is left to the code that reads and writes it. It starts empty,
    ''' not as 0.
    ''' </summary>
    Private _Importe As String = String.Empty
    Private _OperacionId As Integer = 0

    Public Property Id() As Integer
        Get
            Return Me._Id
        End Get
        Set(ByVal value As Integer)
            Me._Id = value
        End Set
    End Property

    Public Property Impuesto() As String
        Get
            Return Me._Impuesto
        End Get
        Set(ByVal value As String)
            Me._Impuesto = value
        End Set
    End Property

    Public Property Importe() As String
        Get
            Return Me._Importe
        End Get
        Set(ByVal value As String)
            Me._Importe = value
        End Set
    End Property

    Public Property OperacionId() As Integer
        Get
            Return Me._OperacionId
        End Get
        Set(ByVal value As Integer)
            Me._OperacionId = value
        End Set
    End Property

    Public Class Fields
        Public Const ID = "NUM_DOC"
        Public Const Impuesto = "Impuesto"
        Public Const Importe = "Importe"
        Public Const OperacionId = "OperacionId"

    End Class
End Class
End Namespace
