''' <summary>
''' Objeto de Transporte de Datos CLS_Folios (Folios)
''' </summary>
''' <remarks>Código generado automáticamente, por favor, eviter modificarlo.</remarks>
Public Class CLS_FoliosInfo

#Region " Miembros "

    ''' <summary>
    ''' Every member has an initializer: the numbers start at 0 and the strings at String.Empty. A
    ''' new instance therefore returns no Nothing strings unless one is assigned.
    ''' </summary>
    Private _id As Integer = 0
    Private _approval_number As Integer = 0
    Private _approval_year As Integer = 0
    ''' <summary>
    ''' The folio bounds are Long, while the approval number and year are Integer.
    ''' </summary>
    Private _first_folio As Long = 0
    ''' <summary>
    ''' No check keeps FirstFolio at or below LastFolio. Any values can be stored.
    ''' </summary>
    Private _last_folio As Long = 0
    Private _serial_key As String = String.Empty
    Private _xml_folios As String = String.Empty

#End Region

#Region " Propiedades "

    Public Property Id() As Integer
        Get
            Return _id
        End Get
        Set(ByVal Value As Integer)
            _id = Value
        End Set
    End Property

    Public Property ApprovalNumber() As Integer
        Get
            Return _approval_number
        End Get
        Set(ByVal Value As Integer)
            _approval_number = Value
        End Set
    End Property

    Public Property ApprovalYear() As Integer
        Get
            Return _approval_year
        End Get
        Set(ByVal Value As Integer)
            _approval_year = Value
        End Set
    End Property

    Public Property FirstFolio() As Long
        Get
            Return _first_folio
        End Get
        Set(ByVal Value As Long)
            _first_folio = Value
        End Set
    End Property

    Public Property LastFolio() As Long
        Get
            Return _last_folio
        End Get
        Set(ByVal Value As Long)
            _last_folio = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores whatever it receives, including Nothing, which replaces the String.Empty
    ''' default.
    ''' </summary>
    Public Property SerialKey() As String
        Get
            Return _serial_key
        End Get
        Set(ByVal Value As String)
            _serial_key = Value
        End Set
    End Property

    ''' <summary>
    ''' The folio XML is held as plain text. It is not parsed or validated here.
    ''' </summary>
    Public Property XmlFolios() As String
        Get
            Return _xml_folios
        End Get
        Set(ByVal Value As String)
            _xml_folios = Value
        End Set
    End Property

#End Region

End Class
