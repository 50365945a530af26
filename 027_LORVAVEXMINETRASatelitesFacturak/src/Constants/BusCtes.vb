''' <summary>
''' Columns of the accounts the accounting looks up; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class BusCtes
    Public Const CveCtaContable As String = "CveCtaContable"
    Public Const CveCtaNumber As String = "CveCtaNumber"
    Public Const CveDepartamento As String = "CveDepartamento"
End Class
