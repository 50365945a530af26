''' <summary>
''' Catalogue tables and columns of the receipts; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class TablasComprobantes
    Public Const _Codigo As String = "Codigo"
    Public Const _Descripcion As String = "Descripcion"
    Public Const _FormasDePago As String = "FormasDePago"
    Public Const _MetodosDePago As String = "MetodosDePago"
    Public Const _RegimenesFiscales As String = "RegimenesFiscales"
    Public Const _TipoDeComprobante As String = "TipoDeComprobante"
    Public Const _TiposDeComprobantes As String = "TiposDeComprobantes"
End Class
