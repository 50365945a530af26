' Holds a record that groups a list of CLS_Pago items under one Id and Version, together with
' three operation identifiers that all default to 0. The Pagos list is created empty, so callers
' can add to it straight away. Replacing it through the setter with Nothing removes that
' guarantee. Fields maps the properties to string keys, with Id keyed as NUM_DOC.
Namespace EntityObjects.Complementos
Public Class CLS_RecepcionPagosInfo
    Private _Id As Integer = 0
    Private _Version As String = "1.0"
    Private _Pagos As New List(Of CLS_Pago)
    Private _OperacionId As Integer = 0
    Private _OperacionBookId As Integer = 0
    Private _OperacionGenericId As Integer = 0
    Public Property Id() As Integer
        Get
            Return Me._Id
        End Get
        Set(ByVal value As Integer)
            Me._Id = value
        End Set
    End Property

    Public Property Version() As String
        Get
            Return Me._Version
        End Get
        Set(ByVal value As String)
            Me._Version = value
        End Set
    End Property

    Public Property Pagos() As List(Of CLS_Pago)
        Get
            Return Me._Pagos
        End Get
        Set(ByVal value As List(Of CLS_Pago))
            Me._Pagos = value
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

    Public Property OperacionBookId() As Integer
        Get
            Return Me._OperacionBookId
        End Get
        Set(ByVal value As Integer)
            Me._OperacionBookId = value
        End Set
    End Property

    Public Property OperacionGenericId() As Integer
        Get
            Return Me._OperacionGenericId
        End Get
        Set(ByVal value As Integer)
            Me._OperacionGenericId = value
        End Set
    End Property

    Public Class Fields
        Public Const ID = "NUM_DOC"
        Public Const Version = "Version"
        Public Const OperacionId = "OperacionId"
        Public Const OperacionBookId = "OperacionBookId"
        Public Const OperacionGenericId = "OperacionGenericId"
        ''' <summary>
        ''' CuentaPago is the one key in this class with no property of the same name on the record.
        ''' </summary>
        Public Const CuentaPago = "CuentaPago"

    End Class
End Class
End Namespace
