Namespace Estuder.EntityObjects
''' <summary>
''' Holds one menu option row along with its attached file. Data code maps columns through
''' FieldName, so property names do not have to match column names.
''' </summary>
Public Class CLS_MenuOptionInfo
    ''' <summary>
    ''' clase decoradora para los campos o propiedades de la clase
    ''' </summary>
    Public Class FieldName
        Public Const Id = "Id"
        ''' <summary>
        ''' Column for the MenuId property. The column name differs from the property name, so
        ''' renaming either one means updating this constant.
        ''' </summary>
        Public Const MenuId = "IdPadre01"
        ''' <summary>
        ''' Column for the ItemType property, even though the constant is named TypeId.
        ''' </summary>
        Public Const TypeId = "Tipo01"
        Public Const ShortDescription As String = "DescCt01"
        Public Const LongDescription As String = "DescLg01"
        Public Const Parameters As String = "Param01"
        Public Const UrlDocumentation As String = "UrlDocumentation"
        Public Const FileFullPath As String = "archivo01"
        Public Const ProgramCode As String = "ProgramCode"
    End Class

    Private mID As Integer
    Private mMenuId As Integer
    ''' <summary>The kinds of menu item (ItemType), as the option types number them.</summary>
    Public Enum eMenuItemType
        Report = CLS_OptionTypeInfo.eMinetraElement.Reporte
    End Enum

    Private mItemType As Integer
    ''' <summary>
    ''' These strings start as String.Empty, so reading them before a row is loaded gives an empty
    ''' string rather than Nothing. mProgramCode has no initializer and stays Nothing until it is
    ''' set.
    ''' </summary>
    Private mFilePathName As String = String.Empty
    Private mShortDescription As String = String.Empty
    Private mLongDescription As String = String.Empty
    Private mParameters As String = String.Empty


    ''' <summary>
    ''' Icon and FileData stay Nothing until they are assigned.
    ''' </summary>
    Private mIcon As Byte()
    ''' <summary>
    ''' Today is evaluated when each instance is created and has no time part. A record that is
    ''' never loaded therefore shows its creation day at midnight for all three dates.
    ''' </summary>
    Private mCreationDate As Date = Today
    Private mModificationDate As Date = Today
    Private mCreationUser As String = String.Empty
    Private mModificationUser As String = String.Empty
    Private mFileDate As Date = Today
    ''' <summary>
    ''' FileSize is stored apart from FileData. Nothing here keeps FileSize or FileDate in step when
    ''' FileData changes.
    ''' </summary>
    Private mFileSize As Integer
    Private mFileData As Byte()
    Private mUrlDocumentation As String = String.Empty
    Private mProgramCode As String


    ''' <summary>
    ''' Identificador de la entidad
    ''' </summary>
    Public Property Id() As Integer
        Get
            Return mID
        End Get
        Set(ByVal Value As Integer)
            mID = Value
        End Set
    End Property

    ''' <summary>
    ''' Identificador del menu padre
    ''' </summary>
    Public Property MenuId() As Integer
        Get
            Return mMenuId
        End Get
        Set(ByVal Value As Integer)
            mMenuId = Value
        End Set
    End Property

    ''' <summary>
    ''' Identificador del tipo de menu
    ''' </summary>
    Public Property ItemType() As Integer
        Get
            Return mItemType
        End Get
        Set(ByVal Value As Integer)
            mItemType = Value
        End Set
    End Property

    ''' <summary>
    ''' Propiedad sin utilizar
    ''' </summary>
    Public Property FileFullPath() As String
        Get
            Return mFilePathName
        End Get
        Set(ByVal Value As String)
            mFilePathName = Value
        End Set
    End Property

    ''' <summary>
    ''' Descripcion del menu
    ''' </summary>
    Public Property ShortDescription() As String
        Get
            Return mShortDescription
        End Get
        Set(ByVal Value As String)
            mShortDescription = Value
        End Set
    End Property


    ''' <summary>
    ''' Descripcion extendida del menu
    ''' </summary>
    Public Property LongDescription() As String
        Get
            Return mLongDescription
        End Get
        Set(ByVal Value As String)
            mLongDescription = Value
        End Set
    End Property


    ''' <summary>
    ''' Parámetros para la ejecución del menu
    ''' </summary>
    Public Property Parameters() As String
        Get
            Return mParameters
        End Get
        Set(ByVal Value As String)
            mParameters = Value
        End Set
    End Property

    ''' <summary>
    ''' Icono del menu
    ''' </summary>
    Public Property Icon() As Byte()
        Get
            ' The stored array itself is returned, not a copy, so changes made through it alter
            ' this record.
            Return mIcon
        End Get
        Set(ByVal Value As Byte())
            mIcon = Value
        End Set
    End Property


    ''' <summary>
    ''' Fecha de creacion
    ''' </summary>
    Public Property CreationDate() As Date
        Get
            Return mCreationDate
        End Get
        Set(ByVal Value As Date)
            mCreationDate = Value
        End Set
    End Property


    ''' <summary>
    ''' Fecha de modificación
    ''' </summary>
    Public Property ModificationDate() As Date
        Get
            Return mModificationDate
        End Get
        Set(ByVal Value As Date)
            mModificationDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Propiedad sin utilizar
    ''' </summary>
    Public Property CreationUser() As String
        Get
            Return mCreationUser
        End Get
        Set(ByVal Value As String)
            mCreationUser = Value
        End Set
    End Property

    ''' <summary>
    ''' Propiedad sin utilizar
    ''' </summary>
    Public Property ModificationUser() As String
        Get
            Return mModificationUser
        End Get
        Set(ByVal Value As String)
            mModificationUser = Value
        End Set
    End Property


    ''' <summary>
    ''' fecha del archivo
    ''' </summary>
    Public Property FileDate() As Date
        Get
            Return mFileDate
        End Get
        Set(ByVal Value As Date)
            mFileDate = Value
        End Set
    End Property

    ''' <summary>
    ''' tamaño del archivo
    ''' </summary>
    Public Property FileSize() As Integer
        Get
            Return mFileSize
        End Get
        Set(ByVal Value As Integer)
            mFileSize = Value
        End Set
    End Property


    ''' <summary>
    ''' contenido del archivo
    ''' </summary>
    Public Property FileData() As Byte()
        Get
            ' As with Icon, the array is stored and returned by reference.
            Return mFileData
        End Get
        Set(ByVal Value As Byte())
            mFileData = Value
        End Set
    End Property

    ''' <summary>
    ''' url de la documentación
    ''' </summary>
    Public Property UrlDocumentation() As String
        Get
            Return mUrlDocumentation
        End Get
        Set(ByVal Value As String)
            mUrlDocumentation = Value
        End Set
    End Property

    ''' <summary>
    ''' Código del programa a ser ejecutado por el menú
    ''' </summary>
    Public Property ProgramCode() As String
        Get
            Return mProgramCode
        End Get
        Set(ByVal Value As String)
            mProgramCode = Value
        End Set
    End Property

    ''' <summary>
    ''' The unique code an installer gives the option (AuditaNET's sets it with the menu item's UniqueName, which is
    ''' the one stored): a field, as the option's table, which is written from the properties, has no such column.
    ''' </summary>
    Public Clave As String = String.Empty

End Class
End Namespace
