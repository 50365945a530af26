''' <summary>
''' Columns of the version details; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class CLS_VersionDetalleInfo
    Public NotInheritable Class DB_Columns
        Public Const FieldName As String = "FieldName"
    End Class
End Class
