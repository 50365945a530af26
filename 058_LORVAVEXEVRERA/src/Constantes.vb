''' <summary>Values the satellites share: the version their book templates carry.</summary>
Public NotInheritable Class Constantes
    Public Const VERSION_TABLES As String = "1.0.0.0"
End Class
