' Turns one operation object, a header with detail lines, into lists of named, typed field values
' and hands them to the eBOOK data layer's InsertinBook in one call. Insert reads a
' CLS_OperacionInfo and maps its header values into one flat list of CLS_FieldValues. It then maps
' each CLS_OperacionDetalleInfo in Detalle into a list of its own, and passes both with the
' serie's BookId and the connection string. Some header fields are added only when they hold a
' value, so the header list's length varies between calls. InsertinBook's integer result is
' returned as is, and any exception goes back to the caller.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer


Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

#Region "Instance variables"
#End Region

#Region "Constructors"
#End Region

#Region "Public Members"

#Region "Select"
#End Region

#Region "Other Select Functions"
#End Region

#Region "Save"

#Region "Operaciones CRUD"

    ''' <summary>
    ''' Insert builds the header list and then the detail lists, and makes its only data-layer call
    ''' at the very end. Receptor, Receptor.DomicilioFical, ExpedidoEn, EntregarA,
    ''' EntregarA.DomicilioFical, Detalle and Serie are all dereferenced without a check. Each must
    ''' be set, or a NullReferenceException is raised before anything is handed to InsertinBook.
    ''' </summary>
    Public Overridable Function Insert(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Dim CompToCreate As CLS_OperacionInfo
        Try
            ' Header fields. Each entry pairs a name string with the value and a
            ' ModEnums.FieldType that tells the data layer how to treat that value.
            Dim objFieldValues As List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
            ' Detail fields: one inner list per detail line, each shaped like the header list.
            Dim ListaDetalle As List(Of List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues))

#Region "Query and tags"
            Dim Tag As String = "@year_@period_"
            Dim Year As String = OperacionInfo.FechaFactura.Year.ToString()
            Dim Month As String = OperacionInfo.FechaFactura.Month.ToString().PadLeft(2, "0")

            Dim Sp_Params() As String = {
            "FecFac", OperacionInfo.TipoComprobante.TipoCfd, Year, Month}

            Tag = String.Format(Tag, Sp_Params)
