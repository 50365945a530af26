' Loads invoice cancellation data for a caller-supplied list of UUIDs into a grid and passes that
' data to a business-layer response call, doing the slow work on background threads. Load builds
' the table schema and starts InicializaSolicitudCancelacion on a thread. That worker reports
' progress by firing step-tagged responses through bgndSaveCall, and GeneraFacturas turns each
' step into UI changes such as the splash, cursor, grid binding, row updates and messages.
' RequestsTable is the shared state: the worker fills it, the grid shows it, ApplyButton edits it
' in bulk and RunButtonItem hands it to the business layer.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Partial Public Class CancellationRequestsForm


#Region "Atributos"

    ''' <summary>
    ''' Background runner shared by the loader and the response call. Its GralCallBack event is
    ''' wired to GeneraFacturas in Load, and workers report through its FireEvent.
    ''' </summary>
    Private bgndSaveCall As LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack
    Private ctrlSplashWait As LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash
    ''' <summary>
    ''' Filled only by GetSolicitudes, as cancellation info objects rather than table rows.
    ''' </summary>
    Private ListadoCancelacionesGral As List(Of CLS_FacturasCancelacion_Info)
    ''' <summary>
    ''' Created in Load. It supplies the RequestsTable schema and performs the response call in
    ''' RunButtonItem_ItemClick.
    ''' </summary>
    Private MngSolicitud As LORVAVEX.MINETRA.Satelites.CancelaNET.BusinessLayer.CLS_Cancelacion_BAL

#End Region

#Region "Propiedades"

    Private _CancelaSAT As Boolean

    ''' <summary>
    ''' Backed by _CancelaSAT. No shown code sets it; it is only passed to
    ''' ReponderSolicitudesCancelacion.
    ''' </summary>
    Public Property IsBusy() As Boolean
        Get
            Return Me._CancelaSAT
        End Get
        Set(ByVal value As Boolean)
            Me._CancelaSAT = value
        End Set
    End Property

    Private _Facturas As DataTable

    ''' <summary>
    ''' The schema comes from ConfiguracionTablaComprobantes and must contain every column this form
    ''' writes, including Estatus and Resultado, or the row indexer assignments throw.
    ''' </summary>
    Public Property RequestsTable() As DataTable
        Get
            Return Me._Facturas
        End Get
        Set(ByVal value As DataTable)
            Me._Facturas = value
        End Set
    End Property

    Private _Cancelaciones As List(Of String)
    ''' <summary>
    ''' Input list of UUIDs. It must be assigned before Load, because the loader iterates it and a
    ''' Nothing list ends in the CustomError step.
    ''' </summary>
    Public Property SelectedUuids() As List(Of String)
        Get
            Return Me._Cancelaciones
        End Get
        Set(ByVal value As List(Of String))
            Me._Cancelaciones = value
        End Set
    End Property

#End Region

    Private Sub CancellationRequestsForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' bEnableEvents guards against reentry and is cleared while the form sets itself up.
            If bEnableEvents Then
                Me.bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                Me.FormNameBarStaticItem.Caption = Me.Name
                Me.ctrlSplashWait = New LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash(Me, LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash.eLoadingType.LoadingImage, DevExpress.Utils.HorzAlignment.Default)
                Me.bgndSaveCall = New LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack()
                ' The handler is attached before the worker starts, so the worker's first
                ' ShowMessage step already has a listener.
                AddHandler Me.bgndSaveCall.GralCallBack, AddressOf GeneraFacturas

                Me.MngSolicitud = New LORVAVEX.MINETRA.Satelites.CancelaNET.BusinessLayer.CLS_Cancelacion_BAL()

                Me.RequestsTable = Me.MngSolicitud.ConfiguracionTablaComprobantes()

                ' The worker's ShowMessage step sets the wait cursor and clears bEnableEvents
                ' again. FinishProc or CustomError undo this when loading ends.
                Me.bgndSaveCall.RunMethod(New System.Threading.Thread(Sub() Me.InicializaSolicitudCancelacion()))


            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format("Ocurrió un error: {0}", ex.Message), "Aviso", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
        Finally
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub ApplyButton_Click(sender As Object, e As EventArgs) Handles ApplyButton.Click
        Try

            ' A blank FilterTextEdit raises an exception whose text the Catch shows as the notice.
            If String.IsNullOrWhiteSpace(Me.FilterTextEdit.Text) Then
                Throw New Exception("Agregue un UUID El nombre de la carpeta destino es obligatorio...!")
            Else
                ' Bulk edit of every row. FilterTextEdit's text goes into both Estatus and
                ' MotivoCancelacion, and EmailTextEdit's text into Email, overwriting emails found
                ' by the supplier lookup. With no rows, only the fields are cleared.
                For Each dr As DataRow In Me.RequestsTable.Rows
                    dr("Estatus") = Me.FilterTextEdit.Text
                    dr("Email") = Me.EmailTextEdit.Text
                    dr("MotivoCancelacion") = Me.FilterTextEdit.Text

                Next

                Me.FilterTextEdit.Text = String.Empty

                Me.FilterTextEdit.Text = String.Empty
                Me.EmailTextEdit.Text = String.Empty


                ' Rows are edited in place, so only the column widths are refitted.
                RequestsGridView.BestFitColumns()


            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format(ex.Message), "Aviso", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub CloseButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles CloseButtonItem.ItemClick
        Me.Close()
    End Sub



    Private Sub RunButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles RunButtonItem.ItemClick
        Try

            Dim Uuid = Me.FilterTextEdit.Text
            Dim Motivo = Me.HiddenTextBox.Text

            ' Ignored while a ShowMessage step has cleared bEnableEvents, so a run cannot start
            ' during loading.
            If Me.bEnableEvents Then
                Me.bgndSaveCall.RunMethod(New System.Threading.Thread(Sub()
                                                                           ' Reading and then reassigning through a local keeps
                                                                           ' RequestsTable current if the call replaces the
                                                                           ' table it was given.
                                                                           Dim FacturasResult As DataTable = Me.RequestsTable
                                                                           Me.MngSolicitud.ReponderSolicitudesCancelacion(Me.bgndSaveCall, FacturasResult, Me.IsBusy)
                                                                           Me.RequestsTable = FacturasResult
                                                                       End Sub))
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format("No fue posible Agregar al detalles...{0}", ex.Message), "Aviso", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
        End Try
    End Sub

#Region "CallBack"

    Private Sub InicializaSolicitudCancelacion()

        Try
            Me.bgndSaveCall.FireEvent(New LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "ShowMessage", .MssgGral = "Inicializando datos", .MssgDet = "Preparando datos para cancelación..."})

            Dim FacturaMng As New CLS_FacturasCancelacion_BAL()
            Dim Bmng As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL

            ' Caches supplier email by issuer RFC, so each RFC is looked up once per load. Only
            ' non-blank emails are cached, so an RFC with no supplier or a blank email is queried
            ' again for every UUID. Example: five UUIDs from one RFC that has an email cost one
            ' GetEntityObjectByRfc call.
            Dim FacturaMemory As New Dictionary(Of String, String)

            For Each UUID In Me.SelectedUuids

                Dim FacturaCancelacion As New CLS_FacturasCancelacion_Info()

                FacturaCancelacion = FacturaMng.GetCancelacionInfo(UUID)

                If FacturaMemory.ContainsKey(FacturaCancelacion.RFCEmisor) Then
                    FacturaCancelacion.EmailEmisor = FacturaMemory.Item(FacturaCancelacion.RFCEmisor)
                Else
                    Dim SupplierData = Bmng.GetEntityObjectByRfc(FacturaCancelacion.RFCEmisor)

                    If SupplierData IsNot Nothing Then
                        If Not String.IsNullOrWhiteSpace(SupplierData.Email) Then
                            FacturaMemory.Add(FacturaCancelacion.RFCEmisor, SupplierData.Email)
                            FacturaCancelacion.EmailEmisor = FacturaMemory.Item(FacturaCancelacion.RFCEmisor)
                        End If
                    End If
                End If

                Dim DtRevisaTraslado As DataRow
                ' NewRow takes the RequestsTable schema; the row is not part of the table until
                ' Rows.Add.
                DtRevisaTraslado = Me.RequestsTable.NewRow

                DtRevisaTraslado("Id") = FacturaCancelacion.Id
                DtRevisaTraslado("RFCEmisor") = FacturaCancelacion.RFCEmisor
                DtRevisaTraslado("RFCReceptor") = FacturaCancelacion.RFCReceptor
                DtRevisaTraslado("UUID") = FacturaCancelacion.UUID
                ' FechaSolicitud is stored in the FechaDownload column.
                DtRevisaTraslado("FechaDownload") = FacturaCancelacion.FechaSolicitud
                DtRevisaTraslado("EmisorRazonSocial") = FacturaCancelacion.EmisorRazonSocial
                DtRevisaTraslado("ReceptorRazonSocial") = FacturaCancelacion.ReceptorRazonSocial
                DtRevisaTraslado("FechaEmision") = FacturaCancelacion.FechaEmision
                DtRevisaTraslado("Total") = FacturaCancelacion.Total
                DtRevisaTraslado("EstatusCancelacion") = FacturaCancelacion.EstatusCancelacion
                ' Keeps whatever GetCancelacionInfo returned when no supplier email was found.
                DtRevisaTraslado("Email") = FacturaCancelacion.EmailEmisor
                DtRevisaTraslado("MotivoCancelacion") = FacturaCancelacion.MotivoCancelacion


                Me.RequestsTable.Rows.Add(DtRevisaTraslado)

            Next

            ' Binding is sent only after all rows are added, so the grid receives the complete
            ' table; FinishProc then clears the splash and cursor.
            Me.bgndSaveCall.FireEvent(New LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "CargarSolicitudes", .Obj = Me.RequestsTable})
            Me.bgndSaveCall.FireEvent(New LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "FinishProc"})

        Catch ex As Exception
            ' Rows added before the failure stay in RequestsTable, but the grid is not bound
            ' because CargarSolicitudes is skipped.
            Me.bgndSaveCall.FireEvent(New LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "CustomError", .MssgError = String.Format("El sistema no pudó cargar las facturas para cancelación - {0}", ex.Message)})
        End Try
    End Sub

    ''' <summary>
    ''' Alternative loader that asks the business layer for all SelectedUuids at once and binds the
    ''' resulting list instead of RequestsTable. Rows bound this way are not reached by the
    ''' ActualizarSolicitud step, which searches RequestsTable.
    ''' </summary>
    Private Sub GetSolicitudes()
        Try
            Me.bgndSaveCall.FireEvent(New LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "ShowMessage", .MssgGral = "Inicializando datos", .MssgDet = "Preparando datos para cancelación..."})

            Dim MngBAL As New LORVAVEX.MINETRA.Satelites.CancelaNET.BusinessLayer.CLS_Cancelacion_BAL()

            Me.ListadoCancelacionesGral = MngBAL.GetSolicitudes(Me.SelectedUuids)

            Me.bgndSaveCall.FireEvent(New LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "CargarSolicitudes", .Obj = Me.ListadoCancelacionesGral})
            Me.bgndSaveCall.FireEvent(New LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "FinishProc"})

        Catch ex As Exception
            Me.bgndSaveCall.FireEvent(New LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = "CustomError", .MssgError = String.Format("El sistema no pudó cargar las facturas para cancelación - {0}", ex.Message)})
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches background responses by StepCustom. Unknown steps are ignored, and an exception
    ''' inside any step is shown as a warning.
    ''' </summary>
    Private Sub GeneraFacturas(ByVal sender As Object, ByVal e As LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponse)
        Try
            Select Case e.Response.StepCustom
                Case "CustomError"
                    ' Undoes what ShowMessage set, so the form is usable again after a failure.
                    Me.Cursor = Cursors.Default
                    Me.bEnableEvents = True
                    If Me.ctrlSplashWait.Visible Then Me.ctrlSplashWait.Hide()
                    If Not String.IsNullOrWhiteSpace(e.Response.MssgError) Then Windows.Forms.MessageBox.Show(e.Response.MssgError, "Aviso", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
                Case "ShowMessage"
                    Me.bEnableEvents = False
                    Me.Cursor = Cursors.WaitCursor
                    Me.ctrlSplashWait.Show(e.Response.MssgGral, e.Response.MssgDet)
                Case "Refresh"
                    Me.RequestsGrid.RefreshDataSource()
                Case "CargarSolicitudes"
                    ' Obj is a DataTable from InicializaSolicitudCancelacion or a list from
                    ' GetSolicitudes.
                    Me.RequestsGrid.DataSource = e.Response.Obj


                    '--Group Columns
                    Me.RequestsGrid.RefreshDataSource()
                    Me.RequestsGridView.ExpandAllGroups()
                    RequestsGridView.BestFitColumns()

                Case "ActualizarSolicitud"
                    ' Finds the row whose UUID equals MssgDet. Single quotes are doubled to keep
                    ' the filter expression valid, and Nothing becomes an empty string. Example:
                    ' MssgDet ab'c gives the filter UUID = 'ab''c'. Only the first match is
                    ' updated.
                    Dim drItems As DataRow() = Me.RequestsTable.Select(String.Format("{0} = '{1}'", "UUID", If(e.Response.MssgDet, String.Empty).Replace("'", "''")))

                    If drItems IsNot Nothing Then
                        If drItems.Length > 0 Then
                            drItems(0)("Resultado") = e.Response.MssgGral
                            drItems(0)("EstatusCancelacion") = e.Response.StrValue


                            Me.RequestsGrid.RefreshDataSource()
                        End If
                    End If
                Case "FinishProc"
                    Me.Cursor = Cursors.Default
                    Me.bEnableEvents = True
                    If Me.ctrlSplashWait.Visible Then Me.ctrlSplashWait.Hide()

                    Me.RequestsGrid.RefreshDataSource()

                    ' Optional summary from the worker, shown only when non-blank.
                    If Not String.IsNullOrWhiteSpace(e.Response.MssgGral) Then Windows.Forms.MessageBox.Show(e.Response.MssgGral, "Aviso", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                ' Lets a worker close the form through the same event channel.
                Case "CloseWindow"
                    Me.Close()

            End Select
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format("Error al generar facturas - {0}", ex.Message), "Aviso", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
        End Try
    End Sub

#End Region

End Class
