' Runs a polling loop that turns rows from a generic SQL interface into stamped invoices and
' payment complements, or cancels them. Each pass imports, reads pending invoice headers through
' CLS_GenericSQLInterfaseDAO, saves an operation per row, resolves the customer, creates
' accounting accounts, stamps with retries, mails or prints, and writes feedback. It then reads
' pending payment requests and either stamps a complement with its poliza or cancels one already
' issued. Per-row Catch blocks mark the row as an error, move its files and mail the message. The
' BAL objects, gGeneralConfig and gSystemConfig are shared by all rows and passes.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.IO.Path
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Addendas
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Interfaces
Imports LORVAVEX.MINETRA.Kernel.CORE.Configuration.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.EVRERA.GLOBAL
Namespace BusinessLayer.Interfase
    Partial Public Class CLS_InterfaseGenericSQLBAL
        Implements IFacturakGenericSQLInterfase

        ''' <summary>
        ''' Blocks the calling thread: the loop inside has no exit condition, so the method only
        ''' returns after an exception reaches the outer Catch.
        ''' </summary>
        Public Sub ProcessFacturas() Implements IFacturakGenericSQLInterfase.ProcessFacturas
            Try
                ' Sets the es-MX culture on this thread for the whole method, so the CDbl, CDate,
                ' CDec and String.Format calls below parse and print numbers and dates with that
                ' culture's separators; the loop never leaves this thread, so the setting holds
                ' for every pass.
                Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("es-MX")

                Dim InteGenOpera As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo = Nothing
                ' These business objects and the connection string are created once, before the
                ' loop, and reused for every row of every pass; state set on them, such as the
                ' ConnectionString later given to operacionBAL in the payment section, stays in
                ' effect for all later rows.
                Dim operacionBAL As New CLS_OperacionBAL
                Dim comprobanteBAL As New CLS_ComprobanteBAL
                Dim FacturakConnectionString As String = SystemConnectionString

                Dim clienteBal As New CLS_ClienteBAL
                Dim productoBAL As New CLS_ProductoBAL
                Dim bitity As New CLS_BitacoraInterfaseAlphaBAL
                ' gGeneralConfig is global and loaded here only when still empty; later passes
                ' reuse the same object, and the payment section reloads it only if it has become
                ' Nothing.
                If IsNothing(gGeneralConfig) Then
                    Dim gconfig As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                    gGeneralConfig = gconfig
                End If
                ' Each pass imports, handles pending invoices, then pending payments, then sleeps.
                ' The only way out is an exception escaping the per-row Catch blocks, for example
                ' from VerifyInterfaseConnection, from reading the pending tables or from the
                ' configuration checks in the payment section; it reaches the outer Catch and ends
                ' the method.
                While True
                    VerifyInterfaseConnection()
                    Try
                        ' Import errors are reduced to a message and do not stop the pass, so
                        ' invoices already queued are still processed when the import step fails.
                        ExecuteImportProcess(Nothing)
                    Catch ex As Exception
                        Call SetNewMensaje($"ERROR : {ex.Message}")
                    End Try

                    ' A new DAO is built each pass with the interface connection string and given
                    ' the system connection string; the payment section also uses this same
                    ' instance for payment headers, details and feedback.
                    Dim GenericSQLInterfase As New CLS_GenericSQLInterfaseDAO(GenericSQLConnectionString)

                    GenericSQLInterfase.FacturakConnectionString = FacturakConnectionString

                    ' The pending table is read directly through Rows, so it must not be Nothing;
                    ' an empty table simply skips the invoice loop.
                    Dim tblDGF_Header As DataTable = GenericSQLInterfase.GetInvoicesToProcess

                    ' rowBitacora is the log entry of the current row. It is replaced at the start
                    ' of each invoice and payment row, so the configuration error logged in the
                    ' payment Else branch goes to the last invoice row's entry, or to Nothing when
                    ' this pass had no invoices.
                    Dim rowBitacora As DataRow = Nothing

                    ' Each header row is handled inside its own Try, so one failed invoice is
                    ' recorded as an error and the loop moves on to the next row.
                    For Each rowDGF_Header As DataRow In tblDGF_Header.Rows
                        Try
                            InteGenOpera = New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo
                            Dim oOperacion As New CLS_OperacionInfo
                            Dim oComprobante As New CLS_ComprobanteInfo
                            Dim oCliente As New CLS_ClienteInfo
                            ' IIf evaluates both branches before choosing, which is harmless here
                            ' because reading the column does not fail; a DBNull column yields
                            ' String.Empty, so a header missing any of these columns still goes on
                            ' with empty text in that field.
                            InteGenOpera.Id = IIf(Not IsDBNull(rowDGF_Header(HDR.Id)), rowDGF_Header(HDR.Id), String.Empty)
                            InteGenOpera.NumeroControl = IIf(Not IsDBNull(rowDGF_Header(HDR.NumeroControl)), rowDGF_Header(HDR.NumeroControl), String.Empty)
                            InteGenOpera.NumeroOrden = IIf(Not IsDBNull(rowDGF_Header(HDR.OrdenNumero)), rowDGF_Header(HDR.OrdenNumero), String.Empty)
                            InteGenOpera.NumeroRemision = IIf(Not IsDBNull(rowDGF_Header(HDR.NotaNumero)), rowDGF_Header(HDR.NotaNumero), String.Empty)
                            InteGenOpera.Serie.Serie = IIf(Not IsDBNull(rowDGF_Header(HDR.Serie)), rowDGF_Header(HDR.Serie), String.Empty)
                            InteGenOpera.FechaFactura = IIf(Not IsDBNull(rowDGF_Header(HDR.FechaFactura)), rowDGF_Header(HDR.FechaFactura), String.Empty)
                            ' The log entry is opened with code 0 and type FAC and returned; every
                            ' later message for this invoice is attached to it. Code 999 is the
                            ' one passed with error text throughout this method, and steps 2 and 3
                            ' are opened with False and closed with True and an Ok message once
                            ' they succeed.
                            rowBitacora = SetNewMensaje(InteGenOpera, 0, False, "FAC")
                            SetNewMensaje(rowBitacora, 888, True, NombreInterfase)
                            ' Replaces the header-only object with the full operation read through
                            ' the DAO from the values just set; everything after this works on the
                            ' returned object.
                            InteGenOpera = GenericSQLInterfase.GetGenericSQLOperation(InteGenOpera)
                            oOperacion.Receptor.ClaveCliente = oOperacion.IDCliente
                            SetNewMensaje(rowBitacora, 888, True, "Obteniendo Numero de folio (Poliza/CFD/...)")
                            ' The folio is assigned before values are copied into the operation,
                            ' and oSerieInfo keeps the series object as it stands after this call;
                            ' it is the series used to save the operation and, later, to choose
                            ' the accounting entry by operation type.
                            SetFolioNumber(InteGenOpera)
                            Dim oSerieInfo As CLS_SerieInfo = InteGenOpera.Serie
                            SetNewMensaje(rowBitacora, 1, False, "Valores a Asignar en la Operación")
                            ' Copies the interface data into the new operation. Under version 4.0
                            ' the receptor and detail lines always go to the catalogs and
                            ' IDCliente comes from that save; for other versions each catalog is
                            ' written only when its AutoSave flag is on and IDCliente is left as
                            ' it was.
                            SetValuesToOperation(InteGenOpera, oOperacion)
                            If oOperacion.Version = "4.0" Then
                                oOperacion.IDCliente = clienteBal.SaveToFillCatalog(oOperacion.Receptor)
                                productoBAL.SaveToFillCatalog(oOperacion.Detalle)
                            Else
                                If gSystemConfig.AutoSaveClients Then
                                    clienteBal.SaveToFillCatalog(oOperacion.Receptor)
                                End If
                                If gSystemConfig.AutoSaveProducts Then
                                    productoBAL.SaveToFillCatalog(oOperacion.Detalle)
                                End If
                            End If

                            ' With no IDCliente the customer is looked up by RFC alone, otherwise
                            ' by RFC and that key. A found customer overwrites IDCliente with its
                            ' Id; when none is found oCliente becomes Nothing and the invoice
                            ' fails further down, after the operation has already been saved.
                            If oOperacion.IDCliente = 0 Then
                                oCliente = clienteBal.GetClienteByRfc(oOperacion.Receptor.Rfc)
                                If oCliente IsNot Nothing Then
                                    oOperacion.IDCliente = oCliente.Id
                                End If
                            Else
                                oCliente = clienteBal.GetClienteByRfcClave(oOperacion.Receptor.Rfc, oOperacion.IDCliente)
                                If oCliente IsNot Nothing Then
                                    oOperacion.IDCliente = oCliente.Id
                                End If
                            End If

                            ' Saves the operation under the series and takes the returned integer
                            ' as its Id; the same value, Result, is used later in the
                            ' ignored-status branch to look up the comprobante of this operation.
                            Dim Result As Integer = operacionBAL.Save(oSerieInfo, oOperacion)
                            oOperacion.Id = Result
                            oOperacion.Serie = InteGenOpera.Serie


                            ' Validacion Documentos Relacionados
                            If oOperacion.TipoRelacionCFDIRelacionado = "04" Then
                                ' Only relation type "04" adds related documents, using the
                                ' related-CFDI amount carried on the interface operation.
                                AddDocumentosRelacion(oOperacion, InteGenOpera.MontoCFDisRelacionados)
                            End If

                            ' Additional fields and the complement link are attached after the
                            ' save, so they work on an operation that already has its Id and
                            ' series.
                            AddAditionalFieldsToOperacion(InteGenOpera, oOperacion)

                            If Not oOperacion.Complemento Is Nothing Then SetRelationOperationWithComplemento(InteGenOpera, oOperacion)

                            ' The foreign trade complement data is stored in its own book only
                            ' when at least one CCE entry exists; a missing or empty list skips
                            ' it.
                            If Not oOperacion.CCE Is Nothing AndAlso oOperacion.CCE.Count > 0 Then
                                SetNewMensaje(rowBitacora, 1, False, "Guardando Información Adicional del Complemento de Comercio Exterior")
                                operacionBAL.SaveTo(LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_ComercioExteriorBAL.BookName, oOperacion)
                            End If

                            SetNewMensaje(rowBitacora, 1, True, "Cargando la definicion del cliente" & vbCrLf)
                            ' A found customer without an accounting key gets one under Anexo_20
                            ' and the creation is logged; any error there only goes to the event
                            ' log, so the invoice continues. A missing customer stops this invoice
                            ' with an error naming the RFC.
                            If oCliente IsNot Nothing Then
                                If String.IsNullOrEmpty(oCliente.CveCtaContable) Then
                                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Anexo_20 Then
                                        Try
                                            CreateCuentaContable(REGISTRO_CONTABLE_CREACION, oCliente.Id)
                                            bitity.Save(FillBitacoraObject(oOperacion, REGISTRO_CONTABLE_CREACION, 0))
                                        Catch ex As Exception
                                            CLS_EventLog.WriteToEventLog(ex.Message)
                                        End Try
                                    End If


                                End If
                            Else
                                Throw New Exception($"El RFC:{oOperacion.Receptor.Rfc} no tiene definido un cliente, por favor tiene que definir el cliente en finanzas")
                            End If

                            ' For issuer RFC AAA010101AAA the customer is reloaded by its key to
                            ' take email and copies; Impresiones takes the customer's copies only
                            ' when above 1, so 3 copies give 3 prints while 1 copy leaves the
                            ' current value.
                            If Not InteGenOpera Is Nothing AndAlso InteGenOpera.RfcEmisor = "AAA010101AAA" Then
                                oCliente = clienteBal.GetClienteByClave(oOperacion.Receptor.ClaveCliente)
                                If Not oCliente Is Nothing Then
                                    oOperacion.Receptor.Email = oCliente.Email
                                    oOperacion.Receptor.CopiasFactura = oCliente.CopiasFactura
                                    oOperacion.Impresiones = IIf(oCliente.CopiasFactura > 1, oCliente.CopiasFactura, oOperacion.Impresiones)
                                End If
                            End If

                            Dim productosSinCuenta As DataTable = Nothing
                            ' Under Anexo_20, each detail line whose Identificacion appears among
                            ' the products without an account gets a sales account. The account
                            ' comes from the first matching row. Failures are written to the
                            ' event log and do not stop the invoice.
                            If oOperacion.Detalle.Count > 0 AndAlso gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Anexo_20 Then
                                productosSinCuenta = CLS_ProductoBAL.cxc_ObtenProductosSinCuenta
                                For i As Integer = 0 To oOperacion.Detalle.Count - 1
                                    Dim rowsProducto As DataRow() = productosSinCuenta.Select($"cve_prod_serv = '{oOperacion.Detalle(i).Identificacion.ToString}'")
                                    If Not IsNothing(rowsProducto) AndAlso rowsProducto.Length > 0 Then
                                        Dim cuenta As Integer = CInt(rowsProducto(0)(colCFD("cxcCuenta")))
                                        Dim tipoCuenta As String = REGISTRO_CONTABLE_VENTA
                                        Try
                                            CreateCuentaContable(tipoCuenta, cuenta)
                                            ' The detail index i goes into the log record, so each
                                            ' created sales account is traced to its own line.
                                            bitity.Save(FillBitacoraObject(oOperacion, REGISTRO_CONTABLE_VENTA, i))
                                        Catch ex As Exception
                                            CLS_EventLog.WriteToEventLog(ex.Message)
                                        End Try
                                    End If
                                Next
                            End If
                            ' Editable rows stop here: they are marked processed without error,
                            ' their feedback is written at once, a pre-invoice may be printed, and
                            ' Continue For skips conversion, stamping and the feedback update at
                            ' the end of the row, so no CFDI is created for them.
                            If InteGenOpera.esEditable Then
                                InteGenOpera.IsError = False
                                InteGenOpera.FacturakProcesado = True
                                GenericSQLInterfase.UpdateFeedBackInfo(InteGenOpera)
                                SetNewMensaje(rowBitacora, 1, True, "Proceso Facturas - Ok" & vbCrLf)
                                If gSystemConfig.AutoPrintPreInvoice Then
                                    operacionBAL.PrintPrefactura(oOperacion)
                                End If
                                SetNewMensaje(rowBitacora, 888, False, String.Empty)
                                Continue For
                            End If
                            'CFDI 4.0 CONV
                            If Not conv Is Nothing AndAlso conv.Rows.Count > 0 AndAlso Not oOperacion.CCE Is Nothing AndAlso oOperacion.CCE.Count > 0 Then
                                ' Conversion runs only when conv has rows and a foreign trade
                                ' complement exists, and only the goods of the first CCE entry are
                                ' touched. Quantity is multiplied by CANT and unit value divided
                                ' by CANT and rounded to 2 places: 10 units at 24.00 with CANT 12
                                ' become 120 at 2.00, still 240.00. Customs unit becomes 1 only
                                ' for pza in any case. First throws when a code has no conversion
                                ' row, failing the invoice through the row's Catch.
                                For Each itemM As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Mercancia In oOperacion.CCE(0).Mercancias
                                    Dim convRow = conv.Select($"{colCFD("identificacion")} = '{itemM.NoIdentificacion}'").First
                                    itemM.CantidadAduana = CDbl(itemM.CantidadAduana) * CDbl(convRow.Item(colCFD("CANT")))
                                    If convRow.Item(colCFD("UNIDAD")).ToString.ToLower = "pza" Then
                                        itemM.UnidadAduana = 1
                                    End If
                                    itemM.ValorUnitarioAduana = Math.Round(CDbl(itemM.ValorUnitarioAduana) / CDbl(convRow.Item(colCFD("CANT"))), 2)
                                Next
                                ' Detail lines get the same factor, matched by Codigo rather than
                                ' NoIdentificacion, and take the conversion row's UNIDAD text as
                                ' their units.
                                For Each item As CLS_OperacionDetalleInfo In oOperacion.Detalle
                                    Dim convRow = conv.Select($"{colCFD("identificacion")} = '{item.Codigo}'").First
                                    item.Cantidad = CDbl(item.Cantidad) * CDbl(convRow.Item(colCFD("CANT")))
                                    item.Unidades = convRow.Item(colCFD("UNIDAD")).ToString
                                    item.ValorUnitario = Math.Round(CDbl(item.ValorUnitario) / CDbl(convRow.Item(colCFD("CANT"))), 2)
                                Next
                            End If

                            ' An Ingreso with payment method PPD is flagged to generate a payment;
                            ' any other type or method leaves GenPago as it was.
                            If oOperacion.TipoComprobante.TipoCfd = TypeCFD.Ingreso AndAlso oOperacion.MetodoPago = "PPD" Then
                                oOperacion.GenPago = True
                            End If

                            SetNewMensaje(rowBitacora, 2, False, "Creando el Comprobante de la Operación")

                            ' Retry loop for stamping. attempts starts at 1 and grows by one per
                            ' failure, so with Attemps = 3 the body runs at most three times, with
                            ' a 5 second pause between tries. When Attemps is 0 or 1 there is a
                            ' single try. Each retry repeats every step inside the Try except
                            ' stamping, which runs only until it succeeds once, so anything else
                            ' added there runs again on a retry.
                            Dim totalAttempts As Integer = gSystemConfig.Attemps
                            Dim Timbrado As Boolean = False
                            Dim attempts As Integer = 1
                            Dim Generated As Object = False
                            ' Generated is set True once a pass through the body finishes without
                            ' an exception, which ends the loop; the retry Catch leaves it False,
                            ' and after the last failed try Exit While leaves it False so the
                            ' publishing block below is skipped.
                            While Not Generated
                                Try
                                    ' Operations whose status is not ESTATUSIGNORADO are created
                                    ' and stamped; ignored ones go to the cancellation branch
                                    ' instead.
                                    If InteGenOpera.Estatus <> ESTATUSIGNORADO Then
                                        Dim addenda = GetAddendaToOperacion(oOperacion)
                                        If Not Timbrado Then
                                        Try
                                            oComprobante = operacionBAL.CreateCfdWithLorvavexLibrary2(oOperacion, addenda)
                                        Catch ex As Exception
                                            ' When creation fails with the vault-capacity message,
                                            ' m_ErrorLimites is set on operacionBAL and creation
                                            ' is tried once more at once; a second failure goes to
                                            ' the retry Catch. Any other failure is rethrown as a
                                            ' new Exception carrying only the message.
                                            If ex.Message.Contains("Se llego al limite de capacidad de la bóveda") Then
                                                operacionBAL.m_ErrorLimites = True
                                                oComprobante = operacionBAL.CreateCfdWithLorvavexLibrary2(oOperacion, addenda)
                                            Else
                                                Throw New Exception(ex.Message)
                                            End If
                                        End Try
                                        Timbrado = True
                                        End If


                                        Generated = oOperacion.IsGenerated

                                        ' With automatic accounting on, the series' operation type
                                        ' picks the entry: Ingreso posts an invoice, Egreso posts
                                        ' a credit note, any other type posts nothing. Both first
                                        ' fetch the document data by series name and the
                                        ' operation's FolioNumber.
                                        If gGeneralConfig.CxCContabilizaAutomatica Then
                                            Dim _Contabiliza As New CLS_ContabilizaBAL
                                            Dim Folio As String = oOperacion.FolioNumber
                                            If New CLS_TipoComprobanteBAL().GetTipoComprobante(oSerieInfo.OperationType).TipoCfd = TypeCFD.Ingreso Then
                                                Dim datos As eBook.BusinessLayer.CLS_Book_Document = _Contabiliza.ObtenInfoFACTURA(oSerieInfo.Serie, Folio)
                                                _Contabiliza.ContabilizaFactura(Folio, datos)
                                            End If
                                            If New CLS_TipoComprobanteBAL().GetTipoComprobante(oSerieInfo.OperationType).TipoCfd = TypeCFD.Egreso Then
                                                Dim datos As eBook.BusinessLayer.CLS_Book_Document = _Contabiliza.ObtenInfoFACTURA(oSerieInfo.Serie, Folio)
                                                _Contabiliza.ContabilizaNotaDeCredito(Folio, datos)
                                            End If
                                        End If
                                    Else
                                        ' Ignored status: the comprobante of this operation is
                                        ' looked up by series and Result. If found it is
                                        ' cancelled, its folio is copied to the operation, the
                                        ' cancellation is posted, and then the payment complements
                                        ' related to its UUID are handled.
                                        Dim oComp As New CLS_ComprobanteInfo
                                        Dim oDocRelacionados As List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado) = New List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado)
                                        Dim recepcionPagosBAL As New CLS_RecepcionPagosBAL
                                        oComprobante = comprobanteBAL.GetComprobante(oSerieInfo.Serie, Result)
                                        If Not IsNothing(oComprobante) Then
                                            Dim Resultcancel = comprobanteBAL.CancelaComprobante(oComprobante, False)
                                            If oComprobante.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then
                                                Call SetNewMensaje(rowBitacora, 888, False, "Cancelado EnProceso")
                                            End If
                                            oOperacion.FolioNumber = oComprobante.FolioNumber
                                            ContabilizaFactCancelada(Resultcancel, oOperacion)
                                            oDocRelacionados = recepcionPagosBAL.GetDocuByUUID(oComprobante.UUID)
                                            'Validar si tiene un complemento de pago aplicado esta factura
                                            If oDocRelacionados.Count > 0 Then
                                                ' Each related document leads to its payment
                                                ' operation's book id and document number, which
                                                ' identify the payment comprobante to cancel and
                                                ' post.
                                                For j As Integer = 0 To oDocRelacionados.Count - 1
                                                    'Obtener el complemento de pago relacionado con el documento relacionado
                                                    Dim rowOperacion As DataRow = New CLS_RecepcionPagosBAL().GetNum_DocBookIdByOperationID(oDocRelacionados(j).OperacionId)
                                                    oComp = comprobanteBAL.GetComprobanteByBookIdNum_Doc(rowOperacion(colCFD("bokb_bookid")), rowOperacion(colCFD("num_doc")))
                                                    comprobanteBAL.CancelaComprobante(oComp, True)
                                                    ContabilizaPagoCancelado(oComp, oDocRelacionados(j).OperacionId)
                                                Next
                                            End If

                                        Else
                                            ' With no comprobante for the operation, an operation
                                            ' not yet generated is deleted, then the
                                            ' cancelled-comprobante table is searched by control
                                            ' number and the first match's XML loads the
                                            ' comprobante to cancel. With no match the row is
                                            ' marked processed without error, its feedback is
                                            ' written, and Continue For leaves both the retry loop
                                            ' and this row.
                                            If Not oOperacion.IsGenerated Then ' Se reviso que esta validación sea Correcta
                                                operacionBAL.Delete(oOperacion.BookId, oOperacion.Id)
                                            End If
                                            Dim rowComprobanteCancelado As DataRow() = comprobanteBAL.GetComprobantesCanceladosTable.Select($"bc_noControl = '{oOperacion.NumeroControl.ToString}'")
                                            If rowComprobanteCancelado.Length > 0 Then
                                                oComprobante = comprobanteBAL.GetComprobante(rowComprobanteCancelado(0)(colCFD("bc_cfdiXML")).ToString)
                                            End If
                                            If Not IsNothing(oComprobante) Then
                                                Dim Resultcancel = comprobanteBAL.CancelaComprobante(oComprobante, False)
                                                ContabilizaFactCancelada(Resultcancel, oOperacion)
                                            Else
                                                InteGenOpera.IsError = False
                                                InteGenOpera.FacturakProcesado = True
                                                GenericSQLInterfase.UpdateFeedBackInfo(InteGenOpera)
                                                SetNewMensaje(rowBitacora, 888, False, String.Empty)
                                                Continue For
                                            End If


                                        End If

                                    End If
                                    Generated = True
                                Catch ex As Exception
                                    Call CLS_EventLog.WriteToEventLog(ex.Message)
                                    attempts += 1
                                    If attempts <= totalAttempts Then
                                        Threading.Thread.Sleep(5000)

                                    Else
                                        ' After the last try the error is wrapped in a
                                        ' CoreException with the row's Id, FolioSerie and control
                                        ' number unless the row is already flagged, logged with
                                        ' code 999, recorded on the row, its files moved and the
                                        ' message mailed; Exit While then leaves Generated False,
                                        ' so the feedback update at the end records the error.
                                        Dim Mensaje As String = String.Format("ID : {0} FolioSerie {1} Factura : {2}", InteGenOpera.Id, InteGenOpera.FolioSerie, InteGenOpera.NumeroControl)
                                        If Not InteGenOpera.IsError Then
                                            ex = New CoreException(ex.Message, Mensaje)
                                        End If
                                        InteGenOpera.IsError = True
                                        SetNewMensaje(rowBitacora, 999, True, ex.Message)

                                        InteGenOpera.FacturakProcesado = True
                                        InteGenOpera.IsError = True
                                        InteGenOpera.FacturakErrorMessage = ex.Message
                                        CoreException.CoreException_MoverArchivosProcesados_AError(InteGenOpera)
                                        Call CoreException.CoreException_EnviarCorreoError(Mensaje, ex.Message)
                                        Exit While

                                    End If
                                End Try
                            End While

                            ' The interface row receives the comprobante's folio, series, their
                            ' concatenation (series A with folio 15 gives A15), XML, UUID and
                            ' invoice date, which the feedback update at the end writes back.
                            If Generated Then
                                InteGenOpera.IsGenerated = True
                                InteGenOpera.FacturakFolio = oComprobante.FolioNumber
                                InteGenOpera.FacturakSerie = oComprobante.FolioSeries
                                InteGenOpera.FacturakSerieFolio = String.Format("{0}{1}", oComprobante.FolioSeries, oComprobante.FolioNumber)
                                InteGenOpera.FacturakXml = oComprobante.CFDXML
                                InteGenOpera.FacturakUUID = oComprobante.UUID
                                InteGenOpera.FacturakFhaHoraCFD = oComprobante.InvoiceDate

                                SetNewMensaje(rowBitacora, 2, True, "Creando el Comprobante de la Operación - Ok" & vbCrLf)
                                SetNewMensaje(rowBitacora, 3, False, "Enviar vía MAIL o Imprimir el documento")

                                ' Copies follow the comprobante's type: a count above 1 on the
                                ' operation wins, otherwise the configured default for invoices or
                                ' credit notes applies, so 2 gives 2 and 0 or 1 gives the default.
                                ' Types other than Ingreso and Egreso are always passed True for
                                ' both mail and printer, with the invoice printer.
                                Select Case New CLS_TipoComprobanteBAL().GetTipoComprobante(oComprobante.OperationType).TipoCfd
                                    Case TypeCFD.Ingreso
                                        If CDbl(oOperacion.Impresiones) > 1 Then
                                            oComprobante.Impresiones = oOperacion.Impresiones
                                        Else
                                            oComprobante.Impresiones = gSystemConfig.NumberOfCopiesFactura
                                        End If
                                        comprobanteBAL.SendByMail3(oComprobante, oOperacion, gSystemConfig.AutomaticSendToMailFactura, gSystemConfig.AutomaticSendToPrinterFactura, gSystemConfig.PrinterNameFacturas, gSystemConfig.PrinterNameFacturasAux, String.Empty, String.Empty)
                                    Case TypeCFD.Egreso
                                        If CDbl(oOperacion.Impresiones) > 1 Then
                                            oComprobante.Impresiones = oOperacion.Impresiones
                                        Else
                                            oComprobante.Impresiones = gSystemConfig.NumberOfCopiesNotas
                                        End If
                                        comprobanteBAL.SendByMail3(oComprobante, oOperacion, gSystemConfig.AutomaticSendToMailNota, gSystemConfig.AutomaticSendToPrinterNota, gSystemConfig.PrinterNameNotas, String.Empty, String.Empty, String.Empty)
                                    Case Else
                                        comprobanteBAL.SendByMail3(oComprobante, oOperacion, True, True, gSystemConfig.PrinterNameFacturas, String.Empty, String.Empty, String.Empty)
                                End Select
                                SetNewMensaje(rowBitacora, 3, True, "Enviar vía MAIL o Imprimir el documento - Ok" & vbCrLf)

                                ' Feedback processing runs after mailing, and the error fields are
                                ' cleared afterwards so the feedback update at the end reports
                                ' success even when earlier tries failed.
                                ExecuteFeedBackProcess(InteGenOpera, oComprobante, Nothing)

                                InteGenOpera.IsError = False
                                InteGenOpera.FacturakProcesado = True
                                InteGenOpera.FacturakErrorMessage = String.Empty
                                Dim Impresora As String = String.Empty
                                ' The printer text is added only when a print rule exists, and DOC
                                ' is added when the control number contains NumeroControlIgnorado;
                                ' InStr returns 0 only when it is absent.
                                If Not oComprobante.PrintRule Is Nothing Then
                                    Impresora = String.Format(" con la impresora {0} en la impresora {1}", oComprobante.PrintRule.Nombre.Trim, oComprobante.PrintRule.PrinterName.Trim)
                                End If

                                SetNewMensaje(rowBitacora, 888, False, String.Format("Proceso Facturas Ok{0}, Factura No: {1}", Impresora, IIf(InStr(oComprobante.NumeroControl, NumeroControlIgnorado) <> 0, "DOC", String.Empty)))

                            End If

                        Catch ex As Exception
                            ' Catches errors outside the retry loop, such as a missing customer or
                            ' a missing conversion row. Handling matches the final retry failure
                            ' plus an event log entry: wrap once with the row's context, log with
                            ' code 999, mark processed with error, move files and mail the
                            ' message.
                            Dim Mensaje As String = String.Format("ID : {0} FolioSerie {1} Factura : {2}", InteGenOpera.Id, InteGenOpera.FolioSerie, InteGenOpera.NumeroControl)
                            If Not InteGenOpera.IsError Then
                                ex = New CoreException(ex.Message, Mensaje)
                            End If
                            InteGenOpera.IsError = True
                            CLS_EventLog.WriteToEventLog(ex.Message)
                            SetNewMensaje(rowBitacora, 999, True, ex.Message)

                            InteGenOpera.FacturakProcesado = True
                            InteGenOpera.IsError = True
                            InteGenOpera.FacturakErrorMessage = ex.Message
                            CoreException.CoreException_MoverArchivosProcesados_AError(InteGenOpera)
                            Call CoreException.CoreException_EnviarCorreoError(Mensaje, ex.Message)
                        End Try
                        Try
                            ' Each invoice row that gets here writes its feedback, success or
                            ' error. If that fails the error is logged and SimpleUpdate is tried
                            ' with just the Id; that call has no Catch of its own, so a failure
                            ' there ends the method.
                            GenericSQLInterfase.UpdateFeedBackInfo(InteGenOpera)

                        Catch ex As Exception
                            CLS_EventLog.WriteToEventLog(ex.Message)
                            GenericSQLInterfase.SimpleUpdate(InteGenOpera.Id)
                            SetNewMensaje(rowBitacora, 999, True, ex.Message)
                        End Try

                    Next

                    ' Pagos
                    Dim conBal As New CLS_ConfiguracionBAL
                    ' cfgMail is loaded once per pass and read only in the payment Catch, where
                    ' its SavePrepago flag is one of the conditions for keeping a failed payment.
                    Dim cfgMail As New CLS_ConfiguracionInfo
                    cfgMail = conBal.LoadConfiguracionInterfase
                    Dim strEmail As String = Nothing
                    Dim FacturakTXTFileNamePago As String = String.Empty
                    ' If the global configuration is still empty it is loaded through the
                    ' interface connection string here, unlike the load before the loop.
                    If gGeneralConfig Is Nothing Then gGeneralConfig = (New CLS_GeneralConfigBAL With {.ConnectionString = GenericSQLConnectionString}).LoadGeneralConfiguracion()
                    ' These three flags are declared once per pass, not once per payment row.
                    ' They are reset at the start of each payment row. At 915 they decide
                    ' whether a failed payment is saved as a pre-payment.
                    Dim bCrearPago As Boolean = False
                    Dim cxcGeneraPagoSinTim As Boolean = False
                    Dim UUIDPagoError As String = String.Empty
                    ' The pending payment list, folio checks and product keys use this DAO, while
                    ' headers, details and feedback go through GenericSQLInterfase from the
                    ' invoice section.
                    Dim generalPagoSQLInterfase As New CLS_GenericSQLInterfaseDAO(GenericSQLConnectionString)
                    Dim tblDGF_Header_Pago As DataTable

                    'Obtener comprobnate de pago pendiente por facturar
                    tblDGF_Header_Pago = generalPagoSQLInterfase.GetInvoicesToProcessPago
                    ' Payments run only when rows are pending and the CFD version is Anexo_20, and
                    ' then a SINF project must be configured. These checks sit outside any row's
                    ' Try, so a missing project throws to the outer Catch and stops polling
                    ' altogether.
                    If (Not tblDGF_Header_Pago Is Nothing AndAlso tblDGF_Header_Pago.Rows.Count > 0) And gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Anexo_20 Then
                        If gGeneralConfig IsNot Nothing Then
                            If gGeneralConfig.IdSINFProject <= 0 Then
                                Throw New Exception("No ha definido el proyecto de SINF para la configuración general de Facturak.")
                            End If
                        Else
                            Throw New Exception("Sin Configuración General Facturak")
                        End If

                        ' Each payment row starts with fresh lists and a fresh operation and
                        ' resets the flags, so state from a previous row does not reach this row's
                        ' Catch.
                        For Each rowDGF_Header As DataRow In tblDGF_Header_Pago.Rows
                            Dim lstPagos As New List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago)
                            Dim recepcionPagosBAL As New CLS_RecepcionPagosBAL

                            Dim oOperacion As New CLS_OperacionInfo
                            Dim IdOperacion As Integer = 0
                            bCrearPago = False
                            cxcGeneraPagoSinTim = False
                            UUIDPagoError = String.Empty
                            FacturakTXTFileNamePago = String.Empty
                            ' A null status or any status other than Solicitado creates and stamps
                            ' a new payment complement; a row whose status is Solicitado goes to
                            ' the Else branch, which cancels the complement already issued for its
                            ' control number.
                            Try
                                'Se valida el estatus de la solicitud de Pago mientras tenga aplicado o cancelado no se timbra 
                                If IsDBNull(rowDGF_Header(HDR_PAGO.Estatus)) OrElse rowDGF_Header(HDR_PAGO.Estatus) <> "Solicitado" Then
                                    bCrearPago = True

                                    Dim serieName As String = gGeneralConfig.SeriePAGDefault

                                    InteGenOpera = New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo
                                    Dim oPago As New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago
                                    Dim oCliente As New CLS_ClienteInfo
                                    Dim oSucursal As New CLS_SurcursalInfo
                                    Dim oSucursalDAO As New CLS_SucursalDAO
                                    Dim oComprobante As CLS_ComprobanteInfo = New CLS_ComprobanteInfo
                                    Dim serieBAL As New CLS_SerieBAL
                                    Dim IdcliProsp As Integer = 0
                                    ' DBNull columns become empty text. FechaPago keeps only the
                                    ' day and is written as yyyy-MM-ddT23:59:59, placing each
                                    ' payment at the last second of its day; an empty date later
                                    ' makes CDate throw, which fails the row.
                                    oPago.Id = IIf(Not IsDBNull(rowDGF_Header(HDR_PAGO.IdPago)), rowDGF_Header(HDR_PAGO.IdPago), String.Empty)

                                    oPago.CuentaPago = IIf(Not IsDBNull(rowDGF_Header(HDR_PAGO.CuentaPago)), rowDGF_Header(HDR_PAGO.CuentaPago), String.Empty)
                                    oPago.RFC = IIf(Not IsDBNull(rowDGF_Header(HDR_PAGO.RfcReceptor)), rowDGF_Header(HDR_PAGO.RfcReceptor), String.Empty)
                                    oPago.FechaPago = IIf(Not IsDBNull(rowDGF_Header(HDR_PAGO.FechaPago)), Convert.ToDateTime(rowDGF_Header(HDR_PAGO.FechaPago)).ToString("yyyy-MM-ddT23:59:59"), String.Empty)
                                    oPago.NoDeControl = IIf(Not IsDBNull(rowDGF_Header(HDR_PAGO.NoControl)), rowDGF_Header(HDR_PAGO.NoControl).ToString, String.Empty)
                                    oOperacion.Receptor.Email = IIf(Not IsDBNull(rowDGF_Header(HDR_PAGO.Email)), rowDGF_Header(HDR_PAGO.Email), String.Empty)
                                    strEmail = oOperacion.Receptor.Email
                                    FacturakTXTFileNamePago = IIf(Not IsDBNull(rowDGF_Header(HDR_PAGO.ArchivoTXT)), rowDGF_Header(HDR_PAGO.ArchivoTXT), String.Empty)

                                    InteGenOpera.Id = oPago.Id
                                    ' The issuer RFC comes from SctaRfcEmisorCtaOrd when present,
                                    ' else from the payer's RFC; esEditable is True only for a
                                    ' non-null True column.
                                    InteGenOpera.RfcEmisor = IIf(Not IsDBNull(rowDGF_Header(HDR_PAGO.SctaRfcEmisorCtaOrd)), rowDGF_Header(HDR_PAGO.SctaRfcEmisorCtaOrd), oPago.RFC)
                                    InteGenOpera.Serie.Serie = serieName
                                    InteGenOpera.FechaFactura = CDate(oPago.FechaPago)
                                    InteGenOpera.NumeroControl = IIf(Not IsDBNull(rowDGF_Header(HDR_PAGO.NoControl)), rowDGF_Header(HDR_PAGO.NoControl).ToString.Trim, String.Empty)
                                    InteGenOpera.FolioSerie = serieName
                                    InteGenOpera.esEditable = If(IsDBNull(rowDGF_Header(HDR_PAGO.esEditable)) OrElse rowDGF_Header(HDR_PAGO.esEditable) = False, False, True)

                                    ' The payment's log entry is opened with type PAG; every later
                                    ' message and error for this row is attached to it.
                                    rowBitacora = SetNewMensaje(InteGenOpera, 0, False, "PAG")
                                    generalPagoSQLInterfase.FacturakConnectionString = FacturakConnectionString

                                    ' The document folio must already be loaded for this payment;
                                    ' otherwise the error is logged and the row fails before any
                                    ' payment data is read.
                                    If Not generalPagoSQLInterfase.GetInvoiceProcessedFAC2PAG(oPago.Id, String.Empty) Then
                                        SetNewMensaje(rowBitacora, 999, True, "Error en el pago no se cargo el Folio del documento")
                                        Throw New Exception("Error en el pago no se cargo el Folio del documento")
                                    End If
                                    SetNewMensaje(rowBitacora, 888, True, "Asignando los valores de la Operación")
                                    ' Header and detail are loaded only after that check; the
                                    ' detail becomes the list of paid documents that drives
                                    ' account creation, series checks and the poliza.
                                    oPago = GenericSQLInterfase.GetGenericSQLOperationPago(oPago)
                                    oPago.Documentos = GenericSQLInterfase.GetGenericSQLOperationPagoDetail(oPago.Id)
                                    ' The ten observation and ten extra numeric fields are copied
                                    ' one to one, so they are on InteGenOpera when
                                    ' SetValuesToOperation runs.
                                    InteGenOpera.Observaciones1 = oPago.Observaciones
                                    InteGenOpera.Observaciones2 = oPago.Observaciones2
                                    InteGenOpera.Observaciones3 = oPago.Observaciones3
                                    InteGenOpera.Observaciones4 = oPago.Observaciones4
                                    InteGenOpera.Observaciones5 = oPago.Observaciones5
                                    InteGenOpera.Observaciones6 = oPago.Observaciones6
                                    InteGenOpera.Observaciones7 = oPago.Observaciones7
                                    InteGenOpera.Observaciones8 = oPago.Observaciones8
                                    InteGenOpera.Observaciones9 = oPago.Observaciones9
                                    InteGenOpera.Observaciones10 = oPago.Observaciones10
                                    InteGenOpera.ExtraNumerico1 = oPago.Extranumerico
                                    InteGenOpera.ExtraNumerico2 = oPago.Extranumerico2
                                    InteGenOpera.ExtraNumerico3 = oPago.Extranumerico3
                                    InteGenOpera.ExtraNumerico4 = oPago.Extranumerico4
                                    InteGenOpera.ExtraNumerico5 = oPago.Extranumerico5
                                    InteGenOpera.ExtraNumerico6 = oPago.Extranumerico6
                                    InteGenOpera.ExtraNumerico7 = oPago.Extranumerico7
                                    InteGenOpera.ExtraNumerico8 = oPago.Extranumerico8
                                    InteGenOpera.ExtraNumerico9 = oPago.Extranumerico9
                                    InteGenOpera.ExtraNumerico10 = oPago.Extranumerico10
                                    'SE actualizan Datos de Reelación
                                    InteGenOpera.TipoRelacionCFDIRelacionado = oPago.TipoRelacionCFDIRelacionado
                                    InteGenOpera.UUIDCFDIRelacionado = oPago.UUIDCFDIRelacionado
                                    InteGenOpera.IDCliente = oPago.IDCliente

                                    InteGenOpera.Receptor.Email = oOperacion.Receptor.Email
                                    oOperacion.NumeroControl = rowDGF_Header(HDR_PAGO.NoControl).ToString.Trim
                                    oOperacion.Receptor.Rfc = oPago.RFC

                                    ' Editable rows are saved as not generated and are never
                                    ' stamped below; all others are marked generated.
                                    If InteGenOpera.esEditable Then
                                        oOperacion.IsGenerated = False
                                    Else
                                        oOperacion.IsGenerated = True
                                    End If

                                    ' Unlike the invoice path, the receptor is always written to
                                    ' the client catalog, with no flag check. The customer is then
                                    ' resolved by RFC alone when IDCliente is 0, else by RFC and
                                    ' key; a found one sets IDCliente on both objects and
                                    ' IdcliProsp.
                                    clienteBal.SaveToFillCatalog(oOperacion.Receptor)

                                    If InteGenOpera.IDCliente = 0 Then
                                        oCliente = clienteBal.GetClienteByRfc(oOperacion.Receptor.Rfc)
                                        If oCliente IsNot Nothing Then
                                            oOperacion.IDCliente = oCliente.Id
                                            InteGenOpera.IDCliente = oCliente.Id
                                            IdcliProsp = oCliente.Id
                                        End If
                                    Else
                                        oCliente = clienteBal.GetClienteByRfcClave(oOperacion.Receptor.Rfc, InteGenOpera.IDCliente)
                                        If oCliente IsNot Nothing Then
                                            oOperacion.IDCliente = oCliente.Id
                                            InteGenOpera.IDCliente = oCliente.Id
                                            IdcliProsp = oCliente.Id
                                        End If
                                    End If

                                    ' A payment without a customer fails. A customer with no
                                    ' accounting key gets one, and unlike the invoice path errors
                                    ' here are not caught locally, so they fail the payment.
                                    If Not oCliente Is Nothing Then
                                        If String.IsNullOrEmpty(oCliente.CveCtaContable) Then
                                            CreateCuentaContable(REGISTRO_CONTABLE_CREACION, oCliente.Id)
                                        End If
                                    Else
                                        Throw New Exception($"El RFC:{oPago.RFC} no tiene definido un cliente, por favor tiene que definir el cliente en finanzas")
                                    End If


                                    ' For issuer RFC AAA010101AAA the branch key is taken from the
                                    ' detail observations as six characters starting at index 7,
                                    ' so "0123456789ABCDEF" gives "789ABC"; text shorter than 13
                                    ' characters makes Substring throw. A matching customer
                                    ' replaces oCliente and supplies the email; empty observations
                                    ' fail the row.
                                    If Not InteGenOpera Is Nothing AndAlso InteGenOpera.RfcEmisor = "AAA010101AAA" Then
                                        Dim gSucursal As String = New CLS_GenericSQLInterfaseDAO(GenericSQLConnectionString).GetObservacionesFromPagoDetalle(oPago.Id)
                                        If Not String.IsNullOrEmpty(gSucursal) Then
                                            gSucursal = gSucursal.Substring(7, 6)
                                            Dim oClienteSucursal As CLS_ClienteInfo = clienteBal.GetClienteByClave(gSucursal)
                                            If Not oClienteSucursal Is Nothing Then
                                                oCliente = oClienteSucursal
                                                InteGenOpera.Receptor.Email = oCliente.Email
                                                strEmail = InteGenOpera.Receptor.Email
                                            End If
                                        Else
                                            Throw New Exception($"La sucursal de la siguiente cuenta no ha sido definida: {oPago.RFC} ")
                                        End If

                                    End If

                                    ' For each paid document its product keys are checked against
                                    ' the products without an account, read once for all
                                    ' documents, and each match gets a sales account for the row's
                                    ' scus_SCTPID.
                                    If oPago.Documentos.Count > 0 Then
                                        Dim rowsProducto As DataRow() = Nothing
                                        Dim dtProd As DataTable = CLS_ProductoBAL.cxc_ObtenProductosSinCuenta
                                        For i As Integer = 0 To oPago.Documentos.Count - 1

                                            Dim dt As DataTable
                                            dt = generalPagoSQLInterfase.GetCveProdPagoDET(oPago.Id, oPago.Documentos(i).Serie, String.Empty)

                                            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then

                                                For Each item As DataRow In dt.Rows
                                                    rowsProducto = dtProd.Select($"cve_prod_serv = '{item(colPAGODET("bkpr_conceptocode")).ToString.Trim}'")
                                                    If Not IsNothing(rowsProducto) AndAlso rowsProducto.Length > 0 Then
                                                        CreateCuentaContable(REGISTRO_CONTABLE_VENTA, item(colPAGODET("scus_SCTPID")))
                                                    End If
                                                Next

                                            End If

                                        Next
                                    End If

                                    SetNewMensaje(rowBitacora, 888, True, "Tablas Sinf Facturak")
                                    ' The SINF connection string is refreshed for each payment and
                                    ' stored globally for the poliza work that follows.
                                    If gGeneralConfig.IdSINFProject > 0 Then 'SI HAY PROYECTO
                                        gSinfConnectionString = GetSinfConnectionString()
                                    ElseIf Not String.IsNullOrEmpty(GetSatelliteAlert(MENSAJEPROYECTOSINFNOEXISTE)) Then
                                        Throw New Exception("No existe la tabla SistemaProyectos para crear las cuentas contables,por favor verifique en e-Book")
                                    End If

                                    ' INICIO DE LA CREACIÓN DEL COMPROBANTE DE PAGO
                                    Dim Monto As Double = 0
                                    'Metodo para obtener la Serie a utilizar 
                                    Dim serieFact As CLS_SerieInfo = InteGenOpera.Serie
                                    ' The payment series is reloaded by name, and each paid
                                    ' document's own series must exist or the payment fails.
                                    serieFact = serieBAL.GetSeriesBySerie(serieFact.Serie)
                                    Dim cantdocr As Integer = 0
                                    Dim Acumulado As Double = 0
                                    ' cantdocr moves in step with the For Each, so
                                    ' oPago.Documentos(cantdocr) is the current odoc. Without
                                    ' IdDocumento the CFD data is found by control number, element
                                    ' 2 fills IdDocumento, and an empty one fails. Elements 5 and
                                    ' 6 give residence and tax id; element 8, when present, joins
                                    ' NumeroOrden with commas, so P1 then P2 gives P1,P2.
                                    For Each odoc In oPago.Documentos
                                        Dim serieFactC = serieBAL.GetSeriesBySerie(odoc.Serie)
                                        If serieFactC Is Nothing Then
                                            Throw New Exception($"La Serie no es válida [{odoc.Serie}]")
                                        End If

                                        Dim rowCxcCFD As List(Of String)
                                        If Not String.IsNullOrEmpty(odoc.IdDocumento) Then
                                            'Obtener el numero de folio del comprobante
                                            rowCxcCFD = ObtenDocumentosPago(odoc.IdDocumento, serieFactC.BookId, serieFactC.Serie, GenericSQLConnectionString)
                                            oPago.Documentos(cantdocr).ResidenciaFiscal = rowCxcCFD(5)
                                            oPago.Documentos(cantdocr).NumRegIdTrib = rowCxcCFD(6)
                                            If Not String.IsNullOrEmpty(rowCxcCFD(8)) Then
                                                InteGenOpera.NumeroOrden += IIf(String.IsNullOrEmpty(InteGenOpera.NumeroOrden), rowCxcCFD(8), "," & rowCxcCFD(8))
                                            End If
                                            cantdocr = cantdocr + 1
                                        Else
                                            'Obtener los datos de la factura mediante el número de control de la factura
                                            rowCxcCFD = ObtenDocumentosPagoByNoControl(odoc.NoControl, serieFactC.BookId, serieFactC.Serie, String.Empty)
                                            oPago.Documentos(cantdocr).IdDocumento = rowCxcCFD(2)
                                            oPago.Documentos(cantdocr).ResidenciaFiscal = rowCxcCFD(5)
                                            oPago.Documentos(cantdocr).NumRegIdTrib = rowCxcCFD(6)
                                            If Not String.IsNullOrEmpty(rowCxcCFD(8)) Then
                                                InteGenOpera.NumeroOrden += IIf(String.IsNullOrEmpty(InteGenOpera.NumeroOrden), rowCxcCFD(8), "," & rowCxcCFD(8))
                                            End If
                                            If oPago.Documentos(cantdocr).IdDocumento = String.Empty Then
                                                Throw New Exception($"Numero de control de Factura CFD de CXC : [{odoc.NoControl}], no fue encontrada")
                                            End If
                                            cantdocr = cantdocr + 1
                                        End If

                                        Dim oPoliza As New eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL(Complemento_Pago) : oPoliza.ConnectionString = gSinfConnectionString

                                        ' The collected amount comes from ObtenFactorCobrado with
                                        ' elements 2, 4 and 7 of the CFD data; zero or below fails
                                        ' the whole payment.
                                        Monto = ObtenFactorCobrado(rowCxcCFD(2), rowCxcCFD(4), CDec(rowCxcCFD(7)))
                                        Acumulado += Monto
                                        If Monto <= 0 Then
                                            Throw New Exception("No existe un Factor de Cobro")
                                        End If

                                    Next


                                    ' The first paid document supplies the fiscal residence and
                                    ' tax id, so a payment with no documents fails here with an
                                    ' index error. The tip is copied unless the client payment
                                    ' type is SinPagos.
                                    InteGenOpera.ResidenciaFiscal = oPago.Documentos(0).ResidenciaFiscal
                                    InteGenOpera.NumRegIdTrib = oPago.Documentos(0).NumRegIdTrib
                                    If Not gGeneralConfig.TipoPagoClientes = CLS_GeneralConfigInfo.eTipoClientePago.SinPagos Then
                                        InteGenOpera.Propina = CDec(oPago.TotalPropina)
                                    End If
                                    SetNewMensaje(rowBitacora, 1, False, "Asignando los valores de la Operación")

                                    SetValuesToOperation(InteGenOpera, oOperacion)
                                    ' The operation is saved under the payment series, and Result
                                    ' keeps its Id; the payment operation built below reuses this
                                    ' Id.
                                    Dim Result As Integer = operacionBAL.Save(serieFact, oOperacion)
                                    oOperacion.Id = Result
                                    oOperacion.Serie = serieFact
                                    SetNewMensaje(rowBitacora, 1, True, "Asignando los valores de la Operación - Ok" & vbCrLf)
                                    SetNewMensaje(rowBitacora, 888, False, "Obteniendo la Operación de Pago para generar el Complemento de Pago")

                                    ' This switches operacionBAL, the object shared with the
                                    ' invoice loop, to the interface connection string, and the
                                    ' change lasts for every later row and pass.
                                    operacionBAL.ConnectionString = GenericSQLConnectionString
                                    Dim lstOperacion As New List(Of CLS_OperacionInfo)
                                    ' The saved operation is read back by payment id and completed
                                    ' with the branch postal code, the customer's UsoCFDI and the
                                    ' residence data; a branch that cannot be found fails the
                                    ' payment. CreateOperacionPago then builds the payment
                                    ' operation from it, replacing oOperacion.
                                    lstOperacion.Add(operacionBAL.GetOperacionByComprobantePago(oPago.Id, String.Empty))
                                    lstPagos.Add(oPago)
                                    oSucursal = oSucursalDAO.GetSucursal(lstOperacion(0).Sucursal.Id)
                                    If oSucursal Is Nothing Then
                                        Throw New Exception($"No se encontro la sucursal con Id: {lstOperacion(0).Sucursal.Id}")
                                    End If
                                    lstOperacion(0).ExpedidoEn.CodigoPostal = oSucursal.CodigoPostal.ToString.Trim

                                    lstOperacion(0).UsoCFDI = IIf(String.IsNullOrEmpty(oCliente.UsoCFDI), String.Empty, oCliente.UsoCFDI)
                                    lstOperacion(0).ResidenciaFiscal = IIf(String.IsNullOrEmpty(InteGenOpera.ResidenciaFiscal), String.Empty, InteGenOpera.ResidenciaFiscal)
                                    lstOperacion(0).NumRegIdTrib = IIf(String.IsNullOrEmpty(InteGenOpera.NumRegIdTrib), String.Empty, InteGenOpera.NumRegIdTrib)
                                    oOperacion = recepcionPagosBAL.CreateOperacionPago(lstOperacion(0).ExpedidoEn.CodigoPostal.ToString.Trim, lstOperacion(0).Receptor.Rfc.ToString.Trim, lstOperacion(0).Receptor.RazonSocial.ToString.Trim, lstOperacion(0).ResidenciaFiscal, lstOperacion(0).NumRegIdTrib, lstOperacion(0).UUIDCFDIRelacionado.ToString.Trim, lstOperacion(0).NumeroControl, lstOperacion(0), String.Empty)

                                    oOperacion.Id = Result
                                    ' Editable payments get folio 0; customer id and email are
                                    ' reapplied only when known, and the save's result goes into
                                    ' IdOperacion, which the row's Catch passes to SavePrePago.
                                    If InteGenOpera.esEditable Then
                                        oOperacion.FolioNumber = 0
                                    End If
                                    If IdcliProsp > 0 Then oOperacion.IDCliente = oCliente.Id
                                    If Not String.IsNullOrEmpty(strEmail) Then oOperacion.Receptor.Email = strEmail

                                    IdOperacion = operacionBAL.Save(oOperacion)
                                    lstPagos(0).Id = 0
                                    ' Only non-editable payments are stamped. Once stamping
                                    ' succeeds the flags switch, so a later failure in this block
                                    ' is not kept as a pre-payment. The steps after it mark the
                                    ' operation generated, save the comprobante with its series'
                                    ' operation type, fill a blank first-document folio, create
                                    ' the poliza, save the payment, store the poliza folio and
                                    ' pass the new ids to UpdatePagoGen.
                                    If InteGenOpera.esEditable = False Then
                                        SetNewMensaje(rowBitacora, 2, False, "Creando el Comprobante de Pago")
                                        Dim oPagoAddenda As CLS_AddendaInfo = GetAddendaToOperacion(oOperacion)
                                        Try
                                            oComprobante = recepcionPagosBAL.CreateCfdWithLorvavexLibrary2(oOperacion, recepcionPagosBAL.ConvertPagotoCFDPago(lstPagos), oPagoAddenda, Nothing)
                                        Catch ex As Exception
                                            Throw New Exception(ex.Message)
                                        End Try
                                        cxcGeneraPagoSinTim = True
                                        bCrearPago = False
                                        UUIDPagoError = oComprobante.UUID
                                        oOperacion.BookId = oComprobante.OperationBookId
                                        SetNewMensaje(rowBitacora, 2, True, "Creando el Comprobante de Pago - Ok" & vbCrLf)
                                        Dim OperacionDAO As New CLS_OperacionDAO
                                        OperacionDAO.ConnectionString = FacturakConnectionString
                                        OperacionDAO.UpdateStatusGenerado(oOperacion, String.Empty)
                                        Dim serieP = serieBAL.GetSeriesBySerie(oComprobante.FolioSeries)
                                        oComprobante.OperationType = serieP.OperationType
                                        SetNewMensaje(rowBitacora, 888, False, "Guardando Comprobante")
                                        comprobanteBAL.Save(oComprobante, Date.MinValue)

                                        serieFact = serieBAL.GetSeriesBySerie(oPago.Documentos(0).Serie)
                                        If String.IsNullOrWhiteSpace(oPago.Documentos(0).Folio) Then
                                            oPago.Documentos(0).Folio = generalPagoSQLInterfase.GetFoliobyNoControl(serieFact.BookId, oPago.Documentos(0).NoControl, FacturakConnectionString)
                                        End If

                                        SetNewMensaje(rowBitacora, 888, False, "Generando Poliza del Comprobante")

                                        oOperacion.cxcFolioPoliza = recepcionPagosBAL.GenerarPolizaPago(oPago, False, oOperacion.IDCliente, Nothing)
                                        lstPagos(0).Id = recepcionPagosBAL.Save(lstPagos)

                                        operacionBAL.UpdateFolioPolizaCXC(oOperacion, oOperacion.IsCancelled)

                                        If Not oComprobante Is Nothing Then
                                            recepcionPagosBAL.UpdatePagoGen(lstPagos(0), oComprobante.Id, oComprobante.ComprobanteBookId, oOperacion.Id)
                                        End If
                                    Else
                                        ' Editable payments are kept as pre-payments with
                                        ' operation id 0, and Continue For skips the feedback
                                        ' update at the end of the row.
                                        SavePrePago(InteGenOpera, GenericSQLInterfase, operacionBAL, lstPagos, recepcionPagosBAL, oOperacion, rowBitacora, 0)
                                        Continue For

                                    End If
                                    ' The interface row gets the stamped folio, series, their
                                    ' concatenation, XML, UUID and stamp date; unlike invoices,
                                    ' the date used is FechaTimbrado.
                                    InteGenOpera.IsError = False
                                    InteGenOpera.FacturakProcesado = True
                                    InteGenOpera.IsError = False
                                    InteGenOpera.FacturakErrorMessage = String.Empty
                                    InteGenOpera.FacturakFolio = oComprobante.FolioNumber
                                    InteGenOpera.FacturakSerie = oComprobante.FolioSeries
                                    InteGenOpera.FacturakSerieFolio = String.Concat(oComprobante.FolioSeries, oComprobante.FolioNumber)
                                    InteGenOpera.FacturakXml = oComprobante.CFDXML
                                    InteGenOpera.FacturakUUID = oComprobante.UUID
                                    InteGenOpera.FacturakFhaHoraCFD = oComprobante.FechaTimbrado

                                    SetNewMensaje(rowBitacora, 3, False, "Enviar vía MAIL o Imprimir el documento de Pago")
                                    If gSystemConfig.AutomaticSendToMailPagos OrElse gSystemConfig.AutomaticSendToPrinterPagos Then
                                        Try
                                            Dim recepcionPagosBAL2 As New CLS_RecepcionPagosBAL

                                            ' Recipients are the customer email plus DefaultMail
                                            ' joined by a comma, unless the two are equal: a@x
                                            ' with d@x gives a@x,d@x, an empty customer email
                                            ' gives d@x, and a@x with no default stays a@x. Any
                                            ' mailing error is ignored.
                                            Dim MailTo As String = String.Empty
                                            MailTo += If(Not String.IsNullOrEmpty(strEmail), strEmail, String.Empty)
                                            MailTo = If(String.Compare(MailTo, gSystemConfig.DefaultMail) <> 0, $"{MailTo}{If(Not String.IsNullOrEmpty(gSystemConfig.DefaultMail), If(Not String.IsNullOrEmpty(MailTo), $",{gSystemConfig.DefaultMail}", gSystemConfig.DefaultMail), String.Empty)}", MailTo)

                                            recepcionPagosBAL2.EnvioCorreoPago(lstPagos(0).Id, MailTo, True, False, False, String.Empty, String.Empty)
                                        Catch ex As Exception

                                        End Try

                                    End If
                                    SetNewMensaje(rowBitacora, 3, True, "Enviar vía MAIL o Imprimir el documento de Pago - Ok" & vbCrLf)
                                    ExecuteFeedBackProcess(InteGenOpera, oComprobante, Nothing)

                                    Try
                                        ' Sending to the IdGuardataProject project needs a saved
                                        ' general configuration with that project set, a non-empty
                                        ' connection string from GetSinfConnectionString and
                                        ' automatic sending; any failure is pushed to the log
                                        ' under the current user and does not fail the payment.
                                        If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.Id > 0 AndAlso gGeneralConfig.IdGuardataProject > 0 Then
                                            gGuardataConnectionString = GetSinfConnectionString()
                                            If Not String.IsNullOrEmpty(gGuardataConnectionString) AndAlso gGeneralConfig.IsAutomaticSending2Guardata Then
                                                Dim GBal As New CLS_IoXMLBAL.CLS_Interface2GuardataCore
                                                GBal.Save_Pago(TipoWebService.PAGO, gGuardataConnectionString, lstPagos(0).Id, oComprobante.UUID)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        Dim bitacora As New CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
                                        bitacora.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Error, ex.Message)
                                    End Try

                                    SetNewMensaje(rowBitacora, 888, False, $"Solicitud de Pago Actualizada: {InteGenOpera.Id}")
                                Else
                                    'Cancelar

                                    Dim oComp As New CLS_ComprobanteInfo
                                    ' The series is the default payment series, numDoc is looked
                                    ' up by control number in that series' book, and "0" means the
                                    ' payment was not found. The complement found by numDoc must
                                    ' have a positive Id, and its comprobante is loaded by Id and
                                    ' book id.
                                    InteGenOpera = New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo
                                    InteGenOpera.Id = IIf(Not IsDBNull(rowDGF_Header(HDR_PAGO.IdPago)), rowDGF_Header(HDR_PAGO.IdPago), String.Empty)
                                    Dim serieNamepag As String = gGeneralConfig.SeriePAGDefault
                                    Dim seriePol As New CLS_SerieInfo
                                    Dim serieBal As New CLS_SerieBAL
                                    seriePol = serieBal.GetSeriesBySerie(serieNamepag)
                                    Dim IdProspecto As Integer = 0
                                    Dim oPago As New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago
                                    Dim oCliente As New CLS_ClienteInfo
                                    Dim realizoCancelado As Integer = 0

                                    InteGenOpera.Serie.Serie = seriePol.Serie
                                    InteGenOpera.NumeroControl = rowDGF_Header(HDR_PAGO.NoControl).ToString.Trim
                                    InteGenOpera.FacturakFileNameTXT = IIf(Not IsDBNull(rowDGF_Header(HDR_PAGO.ArchivoTXT)), rowDGF_Header(HDR_PAGO.ArchivoTXT), String.Empty)
                                    FacturakTXTFileNamePago = InteGenOpera.FacturakFileNameTXT

                                    rowBitacora = SetNewMensaje(InteGenOpera, 0, False, "PAG")

                                    Dim recepcionPagosCancelBAL As New CLS_RecepcionPagosBAL

                                    Dim numDoc As String = recepcionPagosCancelBAL.GetNumDocByNoControl(rowDGF_Header(HDR_PAGO.NoControl), seriePol.BookId)

                                    Try
                                        If numDoc = "0" Then
                                            Throw New Exception("El pago no fue encontrado")
                                        End If

                                        SetNewMensaje(rowBitacora, 888, False, "Buscando complemento de pago")
                                        Dim oComplemento As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_Pago = recepcionPagosCancelBAL.GetComplementoByNumDoc(numDoc)

                                        If Not oComplemento Is Nothing AndAlso oComplemento.Id > 0 Then
                                            oComp.Id = CInt(oComplemento.ComprobanteId)
                                            oComp.ComprobanteBookId = CInt(oComplemento.ComprobanteBookId)
                                            oComp = comprobanteBAL.GetComprobante(oComp)
                                            If Not oComp Is Nothing Then
                                                Dim resultPag As Integer = 0
                                                SetNewMensaje(rowBitacora, 888, False, "Solicitando la Cancelación del CFDI y generando poliza")
                                                ' An already cancelled comprobante is handled only
                                                ' for versions 1.0, 2.0 and 4.0: if SAT already
                                                ' shows it cancelled nothing is requested, else
                                                ' CancelaCFDIRetry runs. One not yet cancelled goes
                                                ' through CancelaComprobante. A SAT cancellation or
                                                ' resultPag above 0 sets realizoCancelado; other
                                                ' versions fail the row.
                                                If oComp.IsCancelled Then
                                                    If oComp.Version = "1.0" OrElse oComp.Version = "2.0" OrElse oComp.Version = "4.0" Then
                                                        If oComp.isCancelledSAT Then
                                                            CLS_ComprobanteBAL.SetCanceloDocumento(True)
                                                            SetNewMensaje(rowBitacora, 888, False, "Pago Previamente Cancelado")
                                                            realizoCancelado = 1
                                                        Else
                                                            SetNewMensaje(rowBitacora, 888, False, "Iniciando proceso de cancelación")
                                                            CLS_ComprobanteBAL.SetCanceloDocumento(True)
                                                            resultPag = comprobanteBAL.CancelaCFDIRetry(oComp, True)
                                                            If resultPag > 0 Then
                                                                SetNewMensaje(rowBitacora, 888, False, "Proceso de cancelacion exitoso")
                                                                realizoCancelado = 1
                                                            End If
                                                        End If
                                                    Else
                                                        SetNewMensaje(rowBitacora, 888, False, "CFDI con version de timbre anterior 3.2 no se cancela en Facturak")
                                                        Throw New Exception("CFDI con version de timbre anterior 3.2 no se cancela en Facturak")
                                                    End If
                                                Else
                                                    resultPag = comprobanteBAL.CancelaComprobante(oComp, True)
                                                    If resultPag > 0 Then
                                                        SetNewMensaje(rowBitacora, 888, False, "Cancelado con el PADE")
                                                        realizoCancelado = 1
                                                    End If
                                                End If
                                                ' The payment is rebuilt from the row and reloaded
                                                ' to find the customer as the create path does;
                                                ' IdProspecto stays 0 when none is found and is what
                                                ' the cancellation poliza receives.
                                                oPago.Id = IIf(Not IsDBNull(rowDGF_Header(HDR_PAGO.IdPago)), rowDGF_Header(HDR_PAGO.IdPago), String.Empty)
                                                oPago.CuentaPago = IIf(Not IsDBNull(rowDGF_Header(HDR_PAGO.CuentaPago)), rowDGF_Header(HDR_PAGO.CuentaPago), String.Empty)
                                                oPago.RFC = IIf(Not IsDBNull(rowDGF_Header(HDR_PAGO.RfcReceptor)), rowDGF_Header(HDR_PAGO.RfcReceptor), String.Empty)
                                                oPago.FechaPago = IIf(Not IsDBNull(rowDGF_Header(HDR_PAGO.FechaPago)), Convert.ToDateTime(rowDGF_Header(HDR_PAGO.FechaPago)).ToString("yyyy-MM-ddT23:59:59"), String.Empty)
                                                oPago.NoDeControl = IIf(Not IsDBNull(rowDGF_Header(HDR_PAGO.NoControl)), rowDGF_Header(HDR_PAGO.NoControl).ToString, String.Empty)


                                                oPago = GenericSQLInterfase.GetGenericSQLOperationPago(oPago)
                                                If oPago.IDCliente = 0 Then
                                                    oCliente = clienteBal.GetClienteByRfc(oPago.RFC)
                                                    If oCliente IsNot Nothing Then
                                                        IdProspecto = oCliente.Id
                                                    End If
                                                Else
                                                    oCliente = clienteBal.GetClienteByRfcClave(oPago.RFC, oPago.IDCliente)
                                                    If oCliente IsNot Nothing Then
                                                        IdProspecto = oCliente.Id
                                                    End If
                                                End If

                                                ' GetSeCancelo decides whether the poliza and the
                                                ' later sync run, and series COMPLPE uses its own
                                                ' series for the lookup. A cancellation poliza is
                                                ' made only when cxcFolioPolizaCanc is empty or "0";
                                                ' otherwise, or when no operation matches the UUID,
                                                ' the row fails, so a row processed again after its
                                                ' poliza exists ends in error.
                                                Dim resultPagosDAL As Boolean = New DataLayer.Complementos.CLS_InterphasePagosDAL().GetSeCancelo()
                                                Dim generalBAL As New CLS_GeneralConfigBAL
                                                Dim genConfigActual As CLS_GeneralConfigInfo = generalBAL.LoadGeneralConfiguracion()
                                                'generar poliza de cancelado

                                                If resultPagosDAL Then
                                                    If oComp.FolioSeries = "COMPLPE" Then
                                                        seriePol = serieBal.GetSeriesBySerie("COMPLPE")
                                                    End If
                                                    SetNewMensaje(rowBitacora, 888, False, "Iniciando Proceso de Generación de Poliza")
                                                    If genConfigActual Is Nothing Then
                                                        genConfigActual = generalBAL.LoadGeneralConfiguracion()
                                                    End If

                                                    Dim operacion As CLS_OperacionInfo = operacionBAL.GetOperacionPolizaCXCByUUID(seriePol, oComp.UUID)
                                                    If Not operacion Is Nothing Then
                                                        If String.IsNullOrEmpty(operacion.cxcFolioPolizaCanc) OrElse operacion.cxcFolioPolizaCanc = "0" Then
                                                            'Se genera la Poliza de Cancelacion del Pago
                                                            Dim folio As String = recepcionPagosCancelBAL.GenerarPolizaPago(oComplemento, True, IdProspecto, Nothing)
                                                            operacion.cxcFolioPolizaCanc = folio
                                                            'Se agrega la validación y actualización del campo cxc_Folio_poliza_canc en la tabla ProcnasaCore.dbo.app_Operacion
                                                            operacionBAL.UpdateFolioPolizaCXC(operacion, True)
                                                            SetNewMensaje(rowBitacora, 888, False, "Generando Poliza de Cancelación Correcta")
                                                        Else
                                                            SetNewMensaje(rowBitacora, 888, False, "Poliza de Cancelación ya generada: " & operacion.cxcFolioPolizaCanc)
                                                            Throw New Exception("Poliza de Cancelación ya generada: " & operacion.cxcFolioPolizaCanc)
                                                        End If
                                                    Else
                                                        SetNewMensaje(rowBitacora, 999, True, "No se encontro la operacion previa")
                                                        Throw New Exception("No se encontro la operacion previa")
                                                    End If
                                                End If

                                                ' The sync needs GetSeCancelo, a loaded
                                                ' configuration, a project id and automatic sending.
                                                ' The project is read from the system first and from
                                                ' the license service as fallback, and the
                                                ' connection comes from its Ebook server, user,
                                                ' password and database. Only StartCancelacion is
                                                ' guarded, so a project missing from both places
                                                ' fails the row.
                                                If resultPagosDAL AndAlso Not genConfigActual Is Nothing AndAlso genConfigActual.IdGuardataProject > 0 AndAlso genConfigActual.IsAutomaticSending2Guardata Then
                                                    SetNewMensaje(rowBitacora, 888, False, "Sincronizando cancelación asíncrona con Guardata")
                                                    Dim sbal As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                                                    sbal.LicenseServiceActive()
                                                    Dim projectgua2 As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo

                                                    projectgua2 = (New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project).GetProjectFromSys(genConfigActual.IdGuardataProject)
                                                    If projectgua2 Is Nothing Then
                                                        projectgua2 = sbal.GetProject(genConfigActual.IdGuardataProject)
                                                    End If
                                                    Dim gConn As String = SqlHelper.BuildSQLConnectionString(projectgua2.EbookServer, projectgua2.EbookUser, projectgua2.EbookPassword, projectgua2.EbookDatabase)
                                                    Dim cxc2Guardata As New CLS_IoXMLBAL.CLS_Interface2GuardataCore
                                                    Dim result As Integer = 0
                                                    Try
                                                        Dim splashScreen As New DevExpress.XtraSplashScreen.SplashScreenManager()
                                                        cxc2Guardata.StartCancelacion(oComp.UUID, gConn, splashScreen, TipoWebService.PAGO, result)
                                                    Catch ex As Exception
                                                        SetNewMensaje(rowBitacora, 999, True, ex.Message)
                                                    End Try

                                                End If
                                                ' The receipt is mailed only when this run's
                                                ' cancellation call returned above 0 and
                                                ' IsAutoSendAcuse is on, so a comprobante already
                                                ' cancelled at SAT sends nothing. The comprobante is
                                                ' reloaded to see whether AcuseCancelado now has
                                                ' text.
                                                If resultPag > 0 AndAlso genConfigActual.IsAutoSendAcuse Then
                                                    SetNewMensaje(rowBitacora, 888, False, "Obteniendo acuse de Cancelación")
                                                    If oComp IsNot Nothing AndAlso oComp.Id > 0 Then
                                                        oComp = comprobanteBAL.GetComprobante(oComp)
                                                        If Not If(IsDBNull(oComp.AcuseCancelado), String.Empty, oComp.AcuseCancelado) = String.Empty Then
                                                            Dim recepcionAcuseBAL As New CLS_RecepcionPagosBAL
                                                            recepcionAcuseBAL.EnvioCorreoPago(numDoc, String.Empty, False, False, False, String.Empty, String.Empty)
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                SetNewMensaje(rowBitacora, 999, True, "No se encontro el comprobante del complemento de pago")
                                                Throw New Exception("No se encontro el comprobante del complemento de pago")
                                            End If

                                            ' The interface row gets the cancelled comprobante's
                                            ' folio, series, XML, UUID and stamp date, and its
                                            ' error fields are cleared.
                                            InteGenOpera.IsError = False
                                            InteGenOpera.FacturakProcesado = True
                                            InteGenOpera.IsError = False
                                            InteGenOpera.FacturakErrorMessage = String.Empty
                                            InteGenOpera.FacturakFolio = oComp.FolioNumber
                                            InteGenOpera.FacturakSerie = oComp.FolioSeries
                                            InteGenOpera.FacturakSerieFolio = String.Concat(oComp.FolioSeries, oComp.FolioNumber)
                                            InteGenOpera.FacturakXml = oComp.CFDXML
                                            InteGenOpera.FacturakUUID = oComp.UUID
                                            InteGenOpera.FacturakFhaHoraCFD = oComp.FechaTimbrado
                                            If realizoCancelado > 0 Then 'Caso Cancelació de Pago
                                                SetNewMensaje(rowBitacora, 888, False, $"Solicitud de Pago Actualizada: {0}")
                                            End If
                                        Else
                                            Throw New Exception("LORVAVEXComplemento es vacio")
                                        End If

                                    Catch ex As Exception
                                        ' Every cancellation error is rethrown with the prefix
                                        ' "Cancelado uuid ", so "El pago no fue encontrado"
                                        ' reaches the row's Catch as "Cancelado uuid El pago no
                                        ' fue encontrado".
                                        Throw New Exception("Cancelado uuid " & ex.Message)
                                    End Try

                                End If

                            Catch ex As Exception
                                ' A failed payment is kept as a pre-payment only when SavePrepago
                                ' is on, the create path was taken and no stamp was obtained;
                                ' cancellation rows never qualify, since they leave bCrearPago
                                ' False. The rest mirrors the invoice Catch, but uses the series
                                ' name, restores the TXT file name and moves files with the
                                ' payment variant.
                                If cfgMail IsNot Nothing Then
                                    If cfgMail.SavePrepago AndAlso (bCrearPago And Not cxcGeneraPagoSinTim And String.IsNullOrEmpty(UUIDPagoError)) Then
                                        SavePrePago(InteGenOpera, GenericSQLInterfase, operacionBAL, lstPagos, recepcionPagosBAL, oOperacion, rowBitacora, IdOperacion)
                                    End If
                                End If

                                Dim Mensaje As String = String.Format("ID : {0} FolioSerie {1} Factura : {2}", InteGenOpera.Id, InteGenOpera.Serie.Serie, InteGenOpera.NumeroControl)
                                If Not InteGenOpera.IsError Then
                                    ex = New CoreException(ex.Message, Mensaje)
                                End If
                                InteGenOpera.IsError = True
                                CLS_EventLog.WriteToEventLog(ex.Message)
                                SetNewMensaje(rowBitacora, 999, True, ex.Message)

                                InteGenOpera.FacturakProcesado = True
                                InteGenOpera.IsError = True
                                InteGenOpera.FacturakErrorMessage = ex.Message
                                InteGenOpera.FacturakFileNameTXT = FacturakTXTFileNamePago
                                CoreException.CoreException_MoverArchivosProcesados_AErrorPago(InteGenOpera)
                                Call CoreException.CoreException_EnviarCorreoError(Mensaje, ex.Message)
                            End Try
                            Try
                                ' Payment feedback is written for each row that gets here; if it
                                ' fails, SimpleUpdatePago is tried with just the Id, and that call
                                ' has no Catch of its own.
                                GenericSQLInterfase.UpdateFeedBackPagoInfo(InteGenOpera)
                            Catch ex As Exception
                                CLS_EventLog.WriteToEventLog(ex.Message)
                                GenericSQLInterfase.SimpleUpdatePago(InteGenOpera.Id)
                                SetNewMensaje(rowBitacora, 999, True, ex.Message)
                            End Try

                        Next
                    Else
                        ' Pending payments under a CFD version other than Anexo_20 raise the
                        ' configured message, logged on the current rowBitacora, and the throw
                        ' ends polling through the outer Catch.
                        If tblDGF_Header_Pago IsNot Nothing AndAlso
                                  tblDGF_Header_Pago.Rows.Count > 0 Then
                            Call SetNewMensaje(rowBitacora, 999, True, MENSAJEPROYECTOPAGOSINEXISTE)
                            Throw New Exception(MENSAJEPROYECTOPAGOSINEXISTE)
                        End If

                    End If


                    ' Five seconds between passes; the pauses of the stamping retries come on top
                    ' of this.
                    System.Threading.Thread.Sleep(5000)
                End While
            Catch ex As Exception
                ' Reaching here ends ProcessFacturas: the message is shown in a message box and
                ' polling stops until the method is called again.
                MessageBox.Show(ex.Message)
            End Try
        End Sub

    End Class

End Namespace
