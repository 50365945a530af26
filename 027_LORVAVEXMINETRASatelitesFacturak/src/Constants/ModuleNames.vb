''' <summary>
''' Names of the modules; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class ModuleNames
    Public Const CFD As String = "CFD"
    Public Const FACTURAS As String = "FACTURAS"
End Class
