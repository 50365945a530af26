''' <summary>
''' Names of the catalogue tables; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class eTables
    Public Const CATE As String = "CATE"
    Public Const TICO As String = "TICO"
End Class
