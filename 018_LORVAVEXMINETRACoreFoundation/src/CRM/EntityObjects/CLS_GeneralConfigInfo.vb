' Plain data record with Id, ClientNextCode and AllowFrontReplication. The Field_ constants on the
' class give their stored names.
Namespace CRM.EntityObjects
Public Class CLS_GeneralConfigInfo
    Public Const Field_Id As String = "num_doc"
    ''' <summary>
    ''' AllowFrontReplication is stored as FrontReplication.
    ''' </summary>
    Public Const Field_AllowFrontReplication As String = "FrontReplication"
    Public Const Field_ClientNextCode As String = "ClientNextCode"
    Public Property Id As Integer
    Public Property ClientNextCode As String = String.Empty
    Public Property AllowFrontReplication As Boolean
End Class
End Namespace
