' Handles the response side of invoice cancellation requests for the form, using state the form
' shares with other code: the selected-RFC value, the current project, _cancelConfig and
' _backgroundCallback. One path fills in pending cancellation records by looking each UUID up in
' one of three sources, chosen by a source-name string. Each record that is found is saved at
' once. Each UUID that is not found is added to the selected-RFC value, which may then be queued
' as a pending change for the current project. A second path accepts or rejects the chosen
' requests, reloads each one's status and emails the issuer, reporting every step through
' background events. Smaller helpers look up a supplier's email by RFC and start an external tool.
Imports System.Threading
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.BackgroundTask.BackgroundWork

Partial Public NotInheritable Class CancellationForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region " Variables"

#End Region


#Region " Actualizar todo"

    ''' <summary>
    ''' Each pending record is enriched only from the source named by PstrSourceApp, matched without
    ''' regard to case through ToUpper, and only if that source's book exists. Any other value
    ''' matches no Case, so nothing is saved or collected. Any exception is rethrown as a new
    ''' Exception that carries only the original message text.
    ''' </summary>
    Public Sub ProcessCancellations(PstrSourceApp As String)
        Dim gf_FacturasCancelacion_BAL As CLS_FacturasCancelacion_BAL
        Dim gf_gMaestra_DS As DataTable
        Dim gf_CFDRerecibos_BAL As CLS_ReceivedComprobanteBAL
        Dim gf_FacturasCancelacion_L As List(Of CLS_FacturasCancelacion_Info)
        Dim gf_ConnectionString As String
        Dim gf_ComprobanteInfo As LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo
        Dim gf_gMaestra_BAL As LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_gMaestraBAL

        Dim gv_AuditaNETExists As Boolean
        Dim gv_ComprobantesSatelitesExists As Boolean
        Dim gv_GuardataExists As Boolean

        Try

            'Inicializar las variables
            gf_FacturasCancelacion_BAL = New CLS_FacturasCancelacion_BAL

            ' This table is read only once, at the end, where its row count decides whether the
            ' collected UUIDs are queued as a pending change.
            gf_gMaestra_DS = gf_FacturasCancelacion_BAL.GetCancelacionesPendientes(GetCancelationType(), True)

            ' This list drives the loop. Nothing ends the method with no effect. An empty list
            ' skips everything, including the final pending-change step.
            gf_FacturasCancelacion_L = gf_FacturasCancelacion_BAL.GetCancelacionesPorResponderSinRFCEmisorConEstatusEnProceso

            If gf_FacturasCancelacion_L Is Nothing Then
                Exit Sub
            End If

            If gf_FacturasCancelacion_L.Count > 0 Then

                gf_CFDRerecibos_BAL = New CLS_ReceivedComprobanteBAL
                ' The connection string comes from the project id in the general config. It is
                ' given to the gMaestra business object here and to the book checker after its
                ' first check.
                gf_ConnectionString = LORVAVEX.MINETRA.Satelites.Facturak.MOD_Funciones.GetProjectConnectionString(LORVAVEX.MINETRA.Satelites.Facturak.MOD_General.gGeneralConfig.IdGuardataProject)

                gf_gMaestra_BAL = New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_gMaestraBAL
                gf_gMaestra_BAL.ConnectionString = gf_ConnectionString

                Dim gv_SDK_EnSesion = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book
                ' Order matters here: the AuditaNET check runs before ConnectionString is
                ' assigned, while the two checks below run against gf_ConnectionString.
                gv_AuditaNETExists = gv_SDK_EnSesion.ChkifBookExists("AuditaNET")
                gv_SDK_EnSesion.ConnectionString = gf_ConnectionString
                ' The flags and book names do not pair up the way the names suggest.
                ' gv_ComprobantesSatelitesExists holds the "gMaestra" check and gates the GUARDATA
                ' case. gv_GuardataExists holds the "ComprobantesSAT" check and gates the
                ' COMPROBANTESSAT case.
                gv_ComprobantesSatelitesExists = gv_SDK_EnSesion.ChkifBookExists("gMaestra")
                gv_GuardataExists = gv_SDK_EnSesion.ChkifBookExists("ComprobantesSAT")

                For Each gf_FacturasCancelacion_Info_I As CLS_FacturasCancelacion_Info In gf_FacturasCancelacion_L
                    ' ToUpper runs on every pass, so a Nothing PstrSourceApp throws here, but only
                    ' when the list has items. That exception is then rewrapped by the Catch
                    ' below.
                    Select Case PstrSourceApp.ToUpper
                        Case "COMPROBANTESSAT"
                            If gv_GuardataExists Then
                                ' A new lookup object is created for each record. It is declared
                                ' as the Guardata CLS_gMaestraBAL but built as the AuditaNET
                                ' CLS_gMaestraSAT_BAL, and it is queried by UUID with the SAT
                                ' field-name set.
                                Dim gf_gMaestraSAT_BAL As LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL = New LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL
                                Dim gf_CLS_gMaestra As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo = gf_gMaestraSAT_BAL.GetEntityObjectsByUUID(gf_FacturasCancelacion_Info_I.UUID, New LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_gMaestraSATFieldNames)
                                If Not gf_CLS_gMaestra Is Nothing Then
                                    ' Only the first character, uppercased, is kept; a ToString of
                                    ' "abc" gives "A". An empty TipoComprobante makes Substring(0,
                                    ' 1) throw, which aborts the whole run through the outer
                                    ' Catch.
                                    gf_FacturasCancelacion_Info_I.TipoComprobante = gf_CLS_gMaestra.TipoComprobante.ToString.Substring(0, 1).ToUpper
                                    gf_FacturasCancelacion_Info_I.FechaEmision = gf_CLS_gMaestra.FechaFacturacion
                                    gf_FacturasCancelacion_Info_I.RFCEmisor = gf_CLS_gMaestra.RFCEmisor
                                    gf_FacturasCancelacion_Info_I.RFCReceptor = gf_CLS_gMaestra.RFCReceptor
                                    gf_FacturasCancelacion_Info_I.FolioNumber = gf_CLS_gMaestra.Folio
                                    gf_FacturasCancelacion_Info_I.FolioSerie = gf_CLS_gMaestra.Serie
                                    gf_FacturasCancelacion_Info_I.Total = gf_CLS_gMaestra.Total
                                    ' This branch forces the four ids to 0. Only the CFDRERECIBOS
                                    ' branch copies real comprobante and operation ids.
                                    gf_FacturasCancelacion_Info_I.ComprobanteId = 0
                                    gf_FacturasCancelacion_Info_I.ComprobanteBookId = 0
                                    gf_FacturasCancelacion_Info_I.OperacionId = 0
                                    gf_FacturasCancelacion_Info_I.OperacionBookId = 0
                                    gf_FacturasCancelacion_Info_I.EmisorRazonSocial = gf_CLS_gMaestra.RazonSocialEmisor
                                    gf_FacturasCancelacion_Info_I.ReceptorRazonSocial = gf_CLS_gMaestra.RazonSocialReceptor
                                    ' Each record is saved as soon as it is filled in, so records
                                    ' saved before a later failure remain saved.
                                    gf_FacturasCancelacion_BAL.Save(gf_FacturasCancelacion_Info_I)
                                Else
                                    ' A UUID with no match is appended to the shared selected-RFC
                                    ' value as a comma-separated list: empty becomes "A", then "A,
                                    ' B".
                                    If String.IsNullOrEmpty(GetSelectedRfc()) Then
                                        SetSelectedRfc(gf_FacturasCancelacion_Info_I.UUID.ToString)
                                    Else
                                        SetSelectedRfc(GetSelectedRfc() & ", " & gf_FacturasCancelacion_Info_I.UUID.ToString)
                                    End If
                                End If
                            End If
                        Case "GUARDATA"
                            If gv_ComprobantesSatelitesExists Then
                                ' This lookup receives the connection string again as an argument,
                                ' in addition to the ConnectionString already set on the object.
                                Dim gf_gMaestra As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo = gf_gMaestra_BAL.GetEntityObjectsByUUID(gf_FacturasCancelacion_Info_I.UUID, gf_ConnectionString)
                                If Not gf_gMaestra Is Nothing Then
                                    gf_FacturasCancelacion_Info_I.TipoComprobante = gf_gMaestra.TipoComprobante.ToString.Substring(0, 1).ToUpper
                                    gf_FacturasCancelacion_Info_I.FechaEmision = gf_gMaestra.FechaFacturacion
                                    gf_FacturasCancelacion_Info_I.RFCEmisor = gf_gMaestra.RFCEmisor
                                    gf_FacturasCancelacion_Info_I.RFCReceptor = gf_gMaestra.RFCReceptor
                                    gf_FacturasCancelacion_Info_I.FolioNumber = gf_gMaestra.Folio
                                    gf_FacturasCancelacion_Info_I.FolioSerie = gf_gMaestra.Serie
                                    gf_FacturasCancelacion_Info_I.Total = gf_gMaestra.Total
                                    gf_FacturasCancelacion_Info_I.ComprobanteId = 0
                                    gf_FacturasCancelacion_Info_I.ComprobanteBookId = 0
                                    gf_FacturasCancelacion_Info_I.OperacionId = 0
                                    gf_FacturasCancelacion_Info_I.OperacionBookId = 0

                                    gf_FacturasCancelacion_Info_I.EmisorRazonSocial = gf_gMaestra.RazonSocialEmisor
                                    gf_FacturasCancelacion_Info_I.ReceptorRazonSocial = gf_gMaestra.RazonSocialReceptor
                                    gf_FacturasCancelacion_BAL.Save(gf_FacturasCancelacion_Info_I)
                                Else
                                    If String.IsNullOrEmpty(GetSelectedRfc()) Then
                                        SetSelectedRfc(gf_FacturasCancelacion_Info_I.UUID.ToString)
                                    Else
                                        SetSelectedRfc(GetSelectedRfc() & ", " & gf_FacturasCancelacion_Info_I.UUID.ToString)
                                    End If
                                End If
                            End If

                        Case "CFDRERECIBOS"
                            ' The received-comprobante source is gated by the AuditaNET book
                            ' check.
                            If gv_AuditaNETExists Then
                                gf_ComprobanteInfo = gf_CFDRerecibos_BAL.GetComprobante(gf_FacturasCancelacion_Info_I.UUID)
                                If Not gf_ComprobanteInfo Is Nothing Then

                                    With gf_FacturasCancelacion_Info_I
                                        ' The type comes from the operation type through a new
                                        ' CLS_ComprobanteBAL and is cast to TypeCFD. Only the
                                        ' first letter of the enum name is kept, and unlike the
                                        ' other two branches it is not uppercased.
                                        .TipoComprobante = CType(New CLS_ComprobanteBAL().GetCFDTypeByOperType(gf_ComprobanteInfo.OperationType), LORVAVEX.MINETRA.Satelites.Facturak.TypeCFD).ToString.Substring(0, 1)
                                        .FechaEmision = gf_ComprobanteInfo.InvoiceDate
                                        .RFCEmisor = gf_ComprobanteInfo.EmisorRFC
                                        .RFCReceptor = gf_ComprobanteInfo.ReceptorRfc
                                        .FolioNumber = gf_ComprobanteInfo.FolioNumber
                                        .FolioSerie = gf_ComprobanteInfo.FolioSeries

                                        .Total = gf_ComprobanteInfo.Total
                                        .ComprobanteId = gf_ComprobanteInfo.Id
                                        .ComprobanteBookId = gf_ComprobanteInfo.ComprobanteBookId
                                        .OperacionId = gf_ComprobanteInfo.OperationId
                                        .OperacionBookId = gf_ComprobanteInfo.OperationBookId
                                        .EmisorRazonSocial = gf_ComprobanteInfo.EmisorName
                                        .ReceptorRazonSocial = gf_ComprobanteInfo.ReceptorName
                                        gf_FacturasCancelacion_BAL.Save(gf_FacturasCancelacion_Info_I)
                                    End With
                                Else
                                    If String.IsNullOrEmpty(GetSelectedRfc()) Then
                                        SetSelectedRfc(gf_FacturasCancelacion_Info_I.UUID.ToString)
                                    Else
                                        SetSelectedRfc(GetSelectedRfc() & ", " & gf_FacturasCancelacion_Info_I.UUID.ToString)
                                    End If
                                End If
                            End If
                    End Select
                Next

                ' The three tests are joined with And, not AndAlso, so all of them are always
                ' evaluated. The collected UUIDs are queued under the current project id and
                ' cleared only when view mode is 0 and the pending table has rows; otherwise the
                ' value stays set after the method returns.
                If Not String.IsNullOrEmpty(GetSelectedRfc()) And GetViewMode() = 0 And gf_gMaestra_DS.Rows.Count > 0 Then
                    GetPendingChanges().Add(GetCurrentProjectId(), GetSelectedRfc())
                    SetSelectedRfc(String.Empty)
                End If

            End If

        Catch ex As Exception
            ' The new exception carries the original message text but not the original exception
            ' as InnerException.
            Throw New Exception(String.Format("Error Actualizar todo:" & vbNewLine & "{0}", ex.Message))
        End Try
    End Sub

