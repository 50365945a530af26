''' <summary>
''' SQL fragments of the SAT catalogue tables; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class ConstantesSql
    Public Const ESTADO_ACTIVO As String = "ESTADO_ACTIVO"
    Public Const WHERE As String = "WHERE"
End Class
