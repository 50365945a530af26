''' <summary>
''' Field types of the foreign-trade catalogue books; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class eFIELD_TYPE
    Public Const Catalogo As String = "Catalogo"
    Public Const LargeText2 As String = "LargeText2"
End Class
