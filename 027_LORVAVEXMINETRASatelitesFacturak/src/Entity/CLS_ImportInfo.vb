' Two plain data holders. The header class carries a numeric Id, destination and origin book names
' with Double book ids, a procedure name, and a Detalle list of detail rows. Each detail row pairs
' a destination field with an origin field under its own Id. Each class nests a FieldNames class
' of string constants, one per property, so callers can name a property's key by constant instead
' of by literal.
Namespace Entity
Public Class CLS_gConf_ImportVirtualDETInfo
    Private _Id As Integer
    Private _Destination_Field As String
    Private _Origin_Field As String

    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property
    Public Property Destination_Field() As String
        Get
            Return _Destination_Field
        End Get
        Set(ByVal value As String)
            _Destination_Field = value
        End Set
    End Property
    Public Property Origin_Field() As String
        Get
            Return _Origin_Field
        End Get
        Set(ByVal value As String)
            _Origin_Field = value
        End Set
    End Property

    Public Class FieldNames
        ''' <summary>
        ''' The key for Id is "NUM_DOC", not the property's name; the other two constants equal
        ''' their property names.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"

        Public Const Destination_Field As String = "Destination_Field"
        Public Const Origin_Field As String = "Origin_Field"
    End Class


End Class
Public Class CLS_gConf_ImportVirtualInfo

    Private _Id As Integer
    Private _Destination_Book As String
    ''' <summary>
    ''' The book ids are Double, while Id is Integer, so code moving values between them must
    ''' convert.
    ''' </summary>
    Private _Book_ID_Destino As Double
    Private _Origin_Book As String
    Private _Book_ID_Origin As Double
    Private _Procedure_Name As String
    ''' <summary>
    ''' The field starts as Nothing and no code here creates the list, so a caller must assign one
    ''' through Detalle before adding rows to it.
    ''' </summary>
    Private _Detalle As List(Of CLS_gConf_ImportVirtualDETInfo)


    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property
    Public Property Destination_Book() As String
        Get
            Return _Destination_Book
        End Get
        Set(ByVal value As String)
            _Destination_Book = value
        End Set
    End Property
    Public Property Book_ID_Destino() As Double
        Get
            Return _Book_ID_Destino
        End Get
        Set(ByVal value As Double)
            _Book_ID_Destino = value
        End Set
    End Property
    Public Property Origin_Book() As String
        Get
            Return _Origin_Book
        End Get
        Set(ByVal value As String)
            _Origin_Book = value
        End Set
    End Property
    Public Property Book_ID_Origin() As Double
        Get
            Return _Book_ID_Origin
        End Get
        Set(ByVal value As Double)
            _Book_ID_Origin = value
        End Set
    End Property
    Public Property Procedure_Name() As String
        Get
            Return _Procedure_Name
        End Get
        Set(ByVal value As String)
            _Procedure_Name = value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the list held in the field, not a copy, so rows added or removed through
    ''' it change this header's detail rows.
    ''' </summary>
    Public Property Detalle() As List(Of CLS_gConf_ImportVirtualDETInfo)
        Get
            Return _Detalle
        End Get
        Set(ByVal value As List(Of CLS_gConf_ImportVirtualDETInfo))
            _Detalle = value
        End Set
    End Property

    Public Class FieldNames
        ''' <summary>
        ''' Here Id is keyed as "Num_Doc", while the detail class spells it "NUM_DOC"; a
        ''' case-sensitive comparison treats these as different strings.
        ''' </summary>
        Public Const Id As String = "Num_Doc"
        Public Const Destination_Book As String = "Destination_Book"
        Public Const Book_ID_Destino As String = "Book_ID_Destino"
        Public Const Origin_Book As String = "Origin_Book"
        Public Const Book_ID_Origin As String = "Book_ID_Origin"
        Public Const Procedure_Name As String = "Procedure_Name"
    End Class
End Class
End Namespace
