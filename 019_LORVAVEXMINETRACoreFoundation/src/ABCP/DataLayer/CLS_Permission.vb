Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace ABCP.DataLayer
    ''' <summary>The permissions each system defines (table PERMISOS of the Pass database).</summary>
    Public Class CLS_Permission
        Public Const TableName As String = "PERMISOS"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.PassConnectionString

        Public Function GetEntityObject(ByVal Id As Integer) As CLS_PermissionInfo
            Return FirstOrNothing(Of CLS_PermissionInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [{1}] = @p0", TableName, CLS_PermissionInfo.FieldName.Id), Id))
        End Function

        Public Function GetEntityObject(ByVal SystemId As Integer, ByVal Index As Integer) As CLS_PermissionInfo
            Return FirstOrNothing(Of CLS_PermissionInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [{1}] = @p0 AND [{2}] = @p1", TableName, CLS_PermissionInfo.FieldName.SystemId, CLS_PermissionInfo.FieldName.Index), SystemId, Index))
        End Function

        Public Function Insert(ByVal PermissionInfo As CLS_PermissionInfo) As Integer
            PermissionInfo.Id = InsertEntity(ConnectionString, TableName, PermissionInfo, "Id")
            Return PermissionInfo.Id
        End Function

        Public Function Update(ByVal PermissionInfo As CLS_PermissionInfo) As Integer
            Return UpdateEntity(ConnectionString, TableName, PermissionInfo, "Id")
        End Function

        ''' <summary>
        ''' Defines the permission of the system if it is new and, when UserDefault is set, grants
        ''' it to every user; returns the permission's Id.
        ''' </summary>
        Public Function CreateSystemPermission(ByVal SystemId As Integer, ByVal Index As Integer, ByVal Description As String, ByVal UserDefault As Boolean) As Integer
            Dim Permission As CLS_PermissionInfo = GetEntityObject(SystemId, Index)
            If Permission Is Nothing Then
                Permission = New CLS_PermissionInfo With {.SystemId = SystemId, .Index = Index, .Description = Description}
                Insert(Permission)
            End If
            If UserDefault Then
                ' A user's rights are rows (user, system, permission index, value) of tb_user_rights.
                Execute(ConnectionString, "INSERT INTO [tb_user_rights] SELECT U.[ID], @p0, @p1, 1 FROM [dbTABPASS] U WHERE NOT EXISTS (SELECT 1 FROM [tb_user_rights] R WHERE R.[id_user] = U.[ID] AND R.[id_isit] = @p0 AND R.[id_right] = @p1)", SystemId, Index)
            End If
            Return Permission.Id
        End Function
    End Class
End Namespace
