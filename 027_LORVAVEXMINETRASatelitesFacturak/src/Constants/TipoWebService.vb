''' <summary>
''' Kinds of web-service documents; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class TipoWebService
    Public Const PAGO As String = "PAGO"
End Class
