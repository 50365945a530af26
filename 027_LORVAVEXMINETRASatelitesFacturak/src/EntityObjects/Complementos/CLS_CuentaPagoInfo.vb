Namespace EntityObjects.Complementos
''' <summary>
''' A bank account that payments (payment complement) are paid into or from.
''' </summary>
Public Class CLS_CuentaPagoInfo
    Public Property Clave As String = String.Empty
    Public Property CuentaContable As String = String.Empty
    Public Property Descripcion As String = String.Empty
    Public Property Id As Integer
End Class
End Namespace
