' Describes how one book is shown and handled as a hierarchical tree: which book it is, its key
' and title, which column links a row to its parent, which toolbar actions are allowed, and which
' fields appear, held as a list of CLS_BookTreeStructFieldInfo entries. The nested FieldName class
' pairs each property with a key string. The ComponentModel attributes give each property a
' display name, category and read-only flag for a property grid or data binding. A new instance
' starts with every action allowed.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_BookTreeStructCfgInfo
    ''' <summary>
    ''' Each constant is the key string paired with the property of the same name. Most keys equal
    ''' the property name, but Id uses "num_doc" and AccountCaracterNumber uses "CaracteresCuenta",
    ''' so lookups must go through these constants rather than the property names.
    ''' </summary>
    Public Class FieldName

        Public Const Id As String = "num_doc"
        Public Const BookId As String = "BookId"
        Public Const Code As String = "Code"
        Public Const Title As String = "Title"
        Public Const ParentFieldName As String = "ParentFieldName"
        Public Const AllowPrintPreview As String = "AllowPrintPreview"
        Public Const AllowExportExcel As String = "AllowExportExcel"
        Public Const AllowMoveTree As String = "AllowMoveTree"
        Public Const AllowAddNew As String = "AllowAddNew"
        Public Const AllowEdit As String = "AllowEdit"
        Public Const AllowDelete As String = "AllowDelete"

        Public Const BookCategoryId As String = "BookCategoryId"
        Public Const IsAccountingCatalog As String = "IsAccountingCatalog"
        Public Const AccountCaracterNumber As String = "CaracteresCuenta"

    End Class

    ''' <summary>
    ''' Every Allow flag starts as True, so a tree not configured otherwise offers preview, export,
    ''' move, add, edit and delete. ParentFieldName takes StrConst.ParentKeyCol here, replacing the
    ''' String.Empty initializer on the property, because property initializers run before the
    ''' constructor body. AccountCaracterNumber starts at 10.
    ''' </summary>
    Public Sub New()
        Me.AllowAddNew = True
        Me.AllowEdit = True
        Me.AllowDelete = True
        Me.AllowExportExcel = True
        Me.AllowMoveTree = True
        Me.AllowPrintPreview = True
        Me.ParentFieldName = StrConst.ParentKeyCol
        Me.AccountCaracterNumber = 10
    End Sub
    '------------------------------------------------------
    '  PROPERTIES
    '------------------------------------------------------
    Public Property Id As Integer

    ''' <summary>
    ''' BookId, Code, Title, ParentFieldName and AllowPrintPreview are marked ReadOnly(True), so a
    ''' property grid shows them but blocks edits. The attribute does not stop code from setting
    ''' them, as the constructor does for ParentFieldName and AllowPrintPreview.
    ''' </summary>
    <System.ComponentModel.Description("Indica el book que tiene la caracteristica de comportarse como arbol.")>
    <System.ComponentModel.DisplayName("IdDelBook")>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.ReadOnly(True)>
    <System.ComponentModel.Bindable(True)>
    <System.ComponentModel.DesignOnly(False)> Public Property BookId As Integer

    <System.ComponentModel.DisplayName("Clave")>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Bindable(True)>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.ReadOnly(True)>
    <System.ComponentModel.Description("Indica el la clave de este árbol jerarquico.")> Public Property Code As String = String.Empty

    <System.ComponentModel.Description("Indica el titulo que se utilizará para el árbol.")>
    <System.ComponentModel.DisplayName("Título")>
    <System.ComponentModel.Bindable(True)>
    <System.ComponentModel.ReadOnly(True)>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Category("Data")> Public Property Title As String = String.Empty

    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.Bindable(True)>
    <System.ComponentModel.ReadOnly(True)>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Description("Indica el nombre del campo que se utilizará como campo padre para realizar la relacion jerarquica entre los elementos..")>
    <System.ComponentModel.DisplayName("CampoPadre")>
    <System.ComponentModel.Category("Data")>
    Public Property ParentFieldName As String = String.Empty

    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.Bindable(True)>
    <System.ComponentModel.ReadOnly(True)>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Description("Indica si el botón de vista previa a la impresión deberá aparecer en el arbol.")>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.DisplayName("MostrarBotonVistaPrevia")> Public Property AllowPrintPreview As Boolean

    ''' <summary>
    ''' From here on, each Allow flag is marked ReadOnly(False), so unlike AllowPrintPreview these
    ''' can be changed in a property grid.
    ''' </summary>
    <System.ComponentModel.DisplayName("MostrarBotonExportarAExcel")>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.Description("Indica si el botón de exportar a excel deberá aparecer en la pantalla de este arbol.")>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.ReadOnly(False)>
    <System.ComponentModel.Bindable(True)> Public Property AllowExportExcel As Boolean

    <System.ComponentModel.Description("Indica si los usuarios tendran la posibilidad de mover los nodos del arbol.")>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.Bindable(True)>
    <System.ComponentModel.ReadOnly(False)>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.DisplayName("PermitirMoverNodos")> Public Property AllowMoveTree As Boolean

    <System.ComponentModel.Bindable(True)>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.DisplayName("PermitirNuevos")>
    <System.ComponentModel.ReadOnly(False)>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.Description("Indica si el usuario podrá agregar nuevos elementos al arbol.")> Public Property AllowAddNew As Boolean

    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.DisplayName("PermitirEditar")>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Description("Indica si los usuarios podrán editar un elemento del árbol.")>
    <System.ComponentModel.Bindable(True)>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.ReadOnly(False)> Public Property AllowEdit As Boolean

    ''' <summary>
    ''' Backing field for FieldCfg. It stays Nothing until the getter first runs or a list is
    ''' assigned.
    ''' </summary>
    Private _fieldCfgList As List(Of CLS_BookTreeStructFieldInfo)

    <System.ComponentModel.Description("Indica los campos que se mostrarán en el arbol.")>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.ReadOnly(False)>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Bindable(True)>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.DisplayName("CamposDelArbol")>
    Public Property FieldCfg As List(Of CLS_BookTreeStructFieldInfo)
        Get
            ' Creating the list on first read lets callers add to FieldCfg without a null check.
            ' If FieldCfg is set to Nothing, the next read creates a fresh empty list instead of
            ' returning Nothing.
            If _fieldCfgList Is Nothing Then
                _fieldCfgList = New List(Of CLS_BookTreeStructFieldInfo)
            End If
            Return _fieldCfgList
        End Get
        Set(value As List(Of CLS_BookTreeStructFieldInfo))
            ' Stores the caller's list itself rather than a copy, so later changes made through
            ' either reference are seen by both.
            _fieldCfgList = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.Bindable(True)>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.ReadOnly(False)>
    <System.ComponentModel.Description("Indica si los usuarios podrán eliminar un elemento del árbol.")>
    <System.ComponentModel.DisplayName("PermitirEliminar")> Public Property AllowDelete As Boolean

    ''' <summary>
    ''' BookCategoryId and IsAccountingCatalog carry no ComponentModel attributes, unlike the other
    ''' exposed properties, though each has a key in FieldName.
    ''' </summary>
    Public Property BookCategoryId As Integer
    Public Property IsAccountingCatalog As Boolean

    ''' <summary>
    ''' Number of characters or digits allotted to an account code, set to 10 by the constructor.
    ''' The class places no bounds on it, so zero or negative values are kept as given.
    ''' </summary>
    <System.ComponentModel.DisplayName("Caracteres Cuenta")>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Bindable(True)>
    <System.ComponentModel.ReadOnly(False)>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.Description("Indica la cantidad de caracteres o dígitos asignados para la cuenta contable.")>
    Public Property AccountCaracterNumber As Integer
End Class
End Namespace
