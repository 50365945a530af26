''' <summary>
''' Paths of the program files; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class CLS_Files
    Public Const cEstuderPath As String = "cEstuderPath"
End Class
