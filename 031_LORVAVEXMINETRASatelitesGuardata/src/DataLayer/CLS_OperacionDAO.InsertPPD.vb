' Turns one operation record and its detail lines into column-name/value lists and hands them to
' InsertinBook, whose Integer result becomes the return value. Insert reads the header properties
' of a CLS_OperacionInfo, including its receptor, issuing location, delivery party, totals and tax
' amounts, and free-text and numeric extras. Each property becomes a CLS_FieldValues pair in one
' header list. Each element of Detalle becomes its own list of pairs, and those lists are
' collected in order. Some header columns are left out of the list when their value is empty, a
' default date or not positive.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer


Namespace DataLayer
Partial Public Class CLS_OperacionDAO
    Inherits Facturak.CLS_BaseDataObject

#Region "Metodo Add para PPD"
    ''' <summary>
    ''' Builds the header list, then one list per detail line, and inserts both into the book
    ''' identified by OperacionInfo.Serie.BookId using the class's ConnectionString. The caller must
    ''' supply non-Nothing TipoComprobante, Serie, Receptor (with DomicilioFical), ExpedidoEn,
    ''' EntregarA (with DomicilioFical) and Detalle, because all of them are dereferenced without
    ''' checks. The result is the Integer InsertinBook returns.
    ''' </summary>
    Public Overridable Function Insert(ByVal OperacionInfo As Facturak.CLS_OperacionInfo) As Integer
        ' The Catch only rethrows, so a NullReferenceException from a missing nested object, or
        ' any failure inside InsertinBook, reaches the caller unchanged in type; nothing is logged
        ' or undone here.
        Try
            ' Year and month come from FechaFactura and are used only to compose pBookName below.
            Dim pYear As String = OperacionInfo.FechaFactura.Year.ToString
            ' PadLeft forces a two-digit month, so month 7 becomes "07" while month 12 stays "12",
            ' keeping the composed name a fixed width in its month part.
            Dim pMonth As String = OperacionInfo.FechaFactura.Month.ToString.PadLeft(2, "0")

            ' The String array fills placeholders {0} to {3} in order: m_BookNamePrefix, the CStr
            ' text of TipoComprobante.TipoCfd, the year digits and the padded month. For example,
            ' with TipoCfd text "1" and month 7 the result is the prefix followed by "1", the year
            ' and "07".
            Dim pBookName As String = String.Format("{0}{1}{2}{3}", New String() {m_BookNamePrefix, CStr(OperacionInfo.TipoComprobante.TipoCfd), pYear, pMonth})

            'Creamos el array que almacenará los campos que vamos a insertar
            Dim wOperaciones As New List(Of CLS_FieldValues)

            ' The first argument of each CLS_FieldValues is the target column name and the second
            ' is the source value. The two need not match: TOT_Importe is filled from Subtotal and
            ' TotalaPagar from TotalImporte. Renaming a property therefore does not rename its
            ' column.
            With OperacionInfo
                ' Only ExpedidoEn.Nombre is read here, while the remaining ExpedidoEn address
                ' fields are added further down under the Exp-prefixed columns.
                wOperaciones.Add(New CLS_FieldValues("ExpedidoEn", .ExpedidoEn.Nombre))
                wOperaciones.Add(New CLS_FieldValues("RFC", .Receptor.RFC))
                wOperaciones.Add(New CLS_FieldValues("NombreComercial", .Receptor.NombreComercial))
                wOperaciones.Add(New CLS_FieldValues("RazonSocial", .Receptor.RazonSocial))
                wOperaciones.Add(New CLS_FieldValues("Calle", .Receptor.DomicilioFical.Calle))
                wOperaciones.Add(New CLS_FieldValues("NoExterior", .Receptor.DomicilioFical.NoExterior))
                wOperaciones.Add(New CLS_FieldValues("NoInterior", .Receptor.DomicilioFical.NoInterior))
                wOperaciones.Add(New CLS_FieldValues("Referencia", .Receptor.DomicilioFical.Referencia))
                wOperaciones.Add(New CLS_FieldValues("Colonia", .Receptor.DomicilioFical.Colonia))
                wOperaciones.Add(New CLS_FieldValues("Localidad", .Receptor.DomicilioFical.Localidad))
                wOperaciones.Add(New CLS_FieldValues("Municipio", .Receptor.DomicilioFical.Municipio))
                wOperaciones.Add(New CLS_FieldValues("Estado", .Receptor.DomicilioFical.Estado))
                wOperaciones.Add(New CLS_FieldValues("Pais", .Receptor.Pais))
                wOperaciones.Add(New CLS_FieldValues("CodigoPostal", .Receptor.DomicilioFical.CodigoPostal))
                wOperaciones.Add(New CLS_FieldValues("Email", .Receptor.Email))
                wOperaciones.Add(New CLS_FieldValues("CondicionesPago", .CondicionesPago))
                wOperaciones.Add(New CLS_FieldValues("MetododePago", .MetodoPago))
                wOperaciones.Add(New CLS_FieldValues("FormadePago", .FormaPago))
                wOperaciones.Add(New CLS_FieldValues("Moneda", .Moneda))
                wOperaciones.Add(New CLS_FieldValues("Paridad", .Paridad, FieldType.Converted)) 'Habría que ver si este paso no se hace desde CMinetra
                ' For a numeric rate, Convert.ToInt32 rounds to the nearest integer and sends
                ' halves to the even neighbour. A rate of 16.4 is therefore stored as 16, and 16.5
                ' also becomes 16.
                wOperaciones.Add(New CLS_FieldValues("numIVA", Convert.ToInt32(.TasaIva), FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("NodeOrden", .NumeroOrden))
                wOperaciones.Add(New CLS_FieldValues("NoControl", .NumeroControl))
                wOperaciones.Add(New CLS_FieldValues("NoRemision", .NumeroControl))
                wOperaciones.Add(New CLS_FieldValues("MotivoDescuento", .MotivoDescuento))
                wOperaciones.Add(New CLS_FieldValues("deDescuento", .DescuentoPorciento, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("Descuento", .DescuentoImporte, FieldType.Converted))
                ' Pairs built with FieldType.Converted carry monetary and numeric values. Pairs
                ' built without a third argument use whatever the two-argument constructor
                ' assigns.
                wOperaciones.Add(New CLS_FieldValues("TOT_Importe", .Subtotal, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("TotalaPagar", .TotalImporte, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("IVACalculado", .TotalIva, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("ExpCalle", .ExpedidoEn.Calle))
                wOperaciones.Add(New CLS_FieldValues("ExpNoExterior", .ExpedidoEn.NoExterior))
                wOperaciones.Add(New CLS_FieldValues("ExpNoInterior", .ExpedidoEn.NoInterior))
                wOperaciones.Add(New CLS_FieldValues("ExpReferencia", .ExpedidoEn.Referencia))
                wOperaciones.Add(New CLS_FieldValues("ExpColonia", .ExpedidoEn.Colonia))
                wOperaciones.Add(New CLS_FieldValues("ExpLocalidad", .ExpedidoEn.Localidad))
                wOperaciones.Add(New CLS_FieldValues("ExpMunicipio", .ExpedidoEn.Municipio))
                wOperaciones.Add(New CLS_FieldValues("ExpEstado", .ExpedidoEn.Estado))
                wOperaciones.Add(New CLS_FieldValues("ExpPais", .ExpedidoEn.Pais))
                wOperaciones.Add(New CLS_FieldValues("ExpCodigoPostal", .ExpedidoEn.CodigoPostal))
                wOperaciones.Add(New CLS_FieldValues("ExpLugarExpedicion", .ExpedidoEn.LugarExpedicion))
                wOperaciones.Add(New CLS_FieldValues("Observaciones", .Observaciones1))
                wOperaciones.Add(New CLS_FieldValues("Observaciones2", .Observaciones2))
                wOperaciones.Add(New CLS_FieldValues("Observaciones3", .Observaciones3))
                wOperaciones.Add(New CLS_FieldValues("Observaciones4", .Observaciones4))
                wOperaciones.Add(New CLS_FieldValues("Observaciones5", .Observaciones5))
                wOperaciones.Add(New CLS_FieldValues("Observaciones6", .Observaciones6))
                wOperaciones.Add(New CLS_FieldValues("Observaciones7", .Observaciones7))
                wOperaciones.Add(New CLS_FieldValues("Observaciones8", .Observaciones8))
                wOperaciones.Add(New CLS_FieldValues("Observaciones9", .Observaciones9))
                wOperaciones.Add(New CLS_FieldValues("Observaciones10", .Observaciones10))
                wOperaciones.Add(New CLS_FieldValues("ExtraNumerico1", .ExtraNumerico1, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("ExtraNumerico2", .ExtraNumerico2, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("ExtraNumerico3", .ExtraNumerico3, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("ExtraNumerico4", .ExtraNumerico4, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("ExtraNumerico5", .ExtraNumerico5, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("ExtraNumerico6", .ExtraNumerico6, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("ExtraNumerico7", .ExtraNumerico7, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("ExtraNumerico8", .ExtraNumerico8, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("ExtraNumerico9", .ExtraNumerico9, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("ExtraNumerico10", .ExtraNumerico10, FieldType.Converted))
                ' The taxable bases for the 0, 10 and 15 rates go into separate columns. The tax
                ' amounts for the 10 and 15 rates follow in Iva10 and Iva15.
                wOperaciones.Add(New CLS_FieldValues("Gravable0", .TotalGravado0, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("Gravable10", .TotalGravado10, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("Gravable15", .TotalGravado15, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("Iva10", .TotalIva10, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("Iva15", .TotalIva15, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("RetencionISR", .IsrRetenido, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("RetencionIVA", .IvaRetenido, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("ISHPorciento", .ISHPorciento, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("ISHImporte", .ISHImporte, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("ImpLocRetenidoDesc", .ImpLocRetenidoDescripcion))
                wOperaciones.Add(New CLS_FieldValues("ImpLocRetenidoTasa", .ImpLocRetenidoTasa, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("ImpLocRetenidoImporte", .ImpLocRetenidoImporte, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("ImpLocTrasladoDesc", .ImpLocTrasladoDescripcion))
                wOperaciones.Add(New CLS_FieldValues("ImpLocTrasladoTasa", .ImpLocTrasladoTasa, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("ImpLocTrasladoImporte", .ImpLocTrasladoImporte, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("ClaveCliente", .Receptor.ClaveCliente))
                wOperaciones.Add(New CLS_FieldValues("EntregarANombre", .EntregarA.NombreComercial))
                wOperaciones.Add(New CLS_FieldValues("EntregarARazonSocial", .EntregarA.RazonSocial))
                wOperaciones.Add(New CLS_FieldValues("EntregarAColonia", .EntregarA.DomicilioFical.Colonia))
                wOperaciones.Add(New CLS_FieldValues("EntregarAEstado", .EntregarA.DomicilioFical.Estado))
                wOperaciones.Add(New CLS_FieldValues("NumCtaPago", .NumCtaPago))
                wOperaciones.Add(New CLS_FieldValues("FolioFiscalOrig", .FolioFiscalOriginal))
                wOperaciones.Add(New CLS_FieldValues("SerieFolioFiscalOrig", .SerieFolioFiscalOriginal))
                ' A DateTime that was never set holds its default value, which falls before the
                ' cutoff. The column is then left out of the list entirely instead of being
                ' written with a meaningless date. Dates that pass the check are sent with
                ' FieldType.StringValue.
                If .FechaFolioFiscalOriginal > New DateTime(1950, 1, 1) Then
                    wOperaciones.Add(New CLS_FieldValues("FechaFolioFiscalOrig", .FechaFolioFiscalOriginal, FieldType.StringValue))
                End If
                ' MontoFolioFiscalOrig is always added, even when the date check above excluded
                ' FechaFolioFiscalOrig.
                wOperaciones.Add(New CLS_FieldValues("MontoFolioFiscalOrig", .MontoFolioFiscalOriginal, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("NumRegIdTrib", .NumRegIdTrib))
                wOperaciones.Add(New CLS_FieldValues("ResidenciaFiscal", .ResidenciaFiscal))
                wOperaciones.Add(New CLS_FieldValues("UUIDCFDIRelacionado", .UUIDCFDIRelacionado))
                wOperaciones.Add(New CLS_FieldValues("TipoRelacionCFDIRelacionado", .TipoRelacionCFDIRelacionado))
                wOperaciones.Add(New CLS_FieldValues("UsoCFDI", .UsoCFDI))
                ' IIf maps the Boolean to 1 or 0 before it is passed as a Converted value. IIf
                ' returns Object, so the stored value is a boxed Integer.
                wOperaciones.Add(New CLS_FieldValues("IsGenerated", IIf(.IsGenerated, 1, 0), FieldType.Converted))
                ' FolioNumber, FolioSerie, PDFFile, Pago and CveCtaContable are only added when
                ' they hold text. A Nothing or empty string omits the column rather than writing
                ' an empty value. The unconditional fields around them, such as Departamento and
                ' UUID, are always sent.
                If Not String.IsNullOrEmpty(.FolioNumber) Then
                    wOperaciones.Add(New CLS_FieldValues("FolioNumber", .FolioNumber))
                End If
                If Not String.IsNullOrEmpty(.FolioSerie) Then
                    wOperaciones.Add(New CLS_FieldValues("FolioSerie", .FolioSerie))
                End If
                ' InvoiceDate follows the same cutoff rule as FechaFolioFiscalOrig: a default date
                ' leaves the column out, and a real date is sent as FieldType.StringValue.
                If .InvoiceDate > New DateTime(1950, 1, 1) Then
                    wOperaciones.Add(New CLS_FieldValues("InvoiceDate", .InvoiceDate, FieldType.StringValue))
                End If
                If Not String.IsNullOrEmpty(.PDFFile) Then
                    wOperaciones.Add(New CLS_FieldValues("PDFFile", .PDFFile))
                End If
                If Not String.IsNullOrEmpty(.Pago) Then
                    wOperaciones.Add(New CLS_FieldValues("Pago", .Pago))
                End If
                wOperaciones.Add(New CLS_FieldValues("Departamento", .Departamento))
                If Not String.IsNullOrEmpty(.CveCtaContable) Then
                    wOperaciones.Add(New CLS_FieldValues("CveCtaContable", .CveCtaContable))
                End If
                ' UUID is added even when empty, unlike the guarded folio and file fields above.
                wOperaciones.Add(New CLS_FieldValues("UUID", .UUID))
                wOperaciones.Add(New CLS_FieldValues("cxcFolioPoliza", .cxcFolioPoliza))
                wOperaciones.Add(New CLS_FieldValues("cxcFolioPolizaCanc", .cxcFolioPolizaCanc))
                ' CveCtaContablePago is the only header field tagged FieldType.Numerico. On the
                ' detail side the same tag is used for ClaveProducto.
                wOperaciones.Add(New CLS_FieldValues("CveCtaContablePago", .CveCtaContablePago, FieldType.Numerico))
                wOperaciones.Add(New CLS_FieldValues("Propina", .Propina, FieldType.Converted))
                ' GranTotal is only sent when it is greater than zero, so a zero or negative total
                ' omits the column. For example, 0 is not sent and 1250.5 is sent.
                If OperacionInfo.GranTotal > 0 Then
                    wOperaciones.Add(New CLS_FieldValues("GranTotal", .GranTotal, FieldType.Converted))
                End If
                wOperaciones.Add(New CLS_FieldValues("Observaciones11", .Observaciones11))
                wOperaciones.Add(New CLS_FieldValues("Observaciones12", .Observaciones12))
                wOperaciones.Add(New CLS_FieldValues("Observaciones13", .Observaciones13))
                wOperaciones.Add(New CLS_FieldValues("Observaciones14", .Observaciones14))
                wOperaciones.Add(New CLS_FieldValues("Observaciones15", .Observaciones15))
                ' GenNotaAnticipo uses the same 1/0 mapping as IsGenerated.
                wOperaciones.Add(New CLS_FieldValues("GenNotaAnticipo", IIf(.GenNotaAnticipo, 1, 0), FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("EstadoPagado", .EstadoPagado, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("IDCliente", .IDCliente, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("ImpSanAmbientalPorciento", .ImpSanAmbientalPorciento, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("ImpSanAmbientalImporte", .ImpSanAmbientalImporte, FieldType.Converted))
                wOperaciones.Add(New CLS_FieldValues("ImpuestosLocales", .ImpuestosLocales))
            End With

            'Generamos el array de detalles agregando los detalles de cada pedido

            Dim fldValList As List(Of List(Of CLS_FieldValues)) = New List(Of List(Of CLS_FieldValues))
            ' The variable is declared once, but a new list is created for every detail line.
            ' fldValList keeps a reference to each list, so clearing and reusing a single list
            ' would leave every entry pointing at the last line's values.
            Dim wDetalles As List(Of CLS_FieldValues)
            ' An empty Detalle produces an empty fldValList, and the header list is still passed
            ' to InsertinBook. A Detalle of Nothing throws on entering the loop.
            For Each wDetInfo As Facturak.CLS_OperacionDetalleInfo In OperacionInfo.Detalle

                wDetalles = New List(Of CLS_FieldValues)
                With wDetInfo
                    ' The ClaveProducto column is filled from the Identificacion property and
                    ' tagged FieldType.Numerico. The separate Codigo column carries the Codigo
                    ' property.
                    wDetalles.Add(New CLS_FieldValues("ClaveProducto", .Identificacion, FieldType.Numerico))
                    wDetalles.Add(New CLS_FieldValues("Codigo", .Codigo))
                    wDetalles.Add(New CLS_FieldValues("Cantidad", .Cantidad, FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("Medida", .Unidades))
                    wDetalles.Add(New CLS_FieldValues("Descripcion", .Descripcion))
                    wDetalles.Add(New CLS_FieldValues("ValorUnitario", .ValorUnitario, FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("Importe", .Importe, FieldType.Converted))
                    ' The same IvaPorciento value is written to both the IVA and IvaPorcientoDET
                    ' columns, so changing the source here affects both.
                    wDetalles.Add(New CLS_FieldValues("IVA", .IvaPorciento, FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("ObservacionesDET", .Observaciones))
                    ' ExcluirDelCFD and ExcluirDeImpresion are converted to 1 or 0 with IIf,
                    ' matching the header's Boolean columns.
                    wDetalles.Add(New CLS_FieldValues("ExcluirDelCFD", IIf(.ExcluirDelCFD, 1, 0), FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("ExcluirDeImpresion", IIf(.ExcluirDeImpresion, 1, 0), FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("IepsImporteDET", .IepsImporte, FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("IepsPorcentajeDET", .IepsPorcentaje, FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("IvaPorcientoDET", .IvaPorciento, FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("IvaImporteDET", .IvaImporte, FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("IVARetImporteDET", .IVARetImporte, FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("IVARetPorcentajeDET", .IVARetPorcentaje, FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("IsrRetImporteDET", .ISRRetImporte, FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("IsrRetPorcentajeDET", .ISRRetPorcentaje, FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("IepsRetImporteDET", .IepsRetImporte, FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("IepsRetPorcentajeDET", .IepsRetPorcentaje, FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("ClaveProdServ", .ClaveProdServ))
                    wDetalles.Add(New CLS_FieldValues("ClaveUnidad", .ClaveUnidad))
                    ' The detail's DescuentoImporte goes to DescuentoDET, separate from the
                    ' header's Descuento column.
                    wDetalles.Add(New CLS_FieldValues("DescuentoDET", .DescuentoImporte, FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("ObservacionesDET2", .Observaciones2))
                    wDetalles.Add(New CLS_FieldValues("ObservacionesDET3", .Observaciones3))
                    wDetalles.Add(New CLS_FieldValues("ObservacionesDET4", .Observaciones4))
                    wDetalles.Add(New CLS_FieldValues("ObservacionesDET5", .Observaciones5))
                    wDetalles.Add(New CLS_FieldValues("ObservacionesDET6", .Observaciones6))
                    wDetalles.Add(New CLS_FieldValues("ObservacionesDET7", .Observaciones7))
                    wDetalles.Add(New CLS_FieldValues("ObservacionesDET8", .Observaciones8))
                    wDetalles.Add(New CLS_FieldValues("ObservacionesDET9", .Observaciones9))
                    wDetalles.Add(New CLS_FieldValues("ObservacionesDET10", .Observaciones10))
                    ' The ten numeric extras and ten observation fields of each line map to
                    ' DET-suffixed columns. This keeps them distinct from the header columns with
                    ' the same base names.
                    wDetalles.Add(New CLS_FieldValues("ExtraNumericoDET1", .ExtraNumerico1, FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("ExtraNumericoDET2", .ExtraNumerico2, FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("ExtraNumericoDET3", .ExtraNumerico3, FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("ExtraNumericoDET4", .ExtraNumerico4, FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("ExtraNumericoDET5", .ExtraNumerico5, FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("ExtraNumericoDET6", .ExtraNumerico6, FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("ExtraNumericoDET7", .ExtraNumerico7, FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("ExtraNumericoDET8", .ExtraNumerico8, FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("ExtraNumericoDET9", .ExtraNumerico9, FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("ExtraNumericoDET10", .ExtraNumerico10, FieldType.Converted))
                    wDetalles.Add(New CLS_FieldValues("DescripcionLarga", .DescripcionLarga))

                End With

                ' Detail lists are appended in the enumeration order of OperacionInfo.Detalle. The
                ' position of each list in fldValList therefore matches the position of its line.
                fldValList.Add(wDetalles)

            Next


            ' The header list, the detail lists and ConnectionString go to InsertinBook together
            ' with Serie.BookId, and its Integer result is returned as is.
            Return InsertinBook(OperacionInfo.Serie.BookId, wOperaciones, fldValList, ConnectionString)
        Catch ex As Exception
            ' Rethrowing with Throw ex passes the same exception object to the caller.
            Throw ex
        End Try


    End Function


#End Region

End Class
End Namespace
