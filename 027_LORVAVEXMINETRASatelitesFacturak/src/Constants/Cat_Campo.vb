''' <summary>
''' Columns of the catalogue fields; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class Cat_Campo
    Public Const Id As String = "Id"
End Class
