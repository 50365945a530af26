''' <summary>
''' Columns of the received receipts' table; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class CLS_ComprobanteFields
    Public Const _ComprobanteFecha As String = "ComprobanteFecha"
    Public Const _ComprobanteFolioFiscal As String = "ComprobanteFolioFiscal"
    Public Const _ComprobanteFolioNwId As String = "ComprobanteFolioNwId"
    Public Const _ComprobanteSerie As String = "ComprobanteSerie"
    Public Const _ReceptorNombre As String = "ReceptorNombre"
    Public Const _ReceptorRfc As String = "ReceptorRfc"
End Class
