''' <summary>
''' SAT payment methods; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class CMetodoPago
    Public Const PPD As String = "PPD"
End Class
