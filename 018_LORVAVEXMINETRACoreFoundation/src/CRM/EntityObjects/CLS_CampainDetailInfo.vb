' Plain data record that links a Campain id to a company id, with FieldName giving their stored
' names.
Namespace CRM.EntityObjects
Public Class CLS_CampainDetailInfo
    Public Property Id As Integer
    Public Property CampainIdId As Integer
    Public Property CompanyId As Integer

    Public Class FieldName
        Public Const IdField As String = "num_doc"
        ''' <summary>
        ''' This constant is paired with the CampainIdId property.
        ''' </summary>
        Public Const Campain As String = "CampainId"
        Public Const Company As String = "CompanyId"
    End Class
End Class
End Namespace
