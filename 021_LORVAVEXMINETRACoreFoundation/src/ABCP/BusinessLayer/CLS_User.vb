' Validates and stores ordinary user records through the data-layer class of the same name, which
' holds the connection string. Save inserts a record whose Id is 0 and then writes its MemberOf
' group links against the returned value, or updates an existing record. CreateAdminUser reuses a
' user found by initials, or else builds one with fixed defaults and a link to GroupId 1, and
' sends it to Save. Lookups return single users by name or Id, lists by FindBy, a help table, and
' the active group links of a user.
Imports System.Linq
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.DataLayer

Namespace ABCP.BusinessLayer
    Public Class CLS_User

        ''' <summary>
        ''' All calls delegate to this object. ConnectionString is read from and written to it
        ''' directly.
        ''' </summary>
        Private DL As DataLayer.CLS_User

        Public Sub New()
            DL = New DataLayer.CLS_User
        End Sub
        Public Sub New(ConnectionString As String)
            DL = New DataLayer.CLS_User(ConnectionString)
        End Sub

        Public Property ConnectionString As String
            Get
                Return DL.ConnectionString
            End Get
            Set(value As String)
                DL.ConnectionString = value
            End Set
        End Property

        Public Function GetEntityObject(UserName As String) As CLS_UserInfo
            Return DL.GetEntityObject(UserName)
        End Function

        Public Function GetEntityObject(Id As Integer) As CLS_UserInfo
            Return DL.GetEntityObject(Id)
        End Function

        ''' <summary>
        ''' Returns the new or existing Id. Invalid input throws in ConfigurationIsValid, and group
        ''' links are written only when inserting.
        ''' </summary>
        Public Function Save(UserInfo As CLS_UserInfo) As Integer
            If ConfigurationIsValid(UserInfo) Then
                If UserInfo.Id = 0 Then
                    'New Register
                    Dim Reply As Integer = 0
                    Reply = DL.Insert(UserInfo)
                    'Insertar Groups
                    If Not UserInfo.MemberOf Is Nothing Then
                        If UserInfo.MemberOf.Count > 0 Then
                            ' Uses the current connection string so the links land in the same
                            ' database as the user.
                            Dim DLGrupos As New DataLayer.CLS_RelGroupUser(ConnectionString)
                            For Each Grupo In UserInfo.MemberOf
                                ' The value Insert returned links each group to the new user.
                                Grupo.UserId = Reply
                                DLGrupos.Insert(Grupo)
                            Next
                        End If
                    End If
                    Return Reply
                Else
                    'Update
                    DL.Update(UserInfo)
                    Return UserInfo.Id
                End If
            End If
        End Function

        ''' <summary>
        ''' Throws on the first failed check: no record, empty Initials, or empty Login. It never
        ''' returns False.
        ''' </summary>
        Public Function ConfigurationIsValid(UserInfo As CLS_UserInfo) As Boolean
            If UserInfo Is Nothing Then Throw New Exception("No se encontró información para guardar")
            If String.IsNullOrEmpty(UserInfo.Initials) Then Throw New Exception("Las iniciales son obligatorias")
            If String.IsNullOrEmpty(UserInfo.Login) Then Throw New Exception("El nombre de usuario es obligatorio")
            Return True
        End Function

        Public Function GetSimpleHelpTable() As DataTable
            Return DL.GetSimpleHelpTable
        End Function

        Public Function GetGroupsForUser(UserId As Integer) As List(Of CLS_RelGroupUserInfo)
            ' Only links for this user with Active status are matched. Each call creates a fresh
            ' group data-layer object on the current connection string.
            Dim SearchInfo As New CLS_RelGroupUserInfo With {.UserId = UserId, .Status = CLS_RelGroupUserInfo.eStatus.Active}
            Dim DLGrupos As New DataLayer.CLS_RelGroupUser(Me.ConnectionString)
            Return DLGrupos.FindBy(SearchInfo)
        End Function

        Public Function FindBy(UserInfo As CLS_UserInfo) As List(Of CLS_UserInfo)
            Return DL.FindBy(UserInfo)
        End Function

        Public Function CreateAdminUser(ByVal Name As String, ByVal Initials As String, ByVal Email As String, UserName As String, Password As String) As Integer
            ' If a user with these initials already exists, none of the arguments are applied and
            ' that record goes to Save unchanged. Id is not assigned for a new record, so Save
            ' inserts it only when Id's default is 0.
            Dim DataUser As CLS_UserInfo = GetUser(Initials)
            If DataUser Is Nothing Then
                DataUser = New CLS_UserInfo
                DataUser.ChiefId = 1
                DataUser.Code = String.Empty
                DataUser.Days = "1234567"
                DataUser.Email = Email
                DataUser.FinalDay = 31
                ' The access hours run from 00:00 to 23:59:59 on today's date. The super-user
                ' version of this record ends at 23:59:00.
                DataUser.FinalHour = New Date(Now.Year, Now.Month, Now.Day, 23, 59, 59)
                DataUser.InitialDay = 1
                DataUser.InitialHour = New Date(Now.Year, Now.Month, Now.Day, 0, 0, 0)
                DataUser.Initials = Initials
                DataUser.Level = 1
                DataUser.Login = UserName
                DataUser.MemberOf = New List(Of CLS_RelGroupUserInfo)
                ' Links by GroupId 1 rather than by group key as the super-user record does, with
                ' CreateUser 1 and the current time.
                DataUser.MemberOf.Add(New CLS_RelGroupUserInfo With {.CreateDate = Now, .CreateUser = 1, .GroupId = 1, .Status = CLS_RelGroupUserInfo.eStatus.Active})
                DataUser.Name = Name
                DataUser.Password = Password
                DataUser.PositionId = 1
                DataUser.UseMail = True
            End If

            Return Save(DataUser)
        End Function

        Public Function GetUser(Initials As String) As CLS_UserInfo
            Dim Reply As CLS_UserInfo = Nothing
            ' The probe sets only Initials. The result is the first match, or Nothing when the
            ' list is Nothing or empty.
            Dim UserArray = FindBy(New CLS_UserInfo With {.Initials = Initials})
            If Not UserArray Is Nothing AndAlso UserArray.Count > 0 Then
                Reply = UserArray(0)
            End If
            Return Reply
        End Function

    End Class
End Namespace
