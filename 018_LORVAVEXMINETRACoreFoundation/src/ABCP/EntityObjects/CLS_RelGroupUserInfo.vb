' Holds one link between a group and a user, with its status and who created it. FieldName gives
' the column names for the stored fields.
Namespace ABCP.EntityObjects
''' <summary>
''' Clase para guardar las relaciones de los grupos
''' </summary>
Public Class CLS_RelGroupUserInfo
    Public Property Id() As Long
    Public Property GroupId() As Int32
    Public Property UserId() As Int32
    Public Property Status() As eStatus
    Public Property CreateDate() As DateTime
    Public Property CreateUser() As Int32
    ''' <summary>
    ''' ClaveGroup and Iniciales have no column constant in FieldName.
    ''' </summary>
    Public Property ClaveGroup() As String
    Public Property Iniciales() As String

    Public Class FieldName
        Public Const Id As String = "Id"
        Public Const GroupId As String = "Group_Id"
        Public Const UserId As String = "User_Id"
        Public Const Status As String = "Status"
        Public Const CreateDate As String = "Create_Date"
        Public Const CreateUser As String = "Create_User"
    End Class

    ''' <summary>
    ''' Active is 0, so a new link is Active until Status is set.
    ''' </summary>
    Public Enum eStatus
        Active
        Inactive
    End Enum

End Class
End Namespace
