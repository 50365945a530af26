''' <summary>
''' Names of the signatures' reports; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class Reporte
    Public Const ReporteBaseFirmasDeFacturasRecibidasAnuales As String = "ReporteBaseFirmasDeFacturasRecibidasAnuales"
    Public Const ReporteBaseFirmasDeFacturasRecibidasFirmadas As String = "ReporteBaseFirmasDeFacturasRecibidasFirmadas"
    Public Const ReporteBaseFirmasDeFacturasRecibidasPorRealizar As String = "ReporteBaseFirmasDeFacturasRecibidasPorRealizar"
    Public Const ReporteBaseFirmasDeFacturasRecibidasTotales As String = "ReporteBaseFirmasDeFacturasRecibidasTotales"
End Class
