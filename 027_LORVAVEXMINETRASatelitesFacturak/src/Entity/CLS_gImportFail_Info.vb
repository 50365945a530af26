' Holds one failure record: an Integer Id plus a UUID, a Serie and Folio pair and a message text,
' all strings. The nested FieldName class gives a string constant per property, so callers can
' name those keys without literals.
Namespace Entity
Public Class CLS_gImportFail_Info
    Private _Id As Integer
    Private _UUID As String
    Private _Serie As String
    Private _Folio As String
    Private _Mensaje As String

    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property
    Public Property UUID() As String
        Get
            Return _UUID
        End Get
        Set(ByVal value As String)
            _UUID = value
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
    Public Property Mensaje() As String
        Get
            Return _Mensaje
        End Get
        Set(ByVal value As String)
            _Mensaje = value
        End Set
    End Property

    Public Class FieldName
        ''' <summary>
        ''' Id is keyed as "NUM_DOC", the same key CLS_gConf_ImportVirtualDETInfo uses, rather than
        ''' by its property name; the other four keys equal their property names.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const UUID As String = "UUID"
        Public Const Serie As String = "Serie"
        Public Const Folio As String = "Folio"
        Public Const Mensaje As String = "Mensaje"
    End Class
End Class
End Namespace
