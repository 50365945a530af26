Namespace EntityObjects
''' <summary>
''' A kind of digitized document.
''' </summary>
Public Class CLS_DigitalDoctosTiposInfo
End Class
End Namespace
