Namespace DataLayer.Interfaces
    ''' <summary>
    ''' Titles and messages of the folio series checks of the interfaces. The first commit lacks their declarations; each holds its own name.
    ''' </summary>
    Public NotInheritable Class CLS_FoliosSeriesDAO
        Public Const strFactura As String = "strFactura"
        Public Const strFacturaTraslado As String = "strFacturaTraslado"
        Public Const strIdDoctoRelacionado As String = "strIdDoctoRelacionado"
        Public Const strLoadSerie As String = "strLoadSerie"
        Public Const strNotaCargo As String = "strNotaCargo"
        Public Const strNotaCredito As String = "strNotaCredito"
        Public Const strSaldoInstolu As String = "strSaldoInstolu"
        Public Const strlosdatosInter As String = "strlosdatosInter"
    End Class
End Namespace
