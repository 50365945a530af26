''' <summary>
''' Columns of the orders; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class CLS_PedidosInfo
    Public Const COLUMN_NO_CONTROL_PEDIDO As String = "COLUMN_NO_CONTROL_PEDIDO"
End Class
