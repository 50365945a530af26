' Forwards group-level project permission lookups to a data-layer object, either by group code or
' by project key, each returning a Hashtable, using the connection string set on this wrapper.
Namespace ABCP.BusinessLayer
    Public Class CLS_ProjectPermitGroup
        Private objDAC As New DataLayer.CLS_ProjectPermitGroup
        Property ConnectionString As String
            Get
                Return objDAC.ConnectionString
            End Get
            Set(value As String)
                objDAC.ConnectionString = value
            End Set
        End Property
        Public Function GetProjectPermissions(GroupCode As String) As Hashtable
            Return objDAC.GetProjectPermissions(GroupCode)
        End Function
        Public Function GetPermissionsByProject(ProjectKey As String) As Hashtable
            Return objDAC.GetPermissionsByProject(ProjectKey)
        End Function
    End Class
End Namespace
