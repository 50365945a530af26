''' <summary>
''' Columns of the invoices' interface header; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class HDR
    Public Const FechaFactura As String = "FechaFactura"
    Public Const Id As String = "Id"
    Public Const NotaNumero As String = "NotaNumero"
    Public Const NumeroControl As String = "NumeroControl"
    Public Const OrdenNumero As String = "OrdenNumero"
    Public Const Serie As String = "Serie"
End Class
