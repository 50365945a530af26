''' <summary>
''' Names of the module; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class CLS_Consts
    Public Const ModuleName As String = "ModuleName"
End Class
