Option Strict On
Option Explicit On

Imports System.DirectoryServices.AccountManagement
Imports System.DirectoryServices
Imports LORVAVEX.EVRERA.EntityObjects

Namespace BusinessLayer
''' <summary>
''' Lookups return CLS_ADUser_Info, or Nothing when no matching user object is found.
''' </summary>
Public Class CLS_ActiveDirectory
#Disable Warning BC42105
#Disable Warning BC42106
#Disable Warning BC42107
    ''' <summary>
    ''' Validates the credentials of a particular user
    ''' </summary>
    ''' <param name="ServerName">Active directory servername</param>
    ''' <param name="UserName">Username</param>
    ''' <param name="Password">Password</param>
    ''' <returns>true if the user is valid, false otherwise</returns>
    Public Shared Function ValidateCredentials(ServerName As String, UserName As String, Password As String) As Boolean
        Using context As New PrincipalContext(ContextType.Domain, ServerName)
            Try
                ' Any exception, such as an unreachable server, is reported as False, so callers
                ' cannot tell it apart from a rejected password.
                Return context.ValidateCredentials(UserName, Password)
            Catch
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns "OK" when a search against the server succeeds, otherwise the exception message, so
    ''' failures come back as text instead of being thrown.
    ''' </summary>
    Public Shared Function CheckConnection(ServerName As String, UserName As String, Password As String) As String
        If String.IsNullOrEmpty(UserName) Then
            ' With no user name the bind uses the credentials of the running process and Password
            ' is ignored.
            Using searchRoot = New DirectoryEntry($"LDAP://{ServerName}")
                Return SearchUserInRoot(searchRoot)
            End Using
        End If

        Using searchRoot = New DirectoryEntry($"LDAP://{ServerName}", UserName, Password)
            Return SearchUserInRoot(searchRoot)
        End Using
    End Function

    Private Shared Function SearchUserInRoot(searchRoot As DirectoryEntry) As String
        Try
            Using Search = New DirectorySearcher(searchRoot)
                ' The directory entry binds on first use, so a bad server name or bad credentials
                ' surface here as an exception.
                Search.FindOne()
                'Here we know that at least one user exists on the active directory server
                Return "OK"
            End Using
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Gets information set of current user logged in Windows
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetCurrentUser() As CLS_ADUser_Info
        Using context As New PrincipalContext(ContextType.Domain)
            ' Uses the identity the current thread runs as. The result is Nothing if that
            ' principal is not a user object.
            Using user As UserPrincipal = UserPrincipal.Current
                Return GetUserInfo(user)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Gets the information of a specific user from the specific server and user credential
    ''' </summary>
    ''' <param name="ServerName">Active directory servername</param>
    ''' <param name="UserName">Username</param>
    ''' <param name="Password">Password</param>
    ''' <param name="UserToSearch">User to search</param>
    ''' <returns>Object that represents the user information of active directory</returns>
    Public Shared Function GetUserInfo(ServerName As String, UserName As String, Password As String, UserToSearch As String) As CLS_ADUser_Info
        Using context As New PrincipalContext(ContextType.Domain, ServerName, UserName, Password)
            ' FindByIdentity returns Nothing when no account has this name, and GetUserInfo passes
            ' that on as Nothing.
            Using user As UserPrincipal = UserPrincipal.FindByIdentity(context, IdentityType.SamAccountName, UserToSearch)
                Return GetUserInfo(user)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Gets the information of a specific user from the specific server and user credential
    ''' </summary>
    ''' <param name="ServerName">Active directory servername</param>
    ''' <param name="UserName">Username</param>
    ''' <param name="Password">Password</param>
    ''' <param name="GuidToSearch">Guid to search</param>
    ''' <returns>Object that represents the user information of active directory</returns>
    Public Shared Function GetUserInfo(ServerName As String, UserName As String, Password As String, GuidToSearch As Guid) As CLS_ADUser_Info
        Using context As New PrincipalContext(ContextType.Domain, ServerName, UserName, Password)
            ' The Guid is passed in string form because FindByIdentity takes the identity value as
            ' a string.
            Using user As UserPrincipal = UserPrincipal.FindByIdentity(context, IdentityType.Guid, GuidToSearch.ToString())
                Return GetUserInfo(user)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Gets the information of a specific user
    ''' </summary>
    ''' <param name="UserToSearch">The user namer to search</param>
    ''' <returns>Object that represents the user information of active directory</returns>
    Public Shared Function GetUserInfo(UserToSearch As String) As CLS_ADUser_Info
        Using context As New PrincipalContext(ContextType.Domain)
            Using user As UserPrincipal = UserPrincipal.FindByIdentity(context, IdentityType.SamAccountName, UserToSearch)
                Return GetUserInfo(user)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Gets the information of a specific user
    ''' </summary>
    ''' <param name="GuidToSearch">The user guid to search</param>
    ''' <returns>Object that represents the user information of active directory</returns>
    Public Shared Function GetUserInfo(GuidToSearch As Guid) As CLS_ADUser_Info
        Using context As New PrincipalContext(ContextType.Domain)
            Using user As UserPrincipal = UserPrincipal.FindByIdentity(context, IdentityType.Guid, GuidToSearch.ToString())
                Return GetUserInfo(user)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Gets the information set of a specific user
    ''' </summary>
    ''' <param name="User">Object that represents the user and the properties of your network information</param>
    ''' <returns>Object that represents the user information of active directory</returns>
    Private Shared Function GetUserInfo(User As UserPrincipal) As CLS_ADUser_Info
        'Funciono con UserPrincipal y DirectoryEntry
        If User Is Nothing _
            OrElse User.StructuralObjectClass Is Nothing _
            OrElse User.StructuralObjectClass.Trim().ToUpper() <> "USER" Then
            ' A missing principal, a missing class, or any structural class other than "user"
            ' (trimmed, any case) yields Nothing rather than partial data.
            Return Nothing
        End If
        Dim userInfo = New CLS_ADUser_Info
        With userInfo
            ' An unset Enabled state is treated as disabled.
            .Enabled = If(User.Enabled.HasValue, User.Enabled.Value, False)
            ' Guid.Value throws if the principal has no Guid, so this relies on a stored directory
            ' object.
            .Guid = User.Guid.Value
            .SamAccountName = User.SamAccountName
            .Name = User.Name
            .GivenName = User.GivenName
            .Surname = User.Surname
            .DisplayName = User.DisplayName
            .Description = User.Description

            ' A user who never logged on gets the default Date value instead of Nothing.
            .LastLogon = If(User.LastLogon, New Date())

            .UserPrincipalName = User.UserPrincipalName
        End With

        'GetUnderlyingObject() not works en all cases. Example PrincipalDeleted
        Using de As DirectoryEntry = TryCast(User.GetUnderlyingObject(), DirectoryEntry)
            'La fecha puede estar en formato UTC
            'Aplica tanto para WhenCreated como WhenChanged
            Dim fecha As Object = Nothing
            ' These dates are not UserPrincipal properties, so they are read from the underlying
            ' entry. A missing or DBNull value leaves the field at its default.
            fecha = de.Properties("whenCreated").Value
            If (fecha IsNot Nothing AndAlso Not IsDBNull(fecha)) Then
                ' The value is converted as returned, with no time zone conversion here.
                userInfo.WhenCreated = CDate(fecha)
            End If
            fecha = de.Properties("whenChanged").Value
            If (fecha IsNot Nothing AndAlso Not IsDBNull(fecha)) Then
                userInfo.WhenChanged = CDate(fecha)
            End If
        End Using

        Return userInfo
    End Function

    ''' <summary>
    ''' Gets the information set of all users in the directory of active directory
    ''' </summary>
    ''' <param name="context">Object that represents the Domain</param>
    ''' <returns>List of all users</returns>
    Private Shared Function GetAllUsers(context As PrincipalContext) As List(Of CLS_ADUser_Info)
        ' A query filter with no properties set matches every user object in the context.
        Using search As New PrincipalSearcher(New UserPrincipal(context))
            Dim list As New List(Of CLS_ADUser_Info)()
            For Each result As Principal In search.FindAll()
                ' The searcher is filtered by UserPrincipal, so each result casts. The list may
                ' still hold Nothing for any result whose structural class is not "user".
                Dim u = DirectCast(result, UserPrincipal)
                list.Add(GetUserInfo(u))
            Next
            Return list
        End Using
    End Function

    ''' <summary>
    ''' Gets the information of all the users in the directory of active directory
    ''' </summary>
    ''' <param name="ServerName">Active directory servername</param>
    ''' <param name="UserName">Username</param>
    ''' <param name="Password">Password</param>
    ''' <returns>List of all users</returns>
    Public Shared Function GetAllUsers(ServerName As String, UserName As String, Password As String) As List(Of CLS_ADUser_Info)
        If String.IsNullOrEmpty(UserName) Then
            ' Without a user name the context binds as the running process and Password is
            ' ignored.
            Using context As New PrincipalContext(ContextType.Domain, ServerName)
                Return GetAllUsers(context)
            End Using
        End If

        Using context As New PrincipalContext(ContextType.Domain, ServerName, UserName, Password)
            Return GetAllUsers(context)
        End Using
    End Function

    ''' <summary>
    ''' Gets all users from the active directory list
    ''' </summary>
    ''' <returns>List of all active directory users</returns>
    Public Shared Function GetAllUsers() As List(Of CLS_ADUser_Info)
        ' Targets the domain of the current machine with the current credentials.
        Using context As New PrincipalContext(ContextType.Domain)
            Return GetAllUsers(context)
        End Using
    End Function

#Enable Warning BC42105
#Enable Warning BC42106
#Enable Warning BC42107
End Class
End Namespace
