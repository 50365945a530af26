''' <summary>
''' Kinds of imported documents; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class TcFacturas
    Public Const ImportarFactura As String = "ImportarFactura"
    Public Const ImportarFacturaCFD As String = "ImportarFacturaCFD"
    Public Const ImportarNota As String = "ImportarNota"
    Public Const ImportarNotaCFD As String = "ImportarNotaCFD"
    Public Const ImportarPago As String = "ImportarPago"
End Class
