''' <summary>
''' Names of the constant fields; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class ConstantFields
    Public Const Folio_Fiscal As String = "Folio_Fiscal"
End Class
