' Holds one configuration row: connection parts (Servidor, USR, Password, DataBase, Service_Name,
' Puerto, Protocolo), the Origen, Paquete, Funcion and Procedimiento names, a MultiEmpresa flag,
' Id_Proyecto, LicenciaM, TipoAcccion and TablaCancelaciones. Unlike the other entities here, no
' field has an initializer. String properties therefore read Nothing until they are set, integers
' read 0 and MultiEmpresa reads False, so code that trims or concatenates these values must allow
' for Nothing. Column names exist only as constants in FieldNames; there is no Fields class and no
' overridable mapping.
Namespace Entity
Public Class CLS_Conf_Import_SPInfo
    Private _Id As Integer
    Private _Servidor As String
    Private _USR As String
    ''' <summary>
    ''' The value is stored and returned exactly as assigned; nothing here masks or transforms it.
    ''' </summary>
    Private _Password As String
    Private _DataBase As String
    Private _Service_Name As String
    ''' <summary>
    ''' Puerto is kept as a string, not a number, so nothing here checks that it is numeric or
    ''' within a port range.
    ''' </summary>
    Private _Puerto As String
    Private _Protocolo As String
    Private _Origen As String
    Private _Paquete As String
    Private _Funcion As String
    Private _Procedimiento As String
    ''' <summary>
    ''' A Boolean with no initializer starts as False, so a row that never sets it reads as
    ''' MultiEmpresa off.
    ''' </summary>
    Private _MultiEmpresa As Boolean
    Private _Id_Proyecto As Integer
    Private _LicenciaM As String
    ''' <summary>
    ''' An unset value reads as 0, so callers cannot tell a 0 that was assigned from one that was
    ''' never set.
    ''' </summary>
    Private _TipoAcccion As Integer
    ''' <summary>
    ''' Starts as Nothing, not as an empty string.
    ''' </summary>
    Private _TablaCancelaciones As String

    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    Public Property Servidor() As String
        Get
            Return _Servidor
        End Get
        Set(ByVal value As String)
            _Servidor = value
        End Set
    End Property

    Public Property USR() As String
        Get
            Return _USR
        End Get
        Set(ByVal value As String)
            _USR = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return _Password
        End Get
        Set(ByVal value As String)
            _Password = value
        End Set
    End Property

    Public Property DataBase() As String
        Get
            Return _DataBase
        End Get
        Set(ByVal value As String)
            _DataBase = value
        End Set
    End Property

    Public Property Service_Name() As String
        Get
            Return _Service_Name
        End Get
        Set(ByVal value As String)
            _Service_Name = value
        End Set
    End Property

    Public Property Puerto() As String
        Get
            Return _Puerto
        End Get
        Set(ByVal value As String)
            _Puerto = value
        End Set
    End Property

    Public Property Protocolo() As String
        Get
            Return _Protocolo
        End Get
        Set(ByVal value As String)
            _Protocolo = value
        End Set
    End Property

    Public Property Origen() As String
        Get
            Return _Origen
        End Get
        Set(ByVal value As String)
            _Origen = value
        End Set
    End Property

    Public Property Paquete() As String
        Get
            Return _Paquete
        End Get
        Set(ByVal value As String)
            _Paquete = value
        End Set
    End Property

    Public Property Funcion() As String
        Get
            Return _Funcion
        End Get
        Set(ByVal value As String)
            _Funcion = value
        End Set
    End Property

    Public Property Procedimiento() As String
        Get
            Return _Procedimiento
        End Get
        Set(ByVal value As String)
            _Procedimiento = value
        End Set
    End Property

    Public Property MultiEmpresa() As Boolean
        Get
            Return _MultiEmpresa
        End Get
        Set(ByVal value As Boolean)
            _MultiEmpresa = value
        End Set
    End Property

    Public Property Id_Proyecto() As Integer
        Get
            Return _Id_Proyecto
        End Get
        Set(ByVal value As Integer)
            _Id_Proyecto = value
        End Set
    End Property

    Public Property LicenciaM() As String
        Get
            Return _LicenciaM
        End Get
        Set(ByVal value As String)
            _LicenciaM = value
        End Set
    End Property

    Public Property TipoAcccion() As Integer
        Get
            Return _TipoAcccion
        End Get
        Set(ByVal value As Integer)
            _TipoAcccion = value
        End Set
    End Property

    Public Property TablaCancelaciones() As String
        Get
            Return _TablaCancelaciones
        End Get
        Set(ByVal value As String)
            _TablaCancelaciones = value
        End Set
    End Property

    ''' <summary>
    ''' These are plain constants, unlike the overridable properties used by the sibling entities.
    ''' They cannot be overridden, and they are read as CLS_Conf_Import_SPInfo.FieldNames.Servidor
    ''' without creating an instance.
    ''' </summary>
    Public Class FieldNames
        ''' <summary>
        ''' Id maps to Num_Doc. The other entities use NUM_DOC, and the two spellings match only
        ''' where column lookup ignores case.
        ''' </summary>
        Public Const Id As String = "Num_Doc"
        Public Const Servidor As String = "Servidor"
        Public Const USR As String = "USR"
        Public Const Password As String = "Password"
        Public Const DataBase As String = "DataBase"
        Public Const Service_Name As String = "Service_Name"
        Public Const Puerto As String = "Puerto"
        Public Const Protocolo As String = "Protocolo"
        Public Const Origen As String = "Origen"
        Public Const Paquete As String = "Paquete"
        Public Const Funcion As String = "Funcion"
        Public Const Procedimiento As String = "Procedimiento"
        Public Const MultiEmpresa As String = "MultiEmpresa"
        Public Const Id_Proyecto As String = "Id_Proyecto"
        Public Const LicenciaM As String = "LicenciaM"
        Public Const TipoAccion As String = "TipoAccion"
        Public Const TablaCancelaciones As String = "TablaCancelaciones"

    End Class

End Class
End Namespace
