''' <summary>
''' Names of the modules; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class ModuleInformation
    Public Const Facturak As String = "Facturak"
End Class