#End Region
            'primer tabla 

            objFieldValues = New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
            ' Assignment copies the reference, not the object, so CompToCreate and OperacionInfo
            ' name the same instance. The GranTotal check further down tests OperacionInfo and
            ' adds CompToCreate's value, and both read the same property.
            CompToCreate = OperacionInfo

            ' _Sucursal comes from the issuing location's Nombre. The client identity fields after
            ' it come from Receptor; _ClaveCliente takes the receiver's Rfc.
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Sucursal", CompToCreate.ExpedidoEn.Nombre, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ClaveCliente", CompToCreate.Receptor.Rfc, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Nombre", CompToCreate.Receptor.NombreComercial, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_RazonSocial", CompToCreate.Receptor.RazonSocial, ModEnums.FieldType.ftString))
            ' The receiver's fiscal address. Every one of these lines goes through
            ' Receptor.DomicilioFical, so that object must exist even when its parts are empty.
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Calle", CompToCreate.Receptor.DomicilioFical.Calle, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_NumeroExterior", CompToCreate.Receptor.DomicilioFical.noExterior, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_NumeroInterior", CompToCreate.Receptor.DomicilioFical.noInterior, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_EntreCalles", CompToCreate.Receptor.DomicilioFical.Referencia, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Colonia", CompToCreate.Receptor.DomicilioFical.Colonia, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Ciudad", CompToCreate.Receptor.DomicilioFical.Localidad, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Municipio", CompToCreate.Receptor.DomicilioFical.Municipio, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Estado", CompToCreate.Receptor.DomicilioFical.Estado, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Pais", CompToCreate.Receptor.DomicilioFical.Pais, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_CodigoPostal", CompToCreate.Receptor.DomicilioFical.CodigoPostal, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Email", CompToCreate.Receptor.Email, ModEnums.FieldType.ftString))
            ' The payment and currency strings are passed as they are, with no emptiness check. An
            ' unset value is added as Nothing rather than left out of the list.
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_CondicionesPago", CompToCreate.CondicionesPago, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_MetodoPago", CompToCreate.MetodoPago, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_FormaPago", CompToCreate.FormaPago, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Moneda", CompToCreate.Moneda, ModEnums.FieldType.ftString))
            ' Numeric header values carry ftNumber and are passed without conversion. The tax rate
            ' on the next line is the one header number converted before it is added.
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_TipoCambio", CompToCreate.Paridad, ModEnums.FieldType.ftNumber))
            ' Convert.ToInt32 makes the rate a whole number. If TasaIva is a Double or Decimal it
            ' rounds half to even, so 16.4 becomes 16 and 16.5 also becomes 16, while 15.5 becomes
            ' 16.
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ImpuestosAplicado", Convert.ToInt32(CompToCreate.TasaIva), ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_NumeroOrden", CompToCreate.NumeroOrden, ModEnums.FieldType.ftString))
            ' _Contrato and _Referencia both take NumeroControl, so those two fields always carry
            ' the same value.
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Contrato", CompToCreate.NumeroControl, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Referencia", CompToCreate.NumeroControl, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_MotivoDescuento", CompToCreate.MotivoDescuento, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_PcteDescuento", CompToCreate.DescuentoPorciento, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ImporteDescuento", CompToCreate.DescuentoImporte, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Subtotal", CompToCreate.Subtotal, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Total", CompToCreate.TotalImporte, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Impuestos", CompToCreate.TotalIva, ModEnums.FieldType.ftNumber))
            ' The issuing-location address comes from ExpedidoEn. The field named _ExpedidoEn
            ' holds its Calle (street), and _LugarExpedicion ends this group.
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExpedidoEn", CompToCreate.ExpedidoEn.Calle, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExpedidoEnNoExterior", CompToCreate.ExpedidoEn.NoExterior, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExpedidoEnNoInterior", CompToCreate.ExpedidoEn.NoInterior, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExpedidoEnReferencia", CompToCreate.ExpedidoEn.Referencia, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExpedidoEnColonia", CompToCreate.ExpedidoEn.Colonia, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExpedidoEnLocalidad", CompToCreate.ExpedidoEn.Localidad, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExpedidoEnMunicipio", CompToCreate.ExpedidoEn.Municipio, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExpedidoEnEstado", CompToCreate.ExpedidoEn.Estado, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExpedidoEnPais", CompToCreate.ExpedidoEn.Pais, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExpedidoEnCodigoPostal", CompToCreate.ExpedidoEn.CodigoPostal, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_LugarExpedicion", CompToCreate.ExpedidoEn.LugarExpedicion, ModEnums.FieldType.ftString))
            ' Observaciones1 to 10 are added unconditionally, even when empty or Nothing. This
            ' differs from Folio or Serie further down, which are left out when empty.
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Observaciones1", CompToCreate.Observaciones1, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Observaciones2", CompToCreate.Observaciones2, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Observaciones3", CompToCreate.Observaciones3, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Observaciones4", CompToCreate.Observaciones4, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Observaciones5", CompToCreate.Observaciones5, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Observaciones6", CompToCreate.Observaciones6, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Observaciones7", CompToCreate.Observaciones7, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Observaciones8", CompToCreate.Observaciones8, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Observaciones9", CompToCreate.Observaciones9, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Observaciones10", CompToCreate.Observaciones10, ModEnums.FieldType.ftString))
            ' The ten generic numeric slots are passed straight through. An unset numeric property
            ' is sent as that type's default value, not left out.
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExtraNumerico1", CompToCreate.ExtraNumerico1, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExtraNumerico2", CompToCreate.ExtraNumerico2, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExtraNumerico3", CompToCreate.ExtraNumerico3, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExtraNumerico4", CompToCreate.ExtraNumerico4, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExtraNumerico5", CompToCreate.ExtraNumerico5, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExtraNumerico6", CompToCreate.ExtraNumerico6, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExtraNumerico7", CompToCreate.ExtraNumerico7, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExtraNumerico8", CompToCreate.ExtraNumerico8, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExtraNumerico9", CompToCreate.ExtraNumerico9, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExtraNumerico10", CompToCreate.ExtraNumerico10, ModEnums.FieldType.ftNumber))
            ' The tax-bucket fields pair as written: _SubtotalIva takes TotalGravado10,
            ' _Descuento10 takes TotalGravado15, _SubtotalDescuento10 takes TotalIva10 and
            ' _ValorImpuesto10 takes TotalIva15. Matching these to stored data means following
            ' this pairing, since the stored names do not echo the property names.
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_TotGravado0", CompToCreate.TotalGravado0, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_SubtotalIva", CompToCreate.TotalGravado10, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Descuento10", CompToCreate.TotalGravado15, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_SubtotalDescuento10", CompToCreate.TotalIva10, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ValorImpuesto10", CompToCreate.TotalIva15, ModEnums.FieldType.ftNumber))
            ' The federal retentions come first, then the hotel-tax pair (ISH). Then come the
            ' local retained and transferred taxes, each as a description string with a numeric
            ' rate and amount.
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_IsrRetenido", CompToCreate.IsrRetenido, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_IvaRetenido", CompToCreate.IvaRetenido, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ISHPorciento", CompToCreate.ISHPorciento, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ImporteISH", CompToCreate.ISHImporte, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ImpLocRetenidoDescripcion", CompToCreate.ImpLocRetenidoDescripcion, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ImpLocRetenidoTasa", CompToCreate.ImpLocRetenidoTasa, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ImpLocRetenidoImporte", CompToCreate.ImpLocRetenidoImporte, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ImpLocTrasladoDescripcion", CompToCreate.ImpLocTrasladoDescripcion, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ImpLocTrasladoTasa", CompToCreate.ImpLocTrasladoTasa, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ImpLocTrasladoImporte", CompToCreate.ImpLocTrasladoImporte, ModEnums.FieldType.ftNumber))
            ' _Departamento takes the receiver's ClaveCliente. The receiver's Rfc already went
            ' into _ClaveCliente above.
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Departamento", CompToCreate.Receptor.ClaveCliente, ModEnums.FieldType.ftString))
            ' The delivery party fills _Cliente and _Direccion from its NombreComercial and
            ' RazonSocial, then two address parts. EntregarA and its DomicilioFical must therefore
            ' be set even when nothing is delivered elsewhere.
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Cliente", CompToCreate.EntregarA.NombreComercial, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Direccion", CompToCreate.EntregarA.RazonSocial, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ColoniaDirecc", CompToCreate.EntregarA.DomicilioFical.Colonia, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_EstadoDirecc", CompToCreate.EntregarA.DomicilioFical.Estado, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_NumCtaPago", CompToCreate.NumCtaPago, ModEnums.FieldType.ftString))
            ' The original-folio fields describe a related earlier document. The folio, serie and
            ' amount are always sent, and the date is sent only under the condition below.
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_FolioFiscalOrig", CompToCreate.FolioFiscalOriginal, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_SerieFolioFiscalOrig", CompToCreate.SerieFolioFiscalOriginal, ModEnums.FieldType.ftString))
            ' The date is added only when it is later than 1 January 1950. An unset Date, which in
            ' VB is 1 January of year 1, fails the test, so the field is left out instead of
            ' storing that value. 1 January 1950 itself is also left out, because the comparison
            ' is strict.
            If (CompToCreate.FechaFolioFiscalOriginal > New Date(1950, 1, 1)) Then objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_FecFolioFiscalOrig", CompToCreate.FechaFolioFiscalOriginal, ModEnums.FieldType.ftDate))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_MontoFolioFiscalOrig", CompToCreate.MontoFolioFiscalOriginal, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_NumRegIdTrib", CompToCreate.NumRegIdTrib, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ResidenciaFiscal", CompToCreate.ResidenciaFiscal, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_UUIDCFDIRelacionado", CompToCreate.UUIDCFDIRelacionado, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_TipoRelacionCFDIRelacionado", CompToCreate.TipoRelacionCFDIRelacionado, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_UsoCFDI", CompToCreate.UsoCFDI, ModEnums.FieldType.ftString))
            ' IIf maps the Boolean to 1 or 0 (True gives 1), so the flag goes to the data layer as
            ' a number, not a Boolean.
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_GenRepGlobal", IIf(CompToCreate.IsGenerated, 1, 0), ModEnums.FieldType.ftNumber))
            ' String.IsNullOrEmpty leaves the field out for Nothing or "". A value of only spaces
            ' such as " " is still added, and so is any other string.
            If Not String.IsNullOrEmpty(CompToCreate.FolioNumber) Then objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Folio", CompToCreate.FolioNumber, ModEnums.FieldType.ftString))
            If Not String.IsNullOrEmpty(CompToCreate.FolioSerie) Then objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Serie", CompToCreate.FolioSerie, ModEnums.FieldType.ftString))
            ' InvoiceDate uses the same strict later-than-1950 rule, so an unset InvoiceDate
            ' leaves _FechaFactura out of the list entirely.
            If CompToCreate.InvoiceDate > New Date(1950, 1, 1) Then objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_FechaFactura", CompToCreate.InvoiceDate, ModEnums.FieldType.ftDate))
            ' The file name and Pago are each added only when non-empty, by the same rule as Folio
            ' and Serie.
            If Not String.IsNullOrEmpty(CompToCreate.PDFFile) Then objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_NombreArchivo", CompToCreate.PDFFile, ModEnums.FieldType.ftString))
            If Not String.IsNullOrEmpty(CompToCreate.Pago) Then objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Pago", CompToCreate.Pago, ModEnums.FieldType.ftString))

            ' _TipoDeProducto takes the operation's Departamento and is added unconditionally,
            ' unlike the account key on the next line.
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_TipoDeProducto", CompToCreate.Departamento, ModEnums.FieldType.ftString))
            ' _ClaveCtaContable is left out when CveCtaContable is Nothing or "".
            If Not String.IsNullOrEmpty(CompToCreate.CveCtaContable) Then objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ClaveCtaContable", CompToCreate.CveCtaContable, ModEnums.FieldType.ftString))
            ' UUID and the two receivable policy folios are sent even when empty.
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_UUID", CompToCreate.UUID, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_cxcFolioPoliza", CompToCreate.cxcFolioPoliza, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_cxcFolioPolizaCanc", CompToCreate.cxcFolioPolizaCanc, ModEnums.FieldType.ftString))
            ' This value is tagged ftInventoryItem rather than ftString, the same tag the detail
            ' lines use for _CveProducto. Any handling tied to that tag applies to this header
            ' field as well.
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_CveCtaContablePago", CompToCreate.CveCtaContablePago, ModEnums.FieldType.ftInventoryItem))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Propina", CompToCreate.Propina, ModEnums.FieldType.ftNumber))
            ' _GranTotal is added only for a positive amount. A GranTotal of 0 or below leaves the
            ' field out, while 1250.50 adds it.
            If OperacionInfo.GranTotal > 0 Then objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_GranTotal", CompToCreate.GranTotal, ModEnums.FieldType.ftNumber))
            ' Observaciones11 to 15 come after the other header fields rather than next to
            ' Observaciones1 to 10. Like those, they are added even when empty.
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Observaciones11", CompToCreate.Observaciones11, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Observaciones12", CompToCreate.Observaciones12, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Observaciones13", CompToCreate.Observaciones13, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Observaciones14", CompToCreate.Observaciones14, ModEnums.FieldType.ftString))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Observaciones15", CompToCreate.Observaciones15, ModEnums.FieldType.ftString))
            ' The advance-note flag becomes 1 or 0, the same way as _GenRepGlobal.
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_GenNotAnt", IIf(CompToCreate.GenNotaAnticipo, 1, 0), ModEnums.FieldType.ftNumber))
            ' EstadoPagado and IDCliente are sent as numbers with no range check, so a zero
            ' IDCliente is passed on as 0.
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_EstadoPagado", CompToCreate.EstadoPagado, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_IDCliente", CompToCreate.IDCliente, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ImpSanAmbientalPorciento", CompToCreate.ImpSanAmbientalPorciento, ModEnums.FieldType.ftNumber))
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ImpSanAmbientalImporte", CompToCreate.ImpSanAmbientalImporte, ModEnums.FieldType.ftNumber))
            ' ImpuestosLocales goes in as a string field, separate from the numeric local-tax
            ' fields above.
            objFieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ImpuestosLocales", CompToCreate.ImpuestosLocales, ModEnums.FieldType.ftString))

            ' This clears only the local alias. OperacionInfo still references the same object,
            ' and the detail loop and the final call read everything they need through
            ' OperacionInfo.
            CompToCreate = Nothing
            'segunda tabla
            ListaDetalle = New List(Of List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues))
            ' An empty Detalle leaves ListaDetalle empty, so only the header fields are passed on. A
            ' Detalle of Nothing makes For Each throw before the insert. Lines go into ListaDetalle in
            ' the order Detalle enumerates them.
            For Each dRow As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                'tercer tabla 
                Dim CamposLinea As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                ' The With block lets each field read dRow's properties directly. Every detail
                ' line gets the same set of fields, with no conditional entries.
                With dRow
                    ' _CveProducto takes Identificacion and is tagged ftInventoryItem, while
                    ' _NumeroDeParte takes Codigo as a plain string.
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_CveProducto", .Identificacion, ModEnums.FieldType.ftInventoryItem))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_NumeroDeParte", .Codigo, ModEnums.FieldType.ftString))
                    ' Quantity, units and description are copied as they are; Unidades is text
                    ' here, and the catalog unit key (ClaveUnidad) is a separate field below.
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Cantidad", .Cantidad, ModEnums.FieldType.ftNumber))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Unidades", .Unidades, ModEnums.FieldType.ftString))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Descripcion", .Descripcion, ModEnums.FieldType.ftString))
                    ' Price and amount are copied, not recomputed. For Cantidad 3 and
                    ' ValorUnitario 10 with an Importe of 25, the value 25 is what gets passed.
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_PrecioUnitario", .ValorUnitario, ModEnums.FieldType.ftNumber))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Importe", .Importe, ModEnums.FieldType.ftNumber))
                    ' _PcteIVA and the later _ImpuestosAplicado both take IvaPorciento, so the two
                    ' fields always match on a line. Unlike the header's _ImpuestosAplicado, the
                    ' per-line rate is not converted to an integer.
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_PcteIVA", .IvaPorciento, ModEnums.FieldType.ftNumber))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Observacion", .Observaciones, ModEnums.FieldType.ftString))
                    ' _SinImpresion takes ExcluirDelCFD, while _ExcluirDeImpresion takes
                    ' ExcluirDeImpresion. Both become 1 or 0 through IIf.
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_SinImpresion", IIf(.ExcluirDelCFD, 1, 0), ModEnums.FieldType.ftNumber))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExcluirDeImpresion", IIf(.ExcluirDeImpresion, 1, 0), ModEnums.FieldType.ftNumber))
                    ' The line's IEPS amount and rate. Whatever these values are, they are passed
                    ' without being checked against each other.
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ImporteIEPS", .IepsImporte, ModEnums.FieldType.ftNumber))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_IepsPcte", .IepsPorcentaje, ModEnums.FieldType.ftNumber))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ImpuestosAplicado", .IvaPorciento, ModEnums.FieldType.ftNumber))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ImporteImpuesto", .IvaImporte, ModEnums.FieldType.ftNumber))
                    ' The per-line retentions: IVA, ISR and IEPS, each sent as an amount and a
                    ' rate, mirroring the header's retention totals.
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ImpIVARetenidoImporte", .IVARetImporte, ModEnums.FieldType.ftNumber))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ImpIVARetenidoPcte", .IVARetPorcentaje, ModEnums.FieldType.ftNumber))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ImpISRRetenidoImporte", .ISRRetImporte, ModEnums.FieldType.ftNumber))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ImpISRRetenidoPcte", .ISRRetPorcentaje, ModEnums.FieldType.ftNumber))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ImpIEPSRetenidoImporte", .IepsRetImporte, ModEnums.FieldType.ftNumber))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ImpIEPSRetenidoPcte", .IepsRetPorcentaje, ModEnums.FieldType.ftNumber))

                    ' Catalog keys for the product or service and the unit, passed as strings even
                    ' when empty.
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ClaveProdServ", .ClaveProdServ, ModEnums.FieldType.ftString))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ClaveUnidad", .ClaveUnidad, ModEnums.FieldType.ftString))
                    ' The line discount goes in as _MontoDescuento. No discount rate is sent per
                    ' line.
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_MontoDescuento", .DescuentoImporte, ModEnums.FieldType.ftNumber))


                    ' The line's numbered observations start at 2, because _Observacion above
                    ' already takes the unnumbered Observaciones.
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Observaciones2", .Observaciones2, ModEnums.FieldType.ftString))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Observaciones3", .Observaciones3, ModEnums.FieldType.ftString))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Observaciones4", .Observaciones4, ModEnums.FieldType.ftString))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Observaciones5", .Observaciones5, ModEnums.FieldType.ftString))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Observaciones6", .Observaciones6, ModEnums.FieldType.ftString))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Observaciones7", .Observaciones7, ModEnums.FieldType.ftString))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Observaciones8", .Observaciones8, ModEnums.FieldType.ftString))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Observaciones9", .Observaciones9, ModEnums.FieldType.ftString))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_Observaciones10", .Observaciones10, ModEnums.FieldType.ftString))
                    ' The line's ten generic numeric slots, sent the same way as the header's.
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExtraNumerico1", .ExtraNumerico1, ModEnums.FieldType.ftNumber))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExtraNumerico2", .ExtraNumerico2, ModEnums.FieldType.ftNumber))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExtraNumerico3", .ExtraNumerico3, ModEnums.FieldType.ftNumber))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExtraNumerico4", .ExtraNumerico4, ModEnums.FieldType.ftNumber))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExtraNumerico5", .ExtraNumerico5, ModEnums.FieldType.ftNumber))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExtraNumerico6", .ExtraNumerico6, ModEnums.FieldType.ftNumber))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExtraNumerico7", .ExtraNumerico7, ModEnums.FieldType.ftNumber))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExtraNumerico8", .ExtraNumerico8, ModEnums.FieldType.ftNumber))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExtraNumerico9", .ExtraNumerico9, ModEnums.FieldType.ftNumber))
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_ExtraNumerico10", .ExtraNumerico10, ModEnums.FieldType.ftNumber))
                    ' The long description is the last field on each line and is sent even when
                    ' empty.
                    CamposLinea.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("_DescripcionLarga", .DescripcionLarga, ModEnums.FieldType.ftString))

                End With
                ' A new CamposLinea is created on each pass, so each detail line owns its own list
                ' and no two lines share field entries.
                ListaDetalle.Add(CamposLinea)
            Next
            ' The header list, the per-line lists and the serie's BookId go to InsertinBook
            ' together with the inherited ConnectionString. Its integer result becomes Insert's
            ' result. Serie must be set, or this line throws after all the lists are built.
            Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(OperacionInfo.Serie.BookId, objFieldValues, ListaDetalle, ConnectionString)
        Catch ex As Exception
            ' The caught exception is rethrown unchanged to the caller. If it was raised while the
            ' lists were being built, this method had not yet made its data-layer call.
            Throw ex
        End Try
    End Function

#End Region

#End Region

#Region "Private Members"

#End Region

#Region "Clone"
#End Region

#End Region

End Class
