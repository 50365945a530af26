Namespace Estuder.DataLayer
    ''' <summary>
    ''' Table, columns, statement heads and messages of the ribbon configuration (table
    ''' RIBBON_CONFIG of the Estuder database: pages, their groups and the groups' menu options).
    ''' </summary>
    Partial Public Class CLS_RibbonConfiguration
        Public Const TABLE As String = "RIBBON_CONFIG"
        Public Const FN_ID As String = "FN_Id"
        Public Const FN_PARENT_ID As String = "FN_Parent_Id"
        Public Const FN_TITLE As String = "FN_Name"
        Public Const FN_ORDER As String = "FN_Order"
        Public Const FN_ITEM_TYPE As String = "FN_ItemType"
        Public Const FN_CODE As String = "FN_Code"
        Public Const FN_ITEM_ID As String = "FN_ItemId"
        Public Const FN_ICON As String = "FN_Icon"

        ''' <summary>The menu options (DBNIVMEN00): id first, name second, the name also under the other names callers filter on.</summary>
        Private Const SqlQueryGetMenu As String = "select [Id], [Opcion00] as [Menu], [Opcion00] as [menu_opciones], [Opcion00] as [Caption], [Opcion00] as [Option_Menu_Caption] from [DBNIVMEN00] order by [Opcion00]"
        ''' <summary>Head of InsertChild's statement; the values follow. Returns the new id.</summary>
        Private Const SQLQueryInsert As String = "insert into [RIBBON_CONFIG]([FN_Parent_Id], [FN_Name], [FN_ItemId], [FN_Order], [FN_ItemType], [FN_Code]) output inserted.[FN_Id] "
        Private Const SQLQueryUpdate As String = "update [RIBBON_CONFIG] set"
        Private Const sqlGetById As String = "select * from [RIBBON_CONFIG] where [FN_Id] = {0}"
        ''' <summary>Deletes the groups ({0}: of that page) that hold nothing.</summary>
        Private Const SqlQueryEntityGroupDelete As String = "delete g from [RIBBON_CONFIG] g where g.[FN_ItemType] = 1"
        Private Const SqlQueryEntitivGroupsPages As String = " and g.[FN_Parent_Id] = {0}"
        Private Const SqlroupsDeleteEnd As String = " and not exists(select * from [RIBBON_CONFIG] c where c.[FN_Parent_Id] = g.[FN_Id]);"
        ''' <summary>Deletes the elements pointing at the menu options {0} (a list of ids).</summary>
        Private Const SqlQueryRibbonRemoveItems As String = "delete from [RIBBON_CONFIG] where [FN_ItemType] = 2 and [FN_ItemId] in({0});"
        ''' <summary>Deletes the elements of program {0} pointing at the menu options {1}.</summary>
        Private Const SqlQueryRibbonRemoveItemsParent As String = "delete from [RIBBON_CONFIG] where [FN_ItemType] = 2 and [FN_Code] = '{0}' and [FN_ItemId] in({1});"
        Private Const SqlQueryRibbonDeletEmptyGroups As String = "delete g from [RIBBON_CONFIG] g where g.[FN_ItemType] = 1 and not exists(select * from [RIBBON_CONFIG] c where c.[FN_Parent_Id] = g.[FN_Id]);"
        Private Const SqlQueryRibbonDeletEmptyPages As String = "delete p from [RIBBON_CONFIG] p where p.[FN_ItemType] = 0 and not exists(select * from [RIBBON_CONFIG] c where c.[FN_Parent_Id] = p.[FN_Id]);"

        Private Const sqlGetByIdError As String = "Error al obtener el elemento de la cinta: {0}"
        Private Const sqlGetEntityError As String = "Error al leer el elemento de la cinta: {0}"
        Private Const SqlQueryRibbonError As String = "Error al quitar las opciones de la cinta: {0}"
        Private Const SqlDeleteEmptyPagesAndGroupsError As String = "Error al quitar las páginas y grupos vacíos de la cinta: {0}"
    End Class
End Namespace
