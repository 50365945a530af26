''' <summary>
''' Columns of the received payments' documents; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class ePayRecDocumentosInfo
    Public Const CveProducto As String = "CveProducto"
    Public Const Folio As String = "Folio"
    Public Const SerieDocumento As String = "SerieDocumento"
    Public Const Total As String = "Total"
End Class
