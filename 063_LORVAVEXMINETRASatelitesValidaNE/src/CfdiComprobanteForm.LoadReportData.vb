' Loads invoices for a period, together with their payment documents, into a master-detail grid,
' sets ribbon items from configuration and permissions, and imports selected grid rows into a
' Guardata project. LoadReportData queries invoices either by year and month (_mode 0) or by a
' date range (_mode 1). It then fetches the payments for their UUIDs, sorts and filters the rows,
' builds the PUE payment table and binds both tables, related by UUID, to the grid.
' ImportSelectedInvoices needs _guardataProjectId, which only ApplyGeneralConfig sets, so that
' configuration must run before any import can happen. The load and the import both use
' bEnableEvents as a reentrancy flag, clearing it while they work and restoring it in Finally.
Imports System.Text
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Lorvavex
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.FUNCIONES_GENERALES.FuncionesGlobales
Imports LORVAVEX.EVRERA.GLOBAL

Partial Public NotInheritable Class CfdiComprobanteForm
    Inherits eBookGeneralRibbonForm

#Region "Constantes y Atributos"

#End Region

#Region "Generales"
    ''' <summary>
    ''' Rebuilds the grid's data source. If bEnableEvents is already False, the call returns at
    ''' once, so a load requested while another load or an import holds the flag is dropped. Every
    ''' Exit Sub below still runs Finally, which resets the flag, the cursor and the wait form.
    ''' </summary>
    Private Sub LoadReportData()
        If Not bEnableEvents Then Return
        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim tablatempSOC As DataTable
            Dim mComprobanteBAL As CLS_ComprobanteBAL = New CLS_ComprobanteBAL With {.ConnectionString = CONFIG.SystemConnectionString}
            Dim objConfigGral As CLS_GeneralConfigInfo = (New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL).LoadGeneralConfiguracion()
            ' In case the splash form is not shown, the automatic one is launched
            If Not SplashScreenManager.IsSplashFormVisible Then
                SplashScreenManager.ShowWaitForm()
            End If
            SplashScreenManager.SetWaitFormCaption(My_Resources.Resources.MSG_INFO_INICIALIZANDO_COMPONENTES)
            SplashScreenManager.SetWaitFormDescription(My_Resources.Resources.MSG_INFO_ESPERA_MOMENTOS)
            Dim anio As Integer
            Dim mes As Integer
            ' In mode 0 the year and month both come from oVsita.EditValue: anio is its integer
            ' value and mes is what mm returns for its string form. A year of 2008 or earlier, or
            ' a month of zero or less, stops the load with a warning before any query runs.
            If _mode = 0 Then
                anio = _comprobantesPanel.oVsita.EditValue
                mes = mm(_comprobantesPanel.oVsita.EditValue.ToString())
                If anio <= 2008 Then
                    MessageBox.Show(My_Resources.Resources.frmRecepcionPagosPUE_msBoxSeleccionarUnPeriodo, My_Resources.Resources.frmRecepcionPagosPUE_msBoxTituloSeleccione, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                If mes <= 0 Then
                    MessageBox.Show(My_Resources.Resources.frmRecepcionPagosPUE_msBoxSeleccionarUnMes, My_Resources.Resources.frmRecepcionPagosPUE_msBoxTituloSeleccione, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            End If
            ' The mode-0 query runs only when the general configuration exists and has a positive
            ' Id; the invoice type argument is "F".
            If _mode = 0 Then
                If objConfigGral IsNot Nothing Then
                    If objConfigGral.Id > 0 Then
                        tablatempSOC = mComprobanteBAL.GetComprobantesTable3("F", anio, mes)
                    End If
                End If
            End If
            If _mode = 1 Then
                ' An empty start editor defaults to 1 Jan 2000 and an empty end editor to today,
                ' so an unset range covers everything from 2000 up to now.
                If _currentImport.pVsita.EditValue Is Nothing Then _currentImport.pVsita.DateTime = New Date(2000, 1, 1)
                If _currentImport.pVsitb.EditValue Is Nothing Then _currentImport.pVsitb.DateTime = Date.Now
                ' A start date later than the end date aborts the load before querying.
                If _currentImport.pVsita.DateTime > _currentImport.pVsitb.DateTime Then
                    MessageBox.Show(My_Resources.Resources.frmRecepcionPagosPUE_msBoxFechaInicialFechaFinal)
                    Exit Sub
                End If
                ' The upper bound sent is the day after pVsitb, so an end date of 15 March is
                ' passed as 16 March. Both dates go as short-date strings in the current culture's
                ' format, and the last argument is the first column of the row selected in pVsita.
                tablatempSOC = mComprobanteBAL.GetComprobantesTable3("F", _currentImport.pVsita.DateTime.ToShortDateString(), _currentImport.pVsitb.DateTime.AddDays(1).ToShortDateString(), _currentImport.pVsita.GetSelectedDataRow()(0))
            End If
            Dim listaUUIDs As String = String.Empty
            ' The UUIDs of the loaded invoices are turned into a single list string, which is used
            ' to fetch the payment comprobantes for exactly those invoices.
            listaUUIDs = mComprobanteBAL.GetListaUUIDsFact(tablatempSOC)
            Dim tablaPagos As DataTable = New CLS_RecepcionPagosBAL().GetComprobantesByUUIDs(listaUUIDs)
            Dim dvSOC As New DataView(tablatempSOC)
            ' Sorting and the optional filter go through a DataView. ToTable then copies only the
            ' matching rows, in sorted order, into a new table, so every later step sees that
            ' reduced set. The filter is applied only when ml() returns a non-empty string.
            dvSOC.Sort = StringResources.a(-254471692)
            If ml() <> String.Empty Then
                dvSOC.RowFilter = String.Format(StringResources.a(-254471722), ml())
            End If
            tablatempSOC = dvSOC.ToTable()
            ' The filtered invoice table is passed through RemoverSeriePago together with the
            ' payment table before the PUE rows are built.
            tablatempSOC = mComprobanteBAL.RemoverSeriePago(tablatempSOC, tablaPagos)
            ' sims carries the year and month only in mode 0, and ssds carries the date range only
            ' in mode 1, with the same one-day shift as the query. The unused pair is filled with
            ' empty strings, and GetPagoFacturasPUE also receives _mode.
            Dim sims As String() = {If(_mode = 0, CInt(_comprobantesPanel.oVsita.EditValue), String.Empty), If(_mode = 0, mm(_comprobantesPanel.oVsita.EditValue.ToString()), String.Empty)}
            Dim ssds(1) As String
            ssds(0) = If(_mode = 1, _currentImport.pVsita.DateTime.ToShortDateString(), String.Empty)
            ssds(1) = If(_mode = 1, _currentImport.pVsitb.DateTime.AddDays(1).ToShortDateString(), String.Empty)
            _invoiceTable = mComprobanteBAL.GetPagoFacturasPUE(_mode, tablatempSOC, tablaPagos, sims, ssds)

            ' The names matter: "soc" is how the master table is retrieved from the DataSet when
            ' the grid is bound.
            tablatempSOC.TableName = "soc"
            _invoiceTable.TableName = "RegPagosPUE"

            Dim ds As New DataSet("RECPagosPUE")
            ds.Tables.Add(tablatempSOC)
            ds.Tables.Add(_invoiceTable)

            ' Links each invoice row to the payment rows with the same UUID, which the grid can
            ' show as a master-detail view. With createConstraints False, no unique or foreign-key
            ' constraints are added, so a duplicate UUID in the invoices or a payment row with no
            ' matching invoice does not throw.
            Dim relSOC As New DataRelation("reldsSOC_cfdi", tablatempSOC.Columns(CollumnsName.CFDI.strUUId), _invoiceTable.Columns(CollumnsName.CFDI.strUUId), False)
            ds.Relations.Add(relSOC)

            nvGridRecepcionPagos.DataSource = ds.Tables("soc")
            nvGridRecepcionPagos.OptionsView.ColumnAutoWidth = False
            ' Select All is enabled whenever a data source has been assigned, even if the table
            ' has no rows.
            If Not IsNothing(nvGridRecepcionPagos.DataSource) Then
                rbiSelectAll.Enabled = True
            Else
                rbiSelectAll.Enabled = False
            End If
        Catch ex As Exception
            ' Any failure during the queries or the binding is reported here, and the grid keeps
            ' whatever source it had before.
            MessageBox.Show(String.Format(My_Resources.Resources.frmCambiosProvais_msboxError, ex.Message))
        Finally
            If SplashScreenManager.IsSplashFormVisible Then
                SplashScreenManager.CloseWaitForm()
            End If
            bEnableEvents = True
            Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' For each ribbon item link whose item name matches a component row for this form, the link's
    ''' visibility is set from that row's intVisible column. Links with no matching row keep their
    ''' current visibility. Visibility is set per link, so the same item placed in another group is
    ''' handled by its own link.
    ''' </summary>
    Private Sub ApplyItemVisibilityFromConfig()
        Dim fc As DataTable = New CLS_Configurar_Formulario_BAL().GetComponente(CollumnsName.Componentes.strNameRecepcionPagosPUE, CollumnsName.Componentes.strCaptionRecepcionPagosPUE)
        Dim ritem1 As DataRow()
        For Each ritem As RibbonPage In RibbonControl.Pages
            For Each grpobj As RibbonPageGroup In ritem.Groups
                Dim rg As RibbonPageGroupItemLinkCollection = grpobj.ItemLinks
                For i2 As Integer = 0 To rg.Count - 1
                    Dim brg As BarItem = rg(i2).Item
                    ritem1 = fc.Select(String.Format(StringResources.a(-254470391), brg.Name))
                    If Not ritem1 Is Nothing And ritem1.Length > 0 Then
                        rg(i2).Visible = ritem1(0)(CollumnsName.Componentes.intVisible)
                    End If
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Nothing is imported while _hasErrors is set, when no rows are selected, or when no Guardata
    ''' project id is configured. The outer Finally clears the selection on every path, including
    ''' those early returns.
    ''' </summary>
    Private Sub ImportSelectedInvoices(sender As Object, e As ItemClickEventArgs)
        Try
            If Not _hasErrors Then
                If Not _gridSelection Is Nothing AndAlso _gridSelection.SelectedCount > 0 AndAlso _guardataProjectId > 0 Then
                    ' Verificamos la Licencia del Sistema de Servicio cargo las Configuraciones
                    Dim bLProxy As New CLS_LicenseServiceProxy
                    bLProxy.LicenseServiceActive()
                    ' Obtenemos la Empresa del Servicio de Licencias
                    Dim projectInfo As CLS_ProjectInfo = New CLS_Project().GetProjectFromSys(_guardataProjectId)
                    If projectInfo Is Nothing Then
                        projectInfo = bLProxy.GetProject(_guardataProjectId)
                    End If
                    ' Obtenemos la cadana de conexion a GUARDATA
                    If projectInfo IsNot Nothing Then
                        ' The connection string is built from the project's eBook server, user,
                        ' password and database, and is kept in _connectionString for each
                        ' StartImportation call.
                        _connectionString = SqlHelper.BuildSQLConnectionString(projectInfo.EbookServer, projectInfo.EbookUser, projectInfo.EbookPassword, projectInfo.EbookDatabase)
                    End If
                    Dim objGuardata As New CLS_Interface2Guardata
                    If Not projectInfo Is Nothing AndAlso projectInfo.Id > 0 Then
                        ' The reentrancy check comes after the license and project lookups, so
                        ' those run even while another operation holds the flag. Exiting here
                        ' still passes through the outer Finally.
                        If Not bEnableEvents Then Exit Sub
                        bEnableEvents = False
                        Me.Cursor = Cursors.WaitCursor
                        Try
                            ' The prompt shows the number of selected rows; answering No skips the
                            ' whole import but still restores the flag and cursor.
                            If MessageBox.Show(String.Format(My_Resources.Resources.frmRecepcionPagosPUE_msBoxImportar, _gridSelection.SelectedCount), My_Resources.Resources.frmRecepcionPagosPUE_msBoxTituloImportar, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                Dim imported As Integer = 0
                                If Not SplashScreenManager.IsSplashFormVisible Then
                                    SplashScreenManager.ShowWaitForm()
                                End If
                                SplashScreenManager.SetWaitFormCaption(My_Resources.Resources.MSG_INFO_INICIALIZANDO_COMPONENTES)
                                _importLog = New StringBuilder
                                For i As Integer = 0 To _gridSelection.SelectedCount - 1
                                    ' For a row with a blank UUID, the full comprobante is loaded
                                    ' and VerificaUUID derives a UUID from its XML. That UUID is
                                    ' written back into the grid row, so the next check can see
                                    ' it.
                                    If String.IsNullOrEmpty((TryCast(_gridSelection.GetSelectedRow(i), DataRowView))(CollumnsName.CFDI.strUUId).ToString.Trim()) Then
                                        Dim lIdComprobante As Integer = (TryCast(_gridSelection.GetSelectedRow(i), DataRowView))(CollumnsName.CFDI.strComprobanteId)
                                        Dim lIdComprobanteBook As Integer = (TryCast(_gridSelection.GetSelectedRow(i), DataRowView))(CollumnsName.CFDI.strComprobanteBookId)
                                        Dim lFolioSeries As String = (TryCast(_gridSelection.GetSelectedRow(i), DataRowView))(CollumnsName.CFDI.strFolioSeries).ToString
                                        Dim objComprobante As New CLS_ComprobanteInfo() With {.Id = lIdComprobante, .ComprobanteBookId = lIdComprobanteBook, .FolioSeries = lFolioSeries}
                                        objComprobante = New CLS_ComprobanteBAL().GetComprobante(objComprobante)
                                        TryCast(_gridSelection.GetSelectedRow(i), DataRowView).Item(CollumnsName.CFDI.strUUId) = objGuardata.VerificaUUID(lIdComprobante, objComprobante.CFDXML.Trim())
                                    End If
                                    ' Only rows that now have a UUID, whether original or
                                    ' recovered, are imported; rows that are still blank are
                                    ' skipped with no message.
                                    If Not String.IsNullOrEmpty((TryCast(_gridSelection.GetSelectedRow(i), DataRowView))(CollumnsName.CFDI.strUUId).ToString.Trim()) Then
                                        SplashScreenManager.SetWaitFormCaption(String.Format(My_Resources.Resources.MSG_INFO_INICIANDO, i + 1, _gridSelection.SelectedCount))
                                        SplashScreenManager.SetWaitFormDescription(My_Resources.Resources.MSG_INFO_ESPERA_IMPORTACION)
                                        ' The running count in imported is handed to every call
                                        ' and is the number reported at the end when no messages
                                        ' were collected.
                                        Dim strResp As Hashtable = objGuardata.StartImportation((TryCast(_gridSelection.GetSelectedRow(i), DataRowView))(CollumnsName.CFDI.strUUId), _connectionString, SplashScreenManager, StringResources.a(-254455957), imported)
                                        ' A non-empty result is treated as messages, and each key
                                        ' with its value is appended to the log. An empty or
                                        ' Nothing result marks the row's Guardata column as 1, and
                                        ' DoEvents lets the form repaint between rows.
                                        If Not strResp Is Nothing AndAlso strResp.Keys.Count > 0 Then
                                            For Each Msg1 As String In strResp.Keys
                                                _importLog.AppendLine(String.Format(My_Resources.Resources.CFDI_IMPORT_REPORT_REG_MSG_FORMAT2, Msg1))
                                                _importLog.AppendLine(strResp.Item(Msg1) & My_Resources.Resources.CFDI_IMPORT_REPORT_REG_RESP_FORMAT)
                                            Next
                                        Else
                                            TryCast(_gridSelection.GetSelectedRow(i), DataRowView).Item(CollumnsName.CFDI.strGuardata) = 1
                                            System.Windows.Forms.Application.DoEvents()
                                        End If
                                    End If

                                Next
                                ' If any message was logged, the log is shown instead of the
                                ' imported count.
                                If Not String.IsNullOrEmpty(_importLog.ToString) Then
                                    MessageBox.Show(_importLog.ToString, My_Resources.Resources.MSG_INFO, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Else
                                    MessageBox.Show(String.Format(My_Resources.Resources.frmRecepcionPagosPUE_msgBoxImportados, imported), My_Resources.Resources.MSG_INFO, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If

                            End If
                        Catch ex As Exception
                            MessageBox.Show(String.Format(My_Resources.Resources.frmVerificadorCFDITIMBRADO_EXPcatch, ex.Message))
                        Finally
                            If SplashScreenManager.IsSplashFormVisible Then
                                SplashScreenManager.CloseWaitForm()
                            End If
                            bEnableEvents = True
                            Cursor = System.Windows.Forms.Cursors.Default
                        End Try
                    Else
                        ' A missing project or a non-positive project Id is raised here and shown
                        ' by the outer Catch as an information message.
                        Throw New Exception(My_Resources.Resources.frmRecepcionPagosPUE_EXPIddProjectExp)
                    End If
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, My_Resources.Resources.MSG_INFO, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Me._gridSelection.ClearSelection()
            ' The wait form is closed again here because the outer paths, such as the thrown
            ' project exception, bypass the inner Finally.
            If SplashScreenManager.IsSplashFormVisible Then
                SplashScreenManager.CloseWaitForm()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Index 0 of the permission array controls Help and View Detail, index 1 View Project, and
    ''' index 2 Export Direction and Import Project. If no permissions are returned, nothing is
    ''' changed.
    ''' </summary>
    Private Sub LoadPermissions()
        Try
            Dim permissionBL As CLS_PermissionBAL = New CLS_PermissionBAL()
            _userPermissions = permissionBL.GetUserPermissionsOverValidaNET
            If Not _userPermissions Is Nothing Then
                rbiAyuda.Visible = _userPermissions(0)
                ' IIf evaluates both branches and returns Object, which is then converted back to
                ' BarItemVisibility on assignment.
                rbiViewDetail.Visibility = IIf(_userPermissions(0), BarItemVisibility.Always, BarItemVisibility.Never)
                rbiExportDirection.Visibility = IIf(_userPermissions(2), BarItemVisibility.Always, BarItemVisibility.Never)

                rbiViewProject.Enabled = _userPermissions(1)
                rbiImportProject.Enabled = _userPermissions(2)

            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(My_Resources.Resources.frmCambiosProvais_msboxError, ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Configuramos esta pantall como Guardata 
    ''' </summary>
    Private Sub ApplyGeneralConfig()
        ' If the configuration is missing or its Id is not positive, neither the import group nor
        ' the ValidaNET button is touched, and _guardataProjectId keeps its value, so imports stay
        ' blocked. Errors are shown here and are not rethrown.
        Try
            Dim mDataMngr As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL()
            Dim mGeneralConfiguration As CLS_GeneralConfigInfo = mDataMngr.LoadGeneralConfiguracion
            If Not mGeneralConfiguration Is Nothing Then
                If mGeneralConfiguration.Id > 0 Then
                    If mGeneralConfiguration.IdGuardataProject > 0 Then
                        _guardataProjectId = mGeneralConfiguration.IdGuardataProject
                        rpgImportProject.Visible = True
                    End If
                    If mGeneralConfiguration.IsDigitalizadorValidaNET Then
                        rbiConfigValidaNET.Visibility = BarItemVisibility.Always
                    Else
                        rbiConfigValidaNET.Visibility = BarItemVisibility.Never
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(My_Resources.Resources.frmCambiosProvais_msboxError, ex.Message))
        End Try
    End Sub
#End Region
End Class
