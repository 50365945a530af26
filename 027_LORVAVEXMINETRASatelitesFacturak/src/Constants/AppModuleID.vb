''' <summary>
''' Identifiers of the application modules; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class AppModuleID
    Public Const id_PrintTemplate As String = "id_PrintTemplate"
End Class
