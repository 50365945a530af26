' Turns one operation, a header object plus its collection of line items, into ordered lists of
' named column values and passes them, with a book identifier, to the shared InsertinBook routine.
' Insert first builds the header list from OperacionInfo and its nested Receptor, ExpedidoEn and
' EntregarA objects. It then builds one list per item of OperacionInfo.Detalle. Numbers, flags and
' dates are converted to text and tagged with a field type. Some optional columns are left out
' entirely when their string is blank or their date falls before a cutoff. Besides the two
' arguments, the only value used is the class's ConnectionString, which goes to the insert
' unchanged.
Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Returns whatever InsertinBook returns; the only part of SerieInfo it reads is BookId.
    ''' Nothing is checked for Nothing before use. That covers both arguments and, on OperacionInfo,
    ''' Receptor, Receptor.DomicilioFical, ExpedidoEn, EntregarA, EntregarA.DomicilioFical and
    ''' Detalle. If any of them is Nothing, a NullReferenceException is raised before InsertinBook
    ''' is reached, so this method writes nothing.
    ''' </summary>
    Public Overridable Function Insert(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            ' Holds the header columns in the order they will be passed. Each CLS_FieldValues
            ' pairs a column name with a value, and the three-argument form adds a field type such
            ' as ftDecimal, ftDate or ftBigInt. Entries built with two arguments carry no explicit
            ' type here. The list is created on every call, so nothing is shared between calls.
            Dim ListaEncabezado As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
            With OperacionInfo
                ' The issuing place's Nombre is the first entry; the rest of the ExpedidoEn values
                ' come later in the list. The customer block from here to EMailDestino is read
                ' from Receptor and its DomicilioFical.
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpedidoEn", .ExpedidoEn.Nombre))
                ' ClaveCliente receives Receptor.Id, while the column CveCliente further down
                ' receives Receptor.ClaveCliente. These are separate properties, so do not swap
                ' them when editing either entry.
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveCliente", .Receptor.Id))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RFC", .Receptor.Rfc))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreComercial", .Receptor.NombreComercial))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RazonSocial", .Receptor.RazonSocial))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Calle", .Receptor.DomicilioFical.Calle))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("noExterior", .Receptor.DomicilioFical.noExterior))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("noInterior", .Receptor.DomicilioFical.noInterior))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Referencia", .Receptor.DomicilioFical.Referencia))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Colonia", .Receptor.DomicilioFical.Colonia))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Localidad", .Receptor.DomicilioFical.Localidad))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Municipio", .Receptor.DomicilioFical.Municipio))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Estado", .Receptor.DomicilioFical.Estado))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Pais", .Receptor.DomicilioFical.Pais))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CodigoPostal", .Receptor.DomicilioFical.CodigoPostal))
                ' Receptor.Email goes to the column EMailDestino. The address values above it and
                ' the payment values below it are copied as they are, without trimming or
                ' emptiness checks, so an empty or whitespace string is still sent.
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("EMailDestino", .Receptor.Email))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CondicionPago", .CondicionesPago))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("MetodoPago", .MetodoPago))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FormaPago", .FormaPago))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Moneda", .Moneda))
                ' Decimal-typed entries carry their value as text produced by CStr, and the
                ' ftDecimal tag goes with that text to the insert routine. Paridad is stored under
                ' the column TipoDeCambio.
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoDeCambio", CStr(.Paridad), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ' TasaIva is rounded to a whole number with Convert.ToInt32 before being sent,
                ' which rounds halves to the nearest even integer. So 16.4 becomes 16, 15.5
                ' becomes 16 and 16.5 also becomes 16, and any fractional part of the rate is lost
                ' in this column.
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TasaIva", CStr(Convert.ToInt32(.TasaIva)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumOrden", .NumeroOrden))
                ' NumControl is the only header column checked with IsNullOrWhiteSpace and
                ' trimmed. For example, "  A12 " is sent as "A12", while "   " or Nothing adds no
                ' entry at all. The other optional strings below use IsNullOrEmpty, so
                ' whitespace-only values for them are still sent.
                If Not String.IsNullOrWhiteSpace(.NumeroControl) Then ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumControl", .NumeroControl.Trim))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumRemision", .NumeroRemision))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("MotivoDescuento", .MotivoDescuento))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("PorcentajeDescuento", CStr(.DescuentoPorciento), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("DescuentoImporte", CStr(.DescuentoImporte), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Subtotal", CStr(.Subtotal), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalImporte", CStr(.TotalImporte), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalIva", CStr(.TotalIva), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ' From here through LugarExpedicion every value comes from ExpedidoEn, the same
                ' object that supplied the first entry. It is read property by property with no
                ' check, so ExpedidoEn must not be Nothing.
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Calle", .ExpedidoEn.Calle))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("noExterior", .ExpedidoEn.NoExterior))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("noInterior", .ExpedidoEn.NoInterior))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Referencia", .ExpedidoEn.Referencia))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Colonia", .ExpedidoEn.Colonia))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Localidad", .ExpedidoEn.Localidad))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Municipio", .ExpedidoEn.Municipio))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Estado", .ExpedidoEn.Estado))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Pais", .ExpedidoEn.Pais))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CodigoPostal", .ExpedidoEn.CodigoPostal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("LugarExpedicion", .ExpedidoEn.LugarExpedicion))
                ' Observaciones1 to 10 and the ten ExtraNumerico values below are copied one to
                ' one. Observaciones11 to 25 come later, after the accounting columns, so list
                ' order here does not follow the numbering.
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones1", .Observaciones1))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones2", .Observaciones2))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones3", .Observaciones3))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones4", .Observaciones4))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones5", .Observaciones5))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones6", .Observaciones6))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones7", .Observaciones7))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones8", .Observaciones8))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones9", .Observaciones9))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones10", .Observaciones10))
                ' Each ExtraNumerico value is sent as its CStr text with type ftDecimal. A zero
                ' value still produces an entry, so unlike the optional string columns these are
                ' never left out.
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico1", CStr(.ExtraNumerico1), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico2", CStr(.ExtraNumerico2), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico3", CStr(.ExtraNumerico3), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico4", CStr(.ExtraNumerico4), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico5", CStr(.ExtraNumerico5), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico6", CStr(.ExtraNumerico6), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico7", CStr(.ExtraNumerico7), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico8", CStr(.ExtraNumerico8), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico9", CStr(.ExtraNumerico9), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico10", CStr(.ExtraNumerico10), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ' Taxable bases per rate are followed by the matching VAT totals. The property
                ' TotalIva10 feeds the column TotalIvaTasa10 and TotalIva15 feeds TotalIvaTasa15,
                ' so property and column names differ here.
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalGravado0", CStr(.TotalGravado0), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalGravado10", CStr(.TotalGravado10), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalGravado15", CStr(.TotalGravado15), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalIvaTasa10", CStr(.TotalIva10), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalIvaTasa15", CStr(.TotalIva15), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ' IepsImporte is stored under TotalIeps, while IepsPorciento keeps its own name.
                ' The withheld ISR and VAT, and the ISH rate and amount that follow, are plain
                ' ftDecimal copies.
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalIeps", CStr(.IepsImporte), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsPorciento", CStr(.IepsPorciento), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IsrRetenido", CStr(.IsrRetenido), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IvaRetenido", CStr(.IvaRetenido), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ISHPorciento", CStr(.ISHPorciento), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ISHImporte", CStr(.ISHImporte), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ' Local taxes come in two groups, withheld and transferred. Each group has a
                ' description string and a rate and amount sent as decimals. The column names are
                ' passed exactly as written, so renaming any of them changes which column receives
                ' the value.
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpuestosLocaleRetenidosDescripcion", .ImpLocRetenidoDescripcion))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpuestosLocaleRetenidosTasa", CStr(.ImpLocRetenidoTasa), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpuestosLocaleRetenidosImporte", CStr(.ImpLocRetenidoImporte), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpuestosLocaleTrasladadoDescripcion", .ImpLocTrasladoDescripcion))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpuestosLocaleTrasladadoTasa", CStr(.ImpLocTrasladoTasa), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpuestosLocaleTrasladadoImporte", CStr(.ImpLocTrasladoImporte), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ' This is the second customer key, taken from Receptor.ClaveCliente rather than
                ' Receptor.Id.
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CveCliente", .Receptor.ClaveCliente))
                ' The deliver-to block reads only the trade name, legal name, neighbourhood and
                ' state from EntregarA; no other EntregarA address parts are added to the list.
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreComercialEntregarA", .EntregarA.NombreComercial))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreEntregarA", .EntregarA.RazonSocial))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ColoniaEntregarA", .EntregarA.DomicilioFical.Colonia))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("EstadoEntregarA", .EntregarA.DomicilioFical.Estado))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumCtaPago", .NumCtaPago))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioFiscalOriginal", .FolioFiscalOriginal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("SerieFolioFiscalOriginal", .SerieFolioFiscalOriginal))
                ' The original fiscal folio's date is added only when it is later than the cutoff
                ' literal, and travels as CStr text tagged ftDate. A Date left at its default
                ' value fails the test, so no FechaFolioFiscalOriginal entry is added at all.
                ' FechaTimbrado and InvoiceDate below follow the same rule.
                If .FechaFolioFiscalOriginal > #1/1/1950# Then ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaFolioFiscalOriginal", CStr(.FechaFolioFiscalOriginal), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDate))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("MontoFolioFiscalOriginal", CStr(.MontoFolioFiscalOriginal), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ' Version, NumRegIdTrib, ResidenciaFiscal, the related UUID, its relation type and
                ' UsoCFDI are copied as plain strings with no blank check.
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Version", .Version))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumRegIdTrib", .NumRegIdTrib))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ResidenciaFiscal", .ResidenciaFiscal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("UUIDCFDIRelacionado", .UUIDCFDIRelacionado))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoRelacionCFDIRelacionado", .TipoRelacionCFDIRelacionado))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("UsoCFDI", .UsoCFDI))
                If .FechaTimbrado > #1/1/1950# Then ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaTimbrado", CStr(.FechaTimbrado), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDate))
                ' CfdBookId and CfdId travel as decimal text, and a value of zero still adds the
                ' entry.
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CfdBookId", CStr(.CfdBookId), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CfdId", CStr(.CfdId), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ' Booleans become "1" or "0": IIf picks 1 when IsGenerated is True and 0
                ' otherwise, and CStr turns that into text tagged ftDecimal. GeneraNotaAnticipo
                ' and the per-line exclusion flags use the same pattern.
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IsGenerated", CStr(IIf(.IsGenerated = True, 1, 0)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ' FolioNumber, FolioSerie, PDFFile, Pago and CveCtaContable are added only when
                ' they are neither Nothing nor empty. For these columns a value such as " " still
                ' counts as present and is sent.
                If Not String.IsNullOrEmpty(.FolioNumber) Then ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioNumber", .FolioNumber))
                If Not String.IsNullOrEmpty(.FolioSerie) Then ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioSerie", .FolioSerie))
                If .InvoiceDate > #1/1/1950# Then ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("InvoiceDate", CStr(.InvoiceDate), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDate))
                If Not String.IsNullOrEmpty(.PDFFile) Then ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("PDFFile", .PDFFile))
                If Not String.IsNullOrEmpty(.Pago) Then ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Pago", .Pago))
                ' Departamento, UUID and the policy folio columns have no emptiness check and are
                ' always added.
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Departamento", .Departamento))
                If Not String.IsNullOrEmpty(.CveCtaContable) Then ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CveCtaContable", .CveCtaContable))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("UUID", .UUID))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("cxcFolioPoliza", .cxcFolioPoliza))
                ' CveCtaContablePago goes to the constructor as it is, not through CStr, and is
                ' tagged ftBigInt. Partida in the line lists is handled the same way.
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CveCtaContablePago", .CveCtaContablePago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftBigInt))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("cxcFolioPolizaCanc", .cxcFolioPolizaCanc))
                ' This is the second run of header observations, Observaciones11 through 25,
                ' copied one to one after the accounting fields.
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones11", .Observaciones11))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones12", .Observaciones12))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones13", .Observaciones13))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones14", .Observaciones14))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones15", .Observaciones15))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones16", .Observaciones16))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones17", .Observaciones17))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones18", .Observaciones18))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones19", .Observaciones19))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones20", .Observaciones20))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones21", .Observaciones21))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones22", .Observaciones22))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones23", .Observaciones23))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones24", .Observaciones24))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones25", .Observaciones25))
                ' GenNotaAnticipo is stored under the column GeneraNotaAnticipo as "1" or "0"
                ' through the same IIf and CStr pattern.
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("GeneraNotaAnticipo", CStr(IIf(.GenNotaAnticipo = True, 1, 0)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ' EstadoPagado and IDCliente are sent as decimal text. After them come the
                ' environmental tax rate and amount and then the ImpuestosLocales string, which is
                ' the last header entry.
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("EstadoPagado", CStr(.EstadoPagado), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IDCliente", CStr(.IDCliente), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpuestoSanAmbientalPorciento", CStr(.ImpSanAmbientalPorciento), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpuestoSanAmbientalImporte", CStr(.ImpSanAmbientalImporte), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                ListaEncabezado.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpuestosLocales", .ImpuestosLocales))
            End With

            ' Holds one inner list per line item, in the order OperacionInfo.Detalle enumerates
            ' them. An empty Detalle gives an empty outer list, and the header is still passed to
            ' the insert.
            Dim ListaDetalle As New List(Of List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues))
            For Each __Detalle As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                ' A new list is created on each pass so every line gets its own. Reusing one list
                ' across iterations would make every element of ListaDetalle the same accumulated
                ' list.
                Dim __campos As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
                With __Detalle
                    ' Identificacion becomes the Partida column; it is passed without CStr and
                    ' tagged ftBigInt.
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Partida", .Identificacion, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftBigInt))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Codigo", .Codigo))
                    ' Cantidad is sent as decimal text, and the next entries map ValorUnitario to
                    ' PrecioUnitario and Importe to PrecioNeto.
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Cantidad", CStr(.Cantidad), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Unidades", .Unidades))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("PrecioUnitario", CStr(.ValorUnitario), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("PrecioNeto", CStr(.Importe), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    ' The line's VAT rate goes to GrupoTasa1 here and again to PrecioTasa1 below.
                    ' Its VAT amount goes to both GrupoImporteTasa1Tint1 and ImporteTasa1, so a
                    ' change to where VAT is read must touch both pairs. The line's single
                    ' Observaciones property is stored as Observaciones1.
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("GrupoTasa1", CStr(.IvaPorciento), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones1", .Observaciones))
                    ' ExcluirDelCFD and ExcluirDeImpresion become "1" or "0" through IIf and CStr,
                    ' like the header flags.
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ExcluirCFD", CStr(IIf(.ExcluirDelCFD = True, 1, 0)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ExcluirDeImpresion", CStr(IIf(.ExcluirDeImpresion = True, 1, 0)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Pedimento", .Pedimento))
                    ' FhaPedimento is passed without CStr and without a field type, unlike the
                    ' header dates, which are tagged ftDate. AduanaPedimento and CuentaPredial are
                    ' plain strings.
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FhaPedimento", .FhaPedimento))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("AduanaPedimento", .AduanaPedimento))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CuentaPredial", .CuentaPredial))
                    ' The line discount percentage goes to DescuentoPorcentaje. Its amount goes to
                    ' DescuentoImporte and again to DescuentoImporteTasa1 further down.
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("DescuentoPorcentaje", CStr(.DescuentoPorciento), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("DescuentoImporte", CStr(.DescuentoImporte), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    ' The IVA amount is stored here under GrupoImporteTasa1Tint1. The IEPS amount
                    ' and rate that follow go under ImporteTint2 and GrupoTasaTint2.
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("GrupoImporteTasa1Tint1", CStr(.IvaImporte), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImporteTint2", CStr(.IepsImporte), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("GrupoTasaTint2", CStr(.IepsPorcentaje), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))

                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("PrecioTasa1", CStr(.IvaPorciento), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImporteTasa1", CStr(.IvaImporte), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))

                    ' Withholdings go under columns whose names differ from the properties.
                    ' IVARetImporte goes to ImpuestoSanAmbientalImporte, IVARetPorcentaje to
                    ' ImpSanAmbientalPorciento, ISRRetImporte to CampoLibre1, IepsRetImporte to
                    ' ImpuestoPorcentaje and IepsRetPorcentaje to ImpuestoSanAmbientalPorciento.
                    ' Code that reads these rows back finds the values only under these column
                    ' names.
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpuestoSanAmbientalImporte", CStr(.IVARetImporte), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpSanAmbientalPorciento", CStr(.IVARetPorcentaje), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    ' The withheld ISR amount lands in CampoLibre1, while its percentage keeps the
                    ' column name ISRRetPorcentaje.
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CampoLibre1", CStr(.ISRRetImporte), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ISRRetPorcentaje", CStr(.ISRRetPorcentaje), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpuestoPorcentaje", CStr(.IepsRetImporte), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpuestoSanAmbientalPorciento", CStr(.IepsRetPorcentaje), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))

                    ' The product or service key and the unit key are copied as plain strings with
                    ' no blank check.
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveProdServ", .ClaveProdServ))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveUnidad", .ClaveUnidad))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("DescuentoImporteTasa1", CStr(.DescuentoImporte), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))

                    ' The line's Observaciones2 to 10 follow the first observation, which was
                    ' stored above as Observaciones1 from the property Observaciones.
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones2", .Observaciones2))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones3", .Observaciones3))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones4", .Observaciones4))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones5", .Observaciones5))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones6", .Observaciones6))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones7", .Observaciones7))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones8", .Observaciones8))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones9", .Observaciones9))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones10", .Observaciones10))
                    ' Each of the ten ExtraNumerico values of a line is always added as decimal
                    ' text, zero included.
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico1", CStr(.ExtraNumerico1), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico2", CStr(.ExtraNumerico2), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico3", CStr(.ExtraNumerico3), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico4", CStr(.ExtraNumerico4), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico5", CStr(.ExtraNumerico5), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico6", CStr(.ExtraNumerico6), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico7", CStr(.ExtraNumerico7), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico8", CStr(.ExtraNumerico8), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico9", CStr(.ExtraNumerico9), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico10", CStr(.ExtraNumerico10), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))

                    ' The transferred VAT and IEPS type strings are copied as they are; the IEPS
                    ' one goes to the column TipoIepsTraslado.
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoIvaTrasladado", .TipoIVATrasladado))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoIepsTraslado", .TipoIEPSTrasladado))
                    ' BaseGravada is stored in the column CampoLibre9.
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CampoLibre9", CStr(.BaseGravada), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("DescripcionLarga", .DescripcionLarga))
                    ' GeneraISH is passed straight through CStr and tagged ftDecimal, rather than
                    ' through the IIf 1/0 pattern used for the exclusion flags above.
                    __campos.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("GeneraISH", CStr(.GeneraISH), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ftDecimal))

                End With
                ' The line list is appended only after all its columns are built, so the order of
                ' ListaDetalle matches the order of Detalle.
                ListaDetalle.Add(__campos)
            Next

            ' All columns go to InsertinBook in one call, with the book chosen by SerieInfo.BookId
            ' and the class's ConnectionString, and the Integer it returns is passed back
            ' unchanged. This method writes nothing before this point, so a failure while building
            ' the lists leaves nothing inserted by it.
            Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(SerieInfo.BookId, ListaEncabezado, ListaDetalle, ConnectionString)

        Catch __ex As Exception

            ' Any exception is rethrown to the caller, whether it came from building the lists or
            ' from InsertinBook. No cleanup or logging happens here.
            Throw __ex

        End Try

    End Function


End Class
