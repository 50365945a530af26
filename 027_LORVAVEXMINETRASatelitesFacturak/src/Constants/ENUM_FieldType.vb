''' <summary>
''' Field types of the retention books; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class ENUM_FieldType
    Public Const Alphanumeric As String = "Alphanumeric"
    Public Const Logic As String = "Logic"
End Class
