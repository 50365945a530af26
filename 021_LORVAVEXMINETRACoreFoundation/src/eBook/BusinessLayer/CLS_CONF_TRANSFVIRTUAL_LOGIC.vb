Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Base
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Sys
Namespace eBook.BusinessLayer
''' <summary>
''' Business-layer view of the import settings for one book. Every property is filled once from the
''' data-layer object during construction. Later changes to that object are not seen here, and
''' setting a property here changes only this copy.
''' </summary>
Public Class CLS_CONF_TRANSFVIRTUAL_LOGIC
    Private _CLS_ConfTransfVirtual As eBOOK.DataLayer.CLS_Conf_TransfVirtual

#Region "Constructores"

    Public Sub New()
        ' Builds the data-layer object with its own constructor, so the properties take whatever
        ' values that new object starts with.
        _CLS_ConfTransfVirtual = New DataLayer.CLS_Conf_TransfVirtual()
        init()

    End Sub

    Public Sub New(ByVal bookId As Integer)
        ' Loads the settings stored for the given book. init reads from the returned object right
        ' away, so it must not be Nothing or construction fails with a NullReferenceException.
        _CLS_ConfTransfVirtual = CoreFoundation.eBOOK.DataLayer.CLS_Conf_TransfVirtual.getObjectFromBookId(bookId)
        init()
    End Sub
#End Region
#Region "Propiedades"

    Private _uid As Integer
    ''' <summary>
    ''' iniciador
    ''' </summary>
    ''' <value>Iniciador</value>
    ''' <returns>Iniciador</returns>
    Public Property UId() As Integer
        Get
            Return _uid
        End Get
        Set(ByVal value As Integer)
            _uid = value
        End Set
    End Property

    Private _usefile As Integer
    ''' <summary>
    ''' Usa Archivo externo para obtener la llave de importacion
    ''' </summary>
    Public Property UseFile() As Integer
        Get
            Return _usefile
        End Get
        Set(ByVal value As Integer)
            _usefile = value
        End Set
    End Property


    Private _ucve_bloq As Integer
    ''' <summary>
    ''' Indica El bloque al que van asignados los datos importados
    ''' </summary>
    Public Property UCve_bloq() As Integer
        Get
            Return _ucve_bloq
        End Get
        Set(ByVal value As Integer)
            _ucve_bloq = value
        End Set
    End Property
    ''' <summary>
    ''' String settings declared with String.Empty start empty rather than Nothing. init then
    ''' overwrites them with the stored values, which may still be Nothing.
    ''' </summary>
    Private _vservidor As String = String.Empty
    ''' <summary>
    ''' Indica el servidor de la Base de datos
    ''' </summary>
    Public Property UServidor() As String
        Get
            Return _vservidor
        End Get
        Set(ByVal value As String)
            _vservidor = value
        End Set
    End Property

    Private _vusuario As String = String.Empty
    Public Property UUsuario() As String
        Get
            Return _vusuario

        End Get
        Set(ByVal Value As String)
            _vusuario = Value
        End Set

    End Property
    Private _vpassword As String = String.Empty
    ''' <summary>
    ''' Contraseña para utilizar el Servidor
    ''' </summary>
    ''' <value>Password</value>
    ''' <returns>Password</returns>
    Public Property UPassword() As String
        Get
            Return _vpassword
        End Get
        Set(ByVal Value As String)
            _vpassword = Value
        End Set
    End Property
    Private _vdatabase As String = String.Empty
    ''' <summary>
    ''' Indica base de Datos
    ''' </summary>
    ''' <value>Base de Datos</value>
    ''' <returns>Base de Datos</returns>
    Public Property UDatabase() As String
        Get
            Return _vdatabase
        End Get
        Set(ByVal Value As String)
            _vdatabase = Value
        End Set
    End Property
    Private _tableschema As String = String.Empty
    ''' <summary>
    ''' Indica el esquema de la tabla origen de la información
    ''' </summary>
    Public Property UTableSchema() As String
        Get
            Return _tableschema
        End Get
        Set(ByVal Value As String)
            _tableschema = Value
        End Set
    End Property
    Private _vtable As String = String.Empty
    ''' <summary>
    ''' Indica el nombre de la tabla que contiene la información.
    ''' </summary>
    ''' <value>nombre de la tabla</value>
    ''' <returns>nombre de la tabla</returns>
    Public Property UTable() As String
        Get
            Return _vtable
        End Get
        Set(ByVal Value As String)
            _vtable = Value
        End Set
    End Property
    Private _vKeyCol As String = String.Empty
    ''' <summary>
    ''' Indica la columna(s) de Ligue (Llave de comunicación entre las tablas de las dos bases de datos)
    ''' </summary>
    Public Property UKeyCol() As String
        Get
            Return _vKeyCol
        End Get
        Set(ByVal Value As String)
            _vKeyCol = Value
        End Set
    End Property

    Private _vTabEquiv As String = String.Empty
    ''' <summary>
    ''' Este campo indica Cual campo contiene la tabla de equivalencias.
    ''' </summary>
    Public Property UTabEquiv() As String
        Get
            Return _vTabEquiv
        End Get
        Set(ByVal Value As String)
            _vTabEquiv = Value
        End Set
    End Property

    Private _vstoredproc As String = String.Empty
    ''' <summary>
    ''' Indica el nombre del procedimiento almacenado
    ''' </summary>
    Public Property UStoredProcedure() As String
        Get
            Return _vstoredproc
        End Get
        Set(ByVal Value As String)
            _vstoredproc = Value
        End Set
    End Property

    Private _uvanceact As Integer
    Public Property UAvanceAct() As Integer
        Get
            Return _uvanceact
        End Get
        Set(ByVal value As Integer)
            _uvanceact = value
        End Set
    End Property

    ''' <summary>
    ''' FileName, WorkSheet, KeyColNames, Protocolo and Service_Name have no initializer, so they
    ''' stay Nothing until init assigns them.
    ''' </summary>
    Private _filename As String
    ''' <summary>
    ''' Nombre del archivo de importación
    ''' </summary>
    Public Property FileName() As String
        Get
            Return _filename
        End Get
        Set(ByVal value As String)
            _filename = value
        End Set
    End Property

    Private _worksheet As String
    ''' <summary>
    ''' Nombre de la hoja de trabajo en el archivo de donde se importarán los datos.
    ''' </summary>
    ''' <value>Nombre de la hoja de trabajo</value>
    ''' <returns>nombre hoja de trabajo</returns>
    Public Property WorkSheet() As String
        Get
            Return _worksheet
        End Get
        Set(ByVal value As String)
            _worksheet = value
        End Set
    End Property

    ''' <summary>
    ''' Array form of the key columns, held apart from the UKeyCol string. Arrays are reference
    ''' types, so a caller that changes an element changes the array this property holds.
    ''' </summary>
    Private _keycolnames() As String
    ''' <summary>
    ''' Propiedad que contiene todas las columnas que contienen las llaves que comunican a las tablas
    ''' </summary>
    ''' <value>Cadena de texto con las llaves </value>
    ''' <returns>Cadena de texto con las llaves</returns>
    Public Property KeyColNames() As String()
        Get
            Return _keycolnames
        End Get
        Set(ByVal value As String())
            _keycolnames = value
        End Set
    End Property
    Private _Protocolo As String
    ''' <summary>
    ''' Establece el Protocolo 
    ''' </summary>
    Public Property Protocolo() As String
        Get
            Return _Protocolo
        End Get
        Set(value As String)
            _Protocolo = value
        End Set
    End Property
    Private _Puerto As Integer
    ''' <summary>
    ''' Puerto desde el cual se va a consultar la BD
    ''' </summary>
    Public Property Puerto() As Integer
        Get
            Return _Puerto
        End Get
        Set(value As Integer)
            _Puerto = value
        End Set
    End Property
    Private _Service_Name As String
    ''' <summary>
    ''' Nombre de la base de datos Remota
    ''' </summary>
    Public Property Service_Name() As String
        Get
            Return _Service_Name
        End Get
        Set(value As String)
            _Service_Name = value
        End Set
    End Property
    Private _proveedorbd As Integer
    Public Property ProveedorBD() As Integer
        Get
            Return _proveedorbd
        End Get
        Set(ByVal value As Integer)
            _proveedorbd = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Copies every setting from the data-layer object into the properties. Both constructors must
    ''' assign _CLS_ConfTransfVirtual before calling this. A setting added to the data layer must
    ''' also be copied here, or it keeps its default value.
    ''' </summary>
    Private Sub init()
        ' Each line goes through the property setter, so any logic later added to a setter also
        ' runs during loading.
        UId = _CLS_ConfTransfVirtual.UId
        FileName = _CLS_ConfTransfVirtual.FileName
        UAvanceAct = _CLS_ConfTransfVirtual.UAvanceAct
        UCve_bloq = _CLS_ConfTransfVirtual.UCve_bloq
        UDatabase = _CLS_ConfTransfVirtual.UDatabase
        UKeyCol = _CLS_ConfTransfVirtual.UKeyCol
        UPassword = _CLS_ConfTransfVirtual.UPassword
        UseFile = _CLS_ConfTransfVirtual.UseFile
        UServidor = _CLS_ConfTransfVirtual.UServidor
        UStoredProcedure = _CLS_ConfTransfVirtual.UStoredProcedure
        UTabEquiv = _CLS_ConfTransfVirtual.UTabEquiv
        UTable = _CLS_ConfTransfVirtual.UTable
        UTableSchema = _CLS_ConfTransfVirtual.UTableSchema
        UUsuario = _CLS_ConfTransfVirtual.UUsuario
        WorkSheet = _CLS_ConfTransfVirtual.WorkSheet
        KeyColNames = _CLS_ConfTransfVirtual.KeyColNames
        Protocolo = _CLS_ConfTransfVirtual.Protocolo
        Puerto = _CLS_ConfTransfVirtual.Puerto
        Service_Name = _CLS_ConfTransfVirtual.Service_Name
        ProveedorBD = _CLS_ConfTransfVirtual.ProveedorBD
    End Sub

End Class
End Namespace
