''' <summary>
''' Names of the eBook movement kinds; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class CLS_ConstantesEbook
    Public Const strAbono As String = "strAbono"
    Public Const strCargo As String = "strCargo"
End Class
