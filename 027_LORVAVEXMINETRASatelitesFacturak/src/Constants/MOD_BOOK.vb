''' <summary>
''' Names of the default books; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class MOD_BOOK
    Public Const CLIENTS As String = "CLIENTS"
End Class
