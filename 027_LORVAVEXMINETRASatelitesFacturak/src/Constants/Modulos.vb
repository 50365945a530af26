''' <summary>
''' Names of the modules; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class Modulos
    Public Const Facturas As String = "Facturas"
End Class
