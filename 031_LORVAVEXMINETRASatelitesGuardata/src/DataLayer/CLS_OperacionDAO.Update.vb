' Saves changes to a stored invoice operation. It copies the fields of a CLS_OperacionInfo into a
' header list of column name and value pairs, and builds one such list for each of its detail
' lines. Both go in a single call to Functions.UpdateinBook, together with the operation's stored
' BookId, its Id and the class's ConnectionString. Optional fields are left out of the header when
' they hold an unset value, so the call only receives columns that carry data. The method returns
' the operation's Id when at least one record was reported as updated, and 0 otherwise.
Imports System.Data.SqlClient
Imports Oracle.ManagedDataAccess.Client
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Extensions

Namespace DataLayer

    Partial Public Class CLS_OperacionDAO
        Inherits CLS_BaseDataObject


        ''' <summary>
        ''' OperacionInfo must not be Nothing. Its nested objects ExpedidoEn, Receptor,
        ''' Receptor.DomicilioFical, EntregarA, EntregarA.DomicilioFical and the Detalle collection
        ''' are all dereferenced, so any of them being Nothing raises a NullReferenceException that
        ''' reaches the caller. Being Overridable, a derived DAO can replace the whole mapping.
        ''' </summary>
        Public Overridable Function Update(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
            Try
                ' Holds the count returned by UpdateinBook. Only whether it is greater than zero
                ' affects the result.
                Dim record_count As Integer

                Dim BookName As String = String.Format("{0}{1}", m_BookNamePrefix, OperacionInfo.TipoComprobante.TipoCfd.ToString)

                BookName = String.Format("{0}{1}{2}", BookName, OperacionInfo.FechaFactura.Year.ToString("yy"), OperacionInfo.FechaFactura.Month.ToString("MM"))

                ' The book that is updated is chosen by the BookId already stored on the entity.
                ' The book is not looked up from the entity's other fields here.
                Dim BookId As Integer = OperacionInfo.BookId

                ' Each CLS_FieldValues pairs a book column name with a value. Entries built
                ' without a FieldType argument use whatever default CLS_FieldValues applies.
                ' Numeric, date and DB entries pass their type explicitly, so a new column must
                ' name its type the same way as its neighbours.
                Dim Header As New List(Of CLS_FieldValues)

                ' Inside this block every leading-dot member refers to OperacionInfo. The nested
                ' objects it reaches into are not checked for Nothing.
                With OperacionInfo

                    ' Only the issuing location's name goes here. Its address fields are written
                    ' further down under the Exp-prefixed column names.
                    Header.Add(New CLS_FieldValues("ExpedidoEn", .ExpedidoEn.Nombre))

                    ' Receiver data comes from Receptor, and its address parts come from
                    ' Receptor.DomicilioFical. The one exception is Pais, which is read from
                    ' Receptor itself.
                    Header.Add(New CLS_FieldValues("RFC", .Receptor.RFC))
                    Header.Add(New CLS_FieldValues("NombreComercial", .Receptor.NombreComercial))
                    Header.Add(New CLS_FieldValues("RazonSocial", .Receptor.RazonSocial))
                    Header.Add(New CLS_FieldValues("Calle", .Receptor.DomicilioFical.Calle))
                    Header.Add(New CLS_FieldValues("NoExterior", .Receptor.DomicilioFical.NoExterior))
                    Header.Add(New CLS_FieldValues("NoInterior", .Receptor.DomicilioFical.NoInterior))
                    Header.Add(New CLS_FieldValues("Referencia", .Receptor.DomicilioFical.Referencia))
                    Header.Add(New CLS_FieldValues("Colonia", .Receptor.DomicilioFical.Colonia))
                    Header.Add(New CLS_FieldValues("Localidad", .Receptor.DomicilioFical.Localidad))
                    Header.Add(New CLS_FieldValues("Municipio", .Receptor.DomicilioFical.Municipio))
                    Header.Add(New CLS_FieldValues("Estado", .Receptor.DomicilioFical.Estado))
                    Header.Add(New CLS_FieldValues("Pais", .Receptor.Pais))
                    Header.Add(New CLS_FieldValues("CodigoPostal", .Receptor.DomicilioFical.CodigoPostal))
                    Header.Add(New CLS_FieldValues("Email", .Receptor.Email))

                    Header.Add(New CLS_FieldValues("CondicionesPago", .CondicionesPago))
                    Header.Add(New CLS_FieldValues("MetododePago", .MetodoPago))
                    Header.Add(New CLS_FieldValues("FormadePago", .FormaPago))

                    Header.Add(New CLS_FieldValues("Moneda", .Moneda))
                    ' Paridad is sent as a number, so its value must be numeric rather than
                    ' formatted text.
                    Header.Add(New CLS_FieldValues("Paridad", .Paridad, FieldType.Numeric))
                    ' Convert.ToInt32 turns the rate into a whole number. For a fractional numeric
                    ' value it rounds to the nearest integer with ties going to the even one: 16.4
                    ' gives 16, 16.5 gives 16, and 17.5 gives 18.
                    Header.Add(New CLS_FieldValues("numIVA", Convert.ToInt32(.TasaIva), FieldType.Numeric))
                    Header.Add(New CLS_FieldValues("NodeOrden", .NumeroOrden))

                    ' NumeroControl is checked before it is trimmed, so a Nothing value is
                    ' skipped. A blank or all-space value leaves NoControl out of the header.
                    ' Otherwise the trimmed text is written.
                    If Not String.IsNullOrWhiteSpace(.NumeroControl) Then
                        Header.Add(New CLS_FieldValues("NoControl", .NumeroControl.Trim))
                    End If

                    ' Unlike NumeroControl above, NumeroRemision is always written, even when it
                    ' is Nothing or blank.
                    Header.Add(New CLS_FieldValues("NoRemision", .NumeroRemision))

                    Header.Add(New CLS_FieldValues("MotivoDescuento", .MotivoDescuento))
                    ' The discount is written both as a percentage (deDescuento) and as an amount
                    ' (Descuento). The two values are not checked against each other here.
                    Header.Add(New CLS_FieldValues("deDescuento", .DescuentoPorciento, FieldType.Numeric))
                    Header.Add(New CLS_FieldValues("Descuento", .DescuentoImporte, FieldType.Numeric))
                    ' Column names do not follow the property names. TOT_Importe receives
                    ' Subtotal, TotalaPagar receives TotalImporte and IVACalculado receives
                    ' TotalIva.
                    Header.Add(New CLS_FieldValues("TOT_Importe", .Subtotal, FieldType.Numeric))
                    Header.Add(New CLS_FieldValues("TotalaPagar", .TotalImporte, FieldType.Numeric))
                    Header.Add(New CLS_FieldValues("IVACalculado", .TotalIva, FieldType.Numeric))

                    ' These are the issuing location's address fields. Each one is mapped one to
                    ' one onto an Exp-prefixed column, and LugarExpedicion is included.
                    Header.Add(New CLS_FieldValues("ExpCalle", .ExpedidoEn.Calle))
                    Header.Add(New CLS_FieldValues("ExpNoExterior", .ExpedidoEn.NoExterior))
                    Header.Add(New CLS_FieldValues("ExpNoInterior", .ExpedidoEn.NoInterior))
                    Header.Add(New CLS_FieldValues("ExpReferencia", .ExpedidoEn.Referencia))
                    Header.Add(New CLS_FieldValues("ExpColonia", .ExpedidoEn.Colonia))
                    Header.Add(New CLS_FieldValues("ExpLocalidad", .ExpedidoEn.Localidad))
                    Header.Add(New CLS_FieldValues("ExpMunicipio", .ExpedidoEn.Municipio))
                    Header.Add(New CLS_FieldValues("ExpEstado", .ExpedidoEn.Estado))
                    Header.Add(New CLS_FieldValues("ExpPais", .ExpedidoEn.Pais))
                    Header.Add(New CLS_FieldValues("ExpCodigoPostal", .ExpedidoEn.CodigoPostal))
                    Header.Add(New CLS_FieldValues("ExpLugarExpedicion", .ExpedidoEn.LugarExpedicion))
                    ' The first free-text observation goes into the unnumbered column
                    ' Observaciones, not Observaciones1. The numbered columns 2 to 10 map straight
                    ' to their properties.
                    Header.Add(New CLS_FieldValues("Observaciones", .Observaciones1))
                    Header.Add(New CLS_FieldValues("Observaciones2", .Observaciones2))
                    Header.Add(New CLS_FieldValues("Observaciones3", .Observaciones3))
                    Header.Add(New CLS_FieldValues("Observaciones4", .Observaciones4))
                    Header.Add(New CLS_FieldValues("Observaciones5", .Observaciones5))
                    Header.Add(New CLS_FieldValues("Observaciones6", .Observaciones6))
                    Header.Add(New CLS_FieldValues("Observaciones7", .Observaciones7))
                    Header.Add(New CLS_FieldValues("Observaciones8", .Observaciones8))
                    Header.Add(New CLS_FieldValues("Observaciones9", .Observaciones9))
                    Header.Add(New CLS_FieldValues("Observaciones10", .Observaciones10))

                    ' The ten extra numeric slots map one to one: ExtraNumeroN goes to
                    ' ExtraNumericoN for N from 1 to 10.
                    Header.Add(New CLS_FieldValues("ExtraNumerico1", .ExtraNumerico1, FieldType.Numeric))
                    Header.Add(New CLS_FieldValues("ExtraNumerico2", .ExtraNumerico2, FieldType.Numeric))
                    Header.Add(New CLS_FieldValues("ExtraNumerico3", .ExtraNumerico3, FieldType.Numeric))
                    Header.Add(New CLS_FieldValues("ExtraNumerico4", .ExtraNumerico4, FieldType.Numeric))
                    Header.Add(New CLS_FieldValues("ExtraNumerico5", .ExtraNumerico5, FieldType.Numeric))
                    Header.Add(New CLS_FieldValues("ExtraNumerico6", .ExtraNumerico6, FieldType.Numeric))
                    Header.Add(New CLS_FieldValues("ExtraNumerico7", .ExtraNumerico7, FieldType.Numeric))
                    Header.Add(New CLS_FieldValues("ExtraNumerico8", .ExtraNumerico8, FieldType.Numeric))
                    Header.Add(New CLS_FieldValues("ExtraNumerico9", .ExtraNumerico9, FieldType.Numeric))
                    Header.Add(New CLS_FieldValues("ExtraNumerico10", .ExtraNumerico10, FieldType.Numeric))

                    ' Taxable bases are split by rate suffix 0, 10 and 15. IVA amounts are written
                    ' only for the 10 and 15 rates, in Iva10 and Iva15.
                    Header.Add(New CLS_FieldValues("Gravable0", .TotalGravado0, FieldType.Numeric))
                    Header.Add(New CLS_FieldValues("Gravable10", .TotalGravado10, FieldType.Numeric))
                    Header.Add(New CLS_FieldValues("Gravable15", .TotalGravado15, FieldType.Numeric))

                    Header.Add(New CLS_FieldValues("Iva10", .TotalIva10, FieldType.Numeric))
                    Header.Add(New CLS_FieldValues("Iva15", .TotalIva15, FieldType.Numeric))

                    ' Withheld ISR and IVA are written as numbers under Retencion-prefixed column
                    ' names.
                    Header.Add(New CLS_FieldValues("RetencionISR", .IsrRetenido, FieldType.Numeric))
                    Header.Add(New CLS_FieldValues("RetencionIVA", .IvaRetenido, FieldType.Numeric))

                    Header.Add(New CLS_FieldValues("ISHPorciento", .ISHPorciento, FieldType.Numeric))
                    Header.Add(New CLS_FieldValues("ISHImporte", .ISHImporte, FieldType.Numeric))

                    ' Each local withheld tax and each local transferred tax is written as three
                    ' columns: description (text), rate and amount (both numeric).
                    Header.Add(New CLS_FieldValues("ImpLocRetenidoDesc", .ImpLocRetenidoDescripcion))
                    Header.Add(New CLS_FieldValues("ImpLocRetenidoTasa", .ImpLocRetenidoTasa, FieldType.Numeric))
                    Header.Add(New CLS_FieldValues("ImpLocRetenidoImporte", .ImpLocRetenidoImporte, FieldType.Numeric))

                    Header.Add(New CLS_FieldValues("ImpLocTrasladoDesc", .ImpLocTrasladoDescripcion))
                    Header.Add(New CLS_FieldValues("ImpLocTrasladoTasa", .ImpLocTrasladoTasa, FieldType.Numeric))
                    Header.Add(New CLS_FieldValues("ImpLocTrasladoImporte", .ImpLocTrasladoImporte, FieldType.Numeric))

                    ' ClaveCliente comes from the receiver. The delivery party EntregarA
                    ' contributes only four columns: its commercial name, legal name, colonia and
                    ' estado.
                    Header.Add(New CLS_FieldValues("ClaveCliente", .Receptor.ClaveCliente))
                    Header.Add(New CLS_FieldValues("EntregarANombre", .EntregarA.NombreComercial))
                    Header.Add(New CLS_FieldValues("EntregarARazonSocial", .EntregarA.RazonSocial))
                    Header.Add(New CLS_FieldValues("EntregarAColonia", .EntregarA.DomicilioFical.Colonia))
                    Header.Add(New CLS_FieldValues("EntregarAEstado", .EntregarA.DomicilioFical.Estado))
                    Header.Add(New CLS_FieldValues("NumCtaPago", .NumCtaPago))
                    Header.Add(New CLS_FieldValues("FolioFiscalOrig", .FolioFiscalOriginal))
                    Header.Add(New CLS_FieldValues("SerieFolioFiscalOrig", .SerieFolioFiscalOriginal))

                    ' A date is written only when it is strictly after 1 January 1950. An unset
                    ' Date (Date.MinValue, year 1) is therefore left out of the header instead of
                    ' being stored. A value of exactly 1950-01-01 is also skipped.
                    If .FechaFolioFiscalOriginal > New Date(1950, 1, 1) Then
                        Header.Add(New CLS_FieldValues("FechaFolioFiscalOrig", .FechaFolioFiscalOriginal, FieldType.DateTime))
                    End If

                    Header.Add(New CLS_FieldValues("MontoFolioFiscalOrig", .MontoFolioFiscalOriginal, FieldType.Numeric))
                    Header.Add(New CLS_FieldValues("NumRegIdTrib", .NumRegIdTrib))
                    Header.Add(New CLS_FieldValues("ResidenciaFiscal", .ResidenciaFiscal))
                    Header.Add(New CLS_FieldValues("UUIDCFDIRelacionado", .UUIDCFDIRelacionado))
                    Header.Add(New CLS_FieldValues("TipoRelacionCFDIRelacionado", .TipoRelacionCFDIRelacionado))
                    Header.Add(New CLS_FieldValues("UsoCFDI", .UsoCFDI))

                    ' These optional text fields use IsNullOrEmpty, not IsNullOrWhiteSpace. A
                    ' value of two spaces is still written, while Nothing or "" leaves the column
                    ' out.
                    If Not String.IsNullOrEmpty(.FolioNumber) Then
                        Header.Add(New CLS_FieldValues("FolioNumber", .FolioNumber))
                    End If

                    If Not String.IsNullOrEmpty(.FolioSerie) Then
                        Header.Add(New CLS_FieldValues("FolioSerie", .FolioSerie))
                    End If

                    ' InvoiceDate follows the same 1950 cut-off as FechaFolioFiscalOriginal, so an
                    ' unset invoice date is not sent.
                    If .InvoiceDate > New Date(1950, 1, 1) Then
                        Header.Add(New CLS_FieldValues("InvoiceDate", .InvoiceDate, FieldType.DateTime))
                    End If

                    If Not String.IsNullOrEmpty(.PDFFile) Then
                        Header.Add(New CLS_FieldValues("PDFFile", .PDFFile))
                    End If

                    If Not String.IsNullOrEmpty(.Pago) Then
                        Header.Add(New CLS_FieldValues("Pago", .Pago))
                    End If

                    ' Departamento is always written, even when empty. CveCtaContable is written
                    ' only when it is non-empty.
                    Header.Add(New CLS_FieldValues("Departamento", .Departamento))
                    If Not String.IsNullOrEmpty(.CveCtaContable) Then
                        Header.Add(New CLS_FieldValues("CveCtaContable", .CveCtaContable))
                    End If
                    ' Propina is always written, even when zero. This differs from GranTotal just
                    ' below.
                    Header.Add(New CLS_FieldValues("Propina", .Propina, FieldType.Numeric))

                    ' GranTotal is sent only when it is positive. For example, 0 or -5 leaves the
                    ' column out, while 120.50 is written.
                    If OperacionInfo.GranTotal > 0D Then
                        Header.Add(New CLS_FieldValues("GranTotal", .GranTotal, FieldType.Numeric))
                    End If

                    Header.Add(New CLS_FieldValues("UUID", .UUID))

                    Header.Add(New CLS_FieldValues("cxcFolioPoliza", .cxcFolioPoliza))
                    Header.Add(New CLS_FieldValues("cxcFolioPolizaCanc", .cxcFolioPolizaCanc))
                    ' CveCtaContablePago is passed with FieldType.DB, the same type used for
                    ' ClaveProducto in the detail rows. Its handling is decided by CLS_FieldValues
                    ' and UpdateinBook.
                    Header.Add(New CLS_FieldValues("CveCtaContablePago", .CveCtaContablePago, FieldType.DB))

                    ' Observaciones11 to 25 map one to one onto columns of the same names.
                    Header.Add(New CLS_FieldValues("Observaciones11", .Observaciones11))
                    Header.Add(New CLS_FieldValues("Observaciones12", .Observaciones12))
                    Header.Add(New CLS_FieldValues("Observaciones13", .Observaciones13))
                    Header.Add(New CLS_FieldValues("Observaciones14", .Observaciones14))
                    Header.Add(New CLS_FieldValues("Observaciones15", .Observaciones15))
                    Header.Add(New CLS_FieldValues("Observaciones16", .Observaciones16))
                    Header.Add(New CLS_FieldValues("Observaciones17", .Observaciones17))
                    Header.Add(New CLS_FieldValues("Observaciones18", .Observaciones18))
                    Header.Add(New CLS_FieldValues("Observaciones19", .Observaciones19))
                    Header.Add(New CLS_FieldValues("Observaciones20", .Observaciones20))

                    Header.Add(New CLS_FieldValues("Observaciones21", .Observaciones21))
                    Header.Add(New CLS_FieldValues("Observaciones22", .Observaciones22))
                    Header.Add(New CLS_FieldValues("Observaciones23", .Observaciones23))
                    Header.Add(New CLS_FieldValues("Observaciones24", .Observaciones24))
                    Header.Add(New CLS_FieldValues("Observaciones25", .Observaciones25))

                    ' The Boolean becomes 1 or 0 for a numeric column. IIf evaluates both branches
                    ' and returns Object, which CLS_FieldValues receives as the value.
                    Header.Add(New CLS_FieldValues("GenNotaAnticipo", IIf(.GenNotaAnticipo, 1, 0), FieldType.Numeric))
                    Header.Add(New CLS_FieldValues("EstadoPagado", .EstadoPagado, FieldType.Numeric))

                    ' IDCliente is written from the operation itself, separately from the
                    ' receiver's ClaveCliente written earlier.
                    Header.Add(New CLS_FieldValues("IDCliente", .IDCliente, FieldType.Numeric))

                    Header.Add(New CLS_FieldValues("ImpSanAmbientalPorciento", .ImpSanAmbientalPorciento, FieldType.Numeric))
                    Header.Add(New CLS_FieldValues("ImpSanAmbientalImporte", .ImpSanAmbientalImporte, FieldType.Numeric))

                    ' ImpuestosLocales is passed without a FieldType, so it gets the default type.
                    Header.Add(New CLS_FieldValues("ImpuestosLocales", .ImpuestosLocales))

                End With

                ' Detail holds one inner list per detail line, in the order of
                ' OperacionInfo.Detalle. An empty Detalle still sends the header, with an empty
                ' detail list.
                Dim Detail As New List(Of List(Of CLS_FieldValues))

                ' A Nothing Detalle collection makes this loop throw before UpdateinBook is
                ' reached, so nothing is updated.
                For Each reg As CLS_OperacionDetalleInfo In OperacionInfo.Detalle

                    ' A fresh list per line keeps each detail row's fields separate. Reusing one
                    ' list would make every row share the same entries.
                    Dim row As New List(Of CLS_FieldValues)

                    With reg
                        ' ClaveProducto takes the line's Identificacion and is typed DB. The
                        ' separate Codigo property goes into the Codigo column.
                        row.Add(New CLS_FieldValues("ClaveProducto", .Identificacion, FieldType.DB))
                        row.Add(New CLS_FieldValues("Codigo", .Codigo))
                        row.Add(New CLS_FieldValues("Cantidad", .Cantidad, FieldType.Numeric))
                        row.Add(New CLS_FieldValues("Medida", .Unidades))
                        row.Add(New CLS_FieldValues("Descripcion", .Descripcion))
                        row.Add(New CLS_FieldValues("ValorUnitario", .ValorUnitario, FieldType.Numeric))
                        row.Add(New CLS_FieldValues("Importe", .Importe, FieldType.Numeric))
                        ' IvaPorciento feeds two columns, IVA here and IvaPorcientoDET below.
                        ' IvaImporte likewise feeds CantIVADet and IvaImporteDET. A change to
                        ' either mapping has to cover both columns.
                        row.Add(New CLS_FieldValues("IVA", .IvaPorciento, FieldType.Numeric))

                        row.Add(New CLS_FieldValues("ObservacionesDET", .Observaciones))
                        ' Both exclusion flags are stored as 1 or 0. Here 1 means the line is
                        ' excluded from the CFD or from printing.
                        row.Add(New CLS_FieldValues("ExcluirDelCFD", IIf(.ExcluirDelCFD, 1, 0), FieldType.Numeric))
                        row.Add(New CLS_FieldValues("ExcluirDeImpresion", IIf(.ExcluirDeImpresion, 1, 0), FieldType.Numeric))

                        row.Add(New CLS_FieldValues("Pedimento", .Pedimento))
                        ' FhaPedimento is passed with the default type and no date cut-off, unlike
                        ' the header dates, which use FieldType.DateTime and the 1950 check.
                        row.Add(New CLS_FieldValues("FhaPedimento", .FhaPedimento))
                        row.Add(New CLS_FieldValues("Aduana", .AduanaPedimento))

                        row.Add(New CLS_FieldValues("CuentaPredial", .CuentaPredial))

                        ' DescuentoImporte is written to both CantDstoDet and DescuentoDET further
                        ' down, so those two columns always carry the same amount.
                        row.Add(New CLS_FieldValues("PorcDstoDet", .DescuentoPorciento, FieldType.Numeric))
                        row.Add(New CLS_FieldValues("CantDstoDet", .DescuentoImporte, FieldType.Numeric))

                        row.Add(New CLS_FieldValues("CantIVADet", .IvaImporte, FieldType.Numeric))

                        row.Add(New CLS_FieldValues("IepsImporteDET", .IepsImporte, FieldType.Numeric))
                        row.Add(New CLS_FieldValues("IepsPorcentajeDET", .IepsPorcentaje, FieldType.Numeric))

                        row.Add(New CLS_FieldValues("IvaPorcientoDET", .IvaPorciento, FieldType.Numeric))
                        row.Add(New CLS_FieldValues("IvaImporteDET", .IvaImporte, FieldType.Numeric))

                        ' Each withheld tax is written as an amount and a percentage column pair:
                        ' IVA, ISR and IEPS.
                        row.Add(New CLS_FieldValues("IVARetImporteDET", .IVARetImporte, FieldType.Numeric))
                        row.Add(New CLS_FieldValues("IVARetPorcentajeDET", .IVARetPorcentaje, FieldType.Numeric))

                        row.Add(New CLS_FieldValues("IsrRetImporteDET", .ISRRetImporte, FieldType.Numeric))
                        row.Add(New CLS_FieldValues("IsrRetPorcentajeDET", .ISRRetPorcentaje, FieldType.Numeric))

                        row.Add(New CLS_FieldValues("IepsRetImporteDET", .IepsRetImporte, FieldType.Numeric))
                        row.Add(New CLS_FieldValues("IepsRetPorcentajeDET", .IepsRetPorcentaje, FieldType.Numeric))

                        ' The catalogue keys for product/service and unit are passed as text.
                        row.Add(New CLS_FieldValues("ClaveProdServ", .ClaveProdServ))
                        row.Add(New CLS_FieldValues("ClaveUnidad", .ClaveUnidad))

                        row.Add(New CLS_FieldValues("DescuentoDET", .DescuentoImporte, FieldType.Numeric))

                        row.Add(New CLS_FieldValues("ObservacionesDET2", .Observaciones2))
                        row.Add(New CLS_FieldValues("ObservacionesDET3", .Observaciones3))
                        row.Add(New CLS_FieldValues("ObservacionesDET4", .Observaciones4))
                        row.Add(New CLS_FieldValues("ObservacionesDET5", .Observaciones5))
                        row.Add(New CLS_FieldValues("ObservacionesDET6", .Observaciones6))
                        row.Add(New CLS_FieldValues("ObservacionesDET7", .Observaciones7))
                        row.Add(New CLS_FieldValues("ObservacionesDET8", .Observaciones8))
                        row.Add(New CLS_FieldValues("ObservacionesDET9", .Observaciones9))
                        row.Add(New CLS_FieldValues("ObservacionesDET10", .Observaciones10))

                        row.Add(New CLS_FieldValues("ExtraNumericoDET1", .ExtraNumerico1, FieldType.Numeric))
                        row.Add(New CLS_FieldValues("ExtraNumericoDET2", .ExtraNumerico2, FieldType.Numeric))
                        row.Add(New CLS_FieldValues("ExtraNumericoDET3", .ExtraNumerico3, FieldType.Numeric))
                        row.Add(New CLS_FieldValues("ExtraNumericoDET4", .ExtraNumerico4, FieldType.Numeric))
                        row.Add(New CLS_FieldValues("ExtraNumericoDET5", .ExtraNumerico5, FieldType.Numeric))
                        row.Add(New CLS_FieldValues("ExtraNumericoDET6", .ExtraNumerico6, FieldType.Numeric))
                        row.Add(New CLS_FieldValues("ExtraNumericoDET7", .ExtraNumerico7, FieldType.Numeric))
                        row.Add(New CLS_FieldValues("ExtraNumericoDET8", .ExtraNumerico8, FieldType.Numeric))
                        row.Add(New CLS_FieldValues("ExtraNumericoDET9", .ExtraNumerico9, FieldType.Numeric))
                        row.Add(New CLS_FieldValues("ExtraNumericoDET10", .ExtraNumerico10, FieldType.Numeric))

                        ' The transferred IVA and IEPS type values are written as text alongside
                        ' the numeric rates above.
                        row.Add(New CLS_FieldValues("TipoIVATrasladado", .TipoIVATrasladado))
                        row.Add(New CLS_FieldValues("TipoIEPSTrasladado", .TipoIEPSTrasladado))

                        row.Add(New CLS_FieldValues("BaseGravada", .BaseGravada, FieldType.Numeric))

                        row.Add(New CLS_FieldValues("DescripcionLarga", .DescripcionLarga))

                        ' GeneraISH is sent as a number, written as-is from the line's value.
                        row.Add(New CLS_FieldValues("GeneraISH", .GeneraISH, FieldType.Numeric))

                    End With

                    ' The row is added only after all its fields are set, so Detail never holds a
                    ' partial row.
                    Detail.Add(row)

                Next

                ' All header and detail data goes to the book in this single call, addressed by
                ' BookId and OperacionInfo.Id. Nothing is written before this point, so an
                ' exception while building the lists leaves the stored data untouched.
                record_count = Functions.UpdateinBook(BookId, Header, Detail, OperacionInfo.Id, ConnectionString)

                ' For example, a record_count of 1 with Id 42 gives 42, and a record_count of 0
                ' gives 0. IIf yields an Object that is converted to Integer on return. A caller
                ' cannot tell a failed update apart from an operation whose Id is 0.
                Dim Id = IIf(record_count > 0, OperacionInfo.Id, 0)

                Return Id

            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class

End Namespace
