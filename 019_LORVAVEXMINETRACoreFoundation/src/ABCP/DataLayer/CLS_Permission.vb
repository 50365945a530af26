Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace ABCP.DataLayer
    ''' <summary>
    ''' The permissions each system defines: the rights (SISTEMAID, rightid) of table tb_rights of
    ''' the Pass database, which EVRERA's CLS_PERMISOS and CLS_SISTEMA read.
    ''' </summary>
    Public Class CLS_Permission
        Public Const TableName As String = "tb_rights"
        Private Const SelectSql As String = "SELECT [ID], [SISTEMAID] AS [" & CLS_PermissionInfo.FieldName.SystemId & "], [rightid] AS [" & CLS_PermissionInfo.FieldName.Index & "], [DESPERMIT] FROM [" & TableName & "] WHERE "

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.PassConnectionString

        Public Function GetEntityObject(ByVal Id As Integer) As CLS_PermissionInfo
            Return FirstOrNothing(Of CLS_PermissionInfo)(GetTable(ConnectionString, SelectSql & "[ID] = @p0", Id))
        End Function

        Public Function GetEntityObject(ByVal SystemId As Integer, ByVal Index As Integer) As CLS_PermissionInfo
            Return FirstOrNothing(Of CLS_PermissionInfo)(GetTable(ConnectionString, SelectSql & "[SISTEMAID] = @p0 AND [rightid] = @p1", SystemId, Index))
        End Function

        Public Function Insert(ByVal PermissionInfo As CLS_PermissionInfo) As Integer
            PermissionInfo.Id = Convert.ToInt32(GetValue(ConnectionString, "INSERT INTO [tb_rights] ([SISTEMAID], [rightid], [DESPERMIT]) VALUES (@p0, @p1, @p2); SELECT SCOPE_IDENTITY();", PermissionInfo.SystemId, PermissionInfo.Index, PermissionInfo.Description))
            Return PermissionInfo.Id
        End Function

        Public Function Update(ByVal PermissionInfo As CLS_PermissionInfo) As Integer
            Return Execute(ConnectionString, "UPDATE [tb_rights] SET [SISTEMAID] = @p0, [rightid] = @p1, [DESPERMIT] = @p2 WHERE [ID] = @p3", PermissionInfo.SystemId, PermissionInfo.Index, PermissionInfo.Description, PermissionInfo.Id)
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
                Execute(ConnectionString, "INSERT INTO [tb_user_rights] SELECT U.[ID], @p0, @p1, 1 FROM [dbTABPASS] U WHERE NOT EXISTS (SELECT 1 FROM [tb_user_rights] R WHERE R.[id_user] = U.[ID] AND R.[SISTEMAID] = @p0 AND R.[id_right] = @p1)", SystemId, Index)
            End If
            Return Permission.Id
        End Function
    End Class
End Namespace
