' Rejects supplier cancellation requests that are listed in the form's grid, either automatically
' by how old they are or through a dialog for the rows the user selected.
' RejectPendingCancellations walks the DataTable bound to GridControl1. For each qualifying row it
' loads the cancellation record by UUID. If that record is still EnProceso, it calls the CFDI
' service's RechazarCancelacion when the loaded configuration is in production, then notifies the
' supplier. OpenRejectionDialog filters the selected GridView1 rows to EnProceso ones and hands
' their UUIDs to CancellationRequestsForm. Both methods reload the grid through
' GetCancelationTable and rethrow any failure as a new Exception carrying the original message.
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.WinForms

Partial Public NotInheritable Class InvoiceCancellationForm
    Inherits eBookGeneralRibbonForm

    ''' <summary>
    ''' Automatic rejection runs only when CancelConfig.GeneralConfig.RejectPrevious is above zero.
    ''' Rows with a pending-reject date that are too old are rejected outright. Newer ones go to an
    ''' hours-based check when RejectAfterHours is above zero. The grid is reloaded only if every
    ''' row is handled without an exception escaping.
    ''' </summary>
    Private Sub RejectPendingCancellations()
        Dim dt As DataTable = Nothing
        Dim lastDate As DateTime
        Dim limiteRows As Integer
        Dim lastDateMonth As Integer
        ' The splash manager is created before the Try so the Finally block can dispose it on
        ' every path, including when RejectPrevious is zero and the wait form is never shown.
        Dim splash As SplashScreenManager = New SplashScreenManager(Me, GetType(WaitForm1), True, False)
        Dim currentDateMonth As Integer
        Dim currentDate As DateTime
        Dim psTipoComprobante As String
        Try
            If CancelConfig.GeneralConfig.RejectPrevious > 0 Then
                splash.ShowWaitForm()
                splash.SetWaitFormCaption("Facturas pendientes de reachazar")
                splash.SetWaitFormDescription("Buscando facturas")
                ' TryCast gives Nothing when the grid is bound to something other than a
                ' DataTable; then nothing is processed and only the Finally block runs.
                Dim pendientesCancelar As DataTable = TryCast(GridControl1.DataSource, DataTable)
                dt = pendientesCancelar
                If dt IsNot Nothing Then
                    If dt.Rows.Count > 0 Then
                        limiteRows = dt.Rows.Count - 1
                        ' Each index from 0 to Count-1 is first checked with GridView1.IsGroupRow;
                        ' for non-group indexes, the DataTable row at that same index is read.
                        For i As Integer = 0 To limiteRows
                            If GridView1.IsGroupRow(i) = False Then
                                ' Rows whose cancelacion_pendiente_rechazar is DBNull take neither
                                ' branch below and are left as they are.
                                If dt.Rows(i)("cancelacion_pendiente_rechazar") IsNot DBNull.Value Then
                                    ' Both dates are parsed from their string form with
                                    ' DateTime.Parse. A value that does not parse throws, which
                                    ' ends the whole loop through the outer Catch.
                                    lastDate = DateTime.Parse(CStr(dt.Rows(i)("cancelacion_pendiente_rechazar")))
                                    Dim fechaEmision As DateTime = DateTime.Parse(CStr(dt.Rows(i)("fecha_emision")))
                                    ' In year mode with RejectPrevious = 1, a request dated in the
                                    ' previous calendar year gives lastDateMonth =
                                    ' currentDateMonth - 1, which satisfies the test below. A
                                    ' request from the current year does not.
                                    If CancelConfig.GeneralConfig.TypeRejectPrevious = "R" Then
                                        lastDateMonth = lastDate.Year
                                        currentDate = DateTime.Now
                                        currentDateMonth = currentDate.Year
                                    Else
                                        ' Year * 12 + Month counts months continuously across year
                                        ' boundaries. December of year Y gives Y*12+12, and
                                        ' January of Y+1 gives Y*12+13, so they are one month
                                        ' apart.
                                        lastDateMonth = lastDate.Year * 12 + lastDate.Month
                                        currentDate = DateTime.Now
                                        currentDateMonth = currentDate.Year * 12 + currentDate.Month
                                    End If
                                    ' With TypeRejectPrevious "R" years are compared, otherwise
                                    ' months counted with their year. For example, in month mode
                                    ' with RejectPrevious = 1, a request dated March checked in
                                    ' April of the same year is one month older, so
                                    ' it is rejected here. One dated April is not, and falls to
                                    ' the Else branch.
                                    If (lastDateMonth <= currentDateMonth - CancelConfig.GeneralConfig.RejectPrevious) Then
                                        ' ActivateProjectByRfc is called with the value read from
                                        ' the row before the general configuration is loaded for
                                        ' that row.
                                        psTipoComprobante = CStr(dt.Rows(i)(If(_cancellationType = CLS_FacturasCancelacion_Info.eTipoCancelacion.Cancelacion, "tipo_comprobante", "tipo_comprobante")))
                                        ActivateProjectByRfc(psTipoComprobante)
                                        Dim _GeneralConfigBAL As CLS_GeneralConfigBAL = New CLS_GeneralConfigBAL()
                                        ' The configuration is loaded again for every qualifying
                                        ' row. If it is Nothing or not in production, no
                                        ' web-service call is made, but the date is still set and
                                        ' the notification below still runs.
                                        Dim _GeneralConfig = _GeneralConfigBAL.LoadGeneralConfiguracion()
                                        Dim _comprobanteBAL As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
                                        ' The UUID column identifies the stored cancellation
                                        ' record. A Nothing result skips the row without any
                                        ' message.
                                        Dim cancelacionSeleccionada As CLS_FacturasCancelacion_Info = New CLS_FacturasCancelacion_BAL().GetCancelacionInfo(dt.Rows(i)("UUID").ToString())
                                        If (cancelacionSeleccionada IsNot Nothing) Then
                                            ' Only requests still in EnProceso status
                                            ' are rejected. Any other status leaves the row
                                            ' untouched.
                                            If cancelacionSeleccionada.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then
                                                splash.SetWaitFormCaption("Rechazando cancelacion")
                                                splash.SetWaitFormDescription("Rechazando cancelacion")
                                                ' The reason is stored on the record so the same
                                                ' text reaches both RechazarCancelacion and the
                                                ' supplier notification.
                                                cancelacionSeleccionada.MotivoCancelacion = "Solicitud de cancelacion fuera del periodo"
                                                Dim cancelacionCFDI As CLS_CancelacionCFDI = New CLS_CancelacionCFDI()
                                                Dim cancelacionsBAL As CLS_Cancelacion_BAL = New CLS_Cancelacion_BAL()
                                                ' InitializeCfdiServices prepares cancelacionCFDI
                                                ' and has to run before RechazarCancelacion is
                                                ' called on it.
                                                Call InitializeCfdiServices(cancelacionCFDI)
                                                ' The rejection call sits outside the inner Try, so
                                                ' a failure here ends the whole loop through the
                                                ' outer Catch. Later rows are not processed and the
                                                ' grid is not reloaded. As in ProcessCancellations, only
                                                ' production reaches the web service.
                                                If _GeneralConfig IsNot Nothing AndAlso _GeneralConfig.CFDIEnProduccion Then Call cancelacionCFDI.RechazarCancelacion(cancelacionSeleccionada.UUID, cancelacionSeleccionada.MotivoCancelacion)
                                                Dim psErrorNotificacion As String = Nothing
                                                Try
                                                    ' FechaCancelacion is set to the current time
                                                    ' whether or not the web service was called.
                                                    cancelacionSeleccionada.FechaCancelacion = DateTime.Now
                                                    If CancelConfig IsNot Nothing Then
                                                        If Not String.IsNullOrEmpty(CancelConfig.GeneralConfig.AdminEmail) Then
                                                            ' When an admin address is configured, it is
                                                            ' appended to EmailEmisor with a semicolon
                                                            ' separator, so it also receives the notification.
                                                            cancelacionSeleccionada.EmailEmisor = cancelacionSeleccionada.EmailEmisor & ";" & CancelConfig.GeneralConfig.AdminEmail
                                                        End If
                                                    End If
                                                    ' This age-based branch uses the template
                                                    ' notification, while the hours-based branch below
                                                    ' calls NotificarRespuestaAProveedor. Both pass True
                                                    ' and the reason text.
                                                    cancelacionsBAL.NotificarRespuestaAProveedorPlantilla(cancelacionSeleccionada, True, cancelacionSeleccionada.MotivoCancelacion)

                                                Catch ex As Exception
                                                    ' Notification errors are caught here, so a failed
                                                    ' email does not stop the loop over the remaining
                                                    ' rows.
                                                    psErrorNotificacion &= ex.Message
                                                End Try
                                            End If
                                        End If
                                    Else
                                        'Envio de notificacion de facturas pendientes de rechazar
                                        If CancelConfig.GeneralConfig.RejectAfterHours > 0 Then
                                            ' Only the month numbers are compared here, without
                                            ' the year and without TypeRejectPrevious. For
                                            ' example, with RejectPrevious = 1, a request in month
                                            ' 4 checked in month 4 gives 4 > 3 and continues.
                                            lastDateMonth = lastDate.Month
                                            currentDate = DateTime.Now
                                            currentDateMonth = currentDate.Month
                                            If lastDateMonth > currentDateMonth - CancelConfig.GeneralConfig.RejectPrevious Then
                                                ' The row is rejected only while the hours since
                                                ' fecha_emision lie between RejectAfterHours and 72
                                                ' inclusive. With RejectAfterHours = 48, an invoice
                                                ' issued 50 hours ago is rejected, and one issued 80
                                                ' hours ago is not.
                                                If DateDiff(DateInterval.Hour, fechaEmision, DateTime.Now) >= CancelConfig.GeneralConfig.RejectAfterHours Then
                                                    If DateDiff(DateInterval.Hour, fechaEmision, DateTime.Now) <= 72 Then
                                                        psTipoComprobante = CStr(dt.Rows(i)(If(_cancellationType = CLS_FacturasCancelacion_Info.eTipoCancelacion.Cancelacion, "tipo_comprobante", "tipo_comprobante")))
                                                        ActivateProjectByRfc(psTipoComprobante)
                                                        Dim _GeneralConfigBAL As CLS_GeneralConfigBAL = New CLS_GeneralConfigBAL()
                                                        Dim _GeneralConfig = _GeneralConfigBAL.LoadGeneralConfiguracion()
                                                        Dim _comprobanteBAL As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
                                                        Dim cancelacionSeleccionada As CLS_FacturasCancelacion_Info = New CLS_FacturasCancelacion_BAL().GetCancelacionInfo(dt.Rows(i)("UUID").ToString())
                                                        If (cancelacionSeleccionada IsNot Nothing) Then
                                                            If cancelacionSeleccionada.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then
                                                                splash.SetWaitFormCaption("Rechazando cancelacion")
                                                                splash.SetWaitFormDescription("Rechazando cancelacion")
                                                                ' A different reason text marks rejections that come
                                                                ' from the hours window rather than from the age
                                                                ' test.
                                                                cancelacionSeleccionada.MotivoCancelacion = "Solicitud de cancelacion fuera de periodo de aceptación"
                                                                Dim cancelacionCFDI As CLS_CancelacionCFDI = New CLS_CancelacionCFDI()
                                                                Dim cancelacionsBAL As CLS_Cancelacion_BAL = New CLS_Cancelacion_BAL()
                                                                Call InitializeCfdiServices(cancelacionCFDI)
                                                                If _GeneralConfig IsNot Nothing AndAlso _GeneralConfig.CFDIEnProduccion Then Call cancelacionCFDI.RechazarCancelacion(cancelacionSeleccionada.UUID, cancelacionSeleccionada.MotivoCancelacion)
                                                                Dim psErrorNotificacion As String = Nothing
                                                                Try
                                                                    cancelacionSeleccionada.FechaCancelacion = DateTime.Now
                                                                    If CancelConfig IsNot Nothing Then
                                                                        If Not String.IsNullOrEmpty(CancelConfig.GeneralConfig.AdminEmail) Then
                                                                            cancelacionSeleccionada.EmailEmisor = cancelacionSeleccionada.EmailEmisor & ";" & CancelConfig.GeneralConfig.AdminEmail
                                                                        End If
                                                                    End If
                                                                    cancelacionsBAL.NotificarRespuestaAProveedor(cancelacionSeleccionada, True, cancelacionSeleccionada.MotivoCancelacion)
                                                                Catch ex As Exception
                                                                    psErrorNotificacion &= ex.Message
                                                                End Try
                                                            End If
                                                        End If

                                                    End If

                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' The grid is refreshed with False only after the loop finishes;
                        ' OpenRejectionDialog refreshes with True.
                        GridControl1.DataSource = GetCancelationTable(False)
                    End If
                End If
            End If

        Catch ex As Exception
            ' Callers receive a new Exception whose message joins a fixed Spanish prefix with the
            ' original exception's message.
            Throw New Exception("Ocurrio un error al eliminar facturas pendientes de cancelar. - " & ex.Message)
        Finally
            ' CloseWaitForm is called only when the form is visible, because the wait form is
            ' shown only when RejectPrevious is above zero.
            If splash.IsSplashFormVisible Then
                splash.CloseWaitForm()
            End If
            splash.Dispose()
            MyBase.SetProgramMessage(String.Empty)
            ' The cursor and program message are reset on every exit, including after an
            ' exception.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Collects the selected non-group rows whose status is EnProceso and opens the
    ''' rejection dialog for their UUIDs. sendMail is handed to SetIsBusy.
    ''' </summary>
    Private Sub OpenRejectionDialog(sendMail As Boolean)
        ' Holds the row handles of the selected rows that are not group rows.
        Dim GeneraCancelacionGroup As List(Of Integer)
        Try
            GeneraCancelacionGroup = New List(Of Integer)
            Dim SeleccionadosCancelar As List(Of String)
            Dim i As Integer
            Dim indexRow As Integer = Nothing
            Dim indexes As Integer() = GridView1.GetSelectedRows()
            For i = 0 To indexes.Length - 1
                indexRow = indexes(i)
                If GridView1.IsGroupRow(indexRow) = False Then

                    GeneraCancelacionGroup.Add(indexRow)
                End If
            Next i

            ' When nothing, or only group rows, is selected, an information message is shown and
            ' the method returns before the dialog opens.
            If GeneraCancelacionGroup.Count <= 0 Then
                Call System.Windows.Forms.MessageBox.Show("No se ha seleccionado ninguna factura.", "Informacion", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                Exit Sub
            End If

            SeleccionadosCancelar = New List(Of String)()
            For Each valor In GeneraCancelacionGroup
                ' The status is read from the upper-case IDESTATUS_CANCELACION column's display
                ' text and converted with CDbl. Non-numeric text throws and is wrapped by the
                ' Catch below. Rows in any other status are dropped without a message.
                If CDbl(GridView1.GetRowCellDisplayText(valor, "idestatus_cancelacion".ToUpper)) = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then
                    SeleccionadosCancelar.Add(Convert.ToString(GridView1.GetRowCellDisplayText(valor, "UUID")))
                End If
            Next

            ' If no selected row is EnProceso, no dialog opens and the grid is not reloaded.
            If (Not SeleccionadosCancelar Is Nothing) AndAlso SeleccionadosCancelar.Count > 0 Then
                Dim verMotivoCancelacion As New CancellationRequestsForm
                verMotivoCancelacion.SelectedUuids = SeleccionadosCancelar
                verMotivoCancelacion.IsBusy = sendMail
                ' ShowDialog blocks until the user closes the dialog. The form is then disposed
                ' and the grid reloaded, whatever the dialog's result.
                verMotivoCancelacion.ShowDialog()
                verMotivoCancelacion.Dispose()
                GridControl1.DataSource = GetCancelationTable(True)
            End If
        Catch ex As Exception
            ' Any failure, including a failed status conversion, is rethrown with the original
            ' message appended to a fixed Spanish prefix.
            Throw New Exception(String.Format("Ocurrió un error al Rechazar la factura.{0}", ex.Message))
        End Try
    End Sub

End Class
