' Writes the edited state of an existing operation back to its book storage. UpdateOperacion
' flattens the OperacionInfo header into a list of named, typed column values. It then turns each
' detail line into its own list of the same kind, keeping the order of OperacionInfo.Detalle. Both
' lists, the book id taken from SerieInfo and the operation's Id go to Functions.UpdateinBook in
' one call, and that call's result decides whether the method reports the operation Id or zero.
' Every value travels as a string tagged with a FieldType, so numbers are turned into text here
' before the data layer sees them.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Oracle.ManagedDataAccess.Client
Imports DevExpress.XtraReports.UI
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.LogicLayer.CLS_Utils
Imports CFD

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    '-----------------------------------------------------------------------------------------------
    ' Function : Update
    '-----------------------------------------------------------------------------------------------
    Public Function UpdateOperacion(SerieInfo As CLS_SerieInfo, OperacionInfo As CLS_OperacionInfo) As Integer
        ' Each header entry pairs a column name with a string value and a FieldType, and entries
        ' reach UpdateinBook in the order they are added. ExpedidoEn, Receptor,
        ' Receptor.DomicilioFical, EntregarA and EntregarA.DomicilioFical must all be set, because
        ' the With block reads their members directly. If any of them is Nothing, a
        ' NullReferenceException is raised before anything is written.
        Dim FieldValuesHeader As New List(Of CLS_FieldValues)
        With OperacionInfo
            ' The issuing-place block sends eleven TEXT columns from ExpedidoEn, one per address
            ' part, with strings passed through unchanged.
            FieldValuesHeader.Add(New CLS_FieldValues("EXPEDIDO_EN", .ExpedidoEn.Nombre, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("EXPEDIDO_CALLE", .ExpedidoEn.Calle, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("EXPEDIDO_NO_EXT", .ExpedidoEn.NoExterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("EXPEDIDO_NO_INT", .ExpedidoEn.NoInterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("EXPEDIDO_REFERENCIA", .ExpedidoEn.Referencia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("EXPEDIDO_COLONIA", .ExpedidoEn.Colonia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("EXPEDIDO_LOCALIDAD", .ExpedidoEn.Localidad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("EXPEDIDO_MUNICIPIO", .ExpedidoEn.Municipio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("EXPEDIDO_ESTADO", .ExpedidoEn.Estado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("EXPEDIDO_PAIS", .ExpedidoEn.Pais, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("EXPEDIDO_CP", .ExpedidoEn.CodigoPostal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))

            ' CLAVE_INT here and RECEPTOR_CLAVE below both take Receptor.ClaveCliente, so the same
            ' client key lands in two columns. Changing one mapping without the other would let
            ' the two columns hold different keys.
            FieldValuesHeader.Add(New CLS_FieldValues("CLAVE_INT", .Receptor.ClaveCliente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("RECEPTOR_RFC", .Receptor.Rfc, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("RECEPTOR_NOMBRE", .Receptor.NombreComercial, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("RECEPTOR_RAZON", .Receptor.RazonSocial, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            ' The receiver address is read from Receptor.DomicilioFical, and its exterior number
            ' goes to RECEPTOR_NO_ENT. The issuing block uses EXPEDIDO_NO_EXT instead, so column
            ' suffixes differ between the two address blocks and cannot be built from one pattern.
            FieldValuesHeader.Add(New CLS_FieldValues("RECEPTOR_CALLE", .Receptor.DomicilioFical.Calle, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("RECEPTOR_NO_ENT", .Receptor.DomicilioFical.noExterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("RECEPTOR_NO_INT", .Receptor.DomicilioFical.noInterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("RECEPTOR_CLAVE", .Receptor.ClaveCliente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("RECEPTOR_COLONIA", .Receptor.DomicilioFical.Colonia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("RECEPTOR_LOCALIDAD", .Receptor.DomicilioFical.Localidad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("RECEPTOR_MUNICIPIO", .Receptor.DomicilioFical.Municipio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("RECEPTOR_ESTADO", .Receptor.DomicilioFical.Estado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("RECEPTOR_PAIS", .Receptor.DomicilioFical.Pais, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("RECEPTOR_CP", .Receptor.DomicilioFical.CodigoPostal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("RECEPTOR_EMAIL", .Receptor.Email, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))

            ' Payment terms, method, account number, form and currency are strings already and go
            ' out as TEXT without conversion.
            FieldValuesHeader.Add(New CLS_FieldValues("CONDICIONES_PAGO", .CondicionesPago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("METODO_PAGO", .MetodoPago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("NUM_CTA_PAGO", .NumCtaPago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("FORMA_PAGO", .FormaPago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("MONEDA", .Moneda, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            ' CStr formats numbers under the current thread culture, so every DECIMAL value built
            ' this way carries that culture's decimal separator. For example, 16.5 becomes "16,5"
            ' under a culture that uses a comma.
            FieldValuesHeader.Add(New CLS_FieldValues("IVA_PORCIENTO", CStr(.TasaIva), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            FieldValuesHeader.Add(New CLS_FieldValues("NUM_CONTROL", .NumeroControl, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("NUM_ORDEN",
                                                      .NumeroOrden, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            ' NumeroRemision goes through CStr like the amounts, but it is tagged TEXT, so the
            ' data layer receives it as a string column rather than a DECIMAL one.
            FieldValuesHeader.Add(New CLS_FieldValues("NUM_REMISION", CStr(.NumeroRemision), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("MOTIVO_DESCUENTO", .MotivoDescuento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            ' Discounts and totals are stored exactly as they sit in OperacionInfo. Nothing here
            ' recomputes SUBTOTAL, TOTAL_IMPORTE or TOTAL_IVA from the detail lines or checks them
            ' against those lines, so callers must make them consistent before calling.
            FieldValuesHeader.Add(New CLS_FieldValues("DESCUENTO_PORCIENTO", CStr(.DescuentoPorciento), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            FieldValuesHeader.Add(New CLS_FieldValues("DESCUENTO_IMPORTE", CStr(.DescuentoImporte), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            FieldValuesHeader.Add(New CLS_FieldValues("SUBTOTAL", CStr(.Subtotal), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            FieldValuesHeader.Add(New CLS_FieldValues("TOTAL_IMPORTE", CStr(.TotalImporte), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            FieldValuesHeader.Add(New CLS_FieldValues("TOTAL_IVA", CStr(.TotalIva), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))

            ' The ten observation slots map one to one. The first one is read from Observaciones1
            ' but written to the plain OBSERVACIONES column, with no digit.
            FieldValuesHeader.Add(New CLS_FieldValues("OBSERVACIONES", .Observaciones1, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("OBSERVACIONES2", .Observaciones2, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("OBSERVACIONES3", .Observaciones3, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("OBSERVACIONES4", .Observaciones4, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("OBSERVACIONES5", .Observaciones5, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("OBSERVACIONES6", .Observaciones6, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("OBSERVACIONES7", .Observaciones7, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("OBSERVACIONES8", .Observaciones8, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("OBSERVACIONES9", .Observaciones9, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("OBSERVACIONES10", .Observaciones10, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))

            ' ExtraNumerico1 to ExtraNumerico5 go to EXTRA_NUM1 to EXTRA_NUM5, while
            ' ExtraNumerico6 to ExtraNumerico10 go to TAG_NUM6 to TAG_NUM10. The detail loop
            ' repeats this split, so any new or renamed slot must use the prefix of its number
            ' range in both places.
            FieldValuesHeader.Add(New CLS_FieldValues("EXTRA_NUM1", CStr(.ExtraNumerico1), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            FieldValuesHeader.Add(New CLS_FieldValues("EXTRA_NUM2", CStr(.ExtraNumerico2), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            FieldValuesHeader.Add(New CLS_FieldValues("EXTRA_NUM3", CStr(.ExtraNumerico3), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            FieldValuesHeader.Add(New CLS_FieldValues("EXTRA_NUM4", CStr(.ExtraNumerico4), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            FieldValuesHeader.Add(New CLS_FieldValues("EXTRA_NUM5", CStr(.ExtraNumerico5), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            FieldValuesHeader.Add(New CLS_FieldValues("TAG_NUM6", CStr(.ExtraNumerico6), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            FieldValuesHeader.Add(New CLS_FieldValues("TAG_NUM7", CStr(.ExtraNumerico7), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            FieldValuesHeader.Add(New CLS_FieldValues("TAG_NUM8", CStr(.ExtraNumerico8), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            FieldValuesHeader.Add(New CLS_FieldValues("TAG_NUM9", CStr(.ExtraNumerico9), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            FieldValuesHeader.Add(New CLS_FieldValues("TAG_NUM10", CStr(.ExtraNumerico10), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))

            FieldValuesHeader.Add(New CLS_FieldValues("SUMA_OFERTAS", CStr(.SumaOfertas), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            FieldValuesHeader.Add(New CLS_FieldValues("SUMA_HOJA", CStr(.SumaHoja), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            ' AGENTE_CLAVE is the only header value tagged CODE rather than TEXT. This matches how
            ' the detail CODIGO column is tagged.
            FieldValuesHeader.Add(New CLS_FieldValues("AGENTE_CLAVE", .AgenteClave, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CODE))
            FieldValuesHeader.Add(New CLS_FieldValues("AGENTE_NOMBRE", .AgenteNombre, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("RUTA", .Ruta, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            ' Taxable totals and IVA totals are split into columns suffixed 0, 10 and 15. Each
            ' column is fed only by the property with the same suffix, and no sum across them is
            ' written here.
            FieldValuesHeader.Add(New CLS_FieldValues("TOTAL_GRAVADO0", CStr(.TotalGravado0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            FieldValuesHeader.Add(New CLS_FieldValues("TOTAL_GRAVADO10", CStr(.TotalGravado10), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            FieldValuesHeader.Add(New CLS_FieldValues("TOTAL_GRAVADO15", CStr(.TotalGravado15), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            FieldValuesHeader.Add(New CLS_FieldValues("TOTAL_IVA10", CStr(.TotalIva10), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            FieldValuesHeader.Add(New CLS_FieldValues("TOTAL_IVA15", CStr(.TotalIva15), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))


            ' Special discount, castigo and falso manejo each send an amount and a percentage as
            ' two independent columns. Neither value is derived from the other here, so both must
            ' already agree when the method is called.
            FieldValuesHeader.Add(New CLS_FieldValues("DESCUENTO_ESPECIAL_IMP", CStr(.DescuentoEspecialImporte), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            FieldValuesHeader.Add(New CLS_FieldValues("DESCUENTO_ESPECIAL_POR", CStr(.DescuentoEspecialPorciento), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            FieldValuesHeader.Add(New CLS_FieldValues("CASTIGO_IMPORTE", CStr(.CastigoImporte), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            FieldValuesHeader.Add(New CLS_FieldValues("CASTIGO_PORCIENTO", CStr(.CastigoPorciento), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            FieldValuesHeader.Add(New CLS_FieldValues("FALSO_MANEJO_IMPORTE", CStr(.FalsoManejoImporte), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            FieldValuesHeader.Add(New CLS_FieldValues("FALSO_MANEJO_POR", CStr(.FalsoManejoPorciento), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))


            'REcibir
            FieldValuesHeader.Add(New CLS_FieldValues("ENTREGAR_A_NOMBRE", .EntregarA.NombreComercial, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            ' Only four delivery fields are written: name, razon social, colonia and estado from
            ' EntregarA. No other EntregarA member is sent by this update.
            FieldValuesHeader.Add(New CLS_FieldValues("ENTREGAR_RAZON", .EntregarA.RazonSocial, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("ENTREGAR_COLONIA", .EntregarA.DomicilioFical.Colonia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
            FieldValuesHeader.Add(New CLS_FieldValues("ENTREGAR_ESTADO", .EntregarA.DomicilioFical.Estado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))

            ' The header IEPS percentage uses the column IEPS_PORCIENTO, while the detail lines
            ' use IEPS_PORCENTAJE. The two column names are not interchangeable when adding or
            ' renaming fields.
            FieldValuesHeader.Add(New CLS_FieldValues("IEPS_PORCIENTO", CStr(.IepsPorciento), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            FieldValuesHeader.Add(New CLS_FieldValues("IEPS_IMPORTE", CStr(.IepsImporte), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))

        End With

        ' The outer list holds one inner field list per detail line, in the order of
        ' OperacionInfo.Detalle. An empty Detalle yields an empty outer list that is still sent
        ' with the header. A Nothing Detalle throws at the For Each before UpdateinBook is
        ' reached.
        Dim _LisFieldValues As New List(Of List(Of CLS_FieldValues))
        For Each op As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
            ' A fresh list is created for each line. Reusing a single list would make every entry
            ' of _LisFieldValues point to the same accumulated values.
            Dim _lisValues As New List(Of CLS_FieldValues)
            With op
                ' CODIGO takes Identificacion and is tagged CODE, while the Codigo property feeds
                ' BARRAS further down. Column names here are not tied to the properties with
                ' similar names, so check the mapping before moving a value.
                _lisValues.Add(New CLS_FieldValues("CODIGO", .Identificacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CODE))
                _lisValues.Add(New CLS_FieldValues("CANTIDAD", CStr(.Cantidad), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                ' UNIDAD is always the literal "PIEZA". No unit value is read from the detail
                ' item.
                _lisValues.Add(New CLS_FieldValues("UNIDAD", "PIEZA", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                _lisValues.Add(New CLS_FieldValues("DESCRIPCION", .Descripcion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                _lisValues.Add(New CLS_FieldValues("IMP_UNITARIO", CStr(.ValorUnitario), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                ' The line amount column shares the name TOTAL_IMPORTE with a header column. The
                ' two live in separate lists, so the names do not collide when sent together.
                _lisValues.Add(New CLS_FieldValues("TOTAL_IMPORTE", CStr(.Importe), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))


                _lisValues.Add(New CLS_FieldValues("CLAVE_GRUPO", .ClaveGrupo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                _lisValues.Add(New CLS_FieldValues("LABORATORIO", .Laboratorio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                _lisValues.Add(New CLS_FieldValues("DESCR_LARGA", .DescripcionLarga, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                _lisValues.Add(New CLS_FieldValues("DESCUENTO_PORCIENTO", CStr(.DescuentoPorciento), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                _lisValues.Add(New CLS_FieldValues("DESCUENTO_IMPORTE", CStr(.DescuentoImporte), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                _lisValues.Add(New CLS_FieldValues("IVA_PORCIENTO", CStr(.IvaPorciento), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                _lisValues.Add(New CLS_FieldValues("IVA_IMPORTE", CStr(.IvaImporte), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                _lisValues.Add(New CLS_FieldValues("OBSEQUIO", .Obsequio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                _lisValues.Add(New CLS_FieldValues("UBICACION", .Ubicacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                ' MARGEN_FARMACIA and PRECIO_PUBLICO are sent as given. They are not computed from
                ' ValorUnitario or the discounts in this method.
                _lisValues.Add(New CLS_FieldValues("MARGEN_FARMACIA", CStr(.MargenFarmacia), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                _lisValues.Add(New CLS_FieldValues("BARRAS", .Codigo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                _lisValues.Add(New CLS_FieldValues("PRECIO_PUBLICO", CStr(.PrecioPublico), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                ' Both exclusion flags become 1 or 0 before CStr, and both IIf branches are
                ' constants, so evaluating both is harmless. For example, ExcluirDelCFD = True
                ' gives "1" and False gives "0". The flags are tagged DECIMAL, so they are stored
                ' as numbers rather than text.
                _lisValues.Add(New CLS_FieldValues("EXCLUIR_CFD", CStr(IIf(.ExcluirDelCFD = True, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                _lisValues.Add(New CLS_FieldValues("SIN_IMPRESION", CStr(IIf(.ExcluirDeImpresion = True, 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                _lisValues.Add(New CLS_FieldValues("OBSERVACIONES", .Observaciones, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                _lisValues.Add(New CLS_FieldValues("OBSERVACIONES2", .Observaciones2, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                _lisValues.Add(New CLS_FieldValues("OBSERVACIONES3", .Observaciones3, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                _lisValues.Add(New CLS_FieldValues("OBSERVACIONES4", .Observaciones4, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                _lisValues.Add(New CLS_FieldValues("OBSERVACIONES5", .Observaciones5, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                _lisValues.Add(New CLS_FieldValues("OBSERVACIONES6", .Observaciones6, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                _lisValues.Add(New CLS_FieldValues("OBSERVACIONES7", .Observaciones7, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                _lisValues.Add(New CLS_FieldValues("OBSERVACIONES8", .Observaciones8, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                _lisValues.Add(New CLS_FieldValues("OBSERVACIONES9", .Observaciones9, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))
                _lisValues.Add(New CLS_FieldValues("OBSERVACIONES10", .Observaciones10, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TEXT))

                ' These are the same ExtraNumerico-to-column pairs as the header. The first five
                ' use the EXTRA_NUM prefix and the last five use TAG_NUM.
                _lisValues.Add(New CLS_FieldValues("EXTRA_NUM1", CStr(.ExtraNumerico1), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                _lisValues.Add(New CLS_FieldValues("EXTRA_NUM2", CStr(.ExtraNumerico2), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                _lisValues.Add(New CLS_FieldValues("EXTRA_NUM3", CStr(.ExtraNumerico3), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                _lisValues.Add(New CLS_FieldValues("EXTRA_NUM4", CStr(.ExtraNumerico4), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                _lisValues.Add(New CLS_FieldValues("EXTRA_NUM5", CStr(.ExtraNumerico5), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                _lisValues.Add(New CLS_FieldValues("TAG_NUM6", CStr(.ExtraNumerico6), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                _lisValues.Add(New CLS_FieldValues("TAG_NUM7", CStr(.ExtraNumerico7), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                _lisValues.Add(New CLS_FieldValues("TAG_NUM8", CStr(.ExtraNumerico8), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                _lisValues.Add(New CLS_FieldValues("TAG_NUM9", CStr(.ExtraNumerico9), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                _lisValues.Add(New CLS_FieldValues("TAG_NUM10", CStr(.ExtraNumerico10), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))

                ' COSTO_PROMOCION is fed by PrecioOferta, and PRECIO_DESCUENTO by PrecioDescuento.
                ' Neither price is recalculated from the line's discount percentage here.
                _lisValues.Add(New CLS_FieldValues("COSTO_PROMOCION", CStr(.PrecioOferta), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                _lisValues.Add(New CLS_FieldValues("PRECIO_DESCUENTO", CStr(.PrecioDescuento), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))

                ' The detail IEPS percentage and amount are stored as given. They are not derived
                ' from the price, the quantity or IVA in this loop.
                _lisValues.Add(New CLS_FieldValues("IEPS_PORCENTAJE", CStr(.IepsPorcentaje), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
                _lisValues.Add(New CLS_FieldValues("IEPS_IMPORTE", CStr(.IepsImporte), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DECIMAL))
            End With
            ' The inner list is added after its With block is complete, which keeps the outer list
            ' aligned one to one with the detail items.
            _LisFieldValues.Add(_lisValues)
        Next


        ' One call writes the header and all lines together. BookId, the only value read from
        ' SerieInfo, selects the book, and OperacionInfo.Id selects the record to update.
        Dim id As Long = Functions.UpdateinBook(SerieInfo.BookId, FieldValuesHeader, _LisFieldValues, OperacionInfo.Id)
        ' Any positive result from UpdateinBook counts as success, and the method then returns the
        ' operation's own Id, not the value UpdateinBook returned. A result of zero or below
        ' returns 0. For example, Id 1200 with a result of 3 returns 1200, and a result of 0
        ' returns 0. IIf yields an Object, which is converted to Integer on return.
        Return IIf(id > 0, OperacionInfo.Id, 0)
    End Function


End Class
