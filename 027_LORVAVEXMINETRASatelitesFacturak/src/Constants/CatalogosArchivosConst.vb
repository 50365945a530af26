''' <summary>
''' Names of the SAT catalogue files; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class CatalogosArchivosConst
    Public Const ContratoNomina As String = "ContratoNomina"
    Public Const RegimenFiscal As String = "RegimenFiscal"
    Public Const RiesgoPuesto As String = "RiesgoPuesto"
    Public Const TipoDeduccion As String = "TipoDeduccion"
End Class
