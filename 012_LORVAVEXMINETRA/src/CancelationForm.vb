' Lets the user load a table of CFDI records, either from the first sheet of an Excel workbook or
' from the business-layer list of current records, and launch a bulk cancellation on a background
' thread for the rows selected in the grid. The form-level _DataTable is the grid's data source,
' and ValidaColumnas checks its required columns before a run starts. The job reports back through
' BackgroundTask's GralCallBack event into OnBackgroundCallback, keyed by step name. Those steps
' drive progress, write results into DataRow objects carried by the responses, and restore the
' menu when the job ends. Each button handler uses bEnableEvents as a reentrancy guard, clearing
' it on entry and restoring it in Finally.
Imports LORVAVEX.MINETRA.WinForms

Public NotInheritable Class CancelationForm
    Inherits eBookGeneralRibbonForm


    ''' <summary>
    ''' Current grid source. Each import or query replaces it, and ValidaColumnas checks it before a
    ''' run.
    ''' </summary>
    Private _DataTable As DataTable

    ''' <summary>
    ''' Owns the cancellation thread. RefreshButton uses ThreadToRun.IsAlive to decide whether a
    ''' click starts a job or asks to cancel the running one.
    ''' </summary>
    Private BackgroundTask As New LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack
    ''' <summary>
    ''' Overlay shown by the callback's "Starting" step and hidden by "Ending". It is created in
    ''' Load, so anything using it depends on Load having run.
    ''' </summary>
    Private WithLoadingFader As LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash

