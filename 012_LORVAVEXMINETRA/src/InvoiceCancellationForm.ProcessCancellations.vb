' Accepts or rejects a batch of pending invoice cancellation requests, and separately sweeps the
' form's grid for requests old enough to be accepted automatically. ProcessCancellations filters
' the supplied table by transaction type and walks the rows sorted by RFC, reloading per-RFC
' configuration and business objects only when the RFC changes. It calls the CFDI service only in
' production, re-reads the status and notifies the supplier, and reports progress, per-row
' outcomes and a summary through _backgroundCallback. GroupPendingCancellations drives a wait form
' and the grid directly, accepts requests whose age falls in a window and collects their UUIDs per
' key into the caller's dictionary. The two email helpers look up a supplier address by RFC and
' swallow failures.
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.EVRERA.BackgroundTask

Partial Public NotInheritable Class InvoiceCancellationForm
    Inherits eBookGeneralRibbonForm

#Region "Constants "
#Region "MAIN_GRID_CONTROL"
#Region "FacturasEmitidasPorReceptor"
    Private UuidColumn As GridColumn
#End Region
#End Region
#End Region


#Region "Properties"

#End Region

#Region "PrivatesMethods"
    ''' <summary>
    ''' Accepts every selected row when aBoIsAnApproval is True and rejects it otherwise, for rows
    ''' of aDtDataSource whose transaction type is in aGroupByTxnType. aEmailAdminRFC and
    ''' aStrReceoEmail take effect only when exactly one row is selected: they replace the supplier
    ''' address lookup and the default reason text. Nothing is thrown to the caller; every outcome,
    ''' failures included, is reported as a _backgroundCallback event.
    ''' </summary>
    Private Sub ProcessCancellations(ByVal aGroupByTxnType As List(Of String),
                                 ByVal aDtDataSource As DataTable, ByVal aBoIsAnApproval As Boolean, aEmailAdminRFC As String, ByVal aStrReceoEmail As String)
        Dim lDrRows() As DataRow
        Dim lStrRFCEmisor As String
        Dim lInFSelectedResponseInfo As CLS_GeneralConfigInfo
        Dim lStrRFCEmisorAnterior As String
        Dim lBalComprobante As CLS_ComprobanteBAL
        Dim lBALCancelacion As CLS_FacturasCancelacion_BAL
        Dim lBalMaestraObservaciones As CLS_gMaestraObservaciones_BAL

        Try

            ' Opening step event, fired before any filtering so listeners see the start even if
            ' the selection fails.
            _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo With {
                .StepCustom = Global.ResourceStrings.a(-1354080785)
           })

            '0.1 Determinamos que facturas se van a cancelar, respetando el agrupamiento por tipo de comprobante
            Dim lStrFilterExpression As String = String.Empty
            ' Builds one condition per type, inserting the separator only once a condition already
            ' exists; for types "I" and "E" the result is condition(I), separator, condition(E).
            ' Blank entries add nothing.
            For Each lStrTipoComprobante As String In aGroupByTxnType
                If String.IsNullOrWhiteSpace(lStrTipoComprobante) Then Continue For
                '0.1.2 Agregamos la condición para el tipo de comprobante a cancelar
                If Not String.IsNullOrWhiteSpace(lStrFilterExpression) Then
                    lStrFilterExpression &= Global.ResourceStrings.a(-1354089253)
                End If
                lStrFilterExpression &= String.Format(Global.ResourceStrings.a(-1354084212), lStrTipoComprobante)

            Next

            ' The sort key passed to Select is the same column later read as the RFC, so rows
            ' sharing an RFC come out adjacent and the per-RFC reload below runs once per group
            ' rather than once per row. A filter that Select rejects throws here and lands in the
            ' outer Catch.
            lDrRows = aDtDataSource.Select(String.Format(Global.ResourceStrings.a(-1354084224), lStrFilterExpression), Global.ResourceStrings.a(-1354072725))

            lStrRFCEmisor = String.Empty
            lStrRFCEmisorAnterior = String.Empty
            lInFSelectedResponseInfo = Nothing
            lBalComprobante = Nothing
            lBALCancelacion = Nothing
            Dim lBALSuplier As CLS_SupplierBAL = Nothing
            Dim lObjCancelacionCFDI As CLS_CancelacionCFDI = Nothing
            Dim lDisRFCEmisorEmail As New Dictionary(Of String, String)

            '2: Iteramos por cada una de las facturas a cancelar
            Dim lNumIterationCount As Integer = 0
            ' Each row has its own Try, so one failing cancellation is reported and the loop moves
            ' on to the next.
            For lInRowIndex As Integer = 0 To lDrRows.Length - 1
                Dim lDrRow As DataRow = lDrRows(lInRowIndex)

                ' The progress value is the share of rows reached, rounded by CInt: with 3 rows it
                ' reports 33, 67 and 100. Math.Max keeps the divisor at least 1.
                Try
                    '2.1.1 Reportamos que iniciamos el procesamiento del flujo
                    _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo With {
                        .StepCustom = Global.ResourceStrings.a(-1354080821),
                        .MssgGral = Global.ResourceStrings.a(-1354100006), .MssgDet = String.Format(Global.ResourceStrings.a(-1354084116), lInRowIndex + 1, lDrRows.Count),
                        .IntValue = CInt((100 * (lInRowIndex + 1)) / Math.Max(1, lDrRows.Length))
                  })

                    '2.2.1: Extraemos el RFC del receptor del renglon actual
                    lStrRFCEmisor = lDrRow.Item(Global.ResourceStrings.a(-1354072725)).ToString()

                    '2.2.1.1: Si el RFC del receptor se modificó, cargamos nuevamente la configuración de Facturak para el RFC en cuestión
                    If Not lStrRFCEmisor = lStrRFCEmisorAnterior Then
                        ' Runs only when the RFC differs from the previous row's. The project is
                        ' activated before the new business objects and configuration are created,
                        ' and later rows with the same RFC reuse all of them.
                        ActivateProjectByRfc(lStrRFCEmisor)

                        'Reconsulta de información
                        lBalComprobante = New CLS_ComprobanteBAL
                        lBALCancelacion = New CLS_FacturasCancelacion_BAL
                        lBALSuplier = New CLS_SupplierBAL
                        lObjCancelacionCFDI = New CLS_CancelacionCFDI
                        ' Called on the fresh cancellation object before any accept, reject or
                        ' notify call is made through it.
                        InitializeCfdiServices(lObjCancelacionCFDI)
                        lBalMaestraObservaciones = New CLS_gMaestraObservaciones_BAL

                        '2.2.2: Consultamos el BAL para el RFC emisor
                        lInFSelectedResponseInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()

                    End If

                    '2.4.2.1: Obtenemos o actualizamos los datos del comprobante por medio del folio
                    Dim lObjCancelacionInfo As CLS_FacturasCancelacion_Info = lBALCancelacion.GetCancelacionInfo(lDrRow.Item(Global.ResourceStrings.a(-1354075489)).ToString)

                    ' The first lookup uses a different column from the UUID used later. A row
                    ' with no record, a status other than EnProceso, or no emitter RFC is rejected
                    ' by throwing; the per-row Catch reports it with the row, and it is not
                    ' counted.
                    If lObjCancelacionInfo Is Nothing Then
                        Throw New Exception(Global.ResourceStrings.a(-1354080765))
                    End If

                    If Not lObjCancelacionInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then
                        Throw New Exception(Global.ResourceStrings.a(-1354084112))
                    End If

                    If String.IsNullOrWhiteSpace(lObjCancelacionInfo.RFCEmisor) Then
                        Throw New Exception(Global.ResourceStrings.a(-1354084072))
                    End If

                    'Rejecting Cancellation stuff
                    Dim lStrMessage As String = String.Empty
                    ' Si [EN-PROD], el Rechazo se establece por Servicio Web.
                    ' De lo contrario, mostramos que el msn no se envia al SAT y únicamente se procesa al interior d ela Aplicación

                    If aBoIsAnApproval Then
                        ' A missing configuration is treated like a non-production one: no service
                        ' call is made, only a note is added to the row's message.
                        If lInFSelectedResponseInfo IsNot Nothing AndAlso lInFSelectedResponseInfo.CFDIEnProduccion Then
                            lObjCancelacionCFDI.AceptarCancelacion(lObjCancelacionInfo.UUID, String.Empty)
                        Else
                            If Not String.IsNullOrWhiteSpace(lStrMessage) Then
                                lStrMessage += Global.ResourceStrings.a(-1354083855)
                            End If
                            lStrMessage += String.Format(Global.ResourceStrings.a(-1354083898))
                        End If
                    Else
                        ' Mirrors the approval branch, calling RechazarCancelacion instead; the
                        ' separator is added only when the message already has text.
                        If lInFSelectedResponseInfo IsNot Nothing AndAlso lInFSelectedResponseInfo.CFDIEnProduccion Then
                            lObjCancelacionCFDI.RechazarCancelacion(lObjCancelacionInfo.UUID, String.Empty)
                        Else
                            If Not String.IsNullOrWhiteSpace(lStrMessage) Then
                                lStrMessage += Global.ResourceStrings.a(-1354083855)
                            End If
                            lStrMessage += String.Format(Global.ResourceStrings.a(-1354082781))
                        End If
                    End If


                    ' Counts rows that passed validation and the accept or reject step; rows that
                    ' threw earlier are left out of the summary count.
                    lNumIterationCount = lNumIterationCount + 1

                    ' Reloaded by UUID after the service call, so the status checked next and
                    ' reported in the row event reflects any change that call made.
                    lObjCancelacionInfo = lBALCancelacion.GetCancelacionInfo(lObjCancelacionInfo.UUID)

                    ' The supplier is notified only for these two statuses; any other status goes
                    ' straight to the row event.
                    If lObjCancelacionInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.SolicitudRechazada _
                    OrElse lObjCancelacionInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.RechazoCancelacion Then

                        Try

                            ' A single-row batch with an administrator address uses that address.
                            ' Otherwise the supplier address for the emitter RFC is looked up and
                            ' cached in lDisRFCEmisorEmail. An RFC whose supplier is missing or
                            ' has no email is not cached, so it is looked up again for each later
                            ' row. Any lookup failure is ignored, leaving EmailEmisor as loaded.
                            If lDrRows.Count = 1 AndAlso Not String.IsNullOrWhiteSpace(aEmailAdminRFC) Then
                                lObjCancelacionInfo.EmailEmisor = aEmailAdminRFC
                            Else
                                If Not lDisRFCEmisorEmail.ContainsKey(lObjCancelacionInfo.RFCEmisor) Then
                                    Dim lsLsSupplier As CLS_SupplierInfo = lBALSuplier.GetEntityObjectByRfc(lObjCancelacionInfo.RFCEmisor)

                                    If Not lsLsSupplier Is Nothing AndAlso Not String.IsNullOrWhiteSpace(lsLsSupplier.Email) Then
                                        lDisRFCEmisorEmail.Add(lObjCancelacionInfo.RFCEmisor, lsLsSupplier.Email)
                                        lObjCancelacionInfo.EmailEmisor = lDisRFCEmisorEmail(lObjCancelacionInfo.RFCEmisor)
                                    End If

                                Else
                                    lObjCancelacionInfo.EmailEmisor = lDisRFCEmisorEmail(lObjCancelacionInfo.RFCEmisor)
                                End If
                            End If

                        Catch
                        End Try

                        Try
                            ' When a general administrator address is configured, it is appended
                            ' to the recipients, with the separator added only if an address is
                            ' already present; failures in this step are ignored.
                            If CancelConfig IsNot Nothing Then
                                If Not String.IsNullOrWhiteSpace(CancelConfig.GeneralConfig.AdminEmail) Then
                                    If Not String.IsNullOrWhiteSpace(lObjCancelacionInfo.EmailEmisor) Then lObjCancelacionInfo.EmailEmisor &= Global.ResourceStrings.a(-1354100088)
                                    lObjCancelacionInfo.EmailEmisor &= CancelConfig.GeneralConfig.AdminEmail
                                End If
                            End If
                        Catch
                        End Try

                        'envio de mail
                        Try

                            lObjCancelacionInfo.EmailEmisor = lObjCancelacionInfo.EmailEmisor
                            Dim lStrMotivoCancelacion As String
                            ' The reason text is the caller's text only for a single-row batch;
                            ' otherwise a default is picked by the approval flag. The second
                            ' argument to NotificarRespuestaAProveedor is True for a rejection.
                            If lDrRows.Count = 1 AndAlso Not String.IsNullOrWhiteSpace(aStrReceoEmail) Then
                                lStrMotivoCancelacion = aStrReceoEmail
                            Else
                                lStrMotivoCancelacion = If(aBoIsAnApproval, Global.ResourceStrings.a(-1354082715), Global.ResourceStrings.a(-1354082815))
                            End If
                            lObjCancelacionCFDI.NotificarRespuestaAProveedor(lObjCancelacionInfo, aBoIsAnApproval = False, lStrMotivoCancelacion)
                        Catch ex As Exception
                            ' A failed notification does not fail the row: its error text is
                            ' appended to the row's message, and the row event still fires.
                            If Not String.IsNullOrWhiteSpace(lStrMessage) Then
                                lStrMessage += Global.ResourceStrings.a(-1354083855)
                            End If
                            lStrMessage += String.Format(Global.ResourceStrings.a(-1354082744), ex.Message)
                        End Try

                    End If

                    ' Per-row result event carrying the row, the accumulated message and the
                    ' reloaded status as an integer.
                    _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo With {
                       .StepCustom = Global.ResourceStrings.a(-1354083802),
                       .Obj = lDrRow, .StrValue = lStrMessage,
                       .IntValue = lObjCancelacionInfo.EstatusCancelacion
                    })

                Catch ex As Exception
                    _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo With {
                        .StepCustom = Global.ResourceStrings.a(-1354080806),
                        .Obj = lDrRow, .StrValue = ex.Message
                    })

                Finally
                    ' Recorded whether the row succeeded or failed, so the next row compares
                    ' against this RFC and reuses what was loaded for it.
                    lStrRFCEmisorAnterior = lStrRFCEmisor
                End Try
            Next

            ' Final progress event forces 100 and reports how many rows were counted out of how
            ' many were selected.
            _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo With {
                .StepCustom = Global.ResourceStrings.a(-1354080821),
                .MssgGral = Global.ResourceStrings.a(-1354082631),
                .MssgDet = String.Format(Global.ResourceStrings.a(-1354082658), lNumIterationCount, lDrRows.Count),
                .IntValue = 100
            })

            ' Holds the 100% state for half a second on the calling thread before the summary
            ' event.
            Threading.Thread.Sleep(500)

            _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo With {
                .StepCustom = Global.ResourceStrings.a(-1354083786),
                .StrValue = String.Format(Global.ResourceStrings.a(-1354082589), Global.ResourceStrings.a(-1354092405), lNumIterationCount, lDrRows.Count)
                })

        Catch ex As Exception
            ' Reached by failures outside the per-row handling, such as the Select call; no
            ' summary event is sent in that case.
            _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo With {
              .StepCustom = Global.ResourceStrings.a(-1354080890),
              .StrValue = String.Format(Global.ResourceStrings.a(-1354082514), ex.Message)
            })
        Finally
            ' Closing step event, fired on every path, success or failure.
            _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo With {
             .StepCustom = Global.ResourceStrings.a(-1354080771)
            })
        End Try

    End Sub

    ''' <summary>
    ''' Activates the project for aStrNodeName, then looks up the supplier email for aStrAddenda.
    ''' Nothing is returned only when activation throws; a missing supplier or address yields an
    ''' empty string from GetSupplierEmailByRfc.
    ''' </summary>
    Private Function ResolveSupplierEmail(aStrAddenda As String, aStrNodeName As String) As String
        Try
            ActivateProjectByRfc(aStrNodeName)
            Return GetSupplierEmailByRfc(aStrAddenda)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the supplier email for aStrRFC, or an empty string when no supplier is found, the
    ''' address is blank or the lookup throws; it never returns Nothing.
    ''' </summary>
    Private Function GetSupplierEmailByRfc(aStrRFC As String) As String
        Try

            Dim lObjEntityObject As CLS_SupplierInfo = (New CLS_SupplierBAL).GetEntityObjectByRfc(aStrRFC)
            If lObjEntityObject Is Nothing Then Return String.Empty

            If Not String.IsNullOrWhiteSpace(lObjEntityObject.Email) Then Return lObjEntityObject.Email
        Catch
            'Ignore exception
        End Try
        Return String.Empty

    End Function

    ''' <summary>
    ''' Automatically accepts pending cancellations shown in the grid once they have waited at least
    ''' RejectAfterHours hours, up to 72. Each accepted UUID is added to aDiTxns under the key
    ''' column's value, and the list is created on first use. Errors are shown in a message box, not
    ''' thrown.
    ''' </summary>
    Private Sub GroupPendingCancellations(ByVal aDiTxns As Dictionary(Of String, List(Of String)))
        Dim lSsManager As New SplashScreenManager(Me, GetType(WaitForm1), True, False)
        Dim lObjComprobanteInfo As CLS_FacturasCancelacion_Info
        Try
            ' A zero or negative setting disables the sweep. The return still passes through
            ' Finally, which disposes the unshown wait form and resets the message and cursor.
            If CancelConfig.GeneralConfig.RejectAfterHours <= 0 Then Return 'No está configurando el iniciar un pool de cancelaciones expiradas

            'Inicaializamos el Slot
            lSsManager.ShowWaitForm()

            lSsManager.SetWaitFormCaption(Global.ResourceStrings.a(-1354091640))
            lSsManager.SetWaitFormDescription(Global.ResourceStrings.a(-1354088393))


            Dim lShToGroupByClmComentarios As DataTable = TryCast(GridControl1.DataSource, DataTable)

            If Not lShToGroupByClmComentarios Is Nothing AndAlso lShToGroupByClmComentarios.Rows.Count > 0 Then
                Dim lInRowIndexLimit As Integer = lShToGroupByClmComentarios.Rows.Count - 1
                For lInRowIndex As Integer = 0 To lInRowIndexLimit

                    ' Rows the grid view reports as group rows are skipped, as are rows with no
                    ' value in the checked column.
                    If Not GridView1.IsGroupRow(lInRowIndex) Then
                        If lShToGroupByClmComentarios.Rows(lInRowIndex)(Global.ResourceStrings.a(-1354072605)) IsNot DBNull.Value Then

                            'Obtenemos la fecha de factura
                            Dim lDtFechaPolizadoStart As Date = Date.Parse(CType(lShToGroupByClmComentarios.Rows(lInRowIndex).Item(Global.ResourceStrings.a(-1354075637)), String))

                            ' With RejectAfterHours 48, a request dated 50 hours ago is accepted,
                            ' one dated 30 hours ago is too early, and one dated 80 hours ago is
                            ' past the 72-hour bound. Both bounds are inclusive in whole hours as
                            ' DateDiff counts them. A date that Date.Parse above cannot read
                            ' throws to the outer Catch and ends the whole sweep.
                            If DateDiff(DateInterval.Hour, lDtFechaPolizadoStart, Date.Now) >= CancelConfig.GeneralConfig.RejectAfterHours Then

                                'Si la solicitud de cancelación no tiene más de 72 horas
                                If DateDiff(DateInterval.Hour, lDtFechaPolizadoStart, Date.Now) <= 72 Then
                                    'Obtenemos la información de facturak
                                    Dim lStrTypeOfCancelNameCol As String = CStr(lShToGroupByClmComentarios.Rows(lInRowIndex).Item(If(_cancellationType = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor,
                                                                                 Global.ResourceStrings.a(-1354072793),
                                                                                 Global.ResourceStrings.a(-1354072725))))
                                    ' The key column depends on _cancellationType; its value both
                                    ' selects the project and becomes the dictionary key. Unlike
                                    ' ProcessCancellations, configuration and business objects are
                                    ' rebuilt for every qualifying row.
                                    ActivateProjectByRfc(lStrTypeOfCancelNameCol)
                                    'Obtenemos el BAL del Entity Object
                                    Dim lBalFacturaElectronica As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL
                                    Dim lBalComprobante As New CLS_ComprobanteBAL

                                    Dim lGeneralConfigInfo As CLS_GeneralConfigInfo = lBalFacturaElectronica.LoadGeneralConfiguracion()
                                    Dim lBALCancelacion As New CLS_FacturasCancelacion_BAL

                                    lObjComprobanteInfo = lBALCancelacion.GetCancelacionInfo(lShToGroupByClmComentarios.Rows(lInRowIndex).Item(Global.ResourceStrings.a(-1354075489)).ToString)

                                    ' Only requests still EnProceso are accepted. The UUID is
                                    ' added to aDiTxns whether or not the service call was made,
                                    ' since that call is limited to production.
                                    If Not lObjComprobanteInfo Is Nothing AndAlso
                                    lObjComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then
                                        lSsManager.SetWaitFormCaption(Global.ResourceStrings.a(-1354088423))
                                        lSsManager.SetWaitFormDescription(Global.ResourceStrings.a(-1354081268))

                                        ' The reason is set before accepting so the same text goes
                                        ' to the web service and the notification. As in
                                        ' ProcessCancellations, only production reaches the web service.
                                        lObjComprobanteInfo.MotivoCancelacion = Global.ResourceStrings.a(-1354088323)
                                        Dim lBolRechazoTMP As CLS_CancelacionCFDI = New CLS_CancelacionCFDI()
                                        InitializeCfdiServices(lBolRechazoTMP)
                                        If lGeneralConfigInfo IsNot Nothing AndAlso lGeneralConfigInfo.CFDIEnProduccion Then lBolRechazoTMP.AceptarCancelacion(lObjComprobanteInfo.UUID, lObjComprobanteInfo.MotivoCancelacion)

                                        If aDiTxns.ContainsKey(lStrTypeOfCancelNameCol) Then
                                            aDiTxns.Item(lStrTypeOfCancelNameCol).Add(lObjComprobanteInfo.UUID)
                                        Else
                                            Dim lLsStNewList As New List(Of String)
                                            lLsStNewList.Add(lObjComprobanteInfo.UUID)
                                            aDiTxns.Add(lStrTypeOfCancelNameCol, lLsStNewList)
                                        End If
                                        Dim lStrBoolMessage As String = Nothing
                                        Try
                                            ' The notification is sent as an acceptance, passing
                                            ' False, with the reason set above. Its failure is
                                            ' caught, so the UUID already added to aDiTxns stays
                                            ' there.
                                            If Not CancelConfig Is Nothing AndAlso Not String.IsNullOrEmpty(CancelConfig.GeneralConfig.AdminEmail) Then
                                                lObjComprobanteInfo.EmailEmisor &= Global.ResourceStrings.a(-1354100088) & CancelConfig.GeneralConfig.AdminEmail
                                            End If

                                            lBolRechazoTMP.NotificarRespuestaAProveedor(lObjComprobanteInfo, False, lObjComprobanteInfo.MotivoCancelacion)
                                        Catch ex As Exception
                                            lStrBoolMessage &= ex.Message
                                        End Try
                                    End If

                                End If

                            End If

                        End If

                    End If
                Next

                ' Replaces the grid's data with a fresh table from GetCancelationTable after the
                ' loop; this is skipped when the grid had no rows.
                GridControl1.DataSource = GetCancelationTable(False)

            End If

        Catch ex As Exception
            ' Any error ends the sweep here with a message box; UUIDs already added to aDiTxns
            ' stay in the caller's dictionary.
            MessageBox.Show(String.Format(Global.ResourceStrings.a(-1354088277), ex.Message), Global.ResourceStrings.a(-1354088315), MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Exit Sub
        Finally
            ' Runs after the early return as well as after an error, closing the wait form only if
            ' it was shown.
            If lSsManager.IsSplashFormVisible Then lSsManager.CloseWaitForm()
            lSsManager.Dispose()
            SetProgramMessage(String.Empty)
            Cursor = Cursors.Default
        End Try

    End Sub
#End Region

End Class
