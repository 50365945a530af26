Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CORP.EntityObjects

Namespace ABCP.DataLayer
    ''' <summary>Which projects each group may open (table PROJECT_GROUP_PERMISSIONS of the Pass database).</summary>
    Public Class CLS_ProjectPermitGroup
        Public Const TableName As String = "PROJECT_GROUP_PERMISSIONS"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.PassConnectionString

        ''' <summary>Project code to whether the group may open it.</summary>
        Public Function GetProjectPermissions(ByVal GroupCode As String) As Hashtable
            Dim Result As New Hashtable
            For Each Permission As CLS_ProjectGroupPermission_Info In ModDataHelper.FindBy(ConnectionString, TableName, New CLS_ProjectGroupPermission_Info With {.GroupCode = GroupCode})
                Result(Permission.ProjectCode) = Permission.Permit
            Next
            Return Result
        End Function

        ''' <summary>Group code to whether the group may open the project.</summary>
        Public Function GetPermissionsByProject(ByVal ProjectKey As String) As Hashtable
            Dim Result As New Hashtable
            For Each Permission As CLS_ProjectGroupPermission_Info In ModDataHelper.FindBy(ConnectionString, TableName, New CLS_ProjectGroupPermission_Info With {.ProjectCode = ProjectKey})
                Result(Permission.GroupCode) = Permission.Permit
            Next
            Return Result
        End Function
    End Class
End Namespace
