' Plain data record that pairs a project code and a group code with a permit flag and a license
' string. FieldName holds the stored field name for each property.
Namespace CORP.EntityObjects
Public Class CLS_ProjectGroupPermission_Info
    Public Property Id As Integer
    Public Property ProjectCode As String
    Public Property GroupCode As String
    Public Property Permit As Boolean
    Public Property License As String
    Public Class FieldName
        ''' <summary>
        ''' The stored name for Id is NUM_DOC, not a name that matches the property.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const ProjectCode As String = "PROJECT_CODE"
        Public Const GroupCode As String = "GROUP_CODE"
        Public Const Permit As String = "PERMIT"
        Public Const License As String = "LICENSE"
    End Class
End Class
End Namespace
