Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataAccessLayers
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.Extensions
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.ImportadoresXML
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.Utilities
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities.Guardata.Multiempresa

Namespace BusinessLayer
    ''' <summary>
    ''' Clase parcial para importar XML
    ''' </summary>
    Partial Public Class CLS_IoXMLBAL

#Region "Propiedades"
        Public ActualDataSet As DataSet = Nothing
        ''' <summary>
        ''' This is created empty, so it is never Nothing. ActualDataSet, by contrast, starts as
        ''' Nothing.
        ''' </summary>
        Public dtRegimen As New DataTable
        ''' <summary>
        ''' This has no initializer and stays Nothing until assigned.
        ''' </summary>
        Public ComplementoComercioExteriorInfoFile As List(Of CLS_ComercioExteriorInfo)
        ''' <summary>
        ''' Logging is on unless a caller turns it off.
        ''' </summary>
        Public GuardarBitacora As Boolean = True
        Public XMLImportados As String = String.Empty 'Variable publica para almacenar XML importados exitosamente para actualizar interfaz de usuario
        Public XLMErrorImport As String = String.Empty 'Variable publica para almacenar XML erroneos para actualizar interfaz de usuario
        Private m_ConnectionString As String
        Private m_IsWebImporting As Boolean
        ''' <summary>
        ''' This is Shared, so every instance in the process reads and writes the same counter.
        ''' Concurrent imports see each other's changes.
        ''' </summary>
        Public Shared cont As Integer = 0

        Public Property ConnectionString As String
            Get
                Return m_ConnectionString
            End Get
            Set(value As String)
                ' No validation happens here. Blank or Nothing values are stored as given.
                m_ConnectionString = value
            End Set
        End Property
        ''' <summary>
        ''' Para saber si el proceso proviene de la web.
        ''' </summary>
        Public Property IsWebImporting As Boolean
            Get
                Return m_IsWebImporting
            End Get
            Set(value As Boolean)
                m_IsWebImporting = value
            End Set
        End Property
        ''' <summary>
        ''' Datos de la empresa.
        ''' </summary>
        Public Property FacturakInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo()
        ''' <summary>
        ''' ListaEmpresas en Taco de la Serie.
        ''' </summary>
        Public Property CompanyList As List(Of CLS_CompConInfo) = New List(Of CLS_CompConInfo)()
        ''' <summary>
        ''' ListaXML Exitosos
        ''' </summary>
        Public Property ListXMLImport As List(Of String)
        ''' <summary>
        ''' ListaXML Errados
        ''' </summary>
        Public Property ListXMLError As List(Of String)
        ''' <summary>
        ''' Algo mas simple
        ''' </summary>
        Public Property Callback As PROCNASA.BackgroundTask.CLS_BackgroundCallBack
        ''' <summary>
        ''' Determina si desea mantener archivos en la carpeta de imports al final del proceso.
        ''' </summary>
        ''' <remarks>Este valor es tomado de la carpeta archivar, si en Guardata esta habilitada la carpeta archivar este valor sera TRUE.</remarks>
        Public Property KeepFiles As Boolean = False
        ''' <summary>
        ''' Determinara si al guardar el archivo en la bd se le hara un moveFile a la ruta, util para acceder rapido al archivo y no buscarlo en el FTP
        ''' Por defecto es FALSE
        ''' </summary>
        Public Property MoveFileXML As Boolean = False
        ''' <summary>
        ''' Determina si muestro el porcentaje de avance y las filas procesadas por pantalla
        ''' </summary>
        Public Property ShowRow As Boolean = True
        ''' <summary>
        ''' BitacoraInfo and BitacoraDetails have no initializer. They are Nothing until assigned,
        ''' so check them before use.
        ''' </summary>
        Public Property BitacoraInfo As CLS_BitacoraMultiempresa_Info
        Public Property BitacoraDetails As List(Of CLS_BitacoraMultiempresa_Info.detailsInfo)
#End Region

        Public Sub New()
            ' Only a non-blank global connection string is copied. Otherwise ConnectionString
            ' stays Nothing, and the caller has to set it before importing.
            If Not String.IsNullOrWhiteSpace(PROCNASA.[GLOBAL].CONFIG.SystemConnectionString) Then ConnectionString = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
        End Sub
    End Class

End Namespace
