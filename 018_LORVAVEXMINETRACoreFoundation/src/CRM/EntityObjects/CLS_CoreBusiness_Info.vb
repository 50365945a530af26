' Plain data record with Id and CoreBusiness, which keeps its stored field names as Field_
' constants on the class itself.
Namespace CRM.EntityObjects

Public Class CLS_CoreBusiness_Info
    Public Const Field_Id As String = "num_doc"
    Public Const Field_CoreBusiness As String = "CoreBusiness"
    Public Property Id As Integer
    Public Property CoreBusiness As String = String.Empty
End Class
End Namespace
