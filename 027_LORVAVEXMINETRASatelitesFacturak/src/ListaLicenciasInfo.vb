''' <summary>
''' Holds one license key string constant inside a nested Licencias class.
''' </summary>
Public Class ListaLicenciasInfo
    Public Class Licencias
        Public Const LOasis As String = "XXXX-XXXX-XXXX-XXXX"
    End Class
End Class
