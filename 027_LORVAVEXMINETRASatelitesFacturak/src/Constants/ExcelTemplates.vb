''' <summary>
''' Names of the SAT catalogue workbooks; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class ExcelTemplates
    Public Const SATRegimenFiscal As String = "SATRegimenFiscal"
    Public Const SATRiesgoPuesto As String = "SATRiesgoPuesto"
    Public Const SATTipoContrato As String = "SATTipoContrato"
    Public Const SATTipoDeduccion As String = "SATTipoDeduccion"
End Class