#Region " Windows Forms CallBacks "

    Private Sub CancelationForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        FormNameBarStaticItem.Caption = Me.Name
        AddHandler BackgroundTask.GralCallBack, AddressOf OnBackgroundCallback
        WithLoadingFader = New LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash(Me, LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash.eLoadingType.LoadingImage, DevExpress.Utils.HorzAlignment.Default)

    End Sub

    Private Sub ImportButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportButton.ItemClick
        ' A click that arrives while another handler holds bEnableEvents False is ignored, which
        ' prevents overlapping imports or queries.
        If Not Me.bEnableEvents Then
            Exit Sub
        End If

        Me.bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor

        ' Created before Try so Finally can always close and dispose it, including the Exit Sub
        ' taken when the file dialog is dismissed, since Finally still runs.
        Dim _loSplash As New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WaitForm1), False, False)

        Try
            Dim _loDialogo As New Windows.Forms.OpenFileDialog
            With _loDialogo
                .Filter = "Text Excel|*.xls;*.xlsx;*.xlm;*.xlsm"
                If .ShowDialog <> Windows.Forms.DialogResult.OK Then
                    Exit Sub
                End If
            End With

            _loSplash.ShowWaitForm()
            _loSplash.SetWaitFormCaption("Obteniendo Datos")
            _loSplash.SetWaitFormDescription("Cargando datos de Excel...")

            ' Only the first table is used. A null DataSet or one with no tables leaves _DataTable
            ' and the grid unchanged and shows no message.
            Dim _loDataSet As DataSet = LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.GetExcelDataSet(_loDialogo.FileName)
            If _loDataSet IsNot Nothing Then
                If _loDataSet.Tables.Count > 0 Then
                    _DataTable = _loDataSet.Tables(0)

                    ' The result columns are added only when absent so the callback can later
                    ' write into them. "Cancelado" is typed Boolean; the others use the DataTable
                    ' default of String. Columns already present in the workbook keep their own
                    ' types.
                    If Not _DataTable.Columns.Contains("Cancelado") Then
                        _DataTable.Columns.Add("Cancelado", GetType(Boolean))
                    End If
                    If Not _DataTable.Columns.Contains("Estatus SAT") Then
                        _DataTable.Columns.Add("Estatus SAT")
                    End If
                    If Not _DataTable.Columns.Contains("Cancelable") Then
                        _DataTable.Columns.Add("Cancelable")
                    End If
                    If Not _DataTable.Columns.Contains("Estatus cancelación") Then
                        _DataTable.Columns.Add("Estatus cancelación")
                    End If
                    If Not _DataTable.Columns.Contains("Observaciones") Then
                        _DataTable.Columns.Add("Observaciones")
                    End If
                    DataGrid.DataSource = _DataTable

                    ' Closing the wait form first means any missing-column message from
                    ' ValidaColumnas appears without the splash. The Boolean result is ignored
                    ' here, so the grid still shows data that lacks required columns; the check
                    ' repeats before a run.
                    If _loSplash.IsSplashFormVisible Then _loSplash.CloseWaitForm()
                    ValidaColumnas()
                End If
            End If

        Catch _er As Exception
            If _loSplash.IsSplashFormVisible Then _loSplash.CloseWaitForm()
            Windows.Forms.MessageBox.Show(String.Format("Ha ocurrido un error al cargar el archivo de excel. Detalle [{0}]", _er.Message), "Mensaje", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
        Finally
            ' CloseWaitForm is guarded by IsSplashFormVisible, so the Finally can safely repeat
            ' the close already done in Try or Catch.
            WithLoadingFader.Hide()
            If _loSplash.IsSplashFormVisible Then _loSplash.CloseWaitForm()
            _loSplash.Dispose()
            Me.Cursor = Cursors.Default
            Me.bEnableEvents = True
        End Try
    End Sub

    Private Sub CancelButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles CancelButton.ItemClick
        If Not Me.bEnableEvents Then
            Exit Sub
        End If

        Me.bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor

        Dim _loSplash As New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WaitForm1), False, False)

        Try
            _loSplash.ShowWaitForm()
            _loSplash.SetWaitFormCaption("Obteniendo Datos")
            _loSplash.SetWaitFormDescription("Buscando comprobantes vigentes...")

            Dim _BO As New LORVAVEX.MINETRA.Satelites.CancelaNET.BusinessLayer.CLS_ComprobantesACancelar_BAL

            ' No result columns are added on this path. The callbacks' writes to Cancelado,
            ' Estatus SAT, Cancelable, Estatus cancelación and Observaciones therefore need
            ' GetVigentes to return a table that already has them.
            _DataTable = _BO.GetVigentes
            DataGrid.DataSource = _DataTable
            ValidaColumnas()

            If _loSplash.IsSplashFormVisible Then _loSplash.CloseWaitForm()

            ' Shown whenever no exception occurred, even if ValidaColumnas just reported a missing
            ' column.
            Windows.Forms.MessageBox.Show("Consulta completada satisfactoriamente", "Mensaje", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)

        Catch _er As Exception
            If _loSplash.IsSplashFormVisible Then _loSplash.CloseWaitForm()
            Windows.Forms.MessageBox.Show(String.Format("Ha ocurrido un error al cargar el informe. Detalle [{0}]", _er.Message), "Mensaje", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
        Finally
            If _loSplash.IsSplashFormVisible Then _loSplash.CloseWaitForm()
            _loSplash.Dispose()
            Me.Cursor = Cursors.Default
            Me.bEnableEvents = True
        End Try
    End Sub

    Private Sub RefreshButton_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles RefreshButton.ItemClick
        If Not Me.bEnableEvents Then
            Exit Sub
        End If

        Me.bEnableEvents = False

        Try
            ' While the thread is alive, the click becomes a cancel request. The prompt is skipped
            ' when a cancellation is already pending, so repeated clicks during cancellation do
            ' nothing.
            If BackgroundTask.ThreadToRun IsNot Nothing AndAlso BackgroundTask.ThreadToRun.IsAlive Then
                If Not BackgroundTask.CancellationPending AndAlso Windows.Forms.MessageBox.Show("¿Efectivamente desea cancelar el proceso en curso?", "Mensaje", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes _
                Then
                    ' IsAlive is checked again because the thread can finish while the
                    ' confirmation dialog is open.
                    If BackgroundTask.ThreadToRun.IsAlive Then
                        BackgroundTask.CancelTask()
                        ProgramMessageBarStaticItem.Caption = "Cancelando proceso..."
                    Else
                        Windows.Forms.MessageBox.Show("El proceso en segundo plano se ha finalizado anticipadamente.", "Mensaje", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ProgramMessageBarStaticItem.Caption = String.Empty
                    End If
                End If
            Else
                ' Returning inside Try still runs Finally, so bEnableEvents is restored.
                If Not ValidaColumnas() Then Return

                Dim ListaDeRegistros As New List(Of Integer)
                Dim selectedRows = GridView.GetSelectedRows()

                For Each row As Integer In selectedRows
                    ' In a grouped grid, GetSelectedRows also returns group-row handles, which
                    ' have no DataRow. Only data rows are counted.
                    If Not GridView.IsGroupRow(row) Then
                        ListaDeRegistros.Add(row)
                    End If
                Next


                Dim Mensaje As String = String.Empty
                If ListaDeRegistros.Count > 0 Then
                    If ListaDeRegistros.Count = 1 Then
                        ' One row is named by its Folio and Serie read from the grid. For example,
                        ' three selected rows instead produce the plural message with the count 3.
                        Mensaje = String.Format("¿Efectivamente desea iniciar el proceso la cancelación del CFDI Folio [{0}] Serie [{1}]?", GridView.GetRowCellValue(ListaDeRegistros(0), "Folio"), GridView.GetRowCellValue(ListaDeRegistros(0), "Serie"))
                    Else
                        Mensaje = String.Format("¿Efectivamente desea iniciar el proceso de cancelación para los {0} CFDI seleccionados?", ListaDeRegistros.Count)
                    End If

                    If Windows.Forms.MessageBox.Show(Mensaje, "Mensaje", Windows.Forms.MessageBoxButtons.YesNo, Windows.Forms.MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                        ' The menu and button state set here are restored by the callback's
                        ' terminal steps, not by this Finally, because the job outlives this
                        ' handler.
                        DeshabilitaMenu()
                        ProgressBar.EditValue = 0
                        RefreshButton.LargeImageIndex = 1
                        RefreshButton.Caption = "Deteniendo..."
                        Dim _Lista As New List(Of DataRow)
                        ' The selection is re-read after confirmation, and each handle is mapped
                        ' to its underlying DataRow. The job then receives rows of _DataTable
                        ' instead of handles, which shift with sorting or grouping.
                        Dim selectedItems = GridView.GetSelectedRows()
                        For Each row As Integer In selectedItems
                            Dim _dataRowView As Data.DataRowView
                            If Not GridView.IsGroupRow(row) Then
                                _dataRowView = CType(GridView.GetRow(row), Data.DataRowView)
                                _Lista.Add(_dataRowView.Row)
                            End If
                        Next

                        Dim _BO As New LORVAVEX.MINETRA.Satelites.CancelaNET.BusinessLayer.CLS_ComprobantesACancelar_BAL
                        ' The lambda ignores its state argument and captures the row list and
                        ' BackgroundTask, both of which are handed to CancelacionMasiva.
                        BackgroundTask.RunMethod(New System.Threading.Thread(Sub(state As Object) _BO.CancelacionMasiva(_Lista, BackgroundTask)))
                    End If
                Else
                    Windows.Forms.MessageBox.Show("No se ha seleccionado ningún CFDI.", "Mensaje", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                End If
            End If
        Catch er As Exception
            Windows.Forms.MessageBox.Show(String.Format("Ha ocurrido un error al iniciar el proceso. Detalle [{0}]", er.Message), "Mensaje", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
        Finally
            ' Events are re-enabled as soon as the job is launched, so a later RefreshButton click
            ' can reach the cancel branch while the thread runs.
            Me.bEnableEvents = True
        End Try
    End Sub


#End Region

#Region " Process Methods "
    ''' <summary>
    ''' Only Import and Query are locked. RefreshButton stays enabled because it doubles as the
    ''' cancel control.
    ''' </summary>
    Private Sub DeshabilitaMenu()
        ImportButton.Enabled = False
        CancelButton.Enabled = False
    End Sub

    Private Sub HabilitaMenu()
        ImportButton.Enabled = True
        CancelButton.Enabled = True
    End Sub

    ''' <summary>
    ''' Checks eight required columns in a fixed order and reports only the first one missing.
    ''' "Estatus" is distinct from the added "Estatus SAT". A null table gets the workbook message
    ''' even when the table would have come from the query.
    ''' </summary>
    Private Function ValidaColumnas() As Boolean
        If _DataTable Is Nothing Then
            MessageBox.Show("No se ha encontrado un Libro de Excel.", "Mensaje", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        If Not _DataTable.Columns.Contains("Folio") Then
            MessageBox.Show("Falta Columna [Folio]", "Mensaje", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        If Not _DataTable.Columns.Contains("Serie") Then
            MessageBox.Show("Falta Columna [Serie]", "Mensaje", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        If Not _DataTable.Columns.Contains("Factura") Then
            MessageBox.Show("Falta Columna [Factura]", "Mensaje", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        If Not _DataTable.Columns.Contains("Receptor") Then
            MessageBox.Show("Falta Columna [Receptor]", "Mensaje", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        If Not _DataTable.Columns.Contains("Emision") Then
            MessageBox.Show("Falta Columna [Emision]", "Mensaje", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        If Not _DataTable.Columns.Contains("Moneda") Then
            MessageBox.Show("Falta Columna [Moneda]", "Mensaje", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        If Not _DataTable.Columns.Contains("Total") Then
            MessageBox.Show("Falta Columna [Total]", "Mensaje", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        If Not _DataTable.Columns.Contains("Estatus") Then
            MessageBox.Show("Falta Columna [Estatus]", "Mensaje", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Dispatches on the StepCustom string, and unknown steps fall through with no effect. Any
    ''' exception, such as a missing column on a row write, is caught and shown as a message.
    ''' </summary>
    Private Sub OnBackgroundCallback(ByVal sender As Object, ByVal e As LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponse)
        Try
            Select Case e.Response.StepCustom
                Case "Starting"
                    WithLoadingFader.Show("Obteniendo Datos", "Configurando...")
                Case "Ending"
                    WithLoadingFader.Hide()
                    ' Besides hiding the overlay, "Ending" re-enables events.
                    bEnableEvents = True
                ' All three terminal steps restore the idle UI first, forcing the progress bar to
                ' 100 even for cancelled or terminated runs, and then show a step-specific
                ' message.
                Case "ProcessCompleted", "ProcessCancelled", "ProcessTerminated"
                    ProgressBar.EditValue = 100
                    RefreshButton.LargeImageIndex = 0
                    RefreshButton.Caption = "Consultar"
                    ProgramMessageBarStaticItem.Caption = String.Empty
                    HabilitaMenu()

                    Select Case e.Response.StepCustom
                        Case "ProcessCancelled"
                            MessageBox.Show(String.Format("Se ha cancelado el proceso en segundo plano. Detalle [{0}]", e.Response.MssgError), "Mensaje", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
                        Case "ProcessCompleted"
                            MessageBox.Show("El proceso ha finalizado satisfactoriamente.", "Mensaje", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                        Case "ProcessTerminated"
                            MessageBox.Show("El proceso en segundo plano se ha suspendido anticipadamente.", "Mensaje", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                    End Select

                Case "EnProgreso"
                    ' Progress updates are dropped once cancellation is pending, so the bar stops
                    ' moving while the job winds down.
                    If Not BackgroundTask.CancellationPending Then
                        If Not String.IsNullOrWhiteSpace(e.Response.MssgGral) Then
                            WithLoadingFader.SetCaption(e.Response.MssgGral)
                        End If
                        ' Obj carries a zero-based index and IntValue the total. For example,
                        ' Obj=4 and IntValue=10 give lngIndice 5, a progress of 5*100/10 = 50, and
                        ' the caption "Avance: 5 de 10". The lngCount > 0 check prevents division
                        ' by zero.
                        Dim lngIndice As Integer = CInt(e.Response.Obj) + 1
                        Dim lngCount As Integer = e.Response.IntValue
                        If lngCount > 0 Then
                            ProgressBar.EditValue = lngIndice * 100 / lngCount
                            ProgramMessageBarStaticItem.Caption = String.Format("Avance: {0} de {1}", lngIndice, lngCount)
                            WithLoadingFader.SetDescription(ProgramMessageBarStaticItem.Caption)
                        End If
                    End If


                Case "DatosActualizados"
                    ' Obj must be a dictionary holding "Fila" and "CFDI". Item throws if either
                    ' key is absent, and the outer Catch reports that. A wrong type in either
                    ' entry makes TryCast return Nothing, so the update is silently skipped.
                    Dim _DicDatos As Dictionary(Of String, Object) = TryCast(e.Response.Obj, Dictionary(Of String, Object))

                    If _DicDatos IsNot Nothing Then
                        Dim _DataRow As DataRow = TryCast(_DicDatos.Item("Fila"), DataRow)
                        Dim _Registro As LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects.CLS_ComprobantesACancelar_Info = TryCast(_DicDatos.Item("CFDI"), LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects.CLS_ComprobantesACancelar_Info)
                        If _DataRow IsNot Nothing AndAlso _Registro IsNot Nothing Then
                            ' Copies the CFDI result fields into the row's result columns; the
                            ' grid shows them through its binding to _DataTable.
                            _DataRow.Item("Cancelado") = _Registro.Cancelado
                            _DataRow.Item("Estatus SAT") = _Registro.Estatus
                            _DataRow.Item("Cancelable") = _Registro.EsCancelable
                            _DataRow.Item("Estatus cancelación") = _Registro.EstatusCancelacion
                            _DataRow.Item("Observaciones") = _Registro.Observaciones
                        End If
                    End If

                Case "ActualizaNombre"
                    ' Only Observaciones is overwritten, with StrValue; a response whose Obj is
                    ' not a DataRow is ignored.
                    Dim _dRow As DataRow = TryCast(e.Response.Obj, DataRow)
                    If _dRow IsNot Nothing Then
                        _dRow.Item("Observaciones") = e.Response.StrValue
                    End If

            End Select
        Catch er As Exception
            Windows.Forms.MessageBox.Show(String.Format("Ha ocurrido un error al validar la respuesta en segundo plano. Detalle [{0}].", er.Message), "Mensaje", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
        End Try
    End Sub
#End Region


End Class
