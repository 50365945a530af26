' Defines the column names for the generic import format as two nested classes of string
' constants: Header for document-level fields and Detail for line fields. Each value equals its
' member name, so a constant reads the same as the column text it selects. Header ends with a
' group of Facturak-prefixed output columns, and Detail carries per-line quantities, prices, taxes
' and customs data. Both classes define ID and several tax names with identical text, so only the
' class qualifier, as in Header.ID or Detail.ID, tells the section.
Namespace EntityObjects.Interfaces
    Public Class CLS_FilesGenericInfo

#Region "Mapeo de los campos"

        ' estos son los campos para el encabezado del facturak erp
        ''' <summary>
        ''' Campos de la seccion del Encabezado del documento
        ''' </summary>
        ''' <remarks></remarks>
        Public Class Header
            Public Const ID As String = "ID"
            Public Const TipoDocumento As String = "TipoDocumento"
            Public Const NoFacturaFolio As String = "NoFacturaFolio"
            Public Const Serie As String = "Serie"
            Public Const ClaveSucursal As String = "ClaveSucursal"
            Public Const Fecha As String = "Fecha"
            Public Const FormaDePago As String = "FormaDePago"
            Public Const CondicionesDePago As String = "CondicionesDePago"
            Public Const MetodoDePago As String = "MetodoDePago"
            Public Const MotivoDeDescuento As String = "MotivoDeDescuento"
            Public Const Moneda As String = "Moneda"
            Public Const TipoDeCambio As String = "TipoDeCambio"
            Public Const NoDeControl As String = "NoDeControl"
            Public Const NoDeOrden As String = "NoDeOrden"
            Public Const NoDeRemision As String = "NoDeRemision"
            ''' <summary>
            ''' The recipient data is split into separate columns, from ReceptorClave through
            ''' ReceptorEmail, so each address part is read on its own.
            ''' </summary>
            Public Const ReceptorClave As String = "ReceptorClave"
            Public Const ReceptorRFC As String = "ReceptorRFC"
            Public Const ReceptorNombreComercial As String = "ReceptorNombreComercial"
            Public Const ReceptorRazonSocial As String = "ReceptorRazonSocial"
            Public Const ReceptorCalle As String = "ReceptorCalle"
            Public Const ReceptorNoExterior As String = "ReceptorNoExterior"
            Public Const ReceptorNoInterior As String = "ReceptorNoInterior"
            Public Const ReceptorReferencia As String = "ReceptorReferencia"
            Public Const ReceptorColonia As String = "ReceptorColonia"
            Public Const ReceptorLocalidad As String = "ReceptorLocalidad"
            Public Const ReceptorMunicipio As String = "ReceptorMunicipio"
            Public Const ReceptorEstado As String = "ReceptorEstado"
            Public Const ReceptorPais As String = "ReceptorPais"
            Public Const ReceptorCodigoPostal As String = "ReceptorCodigoPostal"
            Public Const ReceptorEmail As String = "ReceptorEmail"
            ''' <summary>
            ''' The four ReceptorEntregarA names form a second recipient block. Unlike the main
            ''' address, it has a single Direccion column instead of street, number and colonia
            ''' parts.
            ''' </summary>
            Public Const ReceptorEntregarANombre As String = "ReceptorEntregarANombre"
            Public Const ReceptorEntregarARazonSocial As String = "ReceptorEntregarARazonSocial"
            Public Const ReceptorEntregarADireccion As String = "ReceptorEntregarADireccion"
            Public Const ReceptorEntregarAEstado As String = "ReceptorEntregarAEstado"
            ''' <summary>
            ''' Header taxes come as percentage and importe pairs for discount, IVA and ISH.
            ''' IvaRetenido and IsrRetenido are single columns with no percentage.
            ''' </summary>
            Public Const Subtotal As String = "Subtotal"
            Public Const DescuentoPorcentaje As String = "DescuentoPorcentaje"
            Public Const DescuentoImporte As String = "DescuentoImporte"
            Public Const IvaRetenido As String = "IvaRetenido"
            Public Const IsrRetenido As String = "IsrRetenido"
            Public Const IvaPorcentaje As String = "IvaPorcentaje"
            Public Const IvaImporte As String = "IvaImporte"
            Public Const IshPorcentaje As String = "IshPorcentaje"
            Public Const IshImporte As String = "IshImporte"
            Public Const TotalFactura As String = "TotalFactura"
            Public Const Estatus As String = "Estatus"
            ''' <summary>
            ''' Observaciones1 to 5 and ExtraNumerico1 to 5 give five free slots each, and a sixth
            ''' slot would need new constants.
            ''' </summary>
            Public Const Observaciones1 As String = "Observaciones1"
            Public Const Observaciones2 As String = "Observaciones2"
            Public Const Observaciones3 As String = "Observaciones3"
            Public Const Observaciones4 As String = "Observaciones4"
            Public Const Observaciones5 As String = "Observaciones5"
            Public Const ExtraNumerico1 As String = "ExtraNumerico1"
            Public Const ExtraNumerico2 As String = "ExtraNumerico2"
            Public Const ExtraNumerico3 As String = "ExtraNumerico3"
            Public Const ExtraNumerico4 As String = "ExtraNumerico4"
            Public Const ExtraNumerico5 As String = "ExtraNumerico5"
            ''' <summary>
            ''' EsEditable is the last source column before the Facturak-prefixed output group that
            ''' follows.
            ''' </summary>
            Public Const EsEditable As String = "EsEditable"

            'Facturak
            Public Const FacturakProcesado As String = "FacturakProcesado"
            ''' <summary>
            ''' FacturakFolio and FacturakSerie sit beside FacturakSerieFolio, so the separate and
            ''' combined forms of the folio each have their own column.
            ''' </summary>
            Public Const FacturakFolio As String = "FacturakFolio"
            Public Const FacturakSerie As String = "FacturakSerie"
            Public Const FacturakSerieFolio As String = "FacturakSerieFolio"
            Public Const FacturakXml As String = "FacturakXml"
            ''' <summary>
            ''' ERPProcesado is kept apart from FacturakProcesado, which gives each header two
            ''' separate processed columns.
            ''' </summary>
            Public Const ERPProcesado As String = "ERPProcesado"
            Public Const FacturakFhaHoraCFD As String = "FacturakFhaHoraCFD"

            Public Const FacturakFileNameTXT As String = "FacturakFileNameTXT"


        End Class

        ' estos son los valores de la partida del facturak
        ''' <summary>
        ''' Detalle del CFD que contiene cantidades, unidades, No de identificación, descripción, unitario e importe
        ''' </summary>
        ''' <remarks></remarks>
        Public Class Detail
            Public Const ID As String = "ID"
            ''' <summary>
            ''' IDEncabezado is the only Detail name with no Header counterpart, since Detail.ID has
            ''' the same text as Header.ID.
            ''' </summary>
            Public Const IDEncabezado As String = "IDEncabezado"
            Public Const NoPartida As String = "NoPartida"
            Public Const Cantidad As String = "Cantidad"
            Public Const Unidad As String = "Unidad"
            Public Const NoIdentificacion As String = "NoIdentificacion"
            Public Const Codigo As String = "Codigo"
            Public Const Descripcion As String = "Descripcion"
            Public Const ValorUnitario As String = "ValorUnitario"
            ''' <summary>
            ''' Detail repeats DescuentoPorcentaje, DescuentoImporte, IvaPorcentaje and IvaImporte
            ''' with the same text as Header, so a value keyed by these strings alone does not show
            ''' its section.
            ''' </summary>
            Public Const DescuentoPorcentaje As String = "DescuentoPorcentaje"
            Public Const DescuentoImporte As String = "DescuentoImporte"
            Public Const IvaPorcentaje As String = "IvaPorcentaje"
            Public Const IvaImporte As String = "IvaImporte"
            Public Const Importe As String = "Importe"
            Public Const Observacion As String = "Observacion"
            ''' <summary>
            ''' Pedimento, FhaPedimento and Aduana live on Detail, so each line can carry its own
            ''' customs values instead of one set per document.
            ''' </summary>
            Public Const Pedimento As String = "Pedimento"
            Public Const FhaPedimento As String = "FhaPedimento"
            Public Const Aduana As String = "Aduana"
        End Class

#End Region

    End Class
End Namespace
