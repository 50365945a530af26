''' <summary>
''' Columns of the products the accounting reads; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class eProductosInfo
    Public Const CveAux As String = "CveAux"
    Public Const CveCtaIng As String = "CveCtaIng"
    Public Const DepartamentoFact As String = "DepartamentoFact"
End Class
