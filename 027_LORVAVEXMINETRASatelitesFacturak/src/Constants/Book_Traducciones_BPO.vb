''' <summary>
''' Names of the translated receipt kinds; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class Book_Traducciones_BPO
    Public Const Comprobantes__ As String = "Comprobantes__"
    Public Const Facturas_ As String = "Facturas_"
    Public Const Notas_de_Debito As String = "Notas_de_Debito"
    Public Const PDFFile As String = "PDFFile"
End Class
