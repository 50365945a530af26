' Row-level actions and event handlers for a grid of cancellation documents on a ribbon form.
' Three item-click handlers share one pattern: they use the bEnableEvents flag as a busy guard and
' require exactly one selected non-group row in GridView1. From that row they read a table name, a
' document id and an identifier column chosen by _cancellationType, then activate the matching
' project and either open the document or fetch XML for a modal viewer. UnselectOtherRows keeps
' the grid to a single selection, ApplyRowStyle colours rows by how long an in-process
' cancellation has been pending, and HandleBackgroundResponse applies progress and row updates
' sent by a background task.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraSplashScreen
Imports DevExpress.XtraBars
Imports DevExpress.XtraLayout
Imports LORVAVEX.MINETRA.WinForms
Imports DevExpress.XtraGrid
Imports LORVAVEX.EVRERA.Controls
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.EVRERA.BackgroundTask

Partial Public NotInheritable Class InvoiceCancellationForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Friend WithEvents _invoiceGrid As DevExpress.XtraGrid.Views.Grid.GridView

    ''' <summary>
    ''' Opens the single selected document in its satellite module. Unlike the two preview handlers,
    ''' it shows the wait form only after the selection passes validation, so the close calls in the
    ''' early-exit branches find nothing visible.
    ''' </summary>
    Private Sub CancelSelectedInvoices(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        ' bEnableEvents works as a busy flag: it is cleared here and restored in Finally, so a
        ' second click while this runs does nothing.
        If Me.bEnableEvents Then
            Dim SplashScreenManager1 As SplashScreenManager
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            ' Created for each call and disposed in Finally.
            SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WaitForm1), True, False)

            Try
                Me.SetProgramMessage("Especificando múltiples filas")
                Dim rowList As New List(Of Integer)

                Dim selRows As Integer() = GridView1.GetSelectedRows
                ' Group rows in a grouped grid also appear among the selected handles; they are
                ' skipped so only data rows count toward the one-row rule.
                For Each rowHandle As Integer In selRows
                    If GridView1.IsGroupRow(rowHandle) = False Then
                        rowList.Add(rowHandle)
                    End If
                Next

                If rowList.Count <= 0 Then
                    If SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.CloseWaitForm()
                    End If
                    MessageBox.Show("Por favor seleccione el documento de la lista.", Global.ResourceStrings.GetString(-1354089608), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Return inside Try still runs Finally, so the cursor, flag and splash are
                    ' restored on these early exits too.
                    Return
                End If
                If rowList.Count > 1 Then
                    If SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.CloseWaitForm()
                    End If
                    MessageBox.Show("Para esta operación sólo es válido seleccionar un documento.", Global.ResourceStrings.GetString(-1354089608), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If


                SplashScreenManager1.ShowWaitForm()
                SplashScreenManager1.SetWaitFormCaption("Procesando solicitud...")
                SplashScreenManager1.SetWaitFormDescription("Por favor espere mientras se procesa su solicitud.")

                ' Example: selected handles {-1, 4}, with -1 a group row, leave rowList = {4},
                ' which passes both checks.
                Dim Row As Integer = rowList(0)
                Dim sTabla As String = CStr(Me.GridView1.GetRowCellValue(Row, Global.ResourceStrings.GetString(-1354075489)))
                ' The id is read as text here and converted with CInt only when passed on; a value
                ' that cannot convert throws and lands in Catch.
                Dim nIdComp As String = CStr(Me.GridView1.GetRowCellValue(Row, Global.ResourceStrings.GetString(-1354076677)))

                ' The column read depends on _cancellationType: RespuestaPendienteAProveedor reads
                ' one column and every other type reads the other. The same test later picks
                ' ValidaNet instead of Facturak.
                Dim GUID As String = CStr(Me.GridView1.GetRowCellValue(Row, If(Me._cancellationType = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor, Global.ResourceStrings.GetString(-1354072793), Global.ResourceStrings.GetString(-1354072725))))

                ' Called before LoadGeneralConfiguracion, in the same order in all three handlers.
                Me.ActivateProjectByRfc(GUID)

                Dim GeneralConfiguraciones = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion

                ' Only the Guardata entry is supplied, mapped to the configured IdGuardataProject.
                Dim FolderID As New Dictionary(Of SatelliteModule.SatelliteKind, Integer)
                FolderID.Add(SatelliteModule.SatelliteKind.Guardata, GeneralConfiguraciones.IdGuardataProject)

                ' The wait form is closed before the document is opened.
                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()

                SatelliteModule.OpenSatelliteDocument(FolderID, sTabla, CInt(nIdComp), If(Me._cancellationType = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor, SatelliteModule.SatelliteKind.ValidaNet, SatelliteModule.SatelliteKind.Facturak), True)

            Catch ex As Exception
                ' Closed first so the wait form is gone when the error dialog appears.
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
                MessageBox.Show(String.Format("Ocurrió la siguiente excepción al aplicar desde la aplicación los siguientes cambios: {0}", ex.Message), Global.ResourceStrings.GetString(-1354089608), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Finally
                ' Runs on success, early Return and exception alike; CloseWaitForm is guarded
                ' because the form may already be closed.
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If

                Me.SetProgramMessage(String.Empty)
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
                SplashScreenManager1.Dispose()
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Shows the stored XML of the selected document in a modal viewer. Here the wait form is shown
    ''' before validation, so the early-exit branches do close it.
    ''' </summary>
    Private Sub PreviewSelectedInvoice(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        If Me.bEnableEvents Then
            Dim SplashScreenManager1 As SplashScreenManager
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WaitForm1), True, False)

            Try
                SplashScreenManager1.ShowWaitForm()
                SplashScreenManager1.SetWaitFormCaption("Procesando solicitud...")
                SplashScreenManager1.SetWaitFormDescription("Por favor espere mientras se procesa su solicitud.")

                Me.SetProgramMessage("Especificando múltiples filas")
                Dim rowList As New List(Of Integer)

                Dim selRows As Integer() = GridView1.GetSelectedRows
                For Each rowHandle As Integer In selRows
                    If GridView1.IsGroupRow(rowHandle) = False Then
                        rowList.Add(rowHandle)
                    End If
                Next

                If rowList.Count <= 0 Then
                    If SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.CloseWaitForm()
                    End If
                    MessageBox.Show("Por favor seleccione el documento de la lista.", Global.ResourceStrings.GetString(-1354089608), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                If rowList.Count > 1 Then
                    If SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.CloseWaitForm()
                    End If
                    MessageBox.Show("Para esta operación sólo es válido seleccionar un documento.", Global.ResourceStrings.GetString(-1354089608), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If

                Dim Row As Integer = rowList(0)


                Dim GUID As String = CStr(Me.GridView1.GetRowCellValue(Row, If(Me._cancellationType = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor, Global.ResourceStrings.GetString(-1354072793), Global.ResourceStrings.GetString(-1354072725))))
                Dim sTabla As String = CStr(Me.GridView1.GetRowCellValue(Row, Global.ResourceStrings.GetString(-1354075489)))
                ' Here the id is converted while reading the cell, so a non-numeric value fails
                ' before the project is activated.
                Dim nIdComp As Integer = CInt(Me.GridView1.GetRowCellValue(Row, Global.ResourceStrings.GetString(-1354076677)))

                Me.ActivateProjectByRfc(GUID)

                Dim GeneralConfiguraciones = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion

                Dim FolderID As New Dictionary(Of SatelliteModule.SatelliteKind, Integer)
                FolderID.Add(SatelliteModule.SatelliteKind.Guardata, GeneralConfiguraciones.IdGuardataProject)

                ' Takes the same folder map, table, id and satellite kind as the open path in
                ' CancelSelectedInvoices; only the returned XML is used.
                Dim strXML As String = SatelliteModule.GetSatelliteXml(FolderID, sTabla, nIdComp, If(Me._cancellationType = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor, SatelliteModule.SatelliteKind.ValidaNet, SatelliteModule.SatelliteKind.Facturak), True)

                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()

                ' The XML reaches the viewer only through CFDXML. ShowDialog blocks, so
                ' bEnableEvents stays False and the other guarded handlers do nothing until the
                ' viewer closes.
                Dim xmlViewer As New eFacturasWinForms.InvoiceXmlViewerForm(New CLS_ComprobanteInfo With {.CFDXML = strXML})
                xmlViewer.StartPosition = FormStartPosition.CenterParent
                xmlViewer.ShowDialog()


            Catch ex As Exception
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
                MessageBox.Show(String.Format("Ocurrió la siguiente excepción al aplicar desde la aplicación los siguientes cambios: {0}", ex.Message), Global.ResourceStrings.GetString(-1354089608), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Finally
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If

                Me.SetProgramMessage(String.Empty)
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
                SplashScreenManager1.Dispose()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same flow as PreviewSelectedInvoice, but the viewer gets the cancellation acknowledgement
    ''' from GetCancelledAcknowledgement instead of the document XML.
    ''' </summary>
    Private Sub PreviewSelectedCancellation(ByVal sender As Object, ByVal e As ItemClickEventArgs)
        If Me.bEnableEvents Then
            Dim SplashScreenManager1 As SplashScreenManager
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WaitForm1), True, False)

            Try
                SplashScreenManager1.ShowWaitForm()
                SplashScreenManager1.SetWaitFormCaption("Procesando solicitud...")
                SplashScreenManager1.SetWaitFormDescription("Por favor espere mientras se procesa su solicitud.")

                Me.SetProgramMessage("Especificando múltiples filas")
                Dim rowList As New List(Of Integer)

                Dim selRows As Integer() = GridView1.GetSelectedRows
                For Each rowHandle As Integer In selRows
                    If GridView1.IsGroupRow(rowHandle) = False Then
                        rowList.Add(rowHandle)
                    End If
                Next

                If rowList.Count <= 0 Then
                    If SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.CloseWaitForm()
                    End If
                    MessageBox.Show("Por favor seleccione el documento de la lista.", Global.ResourceStrings.GetString(-1354089608), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                If rowList.Count > 1 Then
                    If SplashScreenManager1.IsSplashFormVisible Then
                        SplashScreenManager1.CloseWaitForm()
                    End If
                    MessageBox.Show("Para esta operación sólo es válido seleccionar un documento.", Global.ResourceStrings.GetString(-1354089608), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If

                Dim Row As Integer = rowList(0)


                Dim GUID As String = CStr(Me.GridView1.GetRowCellValue(Row, If(Me._cancellationType = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor, Global.ResourceStrings.GetString(-1354072793), Global.ResourceStrings.GetString(-1354072725))))
                Dim sTabla As String = CStr(Me.GridView1.GetRowCellValue(Row, Global.ResourceStrings.GetString(-1354075489)))
                Dim nIdComp As Integer = CInt(Me.GridView1.GetRowCellValue(Row, Global.ResourceStrings.GetString(-1354076677)))

                Me.ActivateProjectByRfc(GUID)

                Dim GeneralConfiguraciones = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion

                Dim FolderID As New Dictionary(Of SatelliteModule.SatelliteKind, Integer)
                FolderID.Add(SatelliteModule.SatelliteKind.Guardata, GeneralConfiguraciones.IdGuardataProject)

                Dim strXML As String = SatelliteModule.GetCancelledAcknowledgement(FolderID, sTabla, nIdComp, If(Me._cancellationType = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor, SatelliteModule.SatelliteKind.ValidaNet, SatelliteModule.SatelliteKind.Facturak), True)

                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()

                Dim xmlViewer As New eFacturasWinForms.InvoiceXmlViewerForm(New CLS_ComprobanteInfo With {.CFDXML = strXML})
                xmlViewer.StartPosition = FormStartPosition.CenterParent
                xmlViewer.ShowDialog()

            Catch ex As Exception
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
                MessageBox.Show(String.Format("Ocurrió la siguiente excepción al aplicar desde la aplicación los siguientes cambios: {0}", ex.Message), Global.ResourceStrings.GetString(-1354089608), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Finally
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If

                Me.SetProgramMessage(String.Empty)
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
                SplashScreenManager1.Dispose()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Calls OpenRejectionDialog with True. ResumeEventsAndRun is the same except that it passes
    ''' False. bEnableEvents is turned back on whether the call returns normally or throws.
    ''' </summary>
    Private Sub SuspendEventsAndRun(ByVal sender As Object, ByVal e As ItemClickEventArgs)

        Try
            ' When the flag is already False another guarded handler is running, and the click is
            ' dropped without a message.
            If Me.bEnableEvents Then
                Me.bEnableEvents = False


                Me.OpenRejectionDialog(True)

                Me.bEnableEvents = True
            End If
        Catch ex As Exception
            ' Restores the flag that the failed call left cleared, then reports the error.
            Me.bEnableEvents = True
            MessageBox.Show(String.Format("Ocurrió la siguiente excepción: {0}", ex.Message), Global.ResourceStrings.GetString(-1354089608), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End Try
    End Sub

    Private Sub ResumeEventsAndRun(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)

        Try
            If Me.bEnableEvents Then
                Me.bEnableEvents = False


                Me.OpenRejectionDialog(False)

                Me.bEnableEvents = True
            End If
        Catch ex As Exception
            Me.bEnableEvents = True
            MessageBox.Show(String.Format("Ocurrió la siguiente excepción: {0}", ex.Message), Global.ResourceStrings.GetString(-1354089608), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End Try
    End Sub

    ''' <summary>
    ''' RowStyle handler. Rows whose identifier column (looked up by the upper-cased resource name)
    ''' is blank get a salmon gradient. Rows with status EnProceso are then coloured by time since
    ''' FECHASOLICITUD, and these later assignments override the salmon.
    ''' </summary>
    Private Sub ApplyRowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs)
        ' Any exception, for instance ToString on a cell that returns Nothing or CDate on a
        ' non-date, is swallowed, leaving the row with whatever appearance was already set.
        Try
            If String.IsNullOrWhiteSpace(Me.GridView1.GetRowCellValue(e.RowHandle, Global.ResourceStrings.GetString(-1354072793).ToUpper).ToString) Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If

            If CInt(Me.GridView1.GetRowCellValue(e.RowHandle, "Estatus".ToUpper)) = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then
                Dim FechaSolicitud As Date = CDate(Me.GridView1.GetRowCellValue(e.RowHandle, "FECHASOLICITUD".ToUpper))
                Dim FechaProxReintento = Now

                Dim tsProxReintento As TimeSpan
                ' Elapsed time since the request; once it reaches 24 hours, a row whose deadline
                ' has not passed turns yellow.
                tsProxReintento = FechaProxReintento.Subtract(FechaSolicitud)


                ' The deadline is the request time plus 72 hours. Example: requested 10:00 day 1,
                ' now 12:00 day 3 gives 50 h elapsed and 22 h remaining, so the row is yellow and
                ' INFO says 22 hours. At 11:00 day 4 the remaining time is -1 h, so the row turns
                ' red.
                Dim FechaInicioRegCto As Date = FechaSolicitud.AddHours(72)
                Dim tsRegCto As TimeSpan = FechaInicioRegCto.Subtract(Now)
                Dim IntervaloRegCto As Integer = CInt(tsRegCto.TotalHours)

                tsRegCto = FechaInicioRegCto.Subtract(Now)

                ' Red covers any earlier salmon. INFO is filled only while empty, so an existing
                ' message is never replaced.
                If tsRegCto.TotalHours <= 0 Then
                    e.Appearance.BackColor = Color.Red
                    e.Appearance.BackColor2 = Color.Red
                    If String.IsNullOrWhiteSpace(Me.GridView1.GetRowCellValue(e.RowHandle, "INFO").ToString) Then
                        Me.GridView1.SetRowCellValue(e.RowHandle, "INFO", "Ha lanzado la petición de ya se pasó el término de 72 horas para el Aviso.")
                    End If
                Else

                    tsRegCto = FechaInicioRegCto.Subtract(Now)

                    If tsRegCto.TotalHours > 0 Then

                        If tsProxReintento >= New TimeSpan(24, 0, 0) Then
                            e.Appearance.BackColor = Color.Yellow
                            e.Appearance.BackColor2 = Color.LightYellow
                        End If

                        If String.IsNullOrWhiteSpace(Me.GridView1.GetRowCellValue(e.RowHandle, "INFO").ToString) Then
                            tsRegCto = FechaInicioRegCto.Subtract(Now)
                            ' CInt rounds the remaining hours to the nearest whole number with
                            ' ties to even, so 21.5 shows as 22 and 22.5 also as 22. Because INFO
                            ' is written only when blank, the figure stays at its first-paint
                            ' value unless something else clears INFO.
                            Me.GridView1.SetRowCellValue(e.RowHandle, "INFO", String.Format("El estatus del documento está en proceso, falta cancelar: {0} horas para que el Aviso este vigente.", CInt(tsRegCto.TotalHours)))
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Flips the grid's find panel between shown and hidden.
    ''' </summary>
    Private Sub ToggleFindPanel(sender As Object, e As ItemClickEventArgs)
        If Me.GridView1.IsFindPanelVisible Then
            Me.GridView1.HideFindPanel()
        Else
            Me.GridView1.ShowFindPanel()
        End If
    End Sub


    ''' <summary>
    ''' Enforces single selection: when a row is added, every other selected row is unselected,
    ''' keeping only e.ControllerRow.
    ''' </summary>
    Private Sub UnselectOtherRows(sender As Object, e As DevExpress.Data.SelectionChangedEventArgs)

        Try
            ' Only Add actions are handled; any other selection change is ignored.
            If e.Action = ComponentModel.CollectionChangeAction.Add Then
                Dim selectedRows As Integer() = GridView1.GetSelectedRows()
                For i As Integer = 0 To selectedRows.Length - 1
                    Dim tmp As Integer = selectedRows(i)
                    If tmp <> e.ControllerRow Then
                        GridView1.UnselectRow(tmp)
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Handles messages from the background task, dispatched on StepCustom; steps that match no
    ''' case are ignored.
    ''' </summary>
    Private Sub HandleBackgroundResponse(sender As Object, e As CLS_BackgroundResponse)
        Dim dtFC, dtCo As DataRow

        Try

            Select Case e.Response.StepCustom
                Case "Cancelar"
                    MessageBox.Show(e.Response.StrValue, Global.ResourceStrings.GetString(-1354089608), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                Case "Aviso"
                    MessageBox.Show("Las Solicitudes han sido enviadas exitosamente.", Global.ResourceStrings.GetString(-1354089608), MessageBoxButtons.OK, MessageBoxIcon.Information)

                Case "Actualizar"
                    ' Actualizar and Actualizado are a pair. The first clears bEnableEvents and
                    ' shows _loadingSplash at 0; only the second hides it and sets the flag back,
                    ' so guarded handlers stay inert in between.
                    Me.bEnableEvents = False

                    Me._loadingSplash.SetProgressValue(0)
                    Me._loadingSplash.Show(Global.ResourceStrings.GetString(-1354100006), "Actualizando...")

                Case "Actualizado"
                    Me._loadingSplash.Hide()

                    Me.bEnableEvents = True

                Case "ActualizarEB"
                    Me._loadingSplash.SetCaption(e.Response.MssgGral)
                    Me._loadingSplash.SetDescription(e.Response.MssgDet)
                    ' IntValue is passed straight through as the progress value, with the caption
                    ' and description taken from the same response.
                    Me._loadingSplash.SetProgressValue(e.Response.IntValue)

                Case "dtFC"
                    ' TryCast yields Nothing for anything that is not a DataRow, so such responses
                    ' change nothing.
                    dtFC = TryCast(e.Response.Obj, DataRow)
                    If dtFC IsNot Nothing Then
                        dtFC("INFO") = e.Response.StrValue
                    End If

                Case "dtCo"

                    dtCo = TryCast(e.Response.Obj, DataRow)
                    If dtCo IsNot Nothing Then
                        ' Writes the numeric status, the message, and a text column filled from
                        ' GetEstatusCancelacion of the same status, keeping the three in step.
                        ' Setting INFO here also means ApplyRowStyle will not overwrite it.
                        dtCo("Estatus") = e.Response.IntValue
                        dtCo("INFO") = e.Response.StrValue
                        dtCo(Global.ResourceStrings.GetString(-1354076873)) = CLS_CancelacionCFDI.GetEstatusCancelacion(e.Response.IntValue)
                    End If

                ' This case label is a resource string evaluated at run time and compared like the
                ' literal labels.
                Case Global.ResourceStrings.GetString(-1354083786)
                    MessageBox.Show(e.Response.StrValue, Global.ResourceStrings.GetString(-1354089608), MessageBoxButtons.OK, MessageBoxIcon.Information)

            End Select


        Catch ex As Exception
            ' The message uses a resource format string with the exception message as its
            ' argument.
            MessageBox.Show(String.Format(Global.ResourceStrings.GetString(-1354083745), ex.Message), Global.ResourceStrings.GetString(-1354089608), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

End Class
