''' <summary>
''' Kinds of receivable and payable documents; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class TablasPorCobrarPagar
    Public Const _CFD As String = "CFD"
    Public Const _Servicio As String = "Servicio"
End Class
