''' <summary>
''' Names of the product; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class CLS_Const
    Public Const Lorvavex As String = "Lorvavex"
End Class
