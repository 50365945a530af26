''' <summary>
''' Columns of the operation types' book; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class EFACT_TIPO_OPERACION_SchemaFieldName
    Public Const Descripcion As String = "Descripcion"
    Public Const Tipo_CFD As String = "Tipo_CFD"
End Class
