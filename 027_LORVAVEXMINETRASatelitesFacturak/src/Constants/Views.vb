''' <summary>
''' Names of the receipts' views; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class Views
    Public Const Complemento_Pago_Cabecera As String = "Complemento_Pago_Cabecera"
    Public Const Complemento_Pago_DetalleRelacionado As String = "Complemento_Pago_DetalleRelacionado"
    Public Const Detail_Comprobantes As String = "Detail_Comprobantes"
    Public Const Header_Comprobantes As String = "Header_Comprobantes"
End Class
