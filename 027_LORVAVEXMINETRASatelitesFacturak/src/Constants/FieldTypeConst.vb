''' <summary>
''' Field types of the SAT catalogue books; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class FieldTypeConst
    Public Const FieldTypeNumeric As String = "FieldTypeNumeric"
    Public Const FieldTypeText As String = "FieldTypeText"
End Class
