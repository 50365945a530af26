Namespace EntityObjects
''' <summary>
''' Settings of the document digitizer.
''' </summary>
Public Class CLS_DigitalConfigInfo
End Class
End Namespace
