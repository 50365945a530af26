' Holds a specific description for one operation: Marca, Modelo, SubModelo and NumeroSerie as
' text, its own Id, and the OperacionId it belongs to. Every field starts at zero or empty string,
' so a new, unfilled object never yields Nothing. Column names come in two matching sets,
' overridable properties in FieldNames and constants in Fields, and both map Id to NUM_DOC.
Namespace Entity
Public Class CLS_DescripcionEspecifica
    Private _Id As Integer = 0
    Private _Marca As String = String.Empty
    Private _Modelo As String = String.Empty
    Private _SubModelo As String = String.Empty
    ''' <summary>
    ''' Kept as text, so a serial such as 00A12 keeps its leading zeros and letters exactly as
    ''' assigned.
    ''' </summary>
    Private _NumeroSerie As String = String.Empty
    ''' <summary>
    ''' This is a plain Integer link. Several descriptions can carry the same OperacionId, and
    ''' nothing here enforces uniqueness or checks that the operation exists.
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

    Public Property Marca() As String
        Get
            Return _Marca
        End Get
        Set(ByVal value As String)
            _Marca = value
        End Set
    End Property

    Public Property Modelo() As String
        Get
            Return _Modelo
        End Get
        Set(ByVal value As String)
            _Modelo = value
        End Set
    End Property

    Public Property SubModelo() As String
        Get
            Return _SubModelo
        End Get
        Set(ByVal value As String)
            _SubModelo = value
        End Set
    End Property

    Public Property NumeroSerie() As String
        Get
            Return _NumeroSerie
        End Get
        Set(ByVal value As String)
            _NumeroSerie = value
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
    ''' Instance properties let a subclass remap a column. Fields repeats the same six strings as
    ''' constants, so both sets must change together.
    ''' </summary>
    Public Class FieldNames
        Public Overridable ReadOnly Property Id() As String
            Get
                Return "NUM_DOC"
            End Get
        End Property

        Public Overridable ReadOnly Property Marca() As String
            Get
                Return "Marca"
            End Get
        End Property
        Public Overridable ReadOnly Property Modelo() As String
            Get
                Return "Modelo"
            End Get
        End Property

        Public Overridable ReadOnly Property SubModelo() As String
            Get
                Return "SubModelo"
            End Get
        End Property

        Public Overridable ReadOnly Property NumeroSerie() As String
            Get
                Return "NumeroSerie"
            End Get
        End Property

        Public Overridable ReadOnly Property OperacionId() As String
            Get
                Return "OperacionId"
            End Get
        End Property
    End Class

    Public Class Fields
        Public Const Id As String = "NUM_DOC"
        Public Const Marca As String = "Marca"
        Public Const Modelo As String = "Modelo"
        Public Const SubModelo As String = "SubModelo"
        Public Const NumeroSerie As String = "NumeroSerie"
        Public Const OperacionId As String = "OperacionId"
    End Class

End Class
End Namespace
