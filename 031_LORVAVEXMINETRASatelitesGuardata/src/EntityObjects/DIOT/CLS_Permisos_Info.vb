Namespace EntityObjects.DIOT
''' <summary>
''' A permit of a declaration line. The SAT data file's record is kept by the key fields that every
''' record of a declaration carries.
''' </summary>
Public Class CLS_Permisos_Info

    Public Property Id As Integer
    Public Property Clave As String
    Public Property Patente As String
    Public Property Pedimento As String
    Public Property SeccionAduanera As String

End Class
End Namespace
