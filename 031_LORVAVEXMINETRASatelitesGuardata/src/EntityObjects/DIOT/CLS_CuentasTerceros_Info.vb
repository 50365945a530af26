Namespace EntityObjects.DIOT
''' <summary>
''' An account of third parties used in the DIOT (its number, description and origin).
''' </summary>
Public Class CLS_CuentasTerceros_Info

    Public Property Id As Integer
    Public Property NumeroCuenta As String
    Public Property Descripcion As String
    Public Property Origen As String

End Class
End Namespace
