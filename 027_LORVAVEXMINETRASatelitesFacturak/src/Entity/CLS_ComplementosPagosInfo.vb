' Carries a payment-complement record made of scalar header values (Id, Version and three
' operation ids) plus an in-memory list of CLS_Pago objects. The scalars have column names in both
' FieldNames and Fields. Pagos has no entry in either set, so it is not tied to any column and has
' to be filled as a list. Every field starts at zero or empty string, and the list is created
' together with the object.
Namespace Entity
Public Class CLS_ComplementosPagosInfo
    Private _Id As Integer = 0
    Private _Version As String = String.Empty
    ''' <summary>
    ''' The list is created up front so callers can Add without a null check. The setter can still
    ''' replace it with Nothing or with another list, and then that same list instance is held here.
    ''' </summary>
    Private _Pagos As New List(Of CLS_Pago)
    Private _OperacionId As Integer = 0
    Private _OperacionBookId As Integer = 0
    Private _OperacionGenericId As Integer = 0

    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    Public Property Version() As String
        Get
            Return _Version
        End Get
        Set(ByVal value As String)
            _Version = value
        End Set
    End Property

    Public Property Pagos() As List(Of CLS_Pago)
        Get
            Return _Pagos
        End Get
        Set(ByVal value As List(Of CLS_Pago))
            _Pagos = value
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

    Public Property OperacionBookId() As Integer
        Get
            Return _OperacionBookId
        End Get
        Set(ByVal value As Integer)
            _OperacionBookId = value
        End Set
    End Property

    Public Property OperacionGenericId() As Integer
        Get
            Return _OperacionGenericId
        End Get
        Set(ByVal value As Integer)
            _OperacionGenericId = value
        End Set
    End Property

    ''' <summary>
    ''' Id maps to the column NUM_DOC, not to a column named Id. A value in a column literally
    ''' called Id would therefore not reach this property through these names.
    ''' </summary>
    Public Class FieldNames
        Public Overridable ReadOnly Property Id() As String
            Get
                Return "NUM_DOC"
            End Get
        End Property

        Public Overridable ReadOnly Property Version() As String
            Get
                Return "Version"
            End Get
        End Property

        Public Overridable ReadOnly Property OperacionId() As String
            Get
                Return "OperacionId"
            End Get
        End Property

        Public Overridable ReadOnly Property OperacionBookId() As String
            Get
                Return "OperacionBookId"
            End Get
        End Property

        Public Overridable ReadOnly Property OperacionGenericId() As String
            Get
                Return "OperacionGenericId"
            End Get
        End Property

    End Class

    Public Class Fields
        ''' <summary>
        ''' This constant is named ID, while FieldNames and the property use Id. VB names are
        ''' case-insensitive, so Fields.ID and Fields.Id resolve to the same constant.
        ''' </summary>
        Public Const ID As String = "NUM_DOC"
        Public Const Version As String = "Version"
        Public Const OperacionId As String = "OperacionId"
        Public Const OperacionBookId As String = "OperacionBookId"
        Public Const OperacionGenericId As String = "OperacionGenericId"
    End Class

End Class
End Namespace
