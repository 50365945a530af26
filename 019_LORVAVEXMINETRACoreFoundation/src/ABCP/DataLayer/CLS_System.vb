Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace ABCP.DataLayer
    ''' <summary>The systems the Pass database secures (table SISTEMA).</summary>
    Public Class CLS_System
        Public Const TableName As String = "SISTEMA"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.PassConnectionString

        Public Function GetEntityObject(ByVal Id As Integer) As CLS_SystemInfo
            Return FirstOrNothing(Of CLS_SystemInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [{1}] = @p0", TableName, CLS_SystemInfo.FieldName.Id), Id))
        End Function

        Public Function GetEntityObject(ByVal Code As String) As CLS_SystemInfo
            Return FirstOrNothing(Of CLS_SystemInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [{1}] = @p0", TableName, CLS_SystemInfo.FieldName.Code), Code))
        End Function

        Public Function Insert(ByVal SystemInfo As CLS_SystemInfo) As Integer
            SystemInfo.Id = InsertEntity(ConnectionString, TableName, SystemInfo, "Id")
            Return SystemInfo.Id
        End Function

        Public Function Update(ByVal SystemInfo As CLS_SystemInfo) As Integer
            Return UpdateEntity(ConnectionString, TableName, SystemInfo, "Id")
        End Function
    End Class
End Namespace
