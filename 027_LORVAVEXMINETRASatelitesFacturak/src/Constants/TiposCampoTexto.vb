''' <summary>
''' Text field types of the SAT catalogue books; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class TiposCampoTexto
    Public Const [Char] As String = "Char"
    Public Const Text As String = "Text"
End Class
