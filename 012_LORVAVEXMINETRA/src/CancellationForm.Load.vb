' Drives a DevExpress ribbon form that lists invoice cancellations of one cancellation type across
' the configured projects. Loading reads the configuration, refreshes each active project's data,
' fills the grid and indexes row UUIDs by RFC in _groupedFields. The consult handler queries
' responses project by project, merges the UUIDs each business object reports into the same index,
' reloads the grid and then applies any pending changes. The open handler opens the satellite
' document for a single selected row. Every handler is guarded by bEnableEvents, which is cleared
' on entry and restored in Finally, so events raised during work are ignored.
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.Controls
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports DevExpress.XtraSplashScreen
Imports DevExpress.Utils

Partial Public NotInheritable Class CancellationForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Atributos"
#End Region

#Region "Atributos independientes del modulo"

#End Region

#Region "Atributos para BackgroundTask"

#End Region

#Region "Propiedades"
    ''' <summary>
    ''' Each Get/Set pair wraps a private field of the partial class. The cancellation type read
    ''' here decides grid captions, grouping, which buttons show and which business-layer calls the
    ''' handlers make.
    ''' </summary>
    Public Function GetCancelationType() As CLS_FacturasCancelacion_Info.eTipoCancelacion
        Return _cancelationType
    End Function

    Public Sub SetCancelationType(ByVal value As CLS_FacturasCancelacion_Info.eTipoCancelacion)
        _cancelationType = value
    End Sub

    Public Function GetSelectedRfc() As String
        Return _selectedRfc
    End Function

    Public Sub SetSelectedRfc(ByVal value As String)
        _selectedRfc = value
    End Sub

    ''' <summary>
    ''' GetViewMode and SetViewMode read and write _pendingCount. Load and the consult handler reset
    ''' it to 0, and the consult handler sets it to 1 after it applies pending changes.
    ''' </summary>
    Public Function GetViewMode() As Integer
        Return _pendingCount
    End Function

    Public Sub SetViewMode(ByVal value As Integer)
        _pendingCount = value
    End Sub

    ''' <summary>
    ''' Returns the dictionary itself rather than a copy. The consult handler's Finally block
    ''' iterates it and then clears it through this getter.
    ''' </summary>
    Public Function GetPendingChanges() As Dictionary(Of String, String)
        Return _parameterValues
    End Function

    Public Sub SetPendingChanges(ByVal value As Dictionary(Of String, String))
        _parameterValues = value
    End Sub

    Public Function GetCurrentProjectId() As String
        Return _currentProjectId
    End Function

    Public Sub SetCurrentProjectId(ByVal value As String)
        _currentProjectId = value
    End Sub
#End Region

#Region "Eventos Layout"
    ''' <summary>
    ''' Runs only while bEnableEvents is True. The flag is cleared for the whole load and restored
    ''' in Finally, even when loading throws.
    ''' </summary>
    Private Sub HandleFormLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            SetSelectedRfc(String.Empty)
            SetViewMode(0)
            Try
                FormNameBarStaticItem.Caption = Name
                _loadingSplash = New CTRL_LoadingSplash(Me, CTRL_LoadingSplash.eLoadingType.LoadingImage, HorzAlignment.Center)

                _backgroundCallback = New CLS_BackgroundCallBack()
                ' The background callback is wired before the configuration loads, so responses
                ' raised during loading reach HandleBackgroundResponse.
                AddHandler _backgroundCallback.GralCallBack, AddressOf HandleBackgroundResponse

                LoadConfiguration()

                If Not (_cancelConfig Is Nothing) AndAlso Not (_cancelConfig.ProjectsConfig Is Nothing) Then
                    ' One project appends its RFC to the title, for example " - ABC123" for RFC
                    ' ABC123. Several projects append a fixed placeholder. An empty list, or a
                    ' missing configuration, leaves the title unchanged.
                    If _cancelConfig.ProjectsConfig.Count = 1 Then
                        Text &= String.Format(" - {0}", _cancelConfig.ProjectsConfig(0).RFC)

                    ElseIf _cancelConfig.ProjectsConfig.Count > 1 Then
                        Text &= " - <Varios RFCs>"

                    End If
                End If

                ' Client-pending sets its caption and groups by gcProveedor. Supplier-pending
                ' groups by gcCliente and hides the ribbon consult item. Any other type keeps the
                ' designer defaults.
                Select Case GetCancelationType()

                    Case CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente
                        GridView1.ViewCaption = "Facturas por Cancelar"

                        gcProveedor.GroupIndex = 0
                        gcProveedor.Group()

                    Case CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor
                        GridView1.ViewCaption = "Cancelaciones solicitadas"

                        gcCliente.GroupIndex = 0
                        gcCliente.Group()
                        bbiConsultarRespuestas.Visibility = BarItemVisibility.Never

                End Select


                xtraTabCFDI.Text = "Resultado consulta en ERP " & ReadLastVerify()
                ' The standalone button follows a different rule from the ribbon item. It is
                ' hidden only for client-pending, while the ribbon item is hidden only for
                ' supplier-pending.
                btnConsultarRespuestas.Visible = GetCancelationType() <> CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente

                For Each ObjProjectConfig As CancelacionConfigProjectsConfig In _cancelConfig.ProjectsConfig

                    ' A project is skipped only when activation fails and its id also differs from
                    ' the global ProjectCode. The globally selected project is therefore processed
                    ' even if ActivateProject returns False.
                    If Not ActivateProject(ObjProjectConfig.ProjectId) AndAlso CStr(ObjProjectConfig.ProjectId) <> LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode Then Continue For
                    SetCurrentProjectId(CStr(ObjProjectConfig.ProjectId))

                    ' For supplier-pending, each processed project's vouchers are refreshed before
                    ' the grid loads. An empty DataSource lets the business object autocomplete
                    ' them; otherwise ProcessCancellations reads the configured source.
                    If GetCancelationType() = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor Then
                        Dim objBal As New CLS_CancelacionCFDI()
                        ' AttachInterfaces is called on every new CLS_CancelacionCFDI before any
                        ' of its methods run, here and in the consult handler.
                        AttachInterfaces(objBal)

                        If String.IsNullOrEmpty(_cancelConfig.GeneralConfig.DataSource) Then
                            objBal.AutoCompletarInformacionComprobantes()

                        Else
                            ProcessCancellations(_cancelConfig.GeneralConfig.DataSource)

                        End If
                    End If

                Next

                ' After the grid is bound, each DataTable row with a UUID is added to
                ' _groupedFields under its RFC. The consult handler later extends this index.
                GridControl1.DataSource = LoadCancellations(True)
                If Not GridControl1.DataSource Is Nothing Then
                    Dim data As DataTable = TryCast(GridControl1.DataSource, DataTable)
                    If Not data Is Nothing Then
                        For Each row As DataRow In data.Rows

                            ' Columns are looked up by the upper-cased name of a control. The RFC
                            ' key comes from the xtraTabCFDI column for client-pending and from
                            ' the xtraTabErroresEmision column otherwise. Rows (A,u1) and (A,u2)
                            ' give _groupedFields(A) = [u1, u2]. Unlike the consult handler, this
                            ' step does not skip UUIDs already in the list.
                            Dim RFC As String = row.Item(If(GetCancelationType() = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente, xtraTabCFDI.Name, xtraTabErroresEmision.Name).ToUpper).ToString()
                            Dim UUID As String = row.Item(xtraTabUUID.Name.ToUpper()).ToString()

                            ' A DBNull or blank UUID skips the row, so no empty entries reach the
                            ' index. The UUID text was already read above, where DBNull converts
                            ' to an empty string.
                            If Not IsDBNull(row.Item(xtraTabUUID.Name.ToUpper)) AndAlso Not String.IsNullOrWhiteSpace(row.Item(xtraTabUUID.Name.ToUpper())) Then
                                If _groupedFields.ContainsKey(RFC) Then
                                    _groupedFields(RFC).Add(UUID)
                                Else
                                    _groupedFields.Add(RFC, New List(Of String) From {UUID})
                                End If
                            End If
                        Next
                    End If
                End If

                ' Layout restore sits in its own empty Catch. A failed restore leaves the designer
                ' layout and does not abort the load.
                Try
                    Dim xtraGridControlBAL As New CLS_xtraGridControl
                    xtraGridControlBAL.RestoreDevexpressLayout(Name, GetCancelationType(), GridView1)

                Catch : End Try
            Catch ex As Exception
                ' Any other failure is reported here. The form stays open with whatever was loaded
                ' before the exception.
                MessageBox.Show(String.Format("Error al cargar: {0}", ex.Message), StringsCancelaNETWinExe.WMBanner,
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                Cursor = Cursors.Default
                bEnableEvents = True

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Uses the same bEnableEvents guard as load. The wait form is created here but shown only
    ''' after the user confirms.
    ''' </summary>
    Private Sub HandleCancelationRequestClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiConsultarRespuestas.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            SetViewMode(0)
            SetSelectedRfc(String.Empty)

            Dim xwaitSplashManager As New SplashScreenManager(Me, GetType(WaitForm1), True, False)

            Try
                ' Filled only for client-pending, mapping each selected RFC to its UUIDs. For
                ' supplier-pending it stays empty and every project is queried.
                Dim asociacionUUIDporRFC As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))
                If (GetCancelationType() = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente) Then
                    Dim data As DataTable = TryCast(GridControl1.DataSource, DataTable)
                    ' Every early Return still runs the Finally block, which applies pending
                    ' changes, refreshes the view and disposes the splash manager.
                    If (data Is Nothing OrElse data.Rows.Count <= 0) Then
                        If xwaitSplashManager.IsSplashFormVisible Then
                            xwaitSplashManager.CloseWaitForm()
                        End If

                        MessageBox.Show("No hay informaci" & ChrW(243) & "n identificada para ejecutar la consulta con el PAC.", StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        Return
                    End If

                    Dim listId As New List(Of Integer)()

                    ' GetSelectedRows returns row handles that include group rows. Those are
                    ' dropped so that only data rows are read.
                    Dim selectedRows As Integer() = GridView1.GetSelectedRows()
                    For i As Integer = 0 To selectedRows.Length - 1
                        Dim currentRow = selectedRows(i)
                        If Not GridView1.IsGroupRow(currentRow) Then listId.Add(currentRow)
                    Next

                    If listId.Count <= 0 Then
                        If xwaitSplashManager.IsSplashFormVisible Then
                            xwaitSplashManager.CloseWaitForm()
                        End If

                        MessageBox.Show("No hay registros identificados para mandar a consultar a el PAC.", StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        Return
                    End If

                    For Each identifier As Integer In listId
                        Dim xid As Integer = GridView1.GetRowCellValue(identifier, colID.Name.ToUpper())
                        Dim xclient As String = GridView1.GetRowCellValue(identifier, xtraTabCliente.Name.ToUpper())
                        Dim xse As String = GridView1.GetRowCellValue(identifier, xtraTabSubEmpresa.Name.ToUpper())
                        Dim rfc As String = GridView1.GetRowCellValue(identifier, xtraTabCFDI.Name.ToUpper())

                        ' Each selected row must have 6 in its ID column. The first row that fails
                        ' aborts the whole query, with a message naming its client and
                        ' sub-company, and no project is contacted.
                        If Not xid = 6 Then
                            MessageBox.Show(String.Format("No es posible ejecutar la consulta sobre el siguiente documento: '{0}-{1}'" & vbNewLine & vbNewLine &
                                                          "Solo es posible ejecutar la acci" & ChrW(243) & "n con " &
                                                          "documentos a los que el PAC les haya devuelto una respuesta v" & ChrW(225) & "lida, recuerde ejecutar la acci" &
                                                          ChrW(243) & "n que corresponda sobre facturas canceladas sin " & ChrW(237) & "tem asociado.", xclient, xse), StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                            Return
                        End If

                        Dim subempresaUUID As String = GridView1.GetRowCellValue(identifier, xtraTabUUID.Name.ToUpper()).ToString()

                        ' Rows (R1,u1), (R1,u2) and (R2,u3) give {R1: [u1, u2], R2: [u3]}. This
                        ' map feeds the per-project call below.
                        If asociacionUUIDporRFC.ContainsKey(rfc) Then
                            asociacionUUIDporRFC(rfc).Add(subempresaUUID)
                        Else
                            asociacionUUIDporRFC.Add(rfc, New List(Of String) From {subempresaUUID})
                        End If
                    Next
                End If

                ' Any answer other than Yes returns without querying. The Finally block still
                ' runs.
                If MessageBox.Show(String.Format("Se procederá a consultar respuestas de {0} pendientes." & vbNewLine & vbNewLine & "Presione el boton ""Si"" para continuar.", ""), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
                    Return
                End If

                xwaitSplashManager.ShowWaitForm()
                xwaitSplashManager.SetWaitFormCaption("Consultando respuestas")
                xwaitSplashManager.SetWaitFormDescription("esto puede tardar unos minutos...")
                SetProgramMessage("Consultando Respuestas...")

                ' One list is shared by every project's call, so the results for all projects
                ' accumulate in it.
                Dim listaCancelados As List(Of String) = New List(Of String)()
                For Each proyecto As CancelacionConfigProjectsConfig In _cancelConfig.ProjectsConfig
                    ' For client-pending, a project whose RFC has no selected UUIDs is skipped.
                    ' This guarantees the dictionary lookup in the client-pending call finds its
                    ' key.
                    If GetCancelationType() = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente AndAlso Not asociacionUUIDporRFC.ContainsKey(proyecto.RFC) Then
                        Continue For
                    End If
                    If Not ActivateProject(proyecto.ProjectId) AndAlso CStr(proyecto.ProjectId) <> LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode Then Continue For
                    SetCurrentProjectId(CStr(proyecto.ProjectId))
                    Dim objBal As New CLS_CancelacionCFDI()
                    AttachInterfaces(objBal)

                    Select Case GetCancelationType()
                        Case CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente
                            objBal.ConsultarRespuestasPendientesDeClientes(0, listaCancelados, asociacionUUIDporRFC(proyecto.RFC), True)
                        Case CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor
                            ' Supplier-pending queries every pending response for the project. It
                            ' then refreshes vouchers the same way the load step does.
                            objBal.ConsultarRespuestasPendientesAProveedores(listaCancelados, True)

                            If String.IsNullOrEmpty(_cancelConfig.GeneralConfig.DataSource) Then
                                objBal.AutoCompletarInformacionComprobantes()
                            Else
                                ProcessCancellations(_cancelConfig.GeneralConfig.DataSource)

                            End If
                    End Select

                    ' UUIDs reported by the business object are merged into _groupedFields under
                    ' the project's RFC. Ones already listed are skipped, so repeated queries do
                    ' not duplicate entries.
                    If objBal.LastConsultedUUIDs IsNot Nothing Then
                        For Each uuid As String In objBal.LastConsultedUUIDs
                            If _groupedFields.ContainsKey(proyecto.RFC) Then
                                If Not _groupedFields(proyecto.RFC).Contains(uuid) Then
                                    _groupedFields(proyecto.RFC).Add(uuid)
                                End If
                            Else
                                _groupedFields.Add(proyecto.RFC, New List(Of String) From {uuid})
                            End If
                        Next
                    End If
                Next

                ' The reload argument is True only for supplier-pending, matching the True the
                ' load handler passes. The tab caption is then refreshed with the latest
                ' verification.
                GridControl1.DataSource = LoadCancellations(GetCancelationType() = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor)
                GridView1.BestFitColumns()
                xtraTabCFDI.Text = "Resultado consulta en ERP " & ReadLastVerify()
                If xwaitSplashManager.IsSplashFormVisible Then
                    xwaitSplashManager.CloseWaitForm()
                End If

                MessageBox.Show("Se actualizan los registros consultados correctamente", StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

            Catch ex As Exception
                If xwaitSplashManager.IsSplashFormVisible Then
                    xwaitSplashManager.CloseWaitForm()
                End If

                MessageBox.Show(ex.Message, StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                ' When pending changes exist, each key/value pair goes to RunExternalTool, but
                ' only when the DataSource upper-cased equals QUERY_LECTURA_MICROSIP. The
                ' dictionary is cleared and view mode set to 1 whether or not the tool ran.
                If GetPendingChanges().Count > 0 Then
                    If _cancelConfig.GeneralConfig.DataSource.ToUpper = QUERY_LECTURA_MICROSIP Then
                        For Each kvp As KeyValuePair(Of String, String) In GetPendingChanges()
                            RunExternalTool(kvp.Key, kvp.Value)
                        Next
                    End If
                    GetPendingChanges().Clear()
                    SetViewMode(1)
                End If

                ' Runs on every exit path, including validation returns, a declined confirmation
                ' and errors, so the view always reflects the latest state.
                RefreshCancellationView()

                If xwaitSplashManager.IsSplashFormVisible Then
                    xwaitSplashManager.CloseWaitForm()
                End If
                ' The splash manager is created on each click and disposed here, after any visible
                ' wait form is closed.
                xwaitSplashManager.Dispose()

                SetProgramMessage(String.Empty)
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the document for exactly one selected data row. It shares the reentrancy guard and
    ''' cleanup pattern of the consult handler.
    ''' </summary>
    Private Sub HandleOpenInvoiceClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)

        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Dim xwaitSplashManager As New SplashScreenManager(Me, GetType(WaitForm1), True, False)

            Try
                SetProgramMessage("")

                Dim listId As New List(Of Integer)()

                Dim selectedRows As Integer() = GridView1.GetSelectedRows()
                For i As Integer = 0 To selectedRows.Length - 1
                    Dim currentRow = selectedRows(i)
                    If Not GridView1.IsGroupRow(currentRow) Then listId.Add(currentRow)
                Next

                ' Zero data rows and more than one data row both stop here, so listId(0) below
                ' always exists and is the only row.
                If listId.Count <= 0 Then
                    If xwaitSplashManager.IsSplashFormVisible Then
                        xwaitSplashManager.CloseWaitForm()
                    End If

                    MessageBox.Show("", StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Return
                End If

                If listId.Count > 1 Then
                    If xwaitSplashManager.IsSplashFormVisible Then
                        xwaitSplashManager.CloseWaitForm()
                    End If

                    MessageBox.Show("", StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Return
                End If

                xwaitSplashManager.ShowWaitForm()
                xwaitSplashManager.SetWaitFormCaption("Consultando respuestas")
                xwaitSplashManager.SetWaitFormDescription("")

                Dim selectedRow As Integer = listId(0)
                Dim uuid As String = CStr(GridView1.GetRowCellValue(selectedRow, xtraTabUUID.Name.ToUpper()))
                Dim documentId As String = CStr(GridView1.GetRowCellValue(selectedRow, ""))
                ' The RFC column is chosen the same way as in the load handler. SelectProject(rfc)
                ' runs before the general configuration is read.
                Dim rfc As String = CStr(GridView1.GetRowCellValue(selectedRow, If(GetCancelationType() = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente, xtraTabCFDI.Name, xtraTabErroresEmision.Name).ToUpper()))
                SelectProject(rfc)

                ' The general configuration is loaded anew on each click. Only its Guardata
                ' project id is used, as the single entry in the satellite map.
                Dim generalConfig As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                Dim satelites As New Dictionary(Of SatelliteModule.SatelliteKind, Integer)()
                satelites.Add(SatelliteModule.SatelliteKind.Guardata, generalConfig.IdGuardataProject)

                If xwaitSplashManager.IsSplashFormVisible Then
                    xwaitSplashManager.CloseWaitForm()
                End If

                ' The wait form closes before the document opens. documentId goes through CInt, so
                ' a non-numeric value throws into the Catch below. The kind passed is 3 for
                ' client-pending and 2 otherwise, cast to SatelliteKind.
                SatelliteModule.OpenSatelliteDocument(satelites, uuid, CInt(documentId), CType(If(GetCancelationType() = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente, 3, 2), SatelliteModule.SatelliteKind), True)

            Catch ex As Exception
                If xwaitSplashManager.IsSplashFormVisible Then
                    xwaitSplashManager.CloseWaitForm()
                End If

                MessageBox.Show(String.Format("", ex.Message), StringsCancelaNETWinExe.WMBanner, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                If xwaitSplashManager.IsSplashFormVisible Then
                    xwaitSplashManager.CloseWaitForm()
                End If
                xwaitSplashManager.Dispose()

                SetProgramMessage(String.Empty)
                ' The guard and cursor are restored last, after the splash manager is disposed,
                ' whether the document opened or not.
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

#End Region

End Class