#End Region

#Region " Funciones de actualizar Estado "

    ''' <summary>
    ''' Returns whatever the cancellation business object reports as the last verification. Any
    ''' failure is rethrown with a message prefix.
    ''' </summary>
    Private Function ReadLastVerify() As String
        Try
            Dim gf_FacturasCancelacion_BAL As New CLS_FacturasCancelacion_BAL

            Return gf_FacturasCancelacion_BAL.GetLastVerify()

        Catch ex As Exception
            Throw New Exception("Error al obtener la fecha de la última verificación: " & ex.Message)
        End Try
    End Function


    ''' <summary> Acepta o rechaza las peticiones de cancelación de los comprobantes indicados
    ''' y notifica la respuesta al emisor </summary>
    Private Sub ProcessCancellationResponses(gv_gc_BKM_View As List(Of String), gv_gc_BKM_DS As DataTable, gv_EdoCancelar As Boolean, PstrEmailEmisorNull As String, PstrMessageBodyCorreo As String)

        Dim gf_FacturasCancelacion_BAL As CLS_FacturasCancelacion_BAL
        Dim gf_RowHandle() As DataRow
        Dim gv_UUIDSelected, gv_UUIDSelectedOld As String
        Dim gf_CancelacionBAL As CLS_CancelacionCFDI
        Dim gf_CancelacionInfo As CLS_FacturasCancelacion_Info
        Dim gv_MessageError As String
        Dim gf_GeneralConfig As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo

        ' Responds to each chosen row in turn. A failure in one row is reported as an
        ' Error_EnviarPeticionesCancelacion event and the loop moves on. A failure outside the
        ' loop is reported as Error_Theme, and Theme_Terminated always fires last.
        Try
            '2) Enviar peticion de cancelación de todos los comprobantes.
            _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo() With {
               .StepCustom = BackgroundWorkStep.Obteniendo_uuidEnviar})

            ' Builds a comma-separated, single-quoted IN list for DataTable.Select. Blank entries
            ' are skipped and embedded quotes are doubled, so {"a", "", "b'c"} gives 'a', 'b''c'.
            Dim gf_uuids = String.Empty

            '2.3.1) Obtener UUIDs de los comprobantes a enviar petición de cancelación
            For Each gv_UUIDSelected_I In gv_gc_BKM_View
                If String.IsNullOrWhiteSpace(gv_UUIDSelected_I) Then Continue For

                gf_uuids &= If(Not String.IsNullOrWhiteSpace(gf_uuids), ", ", "") &
                    String.Format("'{0}'", gv_UUIDSelected_I.Replace("'", "''"))
            Next

            ' Rows come back sorted by UUID, so rows with the same UUID are adjacent. The change
            ' test below relies on that to reuse business objects.
            gf_RowHandle = gv_gc_BKM_DS.Select(String.Format("UUID IN ({0})", gf_uuids), "UUID".ToUpper)

            gv_UUIDSelected = String.Empty
            gv_UUIDSelectedOld = String.Empty
            gf_GeneralConfig = Nothing
            gf_FacturasCancelacion_BAL = Nothing

            Dim gf_ComprobanteBAL As CLS_ComprobanteBAL
            Dim gf_gMaestraObservaciones_BAL As LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_gMaestraObservaciones_BAL
            Dim gf_SupplierBAL As CLS_SupplierBAL = Nothing
            Dim gc_SupplierInfo As CLS_SupplierInfo
            Dim gc_MessageBodyCorreo As String

            gf_CancelacionBAL = Nothing

            '2.6.1) Actualizar el estatus de los comprobantes
            Dim gv_DicCorreoAProveedor As New Dictionary(Of String, String)
            ' Counts rows whose accept or reject step finished without an exception. It is
            ' incremented before notification, so an email failure does not reduce it.
            Dim gf_Count As Integer = 0

            Dim gv_LoopTo As Integer = gf_RowHandle.Length - 1
            ' Iterar todos los renglones seleccionados
            For gv_Row_I As Int32 = 0 To gv_LoopTo

                Dim gf_gc_BKM_gView_Row = gf_RowHandle(gv_Row_I)

                Try
                    ' Progress is 100 * (index + 1) / length, where Math.Max guards a zero length;
                    ' for the second row of four, 100 * 2 / 4 = 50.
                    _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo() With {
                        .StepCustom = BackgroundWorkStep.Enviando_PeticionesCancelacion,
                        .MssgGral = "Enviando respuestas de peticiones de cancelación",
                        .MssgDet = String.Format("estatus {0} de {1}", gv_Row_I + 1, gf_RowHandle.Count),
                        .IntValue = 100 * (gv_Row_I + 1) / Math.Max(1, gf_RowHandle.Length)})

                    gv_UUIDSelected = gf_gc_BKM_gView_Row("UUID".ToUpper).ToString
                    ' Project selection and new business objects, including the general
                    ' configuration, happen only when the UUID differs from the previous row's.
                    ' Consecutive rows with the same UUID share them.
                    If (Not gv_UUIDSelected = gv_UUIDSelectedOld) Then

                        SelectProject(gv_UUIDSelected)

                        gf_ComprobanteBAL = New CLS_ComprobanteBAL
                        gf_FacturasCancelacion_BAL = New CLS_FacturasCancelacion_BAL
                        gf_SupplierBAL = New CLS_SupplierBAL

                        gf_CancelacionBAL = New CLS_CancelacionCFDI()
                        ' Interfaces are attached to each new cancellation object before any
                        ' accept, reject or notify call is made on it.
                        Me.AttachInterfaces(gf_CancelacionBAL)

                        gf_gMaestraObservaciones_BAL = New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_gMaestraObservaciones_BAL

                        ' The configuration is reloaded per selected project. Its CFDIEnProduccion
                        ' flag decides whether a real accept or reject call is made.
                        gf_GeneralConfig = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion()
                        gv_UUIDSelectedOld = gv_UUIDSelected

                    End If

                    ' The request is loaded by the row's ID column. It is loaded again by UUID
                    ' after the response, to read the resulting status.
                    gf_CancelacionInfo = gf_FacturasCancelacion_BAL.GetCancelacionInfo(gf_gc_BKM_gView_Row("ID".ToUpper).ToString)

                    ' Only requests still EnProceso can be answered. Otherwise the row fails into
                    ' the per-row error event and is not counted.
                    If gf_CancelacionInfo Is Nothing Then
                        Throw New Exception("No fue posible obtener la información de la petición de cancelación.")
                    ElseIf Not gf_CancelacionInfo.EstatusCancelacion = LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then
                        Throw New Exception("El estatus de la petición de cancelación cambió, no es posible responderla.")
                    End If

                    ' The issuer RFC is required because it is the key for the email cache and the
                    ' supplier lookup below.
                    If String.IsNullOrWhiteSpace(gf_CancelacionInfo.RFCEmisor) Then _
                        Throw New Exception("El RFC del emisor está vacío, no es posible notificar la respuesta.")

                    gv_MessageError = String.Empty

                    ' True accepts and False rejects. Without a configuration, or outside
                    ' production, no call is made and only an explanatory note goes into the row's
                    ' message.
                    If gv_EdoCancelar Then
                        If Not gf_GeneralConfig Is Nothing AndAlso gf_GeneralConfig.CFDIEnProduccion Then
                            gf_CancelacionBAL.AceptarCancelacion(gf_CancelacionInfo.UUID, String.Empty)
                        Else
                            If Not String.IsNullOrWhiteSpace(gv_MessageError) Then
                                gv_MessageError &= vbNewLine
                            End If
                            gv_MessageError &= String.Format("*Acción 'Aceptar' petición de cancelación")
                        End If

                    Else
                        If Not gf_GeneralConfig Is Nothing AndAlso gf_GeneralConfig.CFDIEnProduccion Then
                            gf_CancelacionBAL.RechazarCancelacion(gf_CancelacionInfo.UUID, String.Empty)
                        Else
                            If Not String.IsNullOrWhiteSpace(gv_MessageError) Then
                                gv_MessageError &= vbNewLine
                            End If
                            gv_MessageError &= String.Format("*Acción 'Rechazar' petición de cancelación")
                        End If

                    End If
                    gf_Count += 1
                    ' The status is re-read after the response. Outside production it stays
                    ' EnProceso unless it changed elsewhere, so no notification is sent.
                    gf_CancelacionInfo = gf_FacturasCancelacion_BAL.GetCancelacionInfo(gf_CancelacionInfo.UUID)

                    'Si tras los eventos el estatus es Cancelado ó No cancelado, se notifica al emisor 
                    If gf_CancelacionInfo.EstatusCancelacion = LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado OrElse gf_CancelacionInfo.EstatusCancelacion = LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo.eEstatusCancelacion.SolicitudRechazada Then

                        'Obtener email se registro para el RFC del proveedor
                        Try
                            ' The recipient is chosen in this order: the caller's email, but only
                            ' for a single-row run; then the cached email for the RFC; then the
                            ' supplier catalog, whose email is cached only when it is not blank.
                            ' Errors are swallowed, so the loaded EmailEmisor is left as it was.
                            If gf_RowHandle.Count = 1 AndAlso Not String.IsNullOrWhiteSpace(PstrEmailEmisorNull) Then
                                gf_CancelacionInfo.EmailEmisor = PstrEmailEmisorNull
                            ElseIf gv_DicCorreoAProveedor.ContainsKey(gf_CancelacionInfo.RFCEmisor) Then
                                'ya se recuperó previamente y está en el diccionario
                                gf_CancelacionInfo.EmailEmisor = gv_DicCorreoAProveedor(gf_CancelacionInfo.RFCEmisor)
                            Else
                                'en caso de ser la primera vez que se recupera el correo del RFC del Emisor
                                'Se recupera el correo registrado en el catálogo de Proveedores y se agrega al diccionario
                                gc_SupplierInfo = gf_SupplierBAL.GetEntityObjectByRfc(gf_CancelacionInfo.RFCEmisor)

                                If Not gc_SupplierInfo Is Nothing AndAlso
                                        Not String.IsNullOrWhiteSpace(gc_SupplierInfo.Email) Then
                                    gv_DicCorreoAProveedor.Add(gf_CancelacionInfo.RFCEmisor, gc_SupplierInfo.Email)
                                    gf_CancelacionInfo.EmailEmisor = gv_DicCorreoAProveedor(gf_CancelacionInfo.RFCEmisor)
                                End If
                            End If
                        Catch
                        End Try


                        'Agrega email del admon
                        Try
                            'si se tiene configurado enviar con copia a una dirección de correo estándar
                            If Not _cancelConfig Is Nothing AndAlso
                                Not String.IsNullOrWhiteSpace(_cancelConfig.GeneralConfig.AdminEmail) Then
                                ' The admin address is appended after a comma. "a@x" becomes
                                ' "a@x,<admin>", and a blank issuer email becomes just the admin
                                ' address.
                                If Not String.IsNullOrWhiteSpace(gf_CancelacionInfo.EmailEmisor) Then _
                                    gf_CancelacionInfo.EmailEmisor &= ","
                                gf_CancelacionInfo.EmailEmisor &= _cancelConfig.GeneralConfig.AdminEmail
                            End If

                        Catch
                        End Try

                        Try
                            gf_CancelacionInfo.EmailEmisor = gf_CancelacionInfo.EmailEmisor

                            ' A custom body is used only for a single-row run; otherwise a fixed
                            ' accepted or rejected text is used. The notification receives Not
                            ' gv_EdoCancelar as its rejection flag.
                            If gf_RowHandle.Count = 1 AndAlso Not String.IsNullOrWhiteSpace(PstrMessageBodyCorreo) Then
                                gc_MessageBodyCorreo = PstrMessageBodyCorreo
                            Else
                                gc_MessageBodyCorreo = If(gv_EdoCancelar,
                                                          "La petición de cancelación fue aceptada.",
                                                          "La petición de cancelación fue rechazada.")
                            End If

                            'Notificar la respuesta al emisor
                            gf_CancelacionBAL.NotificarRespuestaAProveedor(gf_CancelacionInfo, Not gv_EdoCancelar, gc_MessageBodyCorreo)

                        Catch ex As Exception
                            ' A failed email is recorded in the row's message, but the row still
                            ' counts as answered.
                            If Not String.IsNullOrWhiteSpace(gv_MessageError) Then _
                                gv_MessageError &= vbNewLine
                            gv_MessageError &= String.Format("*Envio de correo, {0}", ex.Message)

                        End Try
                    End If

                    ' The success event carries the row, any accumulated notes and the final
                    ' status as an integer.
                    _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo() With {
                        .StepCustom = BackgroundWorkStep.Enviado_PeticionCancelacion,
                        .Obj = gf_gc_BKM_gView_Row,
                        .StrValue = gv_MessageError,
                        .IntValue = gf_CancelacionInfo.EstatusCancelacion})
                Catch ex As Exception
                    ' This event reports the row's failure; gf_Count is not incremented on this
                    ' path.
                    _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo() With {
                        .StepCustom = BackgroundWorkStep.Error_EnviarPeticionesCancelacion,
                        .Obj = gf_gc_BKM_gView_Row,
                        .StrValue = ex.Message})
                End Try
            Next

            ' The final progress line reports answered rows against selected rows, for example "3
            ' de 5 enviadas".
            _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo() With {
                    .StepCustom = BackgroundWorkStep.Enviando_PeticionesCancelacion,
                    .MssgGral = "Respuestas de peticiones de cancelación enviadas",
                    .MssgDet = String.Format("{0} de {1} enviadas", gf_Count, gf_RowHandle.Count),
                    .IntValue = 100})

            ' Holds the background thread for half a second between the final progress event and
            ' the completion event.
            Thread.Sleep(500)

            _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo() With {
                    .StepCustom = BackgroundWorkStep.Theme_Completed,
                    .StrValue = String.Format("{0} {1} de {2}", "Peticiones de cancelación respondidas:", gf_Count, gf_RowHandle.Count)})

        Catch ex As Exception
            ' Errors outside the per-row handler, such as a bad filter or a Nothing list, are
            ' reported as an event rather than propagated.
            _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo() With {
               .StepCustom = BackgroundWorkStep.Error_Theme,
               .StrValue = String.Format("Error al enviar las respuestas de las peticiones de cancelación." & vbNewLine & "{0}", ex.Message)})

        Finally
            ' Theme_Terminated fires on every path, including after Error_Theme.
            _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo() With {
               .StepCustom = BackgroundWorkStep.Theme_Terminated})

        End Try

    End Sub

