''' <summary>
''' SAT receipt kinds; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class c_TipoDeComprobante
    Public Const E As String = "E"
    Public Const I As String = "I"
    Public Const P As String = "P"
    Public Const T As String = "T"
    Public Const pago As String = P
End Class
