''' <summary>
''' Columns of the invoice details; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class CLS_FacturasDetalleInfo
    Public Const COLUMN_SERIE_FD As String = "COLUMN_SERIE_FD"
End Class
