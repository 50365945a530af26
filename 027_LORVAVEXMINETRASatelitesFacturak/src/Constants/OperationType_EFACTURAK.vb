''' <summary>
''' Names of the operation types; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class OperationType_EFACTURAK
    Public Const FACTURA As String = "FACTURA"
End Class
