''' <summary>
''' Prompts of the Guardata report filters; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class FilterPrompts
    Public Const Año As String = "Año"
    Public Const Mes As String = "Mes"
End Class
