Namespace EntityObjects
''' <summary>
''' The QR code printed on a receipt: the text it encodes and the image.
''' </summary>
Public Class CLS_QRCodeInfo
    Public Property ComprobanteBookId As Integer
    Public Property ComprobanteId As Integer
    Public Property Direction As String = String.Empty
    Public Property Id As Integer
    Public Property QRCode As String = String.Empty
End Class
End Namespace
