''' <summary>
''' Currency codes.
''' </summary>
Public NotInheritable Class Monedas
    Public Const MXN As String = "MXN"
    Public Const MXP As String = "MXP"
End Class
