''' <summary>
''' Labels of the program sections; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class Etiquetas
    Public NotInheritable Class ProgramSec
        Public Const Minetra_SAL_GRP_JURIDIC As String = "Minetra_SAL_GRP_JURIDIC"
    End Class
End Class
