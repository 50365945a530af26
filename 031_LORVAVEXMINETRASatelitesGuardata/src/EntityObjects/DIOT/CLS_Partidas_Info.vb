Namespace EntityObjects.DIOT
''' <summary>
''' A line (partida) of a customs declaration: tariff fraction, goods, values and quantities.
''' </summary>
Public Class CLS_Partidas_Info

    Public Property Id As Integer
    Public Property Clave As String
    Public Property Patente As String
    Public Property Pedimento As String
    Public Property SeccionAduanera As String
    Public Property Fraccion As String
    Public Property SecuenciaFraccion As Double
    Public Property SubdivisionFraccion As String
    Public Property DescripcionMercancia As String
    Public Property PrecioUnitario As Double
    Public Property ValorAduana As Double
    Public Property ValorComercial As Double
    Public Property ValorDolares As Double
    Public Property CantidadUMComercial As Double
    Public Property UnidadMedidaComercial As String
    Public Property CantidadUMTarifa As Double
    Public Property UnidadMedidaTarifa As String
    Public Property ValorAgregado As Double
    Public Property ClaveVinculacion As String
    Public Property MetodoValorizacion As Double
    Public Property CodigoMercanciaProducto As Double
    Public Property MarcaMercanciaProducto As String
    Public Property ModeloMercanciaProducto As String
    Public Property PaisOrigenDestino As String
    Public Property PaisCompradorVendedor As String
    Public Property EntidadFedOrigen As String
    Public Property EntidadFedDestino As String
    Public Property EntidadFedComprador As String
    Public Property EntidadFedVendedor As String
    Public Property TipoOperacion As Double
    Public Property ClaveDocumento As Double
    Public Property FechaPagoReal As Date

End Class
End Namespace
