Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace Estuder.DataLayer
    ''' <summary>One event of a task list run (table FWK_TaskList_Log).</summary>
    Public Class CLS_TASKLIST_LOG
        Public Const TableName As String = "FWK_TaskList_Log"

        Public Property Log_Id As Integer
        Public Property TaskList_id As Integer
        Public Property TaskList_Name As String
        Public Property Item_Id As Integer
        Public Property Item_Desc As String
        Public Property Item_Order As Integer
        Public Property Event_Type As Integer
        Public Property Event_Date As Date
        Public Property Event_User As String
        Public Property Event_Desc As String
        Public Property Event_Result As Integer

        Private Shared ReadOnly Property Connection As String
            Get
                Return PROCNASA.GLOBAL.CONFIG.WelraviaConnectionString
            End Get
        End Property

        ''' <summary>Writes the event; returns its new id.</summary>
        Public Function Insert() As Integer
            Log_Id = InsertEntity(Connection, TableName, Me, "Log_Id")
            Return Log_Id
        End Function

        ''' <summary>The events matching every property of the filter that is set, oldest first.</summary>
        Public Shared Function findBy(ByVal Filter As CLS_TASKLIST_LOG) As CLS_TASKLIST_LOG()
            Return ModDataHelper.FindBy(Connection, TableName, Filter).OrderBy(Function(e) e.Event_Date).ToArray()
        End Function
    End Class
End Namespace
