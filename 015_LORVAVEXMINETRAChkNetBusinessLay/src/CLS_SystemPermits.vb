Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects

''' <summary>
''' Registers a system of the Pass database, found by its code, with the permissions given to it.
''' </summary>
Friend Module CLS_SystemPermits

    ''' <summary>
    ''' Creates the system when it is missing and each of its permissions (index and text) that
    ''' is missing. Returns the system's Id.
    ''' </summary>
    Friend Function VerifySystemPermissions(ByVal Code As String, ByVal Description As String, ByVal ParamArray Permissions() As String) As Integer
        Dim systems As New CLS_System()
        Dim system As CLS_SystemInfo = systems.GetEntityObject(Code)
        Dim systemId As Integer
        If system Is Nothing OrElse system.Id <= 0 Then
            systemId = systems.Save(New CLS_SystemInfo With {.Code = Code, .Description = Description})
        Else
            systemId = system.Id
        End If
        If systemId <= 0 Then Return systemId

        Dim permission As New CLS_Permission()
        For index As Integer = 0 To Permissions.Length - 1
            If permission.GetEntityObject(systemId, index) Is Nothing Then
                permission.CreateSystemPermission(systemId, index, Permissions(index), True)
            End If
        Next
        Return systemId
    End Function

End Module
