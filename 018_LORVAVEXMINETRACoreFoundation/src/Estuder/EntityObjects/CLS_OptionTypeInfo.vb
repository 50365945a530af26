Namespace Estuder.EntityObjects

''' <summary>
''' Clase para alojar la entidad correspondiente a la tabla Tipos de Opciones
''' </summary>
Public Class CLS_OptionTypeInfo


    ''' <summary>
    ''' Clase para relaciona los tipos de opciones con sus descripciones
    ''' </summary>
    Public Enum eMinetraElement
        ''' <summary>
        ''' Only None and Book have explicit values; the rest count up from Book: Vista 2, Reporte
        ''' 3, and so on up to ListaDeTareas 8. Inserting or reordering members shifts these
        ''' numbers, so any stored value would then map to a different member.
        ''' </summary>
        None = 0
        Book = 1
        Vista
        Reporte
        CuboDeDatos
        Subconjunto
        Integrador
        Procedimiento
        ListaDeTareas
        ''' <summary>An option of the programs' menus.</summary>
        MenuOption
        ''' <summary>An element of the internal books.</summary>
        EElement
        ''' <summary>A process of the programs.</summary>
        Process
        ' Members the callers name that this enumeration lacked.
        ComprobantesFiscales
        Executable
        HidenOption
        ReportesIB
        ''' <summary>A dashboard.</summary>
        Dash
        ''' <summary>A report of the books, as Guardata names it.</summary>
        ReporteLibreria = Reporte
        ''' <summary>A dashboard, as AuditaNET's option runner names it.</summary>
        DASHBOARD = Dash
        About
        FilteredReport
        Print
        Reports
        ''' <summary>AuditaNET's names of a subset and a menu option.</summary>
        Subset = Subconjunto
        [Option] = MenuOption
        OPCION = MenuOption
    End Enum


    ''' <summary>
    ''' Clase decoradora que contiene las constantes de los campos de la tabla Tipos de Opciones
    ''' </summary>
    Public Class FieldName
        Public Const Id = "Id"
        ''' <summary>
        ''' Column for the OptionType property.
        ''' </summary>
        Public Const Name As String = "tipo02"
        Public Const Path As String = "ruta02"
        ''' <summary>
        ''' Column for the Icon property. Icon is a String here, unlike the byte array Icon of
        ''' CLS_MenuOptionInfo.
        ''' </summary>
        Public Const IconPath As String = "icon02"

    End Class


    ''' <summary>
    ''' Identificador del tipo de opcion
    ''' </summary>
    Private mId As Integer

    ''' <summary>
    ''' Descripcion del tipo
    ''' </summary>
    Private mOptionType As String = String.Empty

    ''' <summary>
    ''' Ruta de trabajo de este tipo de programa
    ''' </summary>
    Private mPath As String = String.Empty

    ''' <summary>
    ''' Icono del tipo de opcion
    ''' </summary>
    Private mIcon As String = String.Empty

    ''' <summary>
    ''' Identificador del tipo de opcion
    ''' </summary>
    Public Property Id() As Integer
        Get
            Return mId
        End Get
        Set(ByVal Value As Integer)
            mId = Value
        End Set
    End Property

    ''' <summary>
    ''' Descripcion del tipo de opcion
    ''' </summary>
    Public Property OptionType() As String
        Get
            Return mOptionType
        End Get
        Set(ByVal Value As String)
            mOptionType = Value
        End Set
    End Property

    ''' <summary>
    ''' Ruta de acceso a los archivos de este tipo
    ''' </summary>
    Public Property Path() As String
        Get
            Return mPath
        End Get
        Set(ByVal Value As String)
            mPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Icono que representa al tipo de opcion
    ''' </summary>
    Public Property Icon() As String
        Get
            Return mIcon
        End Get
        Set(ByVal Value As String)
            mIcon = Value
        End Set
    End Property

End Class
End Namespace
