''' <summary>
''' Columns of the documents the accounting reads; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class eFac_DocumentosInfo
    Public Const FolioReferencia As String = "FolioReferencia"
    Public Const ReferenciaAA As String = "ReferenciaAA"
    Public Const SerieDocumento As String = "SerieDocumento"
    Public Const ServicioFact As String = "ServicioFact"
    Public Const Total As String = "Total"
End Class
