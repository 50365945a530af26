' Describes one field shown in a book tree: its name, its description, its display position and
' the integer id of the tree it belongs to. CLS_BookTreeStructCfgInfo holds a list of these in
' FieldCfg. The nested FieldNames class pairs each property with a key string, and every
' attributed property is marked ReadOnly(True) for a property grid.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_BookTreeStructFieldInfo
    '------------------------------------------------------
    '  CONSTANTS
    '------------------------------------------------------
    Public Class FieldNames
        Public Const Id As String = "num_doc"
        Public Const TreeCfgId As String = "TreeCfgId"
        Public Const FieldName As String = "FieldName"
        Public Const FieldDescription As String = "FieldDesc"
        Public Const Order As String = "ColOrder"
    End Class
    '------------------------------------------------------
    '  PROPERTIES
    '------------------------------------------------------
    Public Property Id As Integer

    <System.ComponentModel.Description("Indica el id del arbol al cual pertenece")>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.DisplayName("IdDelArbol")>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.ReadOnly(True)>
    <System.ComponentModel.Bindable(True)>
    <System.ComponentModel.DesignOnly(False)> Public Property TreeCfgId As Integer

    <System.ComponentModel.Description("Indica el nombre del campo.")>
    <System.ComponentModel.DisplayName("Campo")>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.ReadOnly(True)>
    <System.ComponentModel.Bindable(True)> Public Property FieldName As String = String.Empty

    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.Bindable(True)>
    <System.ComponentModel.ReadOnly(True)>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.DisplayName("Descripción")>
    <System.ComponentModel.Description("Indica la descripción del campo.")>
    Public Property FieldDescription As String = String.Empty

    ''' <summary>
    ''' Order defaults to 0 and this class neither sorts fields by it nor checks it for duplicates,
    ''' so two fields may hold the same position.
    ''' </summary>
    <System.ComponentModel.ReadOnly(True)>
    <System.ComponentModel.Description("Indica el orden de este campo.")>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.Bindable(True)>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.DisplayName("Orden")> Public Property Order As Integer

End Class
End Namespace
