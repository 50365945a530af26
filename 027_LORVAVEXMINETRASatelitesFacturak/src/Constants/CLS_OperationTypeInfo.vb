''' <summary>
''' Names of the operation types; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class CLS_OperationTypeInfo
    Public Const GetConst_OPERATIONTYPE_VENTA As String = "GetConst_OPERATIONTYPE_VENTA"
End Class
