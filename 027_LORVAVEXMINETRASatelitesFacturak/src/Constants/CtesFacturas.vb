''' <summary>
''' Columns of the invoices the accounting reads; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class CtesFacturas
    Public Const CtaContableFacturIva As String = "CtaContableFacturIva"
    Public Const CtaContableFacturList As String = "CtaContableFacturList"
    Public Const FacturaCta As String = "FacturaCta"
    Public Const FacturaCtaProv As String = "FacturaCtaProv"
    Public Const FechaCaptura As String = "FechaCaptura"
    Public Const FechaFactura As String = "FechaFactura"
    Public Const Folio As String = "Folio"
    Public Const Importe As String = "Importe"
    Public Const IvaTrasladadoFacturList As String = "IvaTrasladadoFacturList"
    Public Const NoIdentificacion As String = "NoIdentificacion"
    Public Const NumFactura As String = "NumFactura"
    Public Const ProdServNoDisponible As String = "ProdServNoDisponible"
    Public Const Serie As String = "Serie"
    Public Const Total As String = "Total"
End Class
