Namespace EntityObjects.DIOT
''' <summary>
''' A guide (guía) of the transport of a declaration. The SAT data file's record is kept by the key fields that every
''' record of a declaration carries.
''' </summary>
Public Class CLS_Guias_Info

    Public Property Id As Integer
    Public Property Clave As String
    Public Property Patente As String
    Public Property Pedimento As String
    Public Property SeccionAduanera As String

End Class
End Namespace
