' Three plain auto-properties with no logic; unset, they read 0, Nothing and False.
Namespace eBOOK.EntityObjects.InternalBooks
Public Class CLS_StartProcess_Info
#Region "Variables locales"
    Public Property Id As Integer
    Public Property ExecutionKey As String
    Public Property IsNew As Boolean
#End Region

End Class
End Namespace
