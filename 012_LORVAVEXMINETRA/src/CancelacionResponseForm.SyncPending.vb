' Fills in and answers pending CFDI cancellation requests. SyncPendingCancellations takes the
' cancellations returned without emitter data, looks up each UUID in a source chosen by status,
' copies the voucher details onto the record and saves it. RespondCancellations filters a
' DataTable to the requested emitter RFCs, sends an acceptance or rejection for each cancellation
' when the configuration is in production, and re-reads its status. When the status has become
' accepted or rejected, it e-mails the supplier and the admin, and it reports every stage through
' BackgroundCallback events. The remaining helpers wrap single lookups, either turning failures
' into empty results or rethrowing them with a Spanish message.
Imports DevExpress.XtraGrid.Columns
Imports LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.CancelaNET
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.BackgroundTask

Partial Public NotInheritable Class CancelacionResponseForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' status picks the source for each record. Gasto reads CLS_gMaestraSAT_BAL when book 2022
    ''' exists, Nomina reads the gMaestra BAL when book gMaestra exists, and any other value reads
    ''' the received comprobante when book 2021 exists. A UUID whose lookup returns Nothing is
    ''' skipped without saving. status is only upper-cased inside the loop, so a null status fails
    ''' only when there are records. Any exception is rethrown as a new Exception that embeds the
    ''' original message.
    ''' </summary>
    Public Sub SyncPendingCancellations(status As String)
        Try
            Dim oBal = New CLS_FacturasCancelacion_BAL
            Dim lst = oBal.GetCancelacionesPorResponderSinEmisor()

            If lst IsNot Nothing Then

                If lst.Count > 0 Then
                    Dim oComprobanteBAL = New Satelites.Facturak.BusinessLayer.CLS_ReceivedComprobanteBAL
                    Dim connectionString = MOD_Funciones.GetProjectConnectionString(gGeneralConfig.IdGuardataProject)
                    Dim oGMasBal = New Satelites.Facturak.Business.CLS_gMaestraBAL With {.ConnectionString = connectionString}
                    Dim bookBal As New CoreFoundation.eBook.BusinessLayer.CLS_Book

                    ' This check runs before bookBal.ConnectionString is assigned, while the
                    ' gMaestra and 2022 checks run after it; moving lines here changes which
                    ' checks see the project connection.
                    Dim exist2021 = bookBal.ChkifBookExists("2021")

                    bookBal.ConnectionString = connectionString

                    Dim existNomina = bookBal.ChkifBookExists("gMaestra")
                    Dim v2022 = bookBal.ChkifBookExists("2022")

                    For Each uuid In lst
                        Select Case status.ToUpper
                            Case TypeCFD.Gasto.ToString.ToUpper
                                If v2022 Then
                                    Dim oGasto As Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL = New CLS_gMaestraSAT_BAL()
                                    Dim lstGastos = oGasto.GetEntityObjectsByUUID(uuid.UUID, New CLS_gMaestraSATFieldNames())

                                    If lstGastos IsNot Nothing Then
                                        ' Only the first character of the type name is kept,
                                        ' upper-cased. An empty type string would make Substring
                                        ' throw and end the whole sync through the outer Catch.
                                        uuid.TipoComprobante = lstGastos.TipoComprobante.ToString.Substring(0, 1).ToUpper
                                        uuid.FechaEmision = lstGastos.FechaFacturacion
                                        uuid.RFCEmisor = lstGastos.RFCEmisor
                                        uuid.RFCReceptor = lstGastos.RFCReceptor
                                        uuid.FolioNumber = lstGastos.Folio
                                        uuid.FolioSerie = lstGastos.Serie
                                        uuid.Total = lstGastos.Total
                                        ' In the Gasto and Nomina branches the four book ids are
                                        ' set to 0, whereas the Case Else branch copies them from
                                        ' the received comprobante.
                                        uuid.ComprobanteId = 0
                                        uuid.ComprobanteBookId = 0
                                        uuid.OperacionId = 0
                                        uuid.OperacionBookId = 0
                                        uuid.EmisorRazonSocial = lstGastos.RazonSocialEmisor
                                        uuid.ReceptorRazonSocial = lstGastos.RazonSocialReceptor

                                        ' Save runs per UUID, so records saved before a later
                                        ' exception stay saved.
                                        oBal.Save(uuid)

                                    End If

                                End If
                            Case TypeCFD.Nomina.ToString.ToUpper
                                If existNomina Then
                                    ' The connection string is passed as an argument here as well
                                    ' as through the ConnectionString property set when oGMasBal
                                    ' was created.
                                    Dim lstGMaestra = oGMasBal.GetEntityObjectsByUUID(uuid.UUID, connectionString)
                                    If lstGMaestra IsNot Nothing Then
                                        uuid.TipoComprobante = lstGMaestra.TipoComprobante.ToString.Substring(0, 1).ToUpper
                                        uuid.FechaEmision = lstGMaestra.FechaFacturacion
                                        uuid.RFCEmisor = lstGMaestra.RFCEmisor
                                        uuid.RFCReceptor = lstGMaestra.RFCReceptor
                                        uuid.FolioNumber = lstGMaestra.Folio
                                        uuid.FolioSerie = lstGMaestra.Serie
                                        uuid.Total = lstGMaestra.Total
                                        uuid.ComprobanteId = 0
                                        uuid.ComprobanteBookId = 0
                                        uuid.OperacionId = 0
                                        uuid.OperacionBookId = 0
                                        uuid.EmisorRazonSocial = lstGMaestra.RazonSocialEmisor
                                        uuid.ReceptorRazonSocial = lstGMaestra.RazonSocialReceptor

                                        oBal.Save(uuid)

                                    End If

                                End If

                            Case Else
                                If exist2021 Then
                                    Dim oComprobante = oComprobanteBAL.GetComprobante(uuid.UUID)
                                    If oComprobante IsNot Nothing Then
                                        With uuid
                                            ' The operation type is mapped to a TypeCFD value and
                                            ' the first character of its name is stored; for
                                            ' TypeCFD.Gasto that is "G". Unlike the other two
                                            ' branches, this branch does not upper-case it.
                                            .TipoComprobante = CType(New Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL().GetCFDTypeByOperType(oComprobante.OperationType), TypeCFD).ToString.Substring(0, 1)
                                            .FechaEmision = oComprobante.InvoiceDate
                                            .RFCEmisor = oComprobante.EmisorRFC
                                            .RFCReceptor = oComprobante.ReceptorRfc
                                            .FolioNumber = oComprobante.FolioNumber
                                            .FolioSerie = oComprobante.FolioSeries
                                            .Total = oComprobante.Total
                                            .ComprobanteId = oComprobante.Id
                                            .ComprobanteBookId = oComprobante.ComprobanteBookId
                                            .OperacionId = oComprobante.OperationId
                                            .OperacionBookId = oComprobante.OperationBookId
                                            .EmisorRazonSocial = oComprobante.EmisorName
                                            .ReceptorRazonSocial = oComprobante.ReceptorName
                                        End With
                                        oBal.Save(uuid)
                                    End If
                                End If
                        End Select
                    Next
                End If
            End If

        Catch ex As Exception
            ' The inner stack trace is not kept; callers only see the original message after
            ' "DETALLES:".
            Throw New Exception(String.Format("Hubo un error al obtener la información. DETALLES: {0}", ex.Message))

        End Try


    End Sub

    Private Sub OnRefreshClick(sender As Object, e As EventArgs)


    End Sub

    ''' <summary>
    ''' Returns whatever GetLastVerify returns, and rethrows any failure with the original message
    ''' appended after "DETALLES :".
    ''' </summary>
    Private Function LoadLastVerify() As String
        Try
            Return New CLS_FacturasCancelacion_BAL().GetLastVerify()
        Catch ex As Exception
            Throw New Exception("Hubo un error al obtener la fecha. DETALLES :" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' lstXml holds emitter RFC values matched against the RFCEmisor column of dt, and pIsAcepted
    ''' chooses between acceptance and rejection. nombreProveedor and pCustomMessage are used only
    ''' when exactly one row matches. A failure in one row is reported for that row and the loop
    ''' continues. A failure outside the loop is reported as "Advertencia", and the Finally block
    ''' always ends with a "Process Finalized" event.
    ''' </summary>
    Private Sub RespondCancellations(lstXml As List(Of String), dt As DataTable, pIsAcepted As Boolean, nombreProveedor As String, pCustomMessage As String)
        Try
            Dim rows As DataRow()
            Dim wherexml As String
            Dim xml As String
            Dim BooksGeneralConfig As CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo = Nothing
            Dim rfcreceptor As String
            Dim currentrfcemisor As String
            Dim FacturasCancelacionBAL As CLS_FacturasCancelacion_BAL = Nothing

            BackgroundCallback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "Consultar XML"})

            ' Blank entries are skipped and single quotes are doubled for DataTable expression
            ' syntax. For example, {"AAA", "", "B'C"} yields RFCEmisor = 'AAA' OR RFCEmisor =
            ' 'B''C'.
            wherexml = String.Empty
            For Each xml In lstXml
                If String.IsNullOrWhiteSpace(xml) Then Continue For
                If Not String.IsNullOrWhiteSpace(wherexml) Then
                    wherexml = String.Concat(wherexml, " OR ")
                End If
                wherexml = String.Concat(wherexml, String.Format("RFCEmisor = '{0}'", xml.Replace("'", "''")))
            Next
            ' Sorting by RFCEMISOR keeps rows of the same emitter next to each other, so the
            ' per-emitter setup below runs once for each run of equal RFCs. If every entry was
            ' blank the filter is empty, and DataTable.Select with an empty filter returns all
            ' rows.
            rows = dt.Select(String.Format("{0}", wherexml), "RFCEmisor".ToUpper)

            currentrfcemisor = String.Empty
            rfcreceptor = String.Empty

            Dim supplierBal As CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL = Nothing
            Dim cancelUtils As CLS_CancelacionCFDI = Nothing

            Dim oCancelado As CLS_FacturasCancelacion_Info

            Dim dict As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim cont = 0

            ' Every row has its own Try, so one bad comprobante does not stop the rest.
            For i As Integer = 0 To rows.Length - 1
                Dim row As DataRow = rows(i)

                Try
                    'PRIMER ACT: Indicar Processing...
                    BackgroundCallback.FireEvent(New CLS_BackgroundResponseInfo() With {
                              .StepCustom = "Procesando",
                              .MssgGral = "Procesando...",
                              .MssgDet = String.Format("Solicitando aceptación o rechazo de Cancelaciones. (Comprobante: {0} de {1})", i + 1, rows.Count),
                              .IntValue = ((100 * (i + 1)) / (Math.Max(1, rows.Length)))})

                    currentrfcemisor = row("RFCEmisor".ToUpper).ToString

                    ' rfcreceptor holds the previous row's emitter. For sorted rows A, A, B, setup
                    ' runs on the first and third rows only, and the BAL objects, cancelUtils and
                    ' BooksGeneralConfig are reused in between.
                    If currentrfcemisor <> rfcreceptor Then
                        ' ApplyProjectByRfc is called before the business objects and the
                        ' configuration are created, so they are built after that call for this
                        ' emitter.
                        ApplyProjectByRfc(currentrfcemisor)

                        Dim oComprobanteBAL As New Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL

                        FacturasCancelacionBAL = New CLS_FacturasCancelacion_BAL
                        supplierBal = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL
                        cancelUtils = New CLS_CancelacionCFDI

                        ' cancelUtils is passed to InitializeInvoiceFunctions right after creation
                        ' and before any accept, reject or notify call on it.
                        InitializeInvoiceFunctions(cancelUtils)

                        Dim ocPObs As New Satelites.Facturak.Business.CLS_gMaestraObservaciones_BAL

                        Dim oGeneralConfigBal As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL = New Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL

                        ' This configuration decides, per emitter, whether acceptances and
                        ' rejections are really sent.
                        BooksGeneralConfig = oGeneralConfigBal.LoadGeneralConfiguracion

                    End If

                    'SEGUNDO ACT: Consultar Información
                    oCancelado = FacturasCancelacionBAL.GetCancelacionInfo(row(CANCELA_NET_COLUMN_FORM.JUUID.ToUpper).ToString())

                    ' The three checks that follow raise exceptions caught by ex2, so a wrong
                    ' status or a missing RFC is also reported under "Comprobante no encontrado",
                    ' carrying the message thrown here.
                    If oCancelado Is Nothing Then
                        Throw New Exception("No se encontró el comprobante en la base de datos.")
                    End If

                    If oCancelado.EstatusCancelacion <> CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then
                        Throw New Exception("El comprobante no está listo para responder una solicitud de cancelación.")
                    End If

                    If String.IsNullOrWhiteSpace(oCancelado.RFCEmisor) Then
                        Throw New Exception("El campo RFC Emisor no puede estar vacío para poder continuar con la solicitud.")
                    End If

                    ' pruebasMsgSend is reset for every row and collects the notes returned with
                    ' that row's event.
                    Dim pruebasMsgSend As String = String.Empty
                    If pIsAcepted Then
                        ' A missing configuration is treated like a non-production one: nothing is
                        ' sent and only a note is recorded.
                        If BooksGeneralConfig IsNot Nothing AndAlso BooksGeneralConfig.CFDIEnProduccion Then
                            cancelUtils.AceptarCancelacion(oCancelado.UUID, String.Empty)
                        Else
                            If Not String.IsNullOrWhiteSpace(pruebasMsgSend) Then
                                pruebasMsgSend = String.Concat(pruebasMsgSend, vbNewLine)
                            End If
                            pruebasMsgSend = String.Concat(pruebasMsgSend, String.Format("Como no está en ambiente de producción no se envia la aceptación."))
                        End If
                    Else
                        If BooksGeneralConfig IsNot Nothing AndAlso BooksGeneralConfig.CFDIEnProduccion Then
                            cancelUtils.RechazarCancelacion(oCancelado.UUID, String.Empty)

                        Else
                            If Not String.IsNullOrWhiteSpace(pruebasMsgSend) Then
                                pruebasMsgSend = String.Concat(pruebasMsgSend, vbNewLine)
                            End If
                            pruebasMsgSend = String.Concat(pruebasMsgSend, String.Format("Como no está en ambiente de producción no se envia el rechazo."))

                        End If
                    End If
                    ' cont counts rows that passed the checks, including non-production rows where
                    ' nothing was sent.
                    cont += 1
                    ' The record is read again so the decision below uses the status stored after
                    ' the response call.
                    oCancelado = FacturasCancelacionBAL.GetCancelacionInfo(oCancelado.UUID)
                    If oCancelado.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.AceptacionCancelacion OrElse oCancelado.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.RechazoCancelacion Then
                        Try
                            ' With a single row, the nombreProveedor value is written directly
                            ' into EmailEmisor, in place of any supplier lookup.
                            If rows.Count = 1 AndAlso Not String.IsNullOrWhiteSpace(nombreProveedor) Then
                                oCancelado.EmailEmisor = nombreProveedor
                            Else
                                ' dict caches supplier e-mails by emitter RFC. Only non-empty
                                ' e-mails are added, so an RFC whose supplier has no e-mail is
                                ' looked up again on every row.
                                If dict.ContainsKey(oCancelado.RFCEmisor) Then
                                    oCancelado.EmailEmisor = dict(oCancelado.RFCEmisor)
                                Else
                                    Dim supplier = supplierBal.GetEntityObjectByRfc(oCancelado.RFCEmisor)
                                    If supplier IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(supplier.Email) Then
                                        dict.Add(oCancelado.RFCEmisor, supplier.Email)
                                        oCancelado.EmailEmisor = dict(oCancelado.RFCEmisor)

                                    End If
                                End If
                            End If

                        Catch
                        End Try
                        Try
                            ' The admin address is appended after a ";" separator when a supplier
                            ' address is already present; otherwise it becomes the only recipient.
                            If _cancelConfig IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(_cancelConfig.GeneralConfig.AdminEmail) Then
                                If Not String.IsNullOrWhiteSpace(oCancelado.EmailEmisor) Then
                                    oCancelado.EmailEmisor = (String.Concat(oCancelado.EmailEmisor, ";"))
                                End If
                                oCancelado.EmailEmisor = (String.Concat(oCancelado.EmailEmisor, _cancelConfig.GeneralConfig.AdminEmail))
                            End If
                        Catch
                        End Try


                        Try
                            oCancelado.EmailEmisor = (oCancelado.EmailEmisor)
                            Dim msgCorreo As String
                            ' A custom message applies only when exactly one row is processed;
                            ' otherwise the resource text matching acceptance or rejection is
                            ' used.
                            If rows.Count = 1 AndAlso Not String.IsNullOrWhiteSpace(pCustomMessage) Then
                                msgCorreo = pCustomMessage
                            Else
                                msgCorreo = If(pIsAcepted, My.Resources.MsgCorreoCancelacionAceptada, My.Resources.MsgCorreoCancelacionRechazada)
                            End If
                            ' The second argument is True for a rejection.
                            cancelUtils.NotificarRespuestaAProveedor(oCancelado, Not pIsAcepted, msgCorreo)
                        Catch ex As Exception
                            ' A failed notification does not fail the row. Its message is
                            ' formatted into pruebasMsgSend, and the row is still reported as
                            ' processed below.
                            If Not String.IsNullOrWhiteSpace(pruebasMsgSend) Then
                                pruebasMsgSend = String.Concat(pruebasMsgSend, vbNewLine)
                            End If
                            pruebasMsgSend = String.Concat(pruebasMsgSend, String.Format(My.Resources.MsgCorreoCancelacionRechazada2, ex.Message))
                        End Try
                    End If
                    ' IntValue carries the re-read cancellation status, and Obj carries the source
                    ' row so listeners can update it.
                    BackgroundCallback.FireEvent(New CLS_BackgroundResponseInfo() With {
                                                 .StepCustom = "Consultar XML",
                                                 .Obj = row,
                                                 .StrValue = pruebasMsgSend,
                                                 .IntValue = oCancelado.EstatusCancelacion
                                                 })
                Catch ex2 As Exception
                    ' Any failure in the row, from missing data to a failed response call, is
                    ' reported here with the exception message.
                    BackgroundCallback.FireEvent(New CLS_BackgroundResponseInfo() With {
                                                 .StepCustom = "Comprobante no encontrado",
                                                 .Obj = row,
                                                 .StrValue = ex2.Message})
                Finally
                    ' Running in Finally means failed rows also update the previous-emitter
                    ' marker, so a failure does not force setup to repeat for the next row of the
                    ' same RFC.
                    rfcreceptor = currentrfcemisor
                End Try
            Next

            'TERCER ACT: Indicar Procesado...
            BackgroundCallback.FireEvent(New CLS_BackgroundResponseInfo() With {
                                         .StepCustom = "Procesando",
                                         .MssgGral = My.Resources.TitleProcessFinished,
                                         .MssgDet = String.Format(My.Resources.MsgProcessFinishedOK, cont, rows.Count),
                                         .IntValue = 100})

            ' Blocks the calling thread for half a second between the 100% progress event and the
            ' summary event.
            System.Threading.Thread.Sleep(500)
            ' On success, listeners receive two "Process Finalized" events: this one with the
            ' summary and the one from Finally without StrValue.
            BackgroundCallback.FireEvent(New CLS_BackgroundResponseInfo() With {
                                        .StepCustom = "Process Finalized",
                                        .StrValue = String.Format("{0} Comprobantes enviados en estado de Cancelar en Proceso: {1} de {2}.", JUUID, cont, rows.Count)
                                         })

        Catch ex As Exception
            ' Errors outside the per-row handler, such as an invalid filter in dt.Select, end up
            ' here.
            BackgroundCallback.FireEvent(New CLS_BackgroundResponseInfo() With {
                  .StepCustom = "Advertencia",
                                        .StrValue = String.Format(My.Resources.MsgProcessError, ex.Message)
                                         })

        Finally
            BackgroundCallback.FireEvent(New CLS_BackgroundResponseInfo() With {
                                        .StepCustom = "Process Finalized"
                                         })
        End Try
    End Sub

    ''' <summary>
    ''' receiptNet is passed to ApplyProjectByRfc before the supplier lookup. A failure in that call
    ''' returns Nothing, while a failed or empty lookup returns an empty string from
    ''' FindSupplierEmail.
    ''' </summary>
    Private Function GetSupplierEmail(rfcReceptor As String, receiptNet As String) As String
        Try
            ApplyProjectByRfc(receiptNet)
            Return FindSupplierEmail(rfcReceptor)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the supplier's e-mail only when a supplier with a non-blank e-mail is found. A
    ''' missing supplier, a blank e-mail and any exception all give String.Empty.
    ''' </summary>
    Private Function FindSupplierEmail(rfcProveedor As String) As String
        Try
            Dim supplier = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL().GetEntityObjectByRfc(rfcProveedor)
            If supplier IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(supplier.Email) Then
                Return supplier.Email
            End If
        Catch
        End Try
        Return String.Empty
    End Function
End Class
