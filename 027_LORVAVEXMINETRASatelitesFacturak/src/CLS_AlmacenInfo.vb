''' <summary>
''' Carries one warehouse's settings between the data layer and its callers: connection details,
''' department, document, warehouse identity and invoice series. Each property only reads or writes
''' its own backing field. A new object gives empty strings and an Id of 0 until a value is set,
''' rather than Nothing.
''' </summary>
Public Class CLS_AlmacenInfo
    ''' <summary>
    ''' 0 marks a record not yet stored: CLS_AlmacenaBAL.Save inserts when Id is 0 and updates for
    ''' any other value.
    ''' </summary>
    Private _Id As Integer = 0
    Private _Servidor As String = String.Empty
    Private _UsuarioConexion As String = String.Empty
    Private _Pass As String = String.Empty
    Private _Departamento As String = String.Empty
    Private _Documento As String = String.Empty
    Private _BaseDatos As String = String.Empty
    ''' <summary>
    ''' Held as a String, unlike the Integer Id above, so it is not the value Save uses to choose
    ''' between insert and update.
    ''' </summary>
    Private _IDAlmacen As String = String.Empty
    Private _NombreAlmacen As String = String.Empty
    Private _SerieFactura As String = String.Empty


    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(value As Integer)
            _Id = value
        End Set
    End Property
    Public Property Servidor() As String
        Get
            Return _Servidor
        End Get
        Set(value As String)
            _Servidor = value
        End Set
    End Property
    Public Property UsuarioConexion() As String
        Get
            Return _UsuarioConexion
        End Get
        Set(value As String)
            _UsuarioConexion = value
        End Set
    End Property

    Public Property Pass() As String
        Get
            Return _Pass
        End Get
        Set(value As String)
            _Pass = value
        End Set
    End Property

    Public Property BaseDatos() As String
        Get
            Return _BaseDatos
        End Get
        Set(value As String)
            _BaseDatos = value
        End Set
    End Property

    Public Property Departamento() As String
        Get
            Return _Departamento
        End Get
        Set(value As String)
            _Departamento = value
        End Set
    End Property
    Public Property Documento() As String
        Get
            Return _Documento
        End Get
        Set(value As String)
            _Documento = value
        End Set
    End Property
    Public Property IDAlmacen() As String
        Get
            Return _IDAlmacen
        End Get
        Set(value As String)

            _IDAlmacen = value
        End Set
    End Property
    Public Property NombreAlmacen() As String
        Get
            Return _NombreAlmacen
        End Get
        Set(value As String)
            _NombreAlmacen = value
        End Set
    End Property
    Public Property SerieFactura() As String
        Get
            Return _SerieFactura
        End Get
        Set(value As String)
            _SerieFactura = value
        End Set
    End Property

End Class
