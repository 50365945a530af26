''' <summary>
''' Names of the configuration book; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class Libro
    Public NotInheritable Class CLS_CONFIG
        Public Const m_BookName As String = "m_BookName"
    End Class
End Class
