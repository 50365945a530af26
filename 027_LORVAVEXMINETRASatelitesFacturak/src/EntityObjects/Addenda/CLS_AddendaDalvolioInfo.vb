' Gathers, for one addenda, two fixed party identifiers and the field-name strings of its header
' and detail sections. The nested FieldName class splits the names into Header and Detail classes,
' so callers pick a column as FieldName.Header.Total or FieldName.Detail.Importe. Every member is
' a constant, so the class holds no state and needs no instance.
Namespace EntityObjects.Addenda
    Public Class CLS_AddendaDalvolioInfo

        ''' <summary>
        ''' This is the fixed RFC string for this addenda's party. As a Const its value is compiled
        ''' into each calling assembly, so changing it means rebuilding those callers.
        ''' </summary>
        Public Const DalvolioRFC As String = "TSO991022PB6"
        ''' <summary>
        ''' This is the fixed razon social text that goes with the RFC above. It is also a Const, so
        ''' callers must be rebuilt after a change.
        ''' </summary>
        Public Const DalvolioRazonSocial As String = "TIENDAS DALVOLIO, S.A. DE C.V."

#Region "Mapeo de los campos"
        Public Class FieldName

            Public Class Header
                ''' <summary>
                ''' Unlike every other member here, Id does not equal its name: it maps to
                ''' "num_doc". Code that looks the column up by the text "Id" will not find it.
                ''' </summary>
                Public Const Id As String = "num_doc"
                Public Const OperacionId As String = "OperacionId"
                Public Const OperacionBookId As String = "OperacionBookId"
                Public Const ComprobanteId As String = "ComprobanteId"
                Public Const RFC As String = "RFC"
                Public Const RazonSocial As String = "RazonSocial"
                Public Const Proveedor As String = "Proveedor"
                Public Const FechaFactura As String = "FechaFactura"
                Public Const Tienda As String = "Tienda"
                Public Const TipoMoneda As String = "TipoMoneda"
                Public Const TipoBulto As String = "TipoBulto"
                Public Const EntregaMercancia As String = "EntregaMercancia"
                ''' <summary>
                ''' The header amounts follow in a fixed order: Subtotal, Descuentos, IEPS, IVA,
                ''' OtrosImpuestos and Total, each value equal to its name.
                ''' </summary>
                Public Const Subtotal As String = "Subtotal"
                Public Const Descuentos As String = "Descuentos"
                Public Const IEPS As String = "IEPS"
                Public Const IVA As String = "IVA"
                Public Const OtrosImpuestos As String = "OtrosImpuestos"
                Public Const Total As String = "Total"
                Public Const CantidadBultos As String = "CantidadBultos"
                Public Const CantidadPedidos As String = "CantidadPedidos"
                Public Const FechaEntregaMercancia As String = "FechaEntregaMercancia"
                Public Const Cita As String = "Cita"
                Public Const EmpaqueEnCajas As String = "EmpaqueEnCajas"
                Public Const EmpaqueEnTarimas As String = "EmpaqueEnTarimas"
                Public Const CantidadCajasTarimas As String = "CantidadCajasTarimas"
                Public Const FolioNotaEntrada As String = "FolioNotaEntrada"
                Public Const PedidoEmitidoProveedor As String = "PedidoEmitidoProveedor"
            End Class

            ''' <summary>
            ''' None of the Detail names repeats a header key such as Id or OperacionId, so these
            ''' constants alone do not link a line to its header.
            ''' </summary>
            Public Class Detail
                Public Const NumeroCajaTarima As String = "NumeroCajaTarima"
                Public Const FolioPedido As String = "FolioPedido"
                Public Const SucursalDistribuir As String = "SucursalDistribuir"
                Public Const CodigoBarraCajaTarima As String = "CodigoBarraCajaTarima"
                Public Const Codigo As String = "Codigo"
                Public Const CantidadUnidadCompra As String = "CantidadUnidadCompra"
                Public Const CostoNetoUnidadCompra As String = "CostoNetoUnidadCompra"
                Public Const PorcentajeIEPS As String = "PorcentajeIEPS"
                Public Const PorcentajeIVA As String = "PorcentajeIVA"
                Public Const Importe As String = "Importe"
            End Class

        End Class
#End Region
    End Class

End Namespace
