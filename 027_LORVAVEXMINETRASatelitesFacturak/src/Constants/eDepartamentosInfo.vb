''' <summary>
''' Columns of the departments; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class eDepartamentosInfo
    Public Const CveDeptoContable As String = "CveDeptoContable"
End Class
