Namespace EntityObjects.Complementos
''' <summary>
''' A bank account that payments (payment complement) are paid into or from.
''' </summary>
Public Class CLS_CuentaPagoInfo
End Class
End Namespace
