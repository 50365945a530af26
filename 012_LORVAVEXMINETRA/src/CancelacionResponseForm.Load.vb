' Holds the load logic and two ribbon handlers for a grid of CFDI cancellation responses, and
' TipoCancelacion decides which of two modes each part runs in. Load reads _cancelConfig, sets the
' caption and ribbon for the mode, shows the latest verification date across projects, syncs
' catalogs in supplier mode, binds LoadCancellations to grdPersonas and indexes row UUIDs by RFC
' into _groupedColumns. The refresh handler queries SAT status project by project, merges the
' consulted UUIDs into _groupedColumns and rebinds the grid. The save handler opens the document
' of the single selected row. Every handler checks bEnableEvents and turns it off while it runs,
' and ActivateProject must run before each per-project call.
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.Controls

Partial Public NotInheritable Class CancelacionResponseForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region " Propiedades y Variables "

    ''' <summary>
    ''' Must be set before the form loads, because Load reads it to pick the caption, grouped
    ''' button, key column (EMISOR or RECEPTOR) and layout key, and the handlers read it to pick the
    ''' query and the satellite kind.
    ''' </summary>
    Public Property TipoCancelacion As CLS_FacturasCancelacion_Info.eTipoCancelacion
        Get
            Return _cancelationType
        End Get
        Set(value As CLS_FacturasCancelacion_Info.eTipoCancelacion)
            _cancelationType = value
        End Set
    End Property

#End Region


#Region "Slots"

    ''' <summary>
    ''' The bEnableEvents guard keeps events raised during setup from running handler logic; the
    ''' Finally block restores the flag and the cursor even when setup fails and the error is only
    ''' shown in a message.
    ''' </summary>
    Private Sub CancelacionResponseForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Me.bEnableEvents Then
            'Deshabilitar eventos.
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try

                'Colocar el FormNameDev al despleganle la forma (link al lado izquierdo).
                Me.FormNameBarStaticItem.Caption = Me.Name

                ' The splash and BackgroundCallback are created before any loading, so background
                ' replies reach HandleBackgroundResponse through GralCallBack.
                Me._loadingSplash = New CTRL_LoadingSplash(Me,
                                                         CTRL_LoadingSplash.eLoadingType.LoadingImage,
                                                         DevExpress.Utils.HorzAlignment.Center)
                'Instanciar el objeto BackgroundCallBack, para que pueda interceptar el proceso en background.
                Me.BackgroundCallback = New CLS_BackgroundCallBack


                'Agregar manejador de evento del BackgroundCallBack
                AddHandler Me.BackgroundCallback.GralCallBack, AddressOf HandleBackgroundResponse

                ' Fills _cancelConfig, which every project loop below reads.
                LoadConfiguration()

                ' One configured project adds " - <its RFC>" to the caption, two or more add " -
                ' Multi Empresas", and an empty or missing list leaves the caption unchanged.
                If Not Me._cancelConfig Is Nothing AndAlso Not Me._cancelConfig.ProjectsConfig Is Nothing Then
                    If Me._cancelConfig.ProjectsConfig.Count = 1 Then
                        Me.Text = Me.Text & String.Format(" - {0}", Me._cancelConfig.ProjectsConfig(0).RFC)
                    ElseIf Me._cancelConfig.ProjectsConfig.Count > 1 Then
                        Me.Text = Me.Text & " - Multi Empresas"
                    End If
                End If

                ' Client mode groups RNBB_Agrupar at index 0, and supplier mode groups
                ' BBR_OP_CancelarCFDI_Cliente and hides BarNuevo; any other mode keeps the
                ' designer settings.
                Select Case Me.TipoCancelacion
                    Case CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente
                        gridView.ViewCaption = "Bandeja de Documentos Emitidos"
                        RNBB_Agrupar.GroupIndex = 0
                        RNBB_Agrupar.Group()
                    Case CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor
                        gridView.ViewCaption = "Bandeja de Documentos Recibidos"
                        BBR_OP_CancelarCFDI_Cliente.GroupIndex = 0
                        BBR_OP_CancelarCFDI_Cliente.Group()
                        BarNuevo.Visibility = BarItemVisibility.Never
                End Select

                ' Finds the latest verification date: each project is activated, then asked via
                ' LoadLastVerify, and a later parsed date replaces the running value. Projects
                ' that return Nothing are ignored, and if all do, the label shows the starting
                ' value. CDate parses with the current culture, and assigning the Date back to the
                ' String reformats it the same way.
                Dim MaxDate2 As String = "01/01/1900 00:00:00"
                For Each project As CancelacionConfigProjectsConfig In Me._cancelConfig.ProjectsConfig
                    Me.ActivateProject(project.ProjectId)
                    Dim MaxDate As String = Me.LoadLastVerify()
                    If Not IsNothing(MaxDate) Then
                        If CDate(MaxDate2) < CDate(MaxDate) Then
                            MaxDate2 = CDate(MaxDate)
                        End If
                    End If
                Next
                LabelControl1.Text = My.Resources.TXT_ValidezLicenciaPPC & MaxDate2


                ' Save-all is hidden in client mode and shown in every other mode.
                RBI_ItemSaveAll.Visible = Me.TipoCancelacion <> CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente

                For Each c As CancelacionConfigProjectsConfig In Me._cancelConfig.ProjectsConfig
                    ' Projects that fail to activate are skipped unless their id equals the global
                    ' ProjectCode, so the current project is always processed.
                    If Not Me.ActivateProject(c.ProjectId) AndAlso CStr(c.ProjectId) <> LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode Then Continue For
                    ' Only supplier mode fills catalogs on load. With no DataSource in the general
                    ' config the business object fills them itself; otherwise
                    ' SyncPendingCancellations pulls them from that source.
                    ' InitializeInvoiceFunctions must prepare the object before either call.
                    If Me.TipoCancelacion = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor Then
                        Dim ACFCBAL As New CLS_CancelacionCFDI
                        Me.InitializeInvoiceFunctions(ACFCBAL)

                        '--------- Al entrar a esta forma se deberian completar el catalogo de clientes/proveedores----
                        '--------- y el catalogo de Comprobantes---
                        If String.IsNullOrEmpty(_cancelConfig.GeneralConfig.DataSource) Then
                            ACFCBAL.AutoCompletarInformacionComprobantes()
                        Else
                            Me.SyncPendingCancellations(_cancelConfig.GeneralConfig.DataSource)
                        End If

                    End If
                Next

                ' Load always passes True here, while the refresh handler passes True only in
                ' supplier mode.
                Me.grdPersonas.DataSource = Me.LoadCancellations(True)

                ' Builds _groupedColumns from the bound rows. The key is the EMISOR column in
                ' client mode and the RECEPTOR column otherwise, and the value is the row's UUID.
                ' Rows whose UUID is DBNull or blank are skipped, and each UUID is appended in row
                ' order.
                If Not Me.grdPersonas.DataSource Is Nothing Then

                    Dim DTRecords As DataTable = TryCast(Me.grdPersonas.DataSource, DataTable)
                    If Not DTRecords Is Nothing Then
                        For Each Rec As DataRow In DTRecords.Rows
                            Dim Key As String = Rec(If(Me.TipoCancelacion = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente, My.Resources.TXT_PREFIX_EMISOR.ToUpper, My.Resources.TXT_PREFIX_RECEPTOR.ToUpper)).ToString
                            Dim FieldValue As String = Rec(My.Resources.TXT_PREFIX_UUID.ToUpper()).ToString
                            If Not IsDBNull(Rec(My.Resources.TXT_PREFIX_UUID.ToUpper())) AndAlso Not String.IsNullOrWhiteSpace(CStr(Rec(My.Resources.TXT_PREFIX_UUID.ToUpper()))) Then
                                If Me._groupedColumns.ContainsKey(Key) Then
                                    Me._groupedColumns(Key).Add(FieldValue)
                                Else
                                    Me._groupedColumns.Add(Key, New List(Of String) From {
                                                            FieldValue
                                                                     })
                                End If
                            End If
                        Next
                    End If
                End If


                ' The saved layout is keyed by form name plus the numeric mode, so each mode keeps
                ' its own layout; any failure leaves the designer layout in place.
                Try
                    Dim Layout As CLS_xtraGridControl = New CLS_xtraGridControl
                    Layout.RestoreDevexpressLayout(Name, CStr(Me.TipoCancelacion), Me.gridView)
                Catch
                    'Se atrapa el error y no hacer nada, significa que no es necesario porque no existe aun layout o versión es diferente.
                End Try

            Catch ex As Exception
                ' Any setup error ends up here, so the form still opens, possibly with a partly
                ' filled grid.
                MessageBox.Show(String.Format(My.Resources.TXT_InicializarPantalla, ex.Message), My.Resources.TXT_ErrorDeValidacion, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Refreshes SAT cancellation status. In client mode it first groups the selected rows' UUIDs
    ''' by issuer RFC. After the user confirms, it queries each active project, merges the consulted
    ''' UUIDs into _groupedColumns, rebinds the grid and recomputes the verification date label.
    ''' </summary>
    Private Sub RBB_CalculoSaldos_Click(sender As Object, e As ItemClickEventArgs)
        If Me.bEnableEvents Then
            'Deshabilitar eventos.
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            ' The wait form is created here but shown only after confirmation; every exit closes
            ' it if visible, and Finally disposes it.
            Dim WaitForm As New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(LORVAVEX.MINETRA.WinForms.WaitForm1), True, False)
            Try
                Dim _EventsDic As New Dictionary(Of String, List(Of String))

                ' Only client mode builds a selection; supplier mode goes straight to confirmation
                ' and queries every pending item of each project.
                If TipoCancelacion = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente Then


                    Dim DTRecords As DataTable = TryCast(Me.grdPersonas.DataSource, DataTable)
                    ' Exit Sub inside Try still runs Finally, so events and the cursor are
                    ' restored.
                    If DTRecords Is Nothing OrElse DTRecords.Rows.Count <= 0 Then
                        If WaitForm.IsSplashFormVisible Then WaitForm.CloseWaitForm()
                        MessageBox.Show(My.Resources.TXT_VariasEmsionesSinFechas,
                                        My.Resources.TXT_ErrorDeValidacion,
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    Dim PListHandles As New List(Of Integer)
                    Dim selectedRows As Integer() = Me.gridView.GetSelectedRows()

                    Dim lc As Integer
                    For Each lc In selectedRows

                        If gridView.IsGroupRow(lc) Then
                            'Si es un Group Row no la puede cancelar porque en este momento cada Group row representa
                            'a varias filas, a lo mejor se puede implementar para que pueda cancelar todas las de
                            'ese grupo pero en este momento no tenemos ese requerimiento.
                            Continue For
                        End If

                        PListHandles.Add(lc)


                    Next

                    ' A selection made only of group rows leaves nothing to query.
                    If PListHandles.Count <= 0 Then
                        If WaitForm.IsSplashFormVisible Then WaitForm.CloseWaitForm()
                        MessageBox.Show(My.Resources.TXT_NingunaEmisioSinFecha,
                                        My.Resources.TXT_ErrorDeValidacion,
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    ' The first row whose IDEMP value is not 6 stops the whole handler before
                    ' confirmation, so no row is queried. For example, with selected rows valued 6
                    ' and then 5, the second row's message shows and the rows collected so far are
                    ' discarded.
                    For Each handleElement As Integer In PListHandles
                        Dim issuerId As Integer = CInt(gridView.GetRowCellValue(handleElement, My.Resources.TXT_PREFIX_IDEMP.ToUpper()))
                        Dim issuerRFC As String = CStr(gridView.GetRowCellValue(handleElement, My.Resources.TXT_PREFIX_RFC.ToUpper()))
                        Dim issuerSN As String = CStr(gridView.GetRowCellValue(handleElement, My.Resources.TXT_PREFIX_SN.ToUpper()))

                        ' The grouping key is the EMISOR column, which is later matched against
                        ' each project's RFC; issuerRFC and issuerSN only feed the message.
                        Dim RFC As String = CStr(gridView.GetRowCellValue(handleElement, My.Resources.TXT_PREFIX_EMISOR.ToUpper()))

                        If issuerId <> 6 Then
                            MessageBox.Show($"El documento de la empresa {issuerRFC} Serie y Folio {issuerSN}, no está timbrado, no es posible cancelarlo.", My.Resources.TXT_ErrorDeValidacion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        Else
                            Dim uuid As String = gridView.GetRowCellValue(handleElement, My.Resources.TXT_PREFIX_UUID.ToUpper()).ToString()
                            If _EventsDic.ContainsKey(RFC) Then
                                _EventsDic(RFC).Add(uuid)
                            Else
                                _EventsDic.Add(RFC, New List(Of String) From {
                                                          uuid
                                                          })
                            End If
                        End If
                    Next
                End If


                ' Answering anything but Yes exits before any query is made; Finally still cleans
                ' up.
                If MessageBox.Show(String.Format(My.Resources.TXT_DesealConsultarEstadoUUIDs, My.Resources.TXT_PREFIX_SAT),
                                My.Resources.TXT_ConfirmarConsulta,
                                MessageBoxButtons.YesNo,
                                MessageBoxIcon.Question) <> DialogResult.Yes Then

                    Exit Sub
                End If

                WaitForm.ShowWaitForm()
                WaitForm.SetWaitFormCaption(My.Resources.TXT_UnMomento)
                WaitForm.SetWaitFormDescription(My.Resources.TXT_ActualizandoEstadoCancelaSat)
                Me.SetProgramMessage(My.Resources.TXT_ActualizandoEstadoCancelaSat)


                ' Passed to each query call to collect its messages.
                Dim sMsg As New List(Of String)

                Dim CancBll As CLS_CancelacionCFDI
                For Each c As CancelacionConfigProjectsConfig In Me._cancelConfig.ProjectsConfig
                    ' Same skip rule as in Load: an inactive project is processed only if it is
                    ' the global ProjectCode.
                    If Not Me.ActivateProject(c.ProjectId) AndAlso CStr(c.ProjectId) <> LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode Then Continue For

                    CancBll = New CLS_CancelacionCFDI
                    Me.InitializeInvoiceFunctions(CancBll)

                    Select Case Me.TipoCancelacion
                        Case CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente
                            ' In client mode a project is queried only when some selected row's
                            ' EMISOR equals its RFC; otherwise the business object is created but
                            ' nothing is sent.
                            If _EventsDic.ContainsKey(c.RFC) Then
                                CancBll.ConsultarRespuestasPendientesDeClientes(0,
                                                                                sMsg,
                                                                                _EventsDic(c.RFC),
                                                                                True)
                            End If
                        ' Supplier mode queries all pending responses for the project and then
                        ' refreshes catalogs the same way Load does.
                        Case CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor
                            CancBll.ConsultarRespuestasPendientesAProveedores(sMsg,
                                                                              True)
                            '--------- Al entrar a esta forma se deberian completar el catalogo de clientes/proveedores----
                            '--------- y el catalogo de Comprobantes:---------------------------------------------
                            If String.IsNullOrEmpty(_cancelConfig.GeneralConfig.DataSource) Then
                                CancBll.AutoCompletarInformacionComprobantes()
                            Else
                                Me.SyncPendingCancellations(_cancelConfig.GeneralConfig.DataSource)
                            End If
                    End Select

                    ' Adds the consulted UUIDs under the project's RFC without repeats, so
                    ' _groupedColumns grows across refreshes; for example {A} merged with {A, B}
                    ' becomes {A, B}.
                    If Not CancBll.LastConsultedUUIDs Is Nothing Then
                        For Each testUUID As String In CancBll.LastConsultedUUIDs
                            If _groupedColumns.ContainsKey(c.RFC) Then
                                If Not _groupedColumns(c.RFC).Contains(testUUID) Then
                                    _groupedColumns(c.RFC).Add(testUUID)
                                End If
                            Else
                                _groupedColumns.Add(c.RFC, New List(Of String) From {testUUID})
                            End If

                        Next
                    End If


                Next


                ' Rebinds with True only in supplier mode, then sizes the columns to the new data.
                Me.grdPersonas.DataSource = Me.LoadCancellations(Me.TipoCancelacion = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor)

                Me.gridView.BestFitColumns()

                ' Same maximum-date scan as in Load, but the variable names are swapped: MaxDate
                ' holds the running maximum here.
                Dim MaxDate As String = "01/01/1900 00:00:00"
                For Each c As CancelacionConfigProjectsConfig In Me._cancelConfig.ProjectsConfig
                    Me.ActivateProject(c.ProjectId)
                    Dim MaxDate2 As String = Me.LoadLastVerify()
                    If Not IsNothing(MaxDate2) Then
                        If CDate(MaxDate) < CDate(MaxDate2) Then
                            MaxDate = CDate(MaxDate2)
                        End If
                    End If
                Next
                LabelControl1.Text = My.Resources.TXT_ValidezLicenciaPPC & MaxDate


                If WaitForm.IsSplashFormVisible Then WaitForm.CloseWaitForm()
                MessageBox.Show(My.Resources.TXT_TerminadoConsultarEstadoCancelado,
                                My.Resources.TXT_ErrorDeValidacion,
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)

            Catch ex As Exception
                ' A failure partway through leaves earlier projects already queried, and the grid
                ' is not rebound because the reload comes after the loop.
                If WaitForm.IsSplashFormVisible Then WaitForm.CloseWaitForm()
                MessageBox.Show(ex.Message, My.Resources.TXT_ErrorDeValidacion, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                If WaitForm.IsSplashFormVisible Then WaitForm.CloseWaitForm()
                WaitForm.Dispose()
                Me.SetProgramMessage(String.Empty)
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Opens the stored document of exactly one selected non-group row in the matching satellite
    ''' module, after switching to the project of that row's RFC.
    ''' </summary>
    Private Sub RBI_ItemSaveAll_Click(sender As Object, e As ItemClickEventArgs) Handles RBI_ItemSaveAll.ItemClick
        If Me.bEnableEvents Then
            'Deshabilitar eventos.
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Dim WaitForm As New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(LORVAVEX.MINETRA.WinForms.WaitForm1), True, False)
            Try
                Me.SetProgramMessage("Procesando...")
                Dim selectedRows As List(Of Integer) = New List(Of Integer)()
                For Each i As Integer In gridView.GetSelectedRows()
                    If Not gridView.IsGroupRow(i) Then
                        selectedRows.Add(i)
                    End If
                Next

                ' Zero and several selected rows get different messages; the wait form is not
                ' shown yet, so the close checks do nothing here.
                If selectedRows.Count <= 0 Then
                    If WaitForm.IsSplashFormVisible Then WaitForm.CloseWaitForm()
                    MessageBox.Show(My.Resources.TXT_ImposibleGuardarDocImputados, My.Resources.TXT_ErrorDeValidacion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                ElseIf selectedRows.Count > 1 Then
                    If WaitForm.IsSplashFormVisible Then WaitForm.CloseWaitForm()
                    MessageBox.Show(My.Resources.TXT_RealizarImputacionesSinDocumentos, My.Resources.TXT_ErrorDeValidacion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                WaitForm.ShowWaitForm()
                WaitForm.SetWaitFormCaption(My.Resources.TXT_UnMomento)
                WaitForm.SetWaitFormDescription(My.Resources.TXT_DesealGuardarEmision)


                ' Reads the UUID, the numeric IntId and the counterparty RFC, which is EMISOR in
                ' client mode and RECEPTOR otherwise.
                Dim rowHandle As Integer = selectedRows(0)

                Dim Entity As String = CStr(gridView.GetRowCellValue(rowHandle, My.Resources.TXT_PREFIX_UUID.ToUpper))
                Dim IdEntity As String = CStr(gridView.GetRowCellValue(rowHandle, My.Resources.TXT_PREFIX_IntId.ToUpper))
                Dim CustomerRFC As String = CStr(gridView.GetRowCellValue(rowHandle, If(TipoCancelacion = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente, My.Resources.TXT_PREFIX_EMISOR.ToUpper, My.Resources.TXT_PREFIX_RECEPTOR.ToUpper)))
                'Determinar el project id dependiendo del RFC del customer.
                Me.ApplyProjectByRfc(CustomerRFC)

                ' ApplyProjectByRfc runs just before this load; keep that order so the
                ' configuration is read after the project switch. Only the Guardata project id
                ' goes into _CfgInfo.
                Dim Cfg As CLS_GeneralConfigInfo = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                Dim _CfgInfo As New Dictionary(Of SatelliteModule.SatelliteKind, Integer)
                _CfgInfo.Add(SatelliteModule.SatelliteKind.Guardata, Cfg.IdGuardataProject)


                ' The wait form is closed before the document opens. The kind passed is Facturak
                ' in client mode and ValidaNet otherwise, and CInt(IdEntity) throws into the Catch
                ' below when IntId is empty or not numeric.
                If WaitForm.IsSplashFormVisible Then WaitForm.CloseWaitForm()
                Call SatelliteModule.OpenSatelliteDocument(_CfgInfo,
                                                           Entity,
                                                           CInt(IdEntity),
                                                           If(TipoCancelacion = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente,
                                                               SatelliteModule.SatelliteKind.Facturak,
                                                               SatelliteModule.SatelliteKind.ValidaNet),
                                                           True)
                ' Leaving through Exit Sub still runs Finally, which disposes the wait form and
                ' re-enables events.
                Exit Sub
            Catch ex As Exception
                If WaitForm.IsSplashFormVisible Then WaitForm.CloseWaitForm()
                ' The error text is placed into the TXT_GuardarDocSAT message format.
                MessageBox.Show(String.Format(My.Resources.TXT_GuardarDocSAT, ex.Message), My.Resources.TXT_ErrorDeValidacion, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                If WaitForm.IsSplashFormVisible Then WaitForm.CloseWaitForm()
                WaitForm.Dispose()
                Me.SetProgramMessage(String.Empty)
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub


#End Region

End Class
