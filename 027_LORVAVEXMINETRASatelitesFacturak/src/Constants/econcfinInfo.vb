''' <summary>
''' Columns of the financial concepts; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class econcfinInfo
    Public Const CveCtaXCobFacturki As String = "CveCtaXCobFacturki"
End Class
