Namespace EntityObjects
''' <summary>
''' The QR code printed on a receipt: its image (PNG) and the receipt it belongs to.
''' </summary>
Public Class CLS_QRCodeInfo
    Public Property ComprobanteBookId As Integer
    Public Property ComprobanteId As Integer
    Public Property Direction As Integer
    Public Property Id As Integer
    Public Property QRCode As Byte()
End Class
End Namespace
