''' <summary>
''' Columns of the operation types' book; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class SchemaFieldName
    Public Const Identificador As String = "Identificador"
End Class
