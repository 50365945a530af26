''' <summary>
''' Sections of the retention books; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class ENUM_Section
    Public Const Empresa As String = "Empresa"
End Class
