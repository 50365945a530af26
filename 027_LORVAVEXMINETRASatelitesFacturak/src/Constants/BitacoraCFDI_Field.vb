''' <summary>
''' Columns of the CFDI mailing log; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class BitacoraCFDI_Field
    Public Const Archivos As String = "Archivos"
    Public Const Comentario As String = "Comentario"
    Public Const Emisor As String = "Emisor"
    Public Const Enviado As String = "Enviado"
    Public Const FechaEnvio As String = "FechaEnvio"
    Public Const Folio As String = "Folio"
    Public Const Receptor As String = "Receptor"
    Public Const Recibido As String = "Recibido"
    Public Const RutaDestino As String = "RutaDestino"
    Public Const RutaOrigen As String = "RutaOrigen"
    Public Const Serie As String = "Serie"
    Public Const UUID As String = "UUID"
    Public Const Validado As String = "Validado"
End Class
