Namespace BusinessLayer
    Partial Public Class CLS_Config99
        ' Nodes of the purchases book tree (its "Nodo" value) and the purchases book, as the xBook
        ' handlers compare them. Their values are not in the repository: each one is the name the
        ' constant gives.
        Public Const const_Node_Abono_Clientes As String = "Abono_Clientes"
        Public Const const_Node_Pagos_Realizados As String = "Pagos_Realizados"
        Public Const const_Node_othProveedorPagoRealizado As String = "othProveedorPagoRealizado"
        Public Const const_Node_Gastos_efectuados As String = "Gastos_efectuados"
        Public Const const_Node_PlaneacionFinanciera As String = "PlaneacionFinanciera"
        Public Const const_idLibroCompras As String = "Compras"
    End Class
End Namespace
