''' <summary>
''' Field types of the foreign-trade catalogue books; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class TemplateField_Types
    Public Const ftString As String = "ftString"
End Class