#End Region

#Region " Correo del proveedor "

    ''' <summary>
    ''' Returns Nothing only when SelectProject throws. FindSupplierEmail swallows its own errors
    ''' and returns an empty string when no email is found. The project selection stays in effect
    ''' after this call.
    ''' </summary>
    Private Function ResolveSupplierEmail(PstrRFC As String, PstrProjectId As String) As String
        Try
            SelectProject(PstrProjectId)
            Return FindSupplierEmail(PstrRFC)
        Catch
        End Try
        Return Nothing
    End Function

    Private Function FindSupplierEmail(PstrRFC As String) As String
        Dim gc_SupplierInfo As CLS_SupplierInfo
        Try
            ' A new supplier business object is created for each lookup, with no cache here,
            ' unlike the dictionary used when sending responses.
            gc_SupplierInfo = New CLS_SupplierBAL().GetEntityObjectByRfc(PstrRFC)

            If Not gc_SupplierInfo Is Nothing Then
                If Not String.IsNullOrWhiteSpace(gc_SupplierInfo.Email) Then
                    Return gc_SupplierInfo.Email
                End If
            End If
        Catch
        End Try
        ' An empty string covers no supplier, a blank email and a lookup failure alike.
        Return String.Empty
    End Function

#End Region

#Region " Herramienta externa "

    Private Function RunExternalTool(PstrArgument1 As String, PstrArgument2 As String) As Object
        Dim gv_Arguments As String
        Try
            ' The tool runs only when DataSource is exactly "EXTERNAL", compared case-sensitively.
            ' A Nothing _cancelConfig throws, and that exception is swallowed below.
            If _cancelConfig.GeneralConfig.DataSource = "EXTERNAL" Then
                ' The arguments are the quoted config path, login, password, /run and the two
                ' quoted arguments; for example "C:\App\ExternalTool.config" user pass /run "X"
                ' "Y".
                gv_Arguments = String.Format("""{0}\{1}"" {2} {3} {4} ""{5}"" ""{6}""",
                                             Application.StartupPath,
                                             "ExternalTool.config",
                                             LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login,
                                             LORVAVEX.EVRERA.[GLOBAL].gUsuario.Password,
                                             "/run",
                                             PstrArgument1,
                                             PstrArgument2)
                ' The selected-RFC value is cleared before the tool starts, even if starting it
                ' then fails.
                Me.SetSelectedRfc(String.Empty)

                Using gf_Process As New Process
                    gf_Process.StartInfo.FileName = "ExternalTool.exe"
                    gf_Process.StartInfo.Arguments = gv_Arguments
                    gf_Process.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                    gf_Process.Start()
                    ' Blocks the calling thread until the tool exits. Failures are swallowed, and
                    ' the function returns Nothing in every case.
                    gf_Process.WaitForExit()
                End Using
            End If
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

#End Region

End Class
