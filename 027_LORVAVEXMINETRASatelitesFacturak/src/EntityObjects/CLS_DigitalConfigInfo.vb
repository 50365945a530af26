Namespace EntityObjects
''' <summary>
''' Settings of the document digitizer.
''' </summary>
Public Class CLS_DigitalConfigInfo
    Public Property DirectorioEntrada As String = String.Empty
    Public Property FileExtension As String = String.Empty
    Public Property Id As Integer
End Class
End Namespace
