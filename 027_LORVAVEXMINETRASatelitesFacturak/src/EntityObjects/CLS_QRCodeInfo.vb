Namespace EntityObjects
''' <summary>
''' The QR code printed on a receipt: the text it encodes and the image.
''' </summary>
Public Class CLS_QRCodeInfo
End Class
End Namespace
