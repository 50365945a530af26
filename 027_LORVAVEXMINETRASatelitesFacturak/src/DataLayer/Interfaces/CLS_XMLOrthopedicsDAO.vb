' Imports sale and credit-note documents that arrive as XML files in the configured input
' directory, and turns each one into a CLS_InterfaseGenericOperationInfo that is stored through
' Insert. ImportDocuments and ImportDocuments_CFDIv33 run the same per-file pipeline. Each reads
' the file into a DataSet and picks its tables by fixed position. It then reuses or creates the
' operation keyed by order number and folio serie, fills header, receptor and line data, and adds
' a freight line when the header carries a freight amount. Finally it moves the file into a dated
' folder and inserts the operation. The CFDI v3.3 variant computes line amounts, discounts and IVA
' itself, builds the header totals from the lines, and writes a per-line trace through
' Print_LogSendMail. A failure in one file is handled inside the loop and the run continues with
' the next file, while a missing configuration aborts the whole run.
Imports System.IO
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.DataOperations

Namespace DataLayer.Interfaces
Partial Public Class CLS_XMLOrthopedicsDAO

    Inherits CLS_GenericSQLInterfaseDAO
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    Private Const CONS_Facturak_FACTURA_FACTURA As String = "CONS_Facturak_FACTURA_FACTURA"
    Private Const CONS_Facturak_FACTURA_NC As String = "CONS_Facturak_FACTURA_NC"
    Private Const CONS_OT_TXT_Venta As String = "CONS_OT_TXT_Venta"
    ''' <summary>
    ''' The next two values are compared against IvaPorciento, ValorUnitario and DescuentoPorciento
    ''' in the CFDI v3.3 import to decide whether a line keeps its IVA rate or is excluded from the
    ''' CFD.
    ''' </summary>
    Private Const cntCeroDecSimple As Decimal = 0D
    Private Const cntCienDecSimple As Decimal = 100D
    Private Const cntStrEspacio As String = "cntStrEspacio"
    ''' <summary>
    ''' Used as a String.Format pattern with one argument, the header TotalIva, so any value given
    ''' to it must keep a single placeholder.
    ''' </summary>
    Private Const cntStrVerImpuestosTotales As String = "cntStrVerImpuestosTotales"
    Private Const cntUnoEntero As Integer = 1
    ''' <summary>
    ''' Format pattern filled, in this order, with Importe, DescuentoImporte, IvaPorciento,
    ''' Identificacion and IvaImporte of a line before exclusions are applied, so the placeholder
    ''' order must match that argument order.
    ''' </summary>
    Private Const cntVerificaIVAv33InfoItem As String = "cntVerificaIVAv33InfoItem"
    ''' <summary>
    ''' Format pattern for the freight line trace, taking Importe, DescuentoImporte, IvaPorciento
    ''' and IvaImporte in that order.
    ''' </summary>
    Private Const cntVerificaIVAv33InfoItemEnvio As String = "cntVerificaIVAv33InfoItemEnvio"
    Private Const cntVerificaIVAv33InfoItemIvaCero As String = "cntVerificaIVAv33InfoItemIvaCero"
    Private Const cntVerificaIVAv33InfoItemNC As String = "cntVerificaIVAv33InfoItemNC"
    Private Const cntVerificaIVAv33InfoItemPost As String = "cntVerificaIVAv33InfoItemPost"
    ''' <summary>
    ''' Format pattern that receives only the order number, logged once per file before any amounts
    ''' are read.
    ''' </summary>
    Private Const cntVerificaIVAv33InfoOrden As String = "cntVerificaIVAv33InfoOrden"
    Private Const cnt_Account As String = "cnt_Account"
    Private Const cnt_Amount As String = "cnt_Amount"
    Private Const cnt_ApplicationId As String = "cnt_ApplicationId"
    Private Const cnt_BTX_MX_Moneda As String = "cnt_BTX_MX_Moneda"
    Private Const cnt_BTX_MX_Servicio As String = "cnt_BTX_MX_Servicio"
    Private Const cnt_BTX_MX_Unidades As String = "cnt_BTX_MX_Unidades"
    Private Const cnt_BTX_ST_NotaCredito As String = "cnt_BTX_ST_NotaCredito"
    Private Const cnt_BTX_ST_Ventas As String = "cnt_BTX_ST_Ventas"
    Private Const cnt_CFDIv33_UsoCFDI_G01_Adquisicion_de_mercancias As String = "cnt_CFDIv33_UsoCFDI_G01_Adquisicion_de_mercancias"
    Private Const cnt_CFDIv33_UsoCFDI_G02_Devoluciones_descuentos_bonificaciones As String = "cnt_CFDIv33_UsoCFDI_G02_Devoluciones_descuentos_bonificaciones"
    ''' <summary>
    ''' Integer zero used both for comparisons with decimal amounts and to blank out the amounts of
    ''' excluded lines; VB widens it to the property type on assignment.
    ''' </summary>
    Private Const cnt_Cero As Integer = 0
    Private Const cnt_Config_Input As String = "cnt_Config_Input"
    Private Const cnt_Config_NOExiste As String = "cnt_Config_NOExiste"
    ''' <summary>
    ''' String.Format pattern with three arguments: the input directory as returned by mod_path_,
    ''' today's date formatted with cnt_Const_Format22, and the folio serie followed by
    ''' cnt_SEP_DIRSlash.
    ''' </summary>
    Private Const cnt_Const_DirFile As String = "cnt_Const_DirFile"
    ''' <summary>
    ''' Two-argument pattern (directory, file name) that builds the destination path of File.Move,
    ''' so it has to produce the same file as the Path.Combine used for the existence check before
    ''' the move.
    ''' </summary>
    Private Const cnt_Const_DirFileD As String = "cnt_Const_DirFileD"
    ''' <summary>
    ''' Format pattern applied to Now to name the dated folder; processed files are grouped per
    ''' value of this pattern and per folio serie.
    ''' </summary>
    Private Const cnt_Const_Format22 As String = "cnt_Const_Format22"
    Private Const cnt_Credit3 As String = "cnt_Credit3"
    Private Const cnt_Ctte_VERIVA_FormatoFc As String = "cnt_Ctte_VERIVA_FormatoFc"
    ''' <summary>
    ''' RutaArch is formatted with the log directory and the current time rendered through
    ''' FormatoFc, so the log file rolls over whenever that rendered text changes; fmt1 takes the
    ''' timestamp and the message.
    ''' </summary>
    Private Const cnt_Ctte_VERIVA_RutaArch As String = "cnt_Ctte_VERIVA_RutaArch"
    Private Const cnt_Ctte_VERIVA_RutaBit As String = "cnt_Ctte_VERIVA_RutaBit"
    Private Const cnt_Ctte_VERIVA_fmt1 As String = "cnt_Ctte_VERIVA_fmt1"
    Private Const cnt_CustomerCity As String = "cnt_CustomerCity"
    Private Const cnt_CustomerColony As String = "cnt_CustomerColony"
    Private Const cnt_CustomerCountry As String = "cnt_CustomerCountry"
    Private Const cnt_CustomerCustomerId As String = "cnt_CustomerCustomerId"
    Private Const cnt_CustomerEmailAddress As String = "cnt_CustomerEmailAddress"
    Private Const cnt_CustomerFederalTaxId As String = "cnt_CustomerFederalTaxId"
    Private Const cnt_CustomerId As String = "cnt_CustomerId"
    Private Const cnt_CustomerItemGroup As String = "cnt_CustomerItemGroup"
    Private Const cnt_CustomerName As String = "cnt_CustomerName"
    Private Const cnt_CustomerPostalCode As String = "cnt_CustomerPostalCode"
    Private Const cnt_CustomerState As String = "cnt_CustomerState"
    Private Const cnt_CustomerStreet As String = "cnt_CustomerStreet"
    Private Const cnt_DisplayTotalAmount As String = "cnt_DisplayTotalAmount"
    Private Const cnt_DocumentId As String = "cnt_DocumentId"
    ''' <summary>
    ''' Prefix of the per-file error text, followed by the file name, cnt_SEP_DosPtos and the
    ''' exception message, and also used as the subject passed to the error mail.
    ''' </summary>
    Private Const cnt_Error_Procesar_Archivo As String = "cnt_Error_Procesar_Archivo"
    Private Const cnt_Facturak_CFDI_v33 As String = "cnt_Facturak_CFDI_v33"
    Private Const cnt_Facturak_FACTURA_Cero As Decimal = 0D
    ''' <summary>
    ''' The freight line receives 16 percent IVA only when the receptor RFC differs from this value.
    ''' </summary>
    Private Const cnt_Facturak_XAXX010101000 As String = "cnt_Facturak_XAXX010101000"
    Private Const cnt_Field_ClaveProdServ_DefaultValue As String = "cnt_Field_ClaveProdServ_DefaultValue"
    Private Const cnt_Field_ClaveProdServ_Entrega_Bienes As String = "cnt_Field_ClaveProdServ_Entrega_Bienes"
    Private Const cnt_Field_ClaveUnidad As String = "cnt_Field_ClaveUnidad"
    Private Const cnt_Field_ClaveUnidad_DefaultValue As String = "cnt_Field_ClaveUnidad_DefaultValue"
    Private Const cnt_Field_SAT_ClaveUnidad_PZA As String = "cnt_Field_SAT_ClaveUnidad_PZA"
    Private Const cnt_HeaderAdditionalData1 As String = "cnt_HeaderAdditionalData1"
    Private Const cnt_HeaderAdditionalData10 As String = "cnt_HeaderAdditionalData10"
    Private Const cnt_HeaderAdditionalData11 As String = "cnt_HeaderAdditionalData11"
    Private Const cnt_HeaderAdditionalData12 As String = "cnt_HeaderAdditionalData12"
    Private Const cnt_HeaderAdditionalData13 As String = "cnt_HeaderAdditionalData13"
    Private Const cnt_HeaderAdditionalData14 As String = "cnt_HeaderAdditionalData14"
    Private Const cnt_HeaderAdditionalData15 As String = "cnt_HeaderAdditionalData15"
    Private Const cnt_HeaderAdditionalData16 As String = "cnt_HeaderAdditionalData16"
    Private Const cnt_HeaderAdditionalData17 As String = "cnt_HeaderAdditionalData17"
    Private Const cnt_HeaderAdditionalData18 As String = "cnt_HeaderAdditionalData18"
    Private Const cnt_HeaderAdditionalData2 As String = "cnt_HeaderAdditionalData2"
    Private Const cnt_HeaderAdditionalData5 As String = "cnt_HeaderAdditionalData5"
    Private Const cnt_HeaderAdditionalData6 As String = "cnt_HeaderAdditionalData6"
    Private Const cnt_HeaderAdditionalData7 As String = "cnt_HeaderAdditionalData7"
    Private Const cnt_HeaderAdditionalData8 As String = "cnt_HeaderAdditionalData8"
    Private Const cnt_HeaderAdditionalData9 As String = "cnt_HeaderAdditionalData9"
    ''' <summary>
    ''' Single-placeholder pattern that wraps the message of any exception escaping the file loop
    ''' before it is rethrown to the caller.
    ''' </summary>
    Private Const cnt_ImportException As String = "cnt_ImportException"
    Private Const cnt_Internal_PAYTERM As String = "cnt_Internal_PAYTERM"
    Private Const cnt_InvoiceItemType As String = "cnt_InvoiceItemType"
    Private Const cnt_InvoiceOrderFolio As String = "cnt_InvoiceOrderFolio"
    Private Const cnt_InvoiceOrderNo As String = "cnt_InvoiceOrderNo"
    Private Const cnt_InvoiceOrderUnit As String = "cnt_InvoiceOrderUnit"
    Private Const cnt_InvoicedQty As String = "cnt_InvoicedQty"
    Private Const cnt_ItemId As String = "cnt_ItemId"
    Private Const cnt_LineAdditionalData1 As String = "cnt_LineAdditionalData1"
    Private Const cnt_LineAdditionalData2 As String = "cnt_LineAdditionalData2"
    Private Const cnt_LineAdditionalData3 As String = "cnt_LineAdditionalData3"
    Private Const cnt_LineAmount As String = "cnt_LineAmount"
    Private Const cnt_LineRatePercent As String = "cnt_LineRatePercent"
    ''' <summary>
    ''' Multiplier that turns a negative invoiced quantity into its absolute value in the CFDI v3.3
    ''' import.
    ''' </summary>
    Private Const cnt_MenosUno As Integer = -1
    Private Const cnt_Name As String = "cnt_Name"
    Private Const cnt_OperationTypeDesc As String = "cnt_OperationTypeDesc"
    Private Const cnt_OriginRecordId As String = "cnt_OriginRecordId"
    Private Const cnt_PAYFORM_CASH As String = "cnt_PAYFORM_CASH"
    Private Const cnt_PaymentTerm As String = "cnt_PaymentTerm"
    Private Const cnt_SEP_Coma As String = "cnt_SEP_Coma"
    Private Const cnt_SEP_DIRSlash As String = "cnt_SEP_DIRSlash"
    Private Const cnt_SEP_DosPtos As String = "cnt_SEP_DosPtos"
    Private Const cnt_SEP_Guion As String = "cnt_SEP_Guion"
    Private Const cnt_SNE_Cero As Decimal = 0D
    ''' <summary>
    ''' Filler written into empty receptor street, colony, city and postal code fields, and used
    ''' unconditionally for noExterior.
    ''' </summary>
    Private Const cnt_SNE_Porcentaje_Descuento As String = "cnt_SNE_Porcentaje_Descuento"
    Private Const cnt_SalesPrice As String = "cnt_SalesPrice"
    ''' <summary>
    ''' Marker stored in Observaciones2 of lines excluded because they carry an invoice item type.
    ''' </summary>
    Private Const cnt_Struct_VerifyIvaV33_Art_Excl_Doc As String = "cnt_Struct_VerifyIvaV33_Art_Excl_Doc"
    Private Const cnt_TOTPRPR As String = "cnt_TOTPRPR"
    Private Const cnt_TaxPercent As String = "cnt_TaxPercent"
    Private Const cnt_TotalAdditionalFreightAmount As String = "cnt_TotalAdditionalFreightAmount"
    Private Const cnt_UnitOfMeasure As String = "cnt_UnitOfMeasure"
    Private Const cnt_UnoDecimal As Decimal = 1D
    ''' <summary>
    ''' Compared case-insensitively with FileInfo.Extension, which includes the leading dot, so the
    ''' value must include the dot to match.
    ''' </summary>
    Private Const cnt_XML_Extension As String = "cnt_XML_Extension"
    Private Const cnt_XX_MX_EnvioSegurosProvision As String = "cnt_XX_MX_EnvioSegurosProvision"
    Private Const cnt_totAmount As String = "cnt_totAmount"
    Private Const cnt_totInvoiceAmount As String = "cnt_totInvoiceAmount"
    Private Const cnt_totTaxAmount As String = "cnt_totTaxAmount"

    ''' <summary>
    ''' Legacy import path: header amounts (subtotal, IVA, total) are copied from the XML as they
    ''' are, and only the freight line is added to Subtotal afterwards. Throws when configuration is
    ''' missing; exceptions raised while processing a single file are handled per file and never
    ''' stop the loop.
    ''' </summary>
    Public Sub ImportDocuments()
        Try

            'Validar directorio de importación
            If gSystemConfig IsNot Nothing Then

                ' An empty or missing InputDirectory throws cnt_Config_Input, which the outer
                ' Catch rewraps with cnt_ImportException.
                If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                    Dim DirectorioUnit As String = String.Empty
                    'Validar que si existan archivos a procesar
                    Dim Archivos As String() = Nothing
                    ' GetFiles lists only the top-level files, so the dated subfolders created
                    ' below are not read again. A missing directory throws here and ends the run
                    ' through the outer Catch; an empty one yields a zero-length array and nothing
                    ' is processed.
                    Archivos = System.IO.Directory.GetFiles(gSystemConfig.InputDirectory)
                    If Archivos IsNot Nothing Then
                        If Archivos.Length > 0 Then
                            For Each sArchivo As String In Archivos
                                Dim sCurrentFile As String = String.Empty
                                Dim oCurrentFileInfo As FileInfo

                                sCurrentFile = sArchivo
                                oCurrentFileInfo = New FileInfo(sCurrentFile)

                                ' Everything from here until the Catch is per file: any exception,
                                ' including a missing table index or an unconvertible value,
                                ' routes only this file to the error handling.
                                Try
                                    'Aqui va el codigo de procesar archivos
                                    If (String.Compare(oCurrentFileInfo.Extension, cnt_XML_Extension, True) = 0) Then

                                        Dim ds As New DataSet
                                        Dim dtOrdenCab As DataTable
                                        Dim dtTotales As DataTable
                                        Dim dtDetalle As DataTable
                                        Dim dtFormaPago As DataTable
                                        Dim dtUnidades As DataTable
                                        Dim dtDescripcion As DataTable
                                        Dim dtPrecioUnitario As DataTable
                                        Dim dtCantidad As DataTable
                                        Dim dtImporte As DataTable
                                        Dim dtFechaFactura As DataTable
                                        Dim dtMetodoPago As DataTable
                                        Dim dtProcedimientos As DataTable
                                        Dim dtImporteLinea As DataTable
                                        Dim dtDescuentoLinea As DataTable
                                        Dim dtExtraLinea1 As DataTable
                                        Dim dtExtraLinea2 As DataTable

                                        ' ReadXml infers the table layout from the file, and the
                                        ' code below addresses tables purely by position, so the
                                        ' XML structure must produce at least sixteen tables in
                                        ' the expected order or an index exception sends the file
                                        ' to the Catch.
                                        ds.ReadXml(sCurrentFile)

                                        If ds IsNot Nothing Then
                                            If ds.Tables.Count > 0 Then
                                                ' Table 0 holds the header fields on its first row
                                                ' and one row per document line; the line-level
                                                ' tables below are read with the same row index as
                                                ' this table.
                                                dtOrdenCab = ds.Tables(0)
                                                dtFechaFactura = ds.Tables(15)
                                                dtCantidad = ds.Tables(12)
                                                dtFormaPago = ds.Tables(13)
                                                dtUnidades = ds.Tables(14)
                                                dtTotales = ds.Tables(1)
                                                dtDetalle = ds.Tables(2)
                                                dtDescripcion = ds.Tables(3)
                                                dtPrecioUnitario = ds.Tables(4)
                                                dtImporte = ds.Tables(5)
                                                dtMetodoPago = ds.Tables(6)
                                                dtProcedimientos = ds.Tables(7)
                                                dtImporteLinea = ds.Tables(8)
                                                dtDescuentoLinea = ds.Tables(9)
                                                dtExtraLinea1 = ds.Tables(10)
                                                dtExtraLinea2 = ds.Tables(11)

                                                ' The order number read from the first row of table
                                                ' 15 becomes NumeroControl and, together with the
                                                ' folio serie, is the key used to look up an
                                                ' existing operation.
                                                Dim sNumeroOrden As String = dtFechaFactura.Rows(0)(cnt_InvoiceOrderNo).ToString.Trim


                                                'Recalcula el Folio
                                                Dim sFolioSerie As String = String.Empty

                                                'Set folio de serie
                                                If dtOrdenCab.Rows(0)(cnt_OperationTypeDesc).ToString.Trim = CONS_OT_TXT_Venta Then
                                                    ' Only an exact match of the operation type text
                                                    ' with CONS_OT_TXT_Venta selects the sales serie;
                                                    ' any other value, including an empty one, is
                                                    ' treated as a credit note.
                                                    sFolioSerie = cnt_BTX_ST_Ventas
                                                Else
                                                    sFolioSerie = cnt_BTX_ST_NotaCredito
                                                End If

                                                Dim oInvoice As EntityObjects.CLS_InterfaseGenericOperationInfo
                                                ' When an operation with this order number and serie
                                                ' is already stored, that object is reused and
                                                ' overwritten field by field, so re-importing a file
                                                ' updates it rather than creating a second record.
                                                oInvoice = GetGenericSQLOperation(sNumeroOrden, sFolioSerie)   'Obtener la info de factura
                                                'Si existe recupera los datos que se hubieran guardado en la tranbsaccion
                                                If oInvoice IsNot Nothing Then

                                                Else
                                                    ' No stored operation exists, so a fresh object is
                                                    ' filled; the Receptor, Impuestos and Detalle
                                                    ' members used below must already be created by its
                                                    ' constructor.
                                                    oInvoice = New EntityObjects.CLS_InterfaseGenericOperationInfo
                                                End If

                                                'Set le valor de cada columan
                                                With oInvoice

                                                    ' Both dates take the processing time, not any date
                                                    ' from the file.
                                                    .FechaFactura = Now
                                                    .InvoiceDate = Now
                                                    .FolioSerie = sFolioSerie
                                                    .NumeroControl = sNumeroOrden
                                                    ' NumeroOrden joins the folio from table 12 and the
                                                    ' unit from table 13 with cnt_SEP_Guion, for example
                                                    ' folio F100 and unit U2 give F100, the separator,
                                                    ' then U2.
                                                    .NumeroOrden = dtCantidad.Rows(0)(cnt_InvoiceOrderFolio).ToString.Trim & cnt_SEP_Guion & dtFormaPago.Rows(0)(cnt_InvoiceOrderUnit).ToString.Trim
                                                    .CondicionesPago = cnt_Internal_PAYTERM
                                                    .FormaPago = cnt_PAYFORM_CASH

                                                    ' In this legacy path the payment-term column feeds
                                                    ' MetodoPago, while CondicionesPago and FormaPago
                                                    ' are fixed constants.
                                                    .MetodoPago = dtOrdenCab.Rows(0)(cnt_PaymentTerm).ToString.Trim
                                                    .Moneda = cnt_BTX_MX_Moneda
                                                    .NumCtaPago = dtOrdenCab.Rows(0)(cnt_Account).ToString.Trim
                                                    .Observaciones1 = dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData1).ToString.Trim
                                                    .Observaciones2 = dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData2).ToString.Trim
                                                    ' Observaciones3 and Observaciones4 pack several
                                                    ' header fields separated by commas; anything that
                                                    ' splits them back relies on this exact order, in
                                                    ' which field 14 comes before field 13.
                                                    .Observaciones3 = dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData5).ToString.Trim & "," & dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData6).ToString.Trim & "," & dtUnidades.Rows(0)(cnt_DocumentId).ToString.Trim
                                                    .Observaciones4 = dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData7).ToString.Trim & "," & dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData8).ToString.Trim & "," & dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData9).ToString.Trim & "," & dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData10).ToString.Trim & "," & dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData11).ToString.Trim & "," & dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData12).ToString.Trim & "," & dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData14).ToString.Trim & "," & dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData13).ToString.Trim & "," & dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData15).ToString.Trim & "," & dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData16).ToString.Trim & "," & dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData17).ToString.Trim & "," & dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData18).ToString.Trim
                                                    .Observaciones5 = dtOrdenCab.Rows(0)(cnt_Credit3).ToString.Trim
                                                    .Paridad = 0

                                                    ' These header amounts are taken from single rows of
                                                    ' different tables as text and converted implicitly
                                                    ' to the property types; an empty or non-numeric
                                                    ' value throws and sends the file to the error path.
                                                    .Subtotal = dtDetalle.Rows(0)(cnt_totAmount).ToString.Trim
                                                    .TasaIva = dtTotales.Rows(0)(cnt_TaxPercent).ToString.Trim
                                                    .TotalIva = dtDescripcion.Rows(0)(cnt_totTaxAmount).ToString.Trim
                                                    .TotalImporte = dtPrecioUnitario.Rows(0)(cnt_totInvoiceAmount).ToString.Trim
                                                    .ExtraNumerico1 = dtImporte.Rows(0)(cnt_TotalAdditionalFreightAmount).ToString.Trim

                                                    'Info del Tipo de Comprobante
                                                    Dim oTipoComprobanteBAL As New CLS_TipoComprobanteBAL

                                                    If dtOrdenCab.Rows(0)(cnt_OperationTypeDesc).ToString.Trim = CONS_OT_TXT_Venta Then
                                                        ' Descripcion is overwritten with the key used for
                                                        ' the lookup; the CFDI v3.3 import later compares
                                                        ' Descripcion with CONS_Facturak_FACTURA_NC, so this
                                                        ' overwrite is what makes that check work. A lookup
                                                        ' that returns Nothing fails here and the file goes
                                                        ' to the Catch.
                                                        .TipoComprobante = oTipoComprobanteBAL.GetTipoComprobanteByClave(CONS_Facturak_FACTURA_FACTURA)
                                                        .TipoComprobante.Descripcion = CONS_Facturak_FACTURA_FACTURA
                                                    Else
                                                        .TipoComprobante = oTipoComprobanteBAL.GetTipoComprobanteByClave(CONS_Facturak_FACTURA_NC)
                                                        .TipoComprobante.Descripcion = CONS_Facturak_FACTURA_NC
                                                    End If

                                                    'Sucursal de Emision
                                                    Dim oSucursalBAL As New BusinessLayer.CLS_SucursalBAL
                                                    ' The issuing branch is the one with id 1, and
                                                    ' ExpedidoEn points to the same object as Sucursal.
                                                    .Sucursal = oSucursalBAL.GetSucursal(1)
                                                    .ExpedidoEn = .Sucursal

                                                    'Serie
                                                    Dim oSerieBAL As New BusinessLayer.CLS_SerieBAL
                                                    ' The series record is looked up by the folio serie
                                                    ' chosen above, so sales and credit notes draw from
                                                    ' different series.
                                                    .Serie = oSerieBAL.GetSeriesBySerie(.FolioSerie)


                                                    ' Aqui comienza la posible asignacion de cliente
                                                    ' toma la asignación convencional para todos
                                                    ' Cliente
                                                    .Receptor.ClaveCliente = dtOrdenCab.Rows(0)(cnt_CustomerId).ToString.Trim
                                                    .Receptor.Rfc = dtOrdenCab.Rows(0)(cnt_CustomerFederalTaxId).ToString.Trim
                                                    .Receptor.RazonSocial = dtOrdenCab.Rows(0)(cnt_CustomerName).ToString.Trim
                                                    .Receptor.NombreComercial = dtOrdenCab.Rows(0)(cnt_CustomerName).ToString.Trim

                                                    ' IIf evaluates both branches and returns Object, so
                                                    ' each address field gets either the trimmed column
                                                    ' or the filler constant when the trimmed text is
                                                    ' empty.
                                                    .Receptor.DomicilioFical.Calle = IIf(dtOrdenCab.Rows(0)(cnt_CustomerStreet).ToString.Trim = String.Empty, cnt_SNE_Porcentaje_Descuento, dtOrdenCab.Rows(0)(cnt_CustomerStreet).ToString.Trim)
                                                    .Receptor.DomicilioFical.Colonia = IIf(dtOrdenCab.Rows(0)(cnt_CustomerColony).ToString.Trim = String.Empty, cnt_SNE_Porcentaje_Descuento, dtOrdenCab.Rows(0)(cnt_CustomerColony).ToString.Trim)
                                                    .Receptor.DomicilioFical.Localidad = IIf(dtOrdenCab.Rows(0)(cnt_CustomerCity).ToString.Trim = String.Empty, cnt_SNE_Porcentaje_Descuento, dtOrdenCab.Rows(0)(cnt_CustomerCity).ToString.Trim)
                                                    .Receptor.DomicilioFical.noExterior = cnt_SNE_Porcentaje_Descuento
                                                    .Receptor.DomicilioFical.CodigoPostal = IIf(dtOrdenCab.Rows(0)(cnt_CustomerPostalCode).ToString.Trim = String.Empty, cnt_SNE_Porcentaje_Descuento, dtOrdenCab.Rows(0)(cnt_CustomerPostalCode).ToString.Trim)
                                                    .Receptor.DomicilioFical.Municipio = dtOrdenCab.Rows(0)(cnt_CustomerState).ToString.Trim
                                                    .Receptor.DomicilioFical.Estado = dtOrdenCab.Rows(0)(cnt_CustomerCountry).ToString.Trim
                                                    .Receptor.DomicilioFical.Pais = dtOrdenCab.Rows(0)(cnt_CustomerCustomerId).ToString.Trim
                                                    .Receptor.Email = dtOrdenCab.Rows(0)(cnt_CustomerEmailAddress).ToString.Trim
                                                    ' Aqui termina la posible asignacion de cliente


                                                    'Impuestos Globales
                                                    Dim oImpuesto As New CLS_ImpuestoInfo

                                                    ' A single global tax entry is appended; its amount
                                                    ' is the same total IVA assigned to TotalIva, and
                                                    ' its rate is read from the TAXPERCENT column by
                                                    ' literal name.
                                                    oImpuesto.Importe = dtDescripcion.Rows(0)(cnt_totTaxAmount).ToString.Trim
                                                    oImpuesto.Tasa = dtTotales.Rows(0)("TAXPERCENT").ToString.Trim

                                                    .Impuestos.Add(oImpuesto)

                                                    'Proceso de archivos
                                                    .FacturakFileNameTXT = oCurrentFileInfo.Name

                                                    'Detalle de la transaccion
                                                    .Detalle.Clear()

                                                    Dim i As Integer = 0
                                                    ' One detail line is built per row of table 0, and
                                                    ' every line table below is indexed with the same i,
                                                    ' so each must have at least as many rows as table 0
                                                    ' or the file fails.
                                                    For i = 0 To dtOrdenCab.Rows.Count - 1
                                                        ' The test always reads row 0, not row i: for a sale
                                                        ' every row becomes a line, while for any other type
                                                        ' row 0 is skipped. For example four rows give four
                                                        ' lines for a sale and three for a credit note.
                                                        If (dtOrdenCab.Rows(0)(cnt_OperationTypeDesc).ToString.Trim = CONS_OT_TXT_Venta OrElse i <> 0) Then
                                                            Dim oDetalle As New CLS_OperacionDetalleInfo


                                                            ' Each line value comes from a different table at
                                                            ' row i; quantity, price, amount and discount rate
                                                            ' are converted implicitly from text.
                                                            oDetalle.Cantidad = dtMetodoPago.Rows(i)(cnt_InvoicedQty).ToString.Trim
                                                            oDetalle.Unidades = dtOrdenCab.Rows(i)(cnt_UnitOfMeasure).ToString.Trim
                                                            oDetalle.Codigo = dtOrdenCab.Rows(i)(cnt_ItemId).ToString.Trim
                                                            oDetalle.Descripcion = dtOrdenCab.Rows(i)(cnt_Name).ToString.Trim
                                                            oDetalle.ValorUnitario = dtProcedimientos.Rows(i)(cnt_SalesPrice).ToString.Trim
                                                            oDetalle.Importe = dtImporteLinea.Rows(i)(cnt_Amount).ToString.Trim
                                                            oDetalle.DescuentoPorciento = dtDescuentoLinea.Rows(i)(cnt_LineRatePercent).ToString.Trim
                                                            ' A line whose amount is zero or negative is kept
                                                            ' out of the CFD but still printed.
                                                            If oDetalle.Importe <= cnt_Cero Then
                                                                oDetalle.ExcluirDelCFD = True
                                                                oDetalle.ExcluirDeImpresion = False
                                                            End If

                                                            ' The discount amount is the difference between the
                                                            ' two line amounts; for example an Amount of 100 and
                                                            ' a LineAmount of 85 give a DescuentoImporte of 15.
                                                            oDetalle.DescuentoImporte = dtImporteLinea.Rows(i)(cnt_Amount).ToString.Trim - dtExtraLinea2.Rows(i)(cnt_LineAmount).ToString.Trim

                                                            oDetalle.ExtraNumerico1 = dtExtraLinea1.Rows(i)(cnt_TOTPRPR).ToString.Trim
                                                            oDetalle.ExtraNumerico2 = dtExtraLinea2.Rows(i)(cnt_DisplayTotalAmount).ToString.Trim
                                                            oDetalle.Observaciones = dtOrdenCab.Rows(i)(cnt_LineAdditionalData1).ToString.Trim & cnt_SEP_Coma & dtOrdenCab.Rows(i)(cnt_LineAdditionalData2).ToString.Trim & cnt_SEP_Coma & dtOrdenCab.Rows(i)(cnt_LineAdditionalData3).ToString.Trim

                                                            'Excluir articulos con tipo de partida
                                                            If dtOrdenCab.Rows(i)(cnt_InvoiceItemType).ToString.Trim <> String.Empty Then
                                                                ' Rows with any invoice item type stay in Detalle
                                                                ' but are excluded from the CFD, with every amount
                                                                ' zeroed and the unit set to cnt_SEP_Guion;
                                                                ' ExtraNumerico1 keeps the value read above.
                                                                oDetalle.ExcluirDelCFD = True
                                                                oDetalle.Cantidad = cnt_Cero
                                                                oDetalle.Unidades = cnt_SEP_Guion
                                                                oDetalle.ValorUnitario = cnt_Cero
                                                                oDetalle.Importe = cnt_Cero
                                                                oDetalle.DescuentoPorciento = cnt_Cero
                                                                oDetalle.DescuentoImporte = cnt_Cero
                                                                oDetalle.ExtraNumerico1 = oDetalle.ExtraNumerico1
                                                                oDetalle.ExtraNumerico2 = cnt_Cero
                                                            End If

                                                            'Agrega la linea al documento
                                                            .Detalle.Add(oDetalle)

                                                        End If
                                                    Next

                                                    'Agrega una linea con el valor del campo Extra 1
                                                    If .ExtraNumerico1 <> cnt_Cero AndAlso .Detalle IsNot Nothing Then
                                                        ' A header freight amount different from zero
                                                        ' becomes an extra service line with quantity 1 and
                                                        ' that amount as unit price, hidden from printing.
                                                        Dim oLinea As New CLS_OperacionDetalleInfo

                                                        oLinea.Cantidad = cnt_UnoDecimal
                                                        oLinea.Unidades = cnt_BTX_MX_Unidades
                                                        oLinea.Codigo = cnt_BTX_MX_Servicio
                                                        oLinea.Descripcion = cnt_XX_MX_EnvioSegurosProvision
                                                        oLinea.ValorUnitario = .ExtraNumerico1
                                                        ' With a quantity of one, the line amount equals the
                                                        ' freight; for example a freight of 150 gives an
                                                        ' Importe of 150.
                                                        oLinea.Importe = oLinea.Cantidad * oLinea.ValorUnitario
                                                        oLinea.DescuentoPorciento = cnt_SNE_Cero
                                                        oLinea.ExcluirDeImpresion = True

                                                        .Detalle.Add(oLinea)

                                                        ' Only Subtotal absorbs the freight line here, for
                                                        ' example 1000 becomes 1150 for a freight of 150;
                                                        ' TotalIva and TotalImporte keep the values read
                                                        ' from the file.
                                                        .Subtotal += oLinea.Importe
                                                    End If


                                                    ' Hacer Directorio de Acuerdo a las salidas y entradas, Acctions
                                                    DirectorioUnit = String.Format(cnt_Const_DirFile, mod_path_(gSystemConfig.InputDirectory), Format(Now, cnt_Const_Format22), sFolioSerie & cnt_SEP_DIRSlash)
                                                    ' The destination folder is built from the input
                                                    ' directory, the current date and the folio serie,
                                                    ' and created on first use. DirectorioUnit is
                                                    ' assigned only at this point, after the whole
                                                    ' operation has been built.
                                                    If Not System.IO.Directory.Exists(DirectorioUnit) Then
                                                        System.IO.Directory.CreateDirectory(DirectorioUnit)
                                                    End If


                                                    'Mover archivos
                                                    '-------------------------------------
                                                    Dim oDirFileSource As String = Path.Combine(DirectorioUnit, oCurrentFileInfo.Name)


                                                    'Remove File
                                                    If (File.Exists(oDirFileSource)) Then File.Delete(oDirFileSource)

                                                    'Move File
                                                    File.Move(sCurrentFile, String.Format(cnt_Const_DirFileD, mod_path_(DirectorioUnit), oCurrentFileInfo.Name))
                                                    '-------------------------------------

                                                    'Aqui inserta la informacion
                                                    Insert(oInvoice)

                                                End With

                                            End If
                                        End If

                                    End If

                                Catch ex As Exception
                                    ' Until DirectorioUnit is assigned for this file, it still
                                    ' holds the previous file's folder, or the empty string for
                                    ' the first file. When Insert fails, the file has already been
                                    ' moved into DirectorioUnit, because the move happens before
                                    ' the insert.
                                    Dim Msg As String
                                    Msg = cnt_Error_Procesar_Archivo & oCurrentFileInfo.Name & cnt_SEP_DosPtos & ex.Message()
                                    ' The wrapped exception is only assigned to ex and is not
                                    ' rethrown, so the loop continues with the next file after the
                                    ' file is moved to the error location, the mail is sent and
                                    ' the message is recorded.
                                    ex = New CoreException(ex.Message, Msg)
                                    CoreException.CoreException_MoverArchivosImportacion_AError(oCurrentFileInfo.Name, DirectorioUnit)
                                    CoreException.CoreException_EnviarCorreoError(cnt_Error_Procesar_Archivo & oCurrentFileInfo.Name, String.Empty)
                                    SetNewMensaje(Msg)
                                End Try
                            Next
                        End If
                    End If
                Else
                    ' Raised inside the outer Try, so it also reaches the caller wrapped in
                    ' cnt_ImportException.
                    Throw New Exception(cnt_Config_Input)
                End If

            Else
                Throw New Exception(cnt_Config_NOExiste)
            End If

        Catch ex As Exception
            ' The message is written to the console and rethrown as a plain Exception carrying
            ' only the formatted text.
            Dim oFWE04Exception As String = String.Format(cnt_ImportException, ex.Message)
            Console.WriteLine(oFWE04Exception)
            Throw New Exception(oFWE04Exception)
        End Try
    End Sub

    ''' <summary>
    ''' CFDI v3.3 import path: the same file loop as ImportDocuments, but with a different table
    ''' layout. Line amounts, discounts and IVA are recomputed from quantity, price and rates, and
    ''' the header Subtotal, DescuentoImporte, TotalIva and TotalImporte are built from the included
    ''' lines and the freight line. Each file's order number and each line's figures are appended to
    ''' the daily log through Print_LogSendMail.
    ''' </summary>
    Public Sub ImportDocuments_CFDIv33()
        Try

            'Validar directorio de importación
            If gSystemConfig IsNot Nothing Then

                If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then

                    'Validar que si existan archivos a procesar
                    Dim DirectorioUnit As String = String.Empty

                    Dim Archivos As String() = Nothing
                    ' As in ImportDocuments, a missing directory throws out of the run, and an
                    ' empty one simply skips the loop.
                    Archivos = Directory.GetFiles(gSystemConfig.InputDirectory)
                    ' Collects the trace text for the current line; it is written and cleared
                    ' after each line is added.
                    Dim cVerificaData As String = String.Empty
                    If Archivos IsNot Nothing Then
                        If Archivos.Length > 0 Then
                            For Each sArchivo As String In Archivos
                                Dim sCurrentFile As String = String.Empty
                                Dim oCurrentFileInfo As FileInfo

                                sCurrentFile = sArchivo
                                oCurrentFileInfo = New FileInfo(sCurrentFile)

                                Try
                                    'Aqui va el codigo de procesar archivos
                                    If (String.Compare(oCurrentFileInfo.Extension, cnt_XML_Extension, True) = 0) Then

                                        Dim ds As New DataSet
                                        Dim dtOrdenCab As DataTable
                                        Dim dtFolio As DataTable
                                        Dim dtCabecera As DataTable
                                        Dim dtDetalle As DataTable
                                        Dim dtUDM As DataTable
                                        Dim dtDescripcion As DataTable
                                        Dim dtPrecioLista As DataTable
                                        Dim dtApplicationId As DataTable
                                        Dim dtDescuento As DataTable
                                        Dim dtImporteDescuento As DataTable
                                        Dim dtImporteEnvio As DataTable
                                        Dim dtPrecioUnitario As DataTable


                                        ds.ReadXml(sCurrentFile)

                                        If ds IsNot Nothing Then
                                            If ds.Tables.Count > 0 Then
                                                dtOrdenCab = ds.Tables(0)
                                                ' This layout needs at least seventeen tables; the
                                                ' order number comes from table 16, and the tables
                                                ' from 1 to 11 are read per line with the same index
                                                ' as table 0.
                                                dtFolio = ds.Tables(16)
                                                dtApplicationId = ds.Tables(13)
                                                Dim dtCurrencyInfo As DataTable = ds.Tables(14)
                                                Dim dtunit As DataTable = ds.Tables(15)
                                                dtCabecera = ds.Tables(1)
                                                dtDetalle = ds.Tables(2)
                                                dtUDM = ds.Tables(3)
                                                dtDescripcion = ds.Tables(4)
                                                dtPrecioLista = ds.Tables(5)
                                                dtDescuento = ds.Tables(6)
                                                dtImporteDescuento = ds.Tables(7)
                                                Dim dtImporteIVA As DataTable = ds.Tables(8)
                                                dtImporteEnvio = ds.Tables(9)
                                                dtPrecioUnitario = ds.Tables(10)
                                                Dim dtClave_Sat As DataTable = ds.Tables(11)

                                                ' The order number is logged before anything else,
                                                ' so the log shows which document was in process
                                                ' even when the file later fails.
                                                Dim sNumeroOrden As String = dtFolio.Rows(0)(cnt_InvoiceOrderNo).ToString.Trim


                                                'Registrar en bitácora el documento en proceso
                                                Print_LogSendMail(String.Format(cntVerificaIVAv33InfoOrden, sNumeroOrden))


                                                'Recalcula el Folio
                                                Dim sFolioSerie As String = String.Empty

                                                'Set folio de serie
                                                If dtOrdenCab.Rows(0)(cnt_OperationTypeDesc).ToString.Trim = CONS_OT_TXT_Venta Then
                                                    ' The same rule as the legacy import: only an exact
                                                    ' CONS_OT_TXT_Venta text selects the sales serie.
                                                    sFolioSerie = cnt_BTX_ST_Ventas
                                                Else
                                                    sFolioSerie = cnt_BTX_ST_NotaCredito
                                                End If

                                                Dim oInvoice As EntityObjects.CLS_InterfaseGenericOperationInfo
                                                ' An existing operation with this order number and
                                                ' serie is reused so the stored record is updated
                                                ' instead of duplicated.
                                                oInvoice = GetGenericSQLOperation(sNumeroOrden, sFolioSerie)
                                                'Si existe recupera los datos que se hubieran guardado en la tranbsaccion
                                                If oInvoice IsNot Nothing Then
                                                    'Por el problema identificado, preservar los valores de los campos de importe con valor de cero y recalcular
                                                    oInvoice.Subtotal = cnt_Cero
                                                    ' The totals are accumulated with += further down,
                                                    ' so a reused operation must start from zero;
                                                    ' without this, each re-import would add the lines
                                                    ' again on top of the stored amounts.
                                                    oInvoice.DescuentoImporte = cnt_Cero
                                                    oInvoice.TotalIva = cnt_Cero

                                                Else
                                                    ' A new operation starts with its own default
                                                    ' totals, which the line loop accumulates into.
                                                    oInvoice = New EntityObjects.CLS_InterfaseGenericOperationInfo
                                                End If

                                                'Set le valor de cada columan
                                                With oInvoice

                                                    .FechaFactura = Now
                                                    .InvoiceDate = Now
                                                    .FolioSerie = sFolioSerie
                                                    ' The CFDI use follows the operation type: G01 for a
                                                    ' sale, G02 for anything else.
                                                    .Version = cnt_Facturak_CFDI_v33
                                                    .UsoCFDI = IIf(dtOrdenCab.Rows(0)(cnt_OperationTypeDesc).ToString.Trim = CONS_OT_TXT_Venta, cnt_CFDIv33_UsoCFDI_G01_Adquisicion_de_mercancias, cnt_CFDIv33_UsoCFDI_G02_Devoluciones_descuentos_bonificaciones)
                                                    .NumeroControl = sNumeroOrden
                                                    .NumeroOrden = dtApplicationId.Rows(0)(cnt_InvoiceOrderFolio).ToString.Trim & cnt_SEP_Guion & dtCurrencyInfo.Rows(0)(cnt_InvoiceOrderUnit).ToString.Trim

                                                    ' Unlike the legacy import, the payment-term column
                                                    ' feeds FormaPago, MetodoPago comes from the
                                                    ' application id column, and CondicionesPago gets
                                                    ' the cash constant.
                                                    .CondicionesPago = cnt_PAYFORM_CASH
                                                    .MetodoPago = dtOrdenCab.Rows(0)(cnt_ApplicationId).ToString.Trim
                                                    .FormaPago = dtOrdenCab.Rows(0)(cnt_PaymentTerm).ToString.Trim

                                                    .Moneda = cnt_BTX_MX_Moneda
                                                    .NumCtaPago = dtOrdenCab.Rows(0)(cnt_Account).ToString.Trim
                                                    .Observaciones1 = dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData1).ToString.Trim
                                                    .Observaciones2 = dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData2).ToString.Trim
                                                    .Observaciones3 = dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData5).ToString.Trim & "," & dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData6).ToString.Trim & "," & dtunit.Rows(0)(cnt_DocumentId).ToString.Trim
                                                    .Observaciones4 = dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData7).ToString.Trim & "," & dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData8).ToString.Trim & "," & dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData9).ToString.Trim & "," & dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData10).ToString.Trim & "," & dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData11).ToString.Trim & "," & dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData12).ToString.Trim & "," & dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData14).ToString.Trim & "," & dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData13).ToString.Trim & "," & dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData15).ToString.Trim & "," & dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData16).ToString.Trim & "," & dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData17).ToString.Trim & "," & dtOrdenCab.Rows(0)(cnt_HeaderAdditionalData18).ToString.Trim
                                                    .Observaciones5 = dtOrdenCab.Rows(0)(cnt_Credit3).ToString.Trim
                                                    .Paridad = 0

                                                    ' The header freight amount drives the extra freight
                                                    ' line added after the line loop.
                                                    .ExtraNumerico1 = dtPrecioLista.Rows(0)(cnt_TotalAdditionalFreightAmount).ToString.Trim

                                                    'Info del Tipo de Comprobante
                                                    Dim oTipoComprobanteBAL As New CLS_TipoComprobanteBAL

                                                    If dtOrdenCab.Rows(0)(cnt_OperationTypeDesc).ToString.Trim = CONS_OT_TXT_Venta Then
                                                        .TipoComprobante = oTipoComprobanteBAL.GetTipoComprobanteByClave(CONS_Facturak_FACTURA_FACTURA)
                                                        .TipoComprobante.Descripcion = CONS_Facturak_FACTURA_FACTURA
                                                    Else
                                                        .TipoComprobante = oTipoComprobanteBAL.GetTipoComprobanteByClave(CONS_Facturak_FACTURA_NC)
                                                        .TipoComprobante.Descripcion = CONS_Facturak_FACTURA_NC
                                                    End If

                                                    'Sucursal de Emision
                                                    Dim oSucursalBAL As New BusinessLayer.CLS_SucursalBAL
                                                    .Sucursal = oSucursalBAL.GetSucursal(1)
                                                    .ExpedidoEn = .Sucursal
                                                    ' The issuer RFC is taken from branch 1, which is
                                                    ' also used for Sucursal and ExpedidoEn.
                                                    .RfcEmisor = .Sucursal.Rfc

                                                    'Serie
                                                    Dim oSerieBAL As New BusinessLayer.CLS_SerieBAL
                                                    .Serie = oSerieBAL.GetSeriesBySerie(.FolioSerie)

                                                    ' Aqui comienza la posible asignacion de cliente
                                                    ' toma la asignación convencional para todos
                                                    ' Cliente
                                                    .Receptor.ClaveCliente = dtOrdenCab.Rows(0)(cnt_CustomerId).ToString.Trim
                                                    .Receptor.Rfc = dtOrdenCab.Rows(0)(cnt_CustomerFederalTaxId).ToString.Trim
                                                    .Receptor.RazonSocial = dtOrdenCab.Rows(0)(cnt_CustomerName).ToString.Trim
                                                    .Receptor.NombreComercial = dtOrdenCab.Rows(0)(cnt_CustomerName).ToString.Trim

                                                    .Receptor.DomicilioFical.Calle = IIf(dtOrdenCab.Rows(0)(cnt_CustomerStreet).ToString.Trim = String.Empty, cnt_SNE_Porcentaje_Descuento, dtOrdenCab.Rows(0)(cnt_CustomerStreet).ToString.Trim)
                                                    .Receptor.DomicilioFical.Colonia = IIf(dtOrdenCab.Rows(0)(cnt_CustomerColony).ToString.Trim = String.Empty, cnt_SNE_Porcentaje_Descuento, dtOrdenCab.Rows(0)(cnt_CustomerColony).ToString.Trim)
                                                    .Receptor.DomicilioFical.Localidad = IIf(dtOrdenCab.Rows(0)(cnt_CustomerCity).ToString.Trim = String.Empty, cnt_SNE_Porcentaje_Descuento, dtOrdenCab.Rows(0)(cnt_CustomerCity).ToString.Trim)
                                                    .Receptor.DomicilioFical.noExterior = cnt_SNE_Porcentaje_Descuento
                                                    .Receptor.DomicilioFical.CodigoPostal = IIf(dtOrdenCab.Rows(0)(cnt_CustomerPostalCode).ToString.Trim = String.Empty, cnt_SNE_Porcentaje_Descuento, dtOrdenCab.Rows(0)(cnt_CustomerPostalCode).ToString.Trim)
                                                    .Receptor.DomicilioFical.Municipio = dtOrdenCab.Rows(0)(cnt_CustomerState).ToString.Trim
                                                    .Receptor.DomicilioFical.Estado = dtOrdenCab.Rows(0)(cnt_CustomerCountry).ToString.Trim
                                                    .Receptor.DomicilioFical.Pais = dtOrdenCab.Rows(0)(cnt_CustomerCustomerId).ToString.Trim
                                                    .Receptor.Email = dtOrdenCab.Rows(0)(cnt_CustomerEmailAddress).ToString.Trim
                                                    ' Aqui termina la posible asignacion de cliente

                                                    'Impuestos Globales
                                                    Dim oImpuesto As New CLS_ImpuestoInfo

                                                    oImpuesto.Importe = dtUDM.Rows(0)(cnt_totTaxAmount).ToString.Trim
                                                    ' The global tax entry carries the tax total and the
                                                    ' TAXPERCENT column of the first header row, while
                                                    ' TotalIva itself is rebuilt from the lines below.
                                                    oImpuesto.Tasa = dtCabecera.Rows(0)("TAXPERCENT").ToString.Trim

                                                    .Impuestos.Add(oImpuesto)

                                                    'Proceso de archivos
                                                    .FacturakFileNameTXT = oCurrentFileInfo.Name

                                                    'Set CFDI Relacionado
                                                    If .TipoComprobante.Descripcion = CONS_Facturak_FACTURA_NC AndAlso Not String.IsNullOrEmpty(dtOrdenCab.Rows(0)("TRAN_ORIGIN").ToString) AndAlso Not String.IsNullOrEmpty(dtOrdenCab.Rows(0)(cnt_OriginRecordId).ToString) Then
                                                        ' A related CFDI is set only for credit notes, and
                                                        ' only when both TRAN_ORIGIN and the origin record
                                                        ' id are non-empty; it relies on Descripcion having
                                                        ' been overwritten with the credit-note key above.
                                                        .TipoRelacionCFDIRelacionado = dtOrdenCab.Rows(0)("TRAN_ORIGIN").ToString
                                                        .UUIDCFDIRelacionado = dtOrdenCab.Rows(0)(cnt_OriginRecordId).ToString
                                                    End If

                                                    'Detalle de la transaccion
                                                    .Detalle.Clear()

                                                    Dim i As Integer = 0
                                                    For i = 0 To dtOrdenCab.Rows.Count - 1
                                                        ' As in the legacy import, row 0 becomes a line only
                                                        ' for sales; a credit note with five rows yields
                                                        ' four lines.
                                                        If (dtOrdenCab.Rows(0)(cnt_OperationTypeDesc).ToString.Trim = CONS_OT_TXT_Venta OrElse i <> 0) Then
                                                            Dim oDetalle As New CLS_OperacionDetalleInfo
                                                            Dim oProductoBAL As New CLS_ProductoBAL
                                                            Dim oDataTable As New DataTable

                                                            ' The quantity comes from the table at index 6; a
                                                            ' negative value is flipped, for example -3 becomes
                                                            ' 3, so credit-note lines carry positive quantities.
                                                            oDetalle.Cantidad = dtDescuento.Rows(i)(cnt_InvoicedQty).ToString.Trim
                                                            'Valdar que la cantidad no sea negativa [agregado 03 May 18]
                                                            If oDetalle.Cantidad < cnt_Cero Then
                                                                oDetalle.Cantidad = oDetalle.Cantidad * cnt_MenosUno
                                                            End If
                                                            oDetalle.Unidades = dtOrdenCab.Rows(i)(cnt_UnitOfMeasure).ToString.Trim
                                                            oDetalle.Codigo = dtOrdenCab.Rows(i)(cnt_ItemId).ToString.Trim
                                                            ' Identificacion repeats the item code and is the
                                                            ' identifier written into the line trace.
                                                            oDetalle.Identificacion = oDetalle.Codigo

                                                            'Obtener la Clave del SAT
                                                            oDataTable = oProductoBAL.cxc_ObtenProductosByClave(oDetalle.Codigo)
                                                            If oDataTable IsNot Nothing AndAlso oDataTable.Rows.Count > 0 Then
                                                                ' The SAT keys come from the product catalog by item
                                                                ' code, and DBNull columns fall back to the default
                                                                ' keys.
                                                                oDetalle.ClaveProdServ = IIf(IsDBNull(oDataTable.Rows.Item(0).Item(cnt_CustomerItemGroup)), cnt_Field_ClaveProdServ_DefaultValue, oDataTable.Rows.Item(0).Item(cnt_CustomerItemGroup))
                                                                oDetalle.ClaveUnidad = IIf(IsDBNull(oDataTable.Rows.Item(0).Item(cnt_Field_ClaveUnidad)), cnt_Field_ClaveUnidad_DefaultValue, oDataTable.Rows.Item(0).Item(cnt_Field_ClaveUnidad))
                                                            End If
                                                            ' This second fallback also covers the case where
                                                            ' the product is not found, or where the catalog
                                                            ' returns an empty string.
                                                            If String.IsNullOrEmpty(oDetalle.ClaveProdServ) Then
                                                                oDetalle.ClaveProdServ = cnt_Field_ClaveProdServ_DefaultValue
                                                            End If
                                                            If String.IsNullOrEmpty(oDetalle.ClaveUnidad) Then
                                                                oDetalle.ClaveUnidad = cnt_Field_ClaveUnidad_DefaultValue
                                                            End If

                                                            oDetalle.Descripcion = dtOrdenCab.Rows(i)(cnt_Name).ToString.Trim
                                                            oDetalle.ValorUnitario = dtImporteDescuento.Rows(i)(cnt_SalesPrice).ToString.Trim
                                                            ' The line amount is recomputed as quantity times
                                                            ' price instead of being read; for example 2 times
                                                            ' 50 gives 100.
                                                            oDetalle.Importe = oDetalle.Cantidad * oDetalle.ValorUnitario

                                                            ' The amount stated in the file is kept separately
                                                            ' and used only to decide the zero-amount exclusion
                                                            ' further down.
                                                            Dim importe_tmp As Decimal = dtImporteIVA.Rows(i)(cnt_Amount).ToString.Trim

                                                            oDetalle.DescuentoPorciento = dtImporteEnvio.Rows(i)(cnt_LineRatePercent).ToString.Trim
                                                            ' The discount is a percentage of the recomputed
                                                            ' amount; for example 10 percent of 100 is 10.
                                                            oDetalle.DescuentoImporte = oDetalle.Importe * (oDetalle.DescuentoPorciento / 100)
                                                            oDetalle.IvaPorciento = dtCabecera.Rows(i)(cnt_TaxPercent).ToString.Trim
                                                            ' IVA is charged on the discounted amount;
                                                            ' continuing the example, (100 - 10) at 16 percent
                                                            ' gives 14.4. The rate is read from the row with the
                                                            ' same index in the header table.
                                                            oDetalle.IvaImporte = (oDetalle.Importe - oDetalle.DescuentoImporte) * (oDetalle.IvaPorciento / 100)

                                                            ' The trace records the figures before the item-type
                                                            ' exclusion and the IVA and zero-amount checks
                                                            ' change them.
                                                            cVerificaData += String.Format(cntVerificaIVAv33InfoItem, oDetalle.Importe,
                                                                                           oDetalle.DescuentoImporte,
                                                                                           oDetalle.IvaPorciento,
                                                                                           oDetalle.Identificacion,
                                                                                           oDetalle.IvaImporte)


                                                            oDetalle.ExtraNumerico1 = dtPrecioUnitario.Rows(i)(cnt_TOTPRPR).ToString.Trim
                                                            oDetalle.ExtraNumerico2 = dtClave_Sat.Rows(i)(cnt_DisplayTotalAmount).ToString.Trim
                                                            oDetalle.Observaciones = dtOrdenCab.Rows(i)(cnt_LineAdditionalData1).ToString.Trim & cnt_SEP_Coma & dtOrdenCab.Rows(i)(cnt_LineAdditionalData2).ToString.Trim & cnt_SEP_Coma & dtOrdenCab.Rows(i)(cnt_LineAdditionalData3).ToString.Trim

                                                            'Lei los PEDIMENTOS
                                                            Dim cont_bucle As Integer = 0
                                                            ' Up to three line fields are treated as pedimento
                                                            ' numbers; empty ones are skipped and the rest are
                                                            ' joined with cnt_SEP_Coma.
                                                            Dim cTextoMuestra As String = dtOrdenCab.Rows(i)(cnt_LineAdditionalData1).ToString.Trim
                                                            Dim cTextoMuestra2 As String = dtOrdenCab.Rows(i)(cnt_LineAdditionalData2).ToString.Trim
                                                            Dim cTextoMuestra3 As String = dtOrdenCab.Rows(i)(cnt_LineAdditionalData3).ToString.Trim
                                                            Dim cTextoMuestraAgregada As String
                                                            Dim cListaPedimento As New List(Of String)
                                                            If Not String.IsNullOrEmpty(cTextoMuestra) Then cListaPedimento.Add(cTextoMuestra)
                                                            If Not String.IsNullOrEmpty(cTextoMuestra2) Then cListaPedimento.Add(cTextoMuestra2)
                                                            If Not String.IsNullOrEmpty(cTextoMuestra3) Then cListaPedimento.Add(cTextoMuestra3)
                                                            If cListaPedimento IsNot Nothing AndAlso cListaPedimento.Count > 0 Then

                                                                For Each cItemPedimento As String In cListaPedimento
                                                                    cTextoMuestraAgregada = cItemPedimento

                                                                    'Dar Formato al Pedimento
                                                                    If Not cTextoMuestraAgregada.Contains(cntStrEspacio) Then
                                                                        ' The inserts count positions in the
                                                                        ' already-modified text, so each later insert shifts
                                                                        ' by the separators added before it. A value too
                                                                        ' short for position 12 after the first two inserts
                                                                        ' makes Insert throw, which sends the whole file to
                                                                        ' the error path.
                                                                        cTextoMuestraAgregada = cTextoMuestraAgregada.Insert(2, cntStrEspacio)
                                                                        cTextoMuestraAgregada = cTextoMuestraAgregada.Insert(6, cntStrEspacio)
                                                                        cTextoMuestraAgregada = cTextoMuestraAgregada.Insert(12, cntStrEspacio)
                                                                    End If

                                                                    ' The counter keeps the first pedimento from getting
                                                                    ' a leading separator; VB concatenation treats a
                                                                    ' Nothing Pedimento as empty text.
                                                                    If cont_bucle = 0 Then
                                                                        oDetalle.Pedimento = oDetalle.Pedimento & cTextoMuestraAgregada
                                                                    Else
                                                                        oDetalle.Pedimento = oDetalle.Pedimento & cnt_SEP_Coma & cTextoMuestraAgregada
                                                                    End If

                                                                    cont_bucle += cntUnoEntero
                                                                Next
                                                            End If

                                                            'Excluir Artículo del documento
                                                            If dtOrdenCab.Rows(i)(cnt_InvoiceItemType).ToString.Trim <> String.Empty Then
                                                                ' Rows with any invoice item type stay in Detalle
                                                                ' but are excluded from the CFD with all amounts,
                                                                ' including IVA, zeroed and the line tagged in
                                                                ' Observaciones2.
                                                                oDetalle.ExcluirDelCFD = True
                                                                oDetalle.Cantidad = cnt_Cero
                                                                oDetalle.Unidades = cnt_SEP_Guion
                                                                oDetalle.ValorUnitario = cnt_Cero
                                                                oDetalle.Importe = cnt_Cero
                                                                oDetalle.DescuentoPorciento = cnt_Cero
                                                                oDetalle.DescuentoImporte = cnt_Cero
                                                                oDetalle.IvaImporte = cnt_Cero
                                                                oDetalle.ExtraNumerico1 = oDetalle.ExtraNumerico1
                                                                oDetalle.ExtraNumerico2 = cnt_Cero
                                                                oDetalle.Observaciones2 = cnt_Struct_VerifyIvaV33_Art_Excl_Doc
                                                            End If

                                                            ' Marks in the trace where the post-calculation
                                                            ' checks begin for this line.
                                                            cVerificaData += String.Format(cntVerificaIVAv33InfoItemPost)
                                                            ' A line that has a positive rate but no IVA amount,
                                                            ' such as a zeroed excluded line or a negative-price
                                                            ' line, has its rate reset to zero and the reset is
                                                            ' logged.
                                                            If oDetalle.IvaPorciento > cntCeroDecSimple AndAlso oDetalle.IvaImporte <= cntCeroDecSimple Then
                                                                oDetalle.IvaPorciento = cntCeroDecSimple
                                                                cVerificaData += String.Format(cntVerificaIVAv33InfoItemIvaCero)
                                                            End If

                                                            ' A free line with a full discount is excluded from
                                                            ' the CFD and kept out of the header totals.
                                                            If oDetalle.ValorUnitario = cntCeroDecSimple AndAlso oDetalle.DescuentoPorciento = cntCienDecSimple Then
                                                                oDetalle.ExcluirDelCFD = True
                                                                oDetalle.ExcluirDeImpresion = False
                                                            Else
                                                                ' A line whose amount in the file is zero and that
                                                                ' has no discount is excluded, with its amount and
                                                                ' IVA set to zero so nothing of it reaches the
                                                                ' totals.
                                                                If importe_tmp = cntCeroDecSimple AndAlso oDetalle.DescuentoPorciento = cntCeroDecSimple Then
                                                                    'Caso señalado *1
                                                                    'Serían quitar la línea del detalle de la factura y la información asociada a ello, tanto los subtotales,
                                                                    'el descuento por consecuencia, el IVA y el total
                                                                    oDetalle.ExcluirDelCFD = True
                                                                    oDetalle.ExcluirDeImpresion = False
                                                                    oDetalle.Importe = importe_tmp
                                                                    oDetalle.IvaPorciento = cnt_Facturak_FACTURA_Cero
                                                                    oDetalle.IvaImporte = cnt_Facturak_FACTURA_Cero

                                                                    cVerificaData += String.Format(cntVerificaIVAv33InfoItemNC)
                                                                Else
                                                                    ' Only the remaining lines add to the header totals.
                                                                    ' An item-type line with a non-zero file amount also
                                                                    ' lands here, but adds zero because its amounts were
                                                                    ' blanked.
                                                                    .Subtotal += oDetalle.Importe
                                                                    .DescuentoImporte += oDetalle.DescuentoImporte
                                                                    .TotalIva += oDetalle.IvaImporte
                                                                End If
                                                            End If

                                                            'Agrega la linea al documento
                                                            .Detalle.Add(oDetalle)

                                                            'Controlar el ciclo de proceso de la información para ir verificando los datos en un log
                                                            Print_LogSendMail(cVerificaData)
                                                            ' The trace for this line is written even when the
                                                            ' line was excluded, then cleared so the next line
                                                            ' starts a fresh entry.
                                                            cVerificaData = String.Empty

                                                        End If
                                                    Next

                                                    'Agrega una linea con el valor del campo Extra 1
                                                    If .ExtraNumerico1 <> cnt_Cero AndAlso .Detalle IsNot Nothing Then
                                                        ' Same freight line as in the legacy import, now
                                                        ' also carrying SAT product and unit keys and its
                                                        ' own discount and IVA.
                                                        Dim oLinea As New CLS_OperacionDetalleInfo

                                                        oLinea.Cantidad = cnt_UnoDecimal
                                                        oLinea.Unidades = cnt_BTX_MX_Unidades
                                                        oLinea.Codigo = cnt_BTX_MX_Servicio
                                                        oLinea.Identificacion = cnt_BTX_MX_Servicio
                                                        oLinea.Descripcion = cnt_XX_MX_EnvioSegurosProvision
                                                        oLinea.ClaveProdServ = cnt_Field_ClaveProdServ_Entrega_Bienes
                                                        oLinea.ClaveUnidad = cnt_Field_SAT_ClaveUnidad_PZA
                                                        oLinea.ValorUnitario = .ExtraNumerico1
                                                        oLinea.Importe = oLinea.Cantidad * oLinea.ValorUnitario
                                                        oLinea.DescuentoPorciento = cnt_SNE_Cero
                                                        oLinea.DescuentoImporte = oLinea.Importe * (oLinea.DescuentoPorciento / 100)

                                                        If .Receptor.Rfc <> cnt_Facturak_XAXX010101000 Then
                                                            ' For example a freight of 200 with no discount gets
                                                            ' 16 percent, an IvaImporte of 32; when the RFC
                                                            ' matches the constant, the line keeps whatever
                                                            ' IvaPorciento and IvaImporte it was created with.
                                                            oLinea.IvaPorciento = 16
                                                            oLinea.IvaImporte = (oLinea.Importe - oLinea.DescuentoImporte) * (oLinea.IvaPorciento / 100)
                                                        End If

                                                        ' The freight line is hidden from printing but,
                                                        ' unlike excluded lines, it counts in the totals.
                                                        oLinea.ExcluirDeImpresion = True

                                                        ' Mostrar cadena de envio
                                                        Print_LogSendMail(String.Format(cntVerificaIVAv33InfoItemEnvio, oLinea.Importe,
                                                                                      oLinea.DescuentoImporte, oLinea.IvaPorciento, oLinea.IvaImporte))

                                                        .Detalle.Add(oLinea)

                                                        ' These sums feed TotalImporte, which is computed
                                                        ' after this block as (Subtotal - DescuentoImporte)
                                                        ' + TotalIva minus the IVA and ISR retentions the
                                                        ' object already carries. For example 1200 - 100 +
                                                        ' 176 with no retentions gives 1276.
                                                        .Subtotal += oLinea.Importe
                                                        .DescuentoImporte += oLinea.DescuentoImporte
                                                        .TotalIva += oLinea.IvaImporte
                                                    End If

                                                    'Mostrar los valores de impuestos totales preservados antes del calculo del total del Documento [agregado 05 May 18]
                                                    Print_LogSendMail(
                                                        String.Format(cntStrVerImpuestosTotales,
                                                               .TotalIva))

                                                    'Set the total
                                                    .TotalImporte = (.Subtotal - .DescuentoImporte) + .TotalIva - .IvaRetenido - .IsrRetenido

                                                    'Hacer Directorio de Acuerdo a las salidas y entradas, Acctions
                                                    DirectorioUnit = String.Format(cnt_Const_DirFile, mod_path_(gSystemConfig.InputDirectory), Format(Now, cnt_Const_Format22), sFolioSerie & cnt_SEP_DIRSlash)
                                                    ' The folder is built only after every amount is
                                                    ' computed, so a failure during line processing
                                                    ' leaves the file in the input directory for the
                                                    ' error handling.
                                                    If Not System.IO.Directory.Exists(DirectorioUnit) Then
                                                        System.IO.Directory.CreateDirectory(DirectorioUnit)
                                                    End If


                                                    'Mover archivos
                                                    '-------------------------------------

                                                    Dim oDirFile As String = Path.Combine(DirectorioUnit, oCurrentFileInfo.Name)

                                                    ' File.Move throws when the destination exists, so a
                                                    ' file with the same name processed earlier into the
                                                    ' same dated folder is deleted first.
                                                    If File.Exists(oDirFile) Then File.Delete(oDirFile)

                                                    ' The file is moved before Insert runs, so a failure
                                                    ' in Insert finds the file already in
                                                    ' DirectorioUnit.
                                                    File.Move(sCurrentFile, String.Format(cnt_Const_DirFileD, mod_path_(DirectorioUnit), oCurrentFileInfo.Name))
                                                    '-------------------------------------

                                                    'Aqui inserta la informacion
                                                    Insert(oInvoice)

                                                End With

                                            End If
                                        End If

                                    End If

                                Catch ex As Exception
                                    ' DirectorioUnit still holds the previous file's folder, or
                                    ' the empty string, when this file failed before its own
                                    ' folder was built.
                                    Dim Msg As String
                                    Msg = cnt_Error_Procesar_Archivo & oCurrentFileInfo.Name & cnt_SEP_DosPtos & ex.Message()
                                    ex = New CoreException(ex.Message, Msg)

                                    ' Nothing is rethrown from here, so the loop goes on with the
                                    ' next file after the move to the error location, the error
                                    ' mail and the message.
                                    CoreException.CoreException_MoverArchivosImportacion_AError(oCurrentFileInfo.Name, DirectorioUnit)
                                    CoreException.CoreException_EnviarCorreoError(cnt_Error_Procesar_Archivo & oCurrentFileInfo.Name, String.Empty)
                                    SetNewMensaje(Msg)
                                End Try
                            Next
                        End If
                    End If
                Else
                    ' Missing configuration aborts the whole run through the outer Catch rather
                    ' than the per-file handling.
                    Throw New Exception(cnt_Config_Input)
                End If

            Else
                Throw New Exception(cnt_Config_NOExiste)
            End If

        Catch ex As Exception
            ' The caller receives a plain Exception whose message is the cnt_ImportException text;
            ' the console gets the same text.
            Dim oFWE04Exception As String = String.Format(cnt_ImportException, ex.Message)
            Console.WriteLine(oFWE04Exception)
            Throw New Exception(oFWE04Exception)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one timestamped entry to a log file under the process working directory, creating
    ''' the folder and file on demand. It is called inside the per-file Try, so a failure to write
    ''' the log sends the current file to the error path.
    ''' </summary>
    Private Sub Print_LogSendMail(ByVal prStructLog As String)

        'Variable para el directorio de bitácoras ---------------------------------------
        Dim Directorio_Bitacoras As String = Path.Combine(Environment.CurrentDirectory, cnt_Ctte_VERIVA_RutaBit)
        ' Environment.CurrentDirectory is the process working directory, which need not be the
        ' executable's folder, so the log location depends on how the process was started.
        If Not System.IO.Directory.Exists(Directorio_Bitacoras) Then
            System.IO.Directory.CreateDirectory(Directorio_Bitacoras)
        End If
        'Variable para la ruta y el nombre del archivo de bitácora
        Dim cFichero As String = Path.Combine(Directorio_Bitacoras, String.Format(cnt_Ctte_VERIVA_RutaArch, Directorio_Bitacoras, DateTime.Now.ToString(cnt_Ctte_VERIVA_FormatoFc)))
        Dim sw As StreamWriter

        ' Both branches yield a writer positioned at the end of the file; a new file is created on
        ' the first entry of each period named by cnt_Ctte_VERIVA_FormatoFc.
        If Not File.Exists(cFichero) Then
            sw = File.CreateText(cFichero)
        Else
            sw = File.AppendText(cFichero)
        End If

        ' 1.Añadimos una nueva línea al log
        sw.WriteLine(String.Format(cnt_Ctte_VERIVA_fmt1, DateTime.Now.ToString, prStructLog))
        ' The file is flushed and closed after every entry, so each call reopens it and entries
        ' are visible immediately.
        sw.Flush()
        sw.Close()

    End Sub

End Class
End Namespace
