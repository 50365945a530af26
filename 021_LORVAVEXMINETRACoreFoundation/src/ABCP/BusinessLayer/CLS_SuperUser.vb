' Validates and stores super-user records by handing every read and write to the data-layer class
' of the same name, which holds the connection string. Save inserts a record whose Id is 0 and
' then writes each group link in MemberOf using the value the insert returned as its UserId; any
' other Id is updated instead. CreateSuperUser fills a complete record with fixed defaults and one
' "SA" group link and passes it to Save. GetUser returns the first FindBy match on initials.
Imports System.Linq
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.DataLayer

Namespace ABCP.BusinessLayer
    Public Class CLS_SuperUser

        ''' <summary>
        ''' Every call goes through this data-layer object, and the ConnectionString property reads
        ''' and writes its value rather than keeping its own copy.
        ''' </summary>
        Private DL As DataLayer.CLS_SuperUser

        Public Sub New()
            DL = New DataLayer.CLS_SuperUser
        End Sub
        Public Sub New(ConnectionString As String)
            DL = New DataLayer.CLS_SuperUser(ConnectionString)
        End Sub

        Public Property ConnectionString As String
            Get
                Return DL.ConnectionString
            End Get
            Set(value As String)
                DL.ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the new or existing Id. ConfigurationIsValid throws rather than returning False,
        ''' so bad input ends in an exception. Group links are written only on insert, so an update
        ''' leaves them untouched. License goes to both the user insert and each group insert.
        ''' </summary>
        Public Function Save(UserInfo As CLS_SuperUserInfo, License As String) As Integer
            If ConfigurationIsValid(UserInfo) Then
                If UserInfo.Id = 0 Then
                    'New Register
                    Dim Reply As Integer = 0
                    Reply = DL.Insert(UserInfo, License)
                    'Insertar Groups
                    If Not UserInfo.MemberOf Is Nothing Then
                        If UserInfo.MemberOf.Count > 0 Then
                            ' Built from the current ConnectionString so the group rows go to the
                            ' same database as the user row.
                            Dim DLGrupos As New DataLayer.CLS_RelGroupUser(ConnectionString)
                            For Each Grupo In UserInfo.MemberOf
                                ' The value Insert returned links each group to the new user.
                                Grupo.UserId = Reply
                                DLGrupos.Insert(Grupo, License)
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
        ''' Throws with a Spanish message on the first failed check: no record, empty Initials, or
        ''' empty Login.
        ''' </summary>
        Public Function ConfigurationIsValid(UserInfo As CLS_SuperUserInfo) As Boolean
            If UserInfo Is Nothing Then Throw New Exception("No se encontró información para guardar")
            If String.IsNullOrEmpty(UserInfo.Initials) Then Throw New Exception("Las iniciales son obligatorias")
            If String.IsNullOrEmpty(UserInfo.Login) Then Throw New Exception("El nombre de usuario es obligatorio")
            Return True
        End Function

        Public Function CreateSuperUser(ByVal Name As String, ByVal Initials As String, ByVal Email As String, ByVal Telefono As String, UserName As String, Password As String, License As String) As Integer
            ' DataUser starts as Nothing, so the block below always runs and builds a new record
            ' with Id 0, which makes Save take the insert branch.
            Dim DataUser As CLS_SuperUserInfo = Nothing
            If DataUser Is Nothing Then
                DataUser = New CLS_SuperUserInfo
                DataUser.Id = 0
                DataUser.ChiefId = 1
                DataUser.Code = String.Empty
                DataUser.Days = "1234567"
                DataUser.Email = Email
                DataUser.FinalDay = 31
                ' The access hours are set on today's date from 00:00 to 23:59:00. Days is set to
                ' "1234567" and the day range to 1 through 31.
                DataUser.FinalHour = New Date(Now.Year, Now.Month, Now.Day, 23, 59, 0)
                DataUser.InitialDay = 1
                DataUser.InitialHour = New Date(Now.Year, Now.Month, Now.Day, 0, 0, 0)
                DataUser.Initials = Initials
                DataUser.Level = 1
                DataUser.Login = UserName
                DataUser.MemberOf = New List(Of CLS_RelGroupUserInfo)
                DataUser.MemberOf.Add(New CLS_RelGroupUserInfo With {.CreateDate = Now, .CreateUser = 1, .ClaveGroup = "SA", .Status = CLS_RelGroupUserInfo.eStatus.Active})
                DataUser.Name = Name
                DataUser.Password = Password
                DataUser.PositionId = 1
                DataUser.Telefono = Telefono
                DataUser.UseMail = True
            End If

            Return Save(DataUser, License)
        End Function

        Public Function GetUser(Initials As String) As CLS_SuperUserInfo
            Dim Reply As CLS_SuperUserInfo = Nothing
            ' The probe sets only Initials. The result is the first match, or Nothing when the
            ' list is Nothing or empty.
            Dim UserArray = FindBy(New CLS_SuperUserInfo With {.Initials = Initials})
            If Not UserArray Is Nothing AndAlso UserArray.Count > 0 Then
                Reply = UserArray(0)
            End If
            Return Reply
        End Function

        Public Function FindBy(UserInfo As CLS_SuperUserInfo) As List(Of CLS_SuperUserInfo)
            Return DL.FindBy(UserInfo)
        End Function

    End Class
End Namespace
