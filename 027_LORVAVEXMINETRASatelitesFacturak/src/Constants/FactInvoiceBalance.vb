''' <summary>
''' Names of the invoice balance queries; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class FactInvoiceBalance
    Public Const GET_COMPROBANTES_EMITIDOS As String = "GET_COMPROBANTES_EMITIDOS"
    Public Const GET_COMPROBANTES_EMITIDOS_QUERY_ANY_BY_FOLIO As String = "GET_COMPROBANTES_EMITIDOS_QUERY_ANY_BY_FOLIO"
End Class
