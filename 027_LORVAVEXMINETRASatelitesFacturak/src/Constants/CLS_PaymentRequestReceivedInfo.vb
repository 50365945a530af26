''' <summary>
''' Statuses of the received payment requests; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class CLS_PaymentRequestReceivedInfo
    Public Const GetConst_CERRADO As String = "GetConst_CERRADO"
    Public Const GetConst_NONE As String = "GetConst_NONE"
End Class
