''' <summary>
''' Names of the invoice type fields; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class Factur_FACTTYPE
    Public Const CFDTYPE As String = "CFDTYPE"
    Public Const HEADER As String = "HEADER"
End Class
