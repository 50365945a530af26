''' <summary>
''' Names of the CFDI books; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class CLS_CatalogoCFDI
    Public Const BOOK_FACTURA As String = "BOOK_FACTURA"
End Class
