''' <summary>
''' Objeto de Transporte de Datos CLS_FoliosControl (Control_Folios)
''' </summary>
''' <remarks>Código generado automáticamente, por favor, eviter modificarlo.</remarks>
Public Class CLS_FoliosControlInfo
#Region " "

    ''' <summary>
    ''' Id maps to "num_doc" and FolioConsumidos maps to "FoliosConsumidos", so these two strings
    ''' differ from their property names. The other two constants match their property names.
    ''' </summary>
    Public Class FieldNames
        Public Const Id As String = "num_doc"
        Public Const FolioConsumidos As String = "FoliosConsumidos"
        Public Const FoliosComprados As String = "FoliosComprados"
        Public Const SerialKeyENC As String = "SerialKeyENC"
    End Class

#End Region

    Private _ID As Integer
    Private _folio_consumido As Double
    ''' <summary>
    ''' Backs FoliosComprados. The count of folios bought is kept as a Double, like the count
    ''' consumed.
    ''' </summary>
    Private _cantiad As Double
    Private _serial_key_enc As String
    Private _folios As List(Of CLS_FoliosControlDetalleInfo)

    ''' <summary>
    ''' Starting with an empty list lets callers add detail entries without a null check. The setter
    ''' can still replace the list with another one or with Nothing.
    ''' </summary>
    Public Sub New()
        Folios = New List(Of CLS_FoliosControlDetalleInfo)
    End Sub

#Region " Propiedades "

    Public Property Id() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal Value As Integer)
            _ID = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing relates this value to FoliosComprados or to the detail list, so any remaining
    ''' balance has to be computed by the caller.
    ''' </summary>
    Public Property FolioConsumidos() As Double
        Get
            Return _folio_consumido
        End Get
        Set(ByVal Value As Double)
            _folio_consumido = Value
        End Set
    End Property
    Public Property FoliosComprados() As Double
        Get
            Return _cantiad
        End Get
        Set(ByVal Value As Double)
            _cantiad = Value
        End Set
    End Property

    Public Property SerialKeyENC() As String
        Get
            Return _serial_key_enc
        End Get
        Set(ByVal Value As String)
            _serial_key_enc = Value
        End Set
    End Property

    Public Property Folios As List(Of CLS_FoliosControlDetalleInfo)
        Get
            Return _folios
        End Get
        Set(ByVal Value As List(Of CLS_FoliosControlDetalleInfo))
            _folios = Value
        End Set
    End Property


#End Region

End Class
