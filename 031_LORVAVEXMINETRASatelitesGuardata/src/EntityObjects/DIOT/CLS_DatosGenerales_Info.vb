Namespace EntityObjects.DIOT
''' <summary>
''' General data of a customs declaration (pedimento) read from the SAT data files.
''' </summary>
Public Class CLS_DatosGenerales_Info

    Public Property Id As Integer
    Public Property Clave As String
    Public Property PatenteAduanal As String
    Public Property NumeroPedimento As String
    Public Property SeccionAduanera As String
    Public Property ClaveTipoOperacion As Double
    Public Property ClaveDocumento As String
    Public Property SecciónAduaneraEntrada As Double
    Public Property CURPContribuyente As String
    Public Property RFC As String
    Public Property CURPAgenteAduanal As String
    Public Property TipoCambio As Double
    Public Property TotalFletes As Double
    Public Property TotalSeguros As Double
    Public Property TotalEmbalajes As Double
    Public Property TotalOtrosIncrementales As Double
    Public Property TotalOtrosDeducibles As Double
    Public Property PesoBrutoMercancia As Double
    Public Property ClaveMedioTransporteSalida As Double
    Public Property ClaveMedioTransporteArribo As Double
    Public Property ClaveMedioTransporteEntradaSalidaPaís As Double
    Public Property ClaveDestinoMercancía As Double
    Public Property NombreContribuyente As String
    Public Property CalleDomicilioContribuyente As String
    Public Property NoInteriorDomicilioContribuyente As String
    Public Property NoExteriorDomicilioContribuyente As String
    Public Property CódigoPostalContribuyente As String
    Public Property MunicipioCiudadContribuyente As String
    Public Property ClaveEntidadFederativaContribuyente As String
    Public Property ClavePaísContribuyente As String
    Public Property ClaveTipoPedimento As String
    Public Property FechaRecepcionPedimento As Date
    Public Property FechaPagoReal As Date

End Class
End Namespace
