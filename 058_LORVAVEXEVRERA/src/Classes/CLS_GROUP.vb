' Declares the group's identity and text fields shared by its data-access methods.
Namespace Classes
Partial Public Class CLS_GROUP
    Inherits CLS_ELEMENTO

    Public Property ID As Integer
    Public Property Clave As String
    Public Property Descripcion As String
End Class
End Namespace
