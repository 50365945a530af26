' Plain data record with a Long Id, a name and a description. Both strings default to empty, so
' they start non-null.
Namespace CRM.EntityObjects
Public Class CLS_CampainInfo
    Public Property Id As Long
    Public Property Name As String = String.Empty
    Public Property Description As String = String.Empty

    Public Class FieldName
        Public Const Id As String = "num_doc"
        Public Const Name As String = "Name"
        Public Const Description As String = "Description"
    End Class
End Class
End Namespace
