Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace Estuder.DataLayer
    ''' <summary>The items of the task lists (table FWK_TaskList_Det), in their order within a list.</summary>
    Public Class CLS_TASKLIST_DET
        Public Const TableName As String = "FWK_TaskList_Det"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.WelraviaConnectionString

        Private Const Item As String = "[TaskList_Id] = @p0 AND [Item_Order] = @p1"

        Public Function FindBy(ByVal ItemSearch As CLS_TaskItemInfo) As List(Of CLS_TaskItemInfo)
            Return ModDataHelper.FindBy(ConnectionString, TableName, ItemSearch).OrderBy(Function(i) i.ItemOrder).ToList()
        End Function

        Public Function GetTaskListItem(ByVal TaskListId As Integer, ByVal ItemOrder As Integer) As CLS_TaskItemInfo
            Return FirstOrNothing(Of CLS_TaskItemInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE {1}", TableName, Item), TaskListId, ItemOrder))
        End Function

        Public Function Insert(ByVal TaskItem As CLS_TaskItemInfo) As Integer
            Return InsertEntity(ConnectionString, TableName, TaskItem, "ItemId")
        End Function

        Public Function Update(ByVal TaskItem As CLS_TaskItemInfo) As Integer
            Return UpdateEntity(ConnectionString, TableName, TaskItem, "ItemId")
        End Function

        Public Function Delete(ByVal TaskListId As Integer, ByVal ItemOrder As Integer) As Integer
            Return Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE {1}", TableName, Item), TaskListId, ItemOrder)
        End Function

        ''' <summary>Removes every item of the list.</summary>
        Public Function ClearItems(ByVal TaskListId As Integer) As Integer
            Return Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE [TaskList_Id] = @p0", TableName), TaskListId)
        End Function
    End Class
End Namespace
