''' <summary>
''' Row counts of the templates; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class NumFilas
    Public Const Encabezados As String = "Encabezados"
End Class
