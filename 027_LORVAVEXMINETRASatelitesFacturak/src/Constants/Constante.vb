''' <summary>
''' Names of the signatures' catalogue fields; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class Constante
    Public Const AREA As String = "AREA"
    Public Const DEPARTAMENTO As String = "DEPARTAMENTO"
    Public Const USUARIO As String = "USUARIO"
End Class
