' Gathers pending invoice cancellations for one or more configured companies into a single grid,
' and applies background-task progress messages to that grid. LoadConfiguration fills
' _cancelConfig with the company list, which LoadCancellations, ApplyProjectByRfc and
' GetProjectIdByRfc read. For each company, LoadCancellations calls ActivateProject to repoint the
' global CONFIG connection strings before querying, then merges all rows and details into one
' DataSet. The grid handlers colour rows, keep a single row selected and export to Excel.
' HandleBackgroundResponse drives the splash screen and writes status results back into bound
' DataRows, and it shares the bEnableEvents flag with ExportToExcel.
Imports System.ComponentModel
Imports DevExpress.Data
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.Controls
Imports LORVAVEX.EVRERA.DataAccess

Partial Public NotInheritable Class CancelacionResponseForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm


    ''' <summary>
    ''' Rows whose first checked column is blank get a salmon-to-seashell gradient. Rows in the
    ''' AceptacionCancelacion status whose timestamp is at least 24 hours old are then painted
    ''' yellow, which replaces any salmon set just before. Any exception, such as one from
    ''' converting a DBNull cell to Date, is swallowed, so the row keeps whatever appearance it
    ''' already had.
    ''' </summary>
    Private Sub HighlightPendingRows(sender As Object, e As RowStyleEventArgs)
        Try
            If String.IsNullOrWhiteSpace(gridView.GetRowCellValue(e.RowHandle, ResourceStrings.GetString(-1354072793).ToUpper()).ToString()) Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
            ' The status column holds the numeric value of eEstatusCancelacion, so both sides are
            ' compared as Integer.
            If CInt(gridView.GetRowCellValue(e.RowHandle, ResourceStrings.GetString(-1354075393).ToUpper())) = CInt(LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo.eEstatusCancelacion.AceptacionCancelacion) Then
                Dim HoraCancelacion As Date = gridView.GetRowCellValue(e.RowHandle,
                    ResourceStrings.GetString(-1354075637).ToUpper())
                Dim HoraActual = Now
                Dim tiempocancelado As TimeSpan = HoraActual.Subtract(HoraCancelacion)
                Dim Dias24 As TimeSpan = New TimeSpan(24, 0, 0)
                ' Worked example: a timestamp of 09:00 yesterday checked at 10:00 today gives 25
                ' hours, which is at least 24, so the row turns yellow; at 08:00 today it gives 23
                ' hours and the row keeps its colour.
                If (tiempocancelado >= Dias24) Then
                    e.Appearance.BackColor = Color.Yellow
                    e.Appearance.BackColor2 = Color.LightYellow
                    ' The text cell is filled only when it is empty, so a message already placed
                    ' there by LoadCancellations or HandleBackgroundResponse is kept.
                    If String.IsNullOrWhiteSpace(gridView.GetRowCellValue(e.RowHandle,
                            ResourceStrings.GetString(-1354080956)).ToString) Then
                        gridView.SetRowCellValue(e.RowHandle, ResourceStrings.GetString(-1354080956), ResourceStrings.GetString(-1354080938))
                    End If
                End If

            End If
        Catch
        End Try
    End Sub

    Private Sub ToggleFindPanel(sender As Object, e As ItemClickEventArgs)
        If gridView.IsFindPanelVisible Then gridView.HideFindPanel() Else gridView.ShowFindPanel()
    End Sub

    ''' <summary>
    ''' Turns any selection addition into a single selection: every selected row other than
    ''' e.ControllerRow is unselected. Other kinds of action, such as removals, pass through
    ''' untouched.
    ''' </summary>
    Private Sub LimitSelectionToLastRow(sender As Object,
            e As SelectionChangedEventArgs)
        Try
            If e.Action = CollectionChangeAction.Add Then
                Dim rows = gridView.GetSelectedRows
                For i As Integer = 0 To rows.Length - 1
                    Dim rx = rows(i)
                    If rx <> e.ControllerRow Then
                        gridView.UnselectRow(rx)
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on e.Response.StepCustom by matching it against resource strings. A step that
    ''' matches no case is ignored, and any exception inside a case is shown as a warning rather
    ''' than thrown back to the background task.
    ''' </summary>
    Private Sub HandleBackgroundResponse(sender As Object, e As CLS_BackgroundResponse)
        Dim strSTEP As String
        Dim dr, drx As DataRow
        Try
            strSTEP = e.Response.StepCustom
            Select Case strSTEP
                Case ResourceStrings.GetString(-1354080890)
                    MessageBox.Show(e.Response.StrValue, ResourceStrings.GetString(-1354089608), MessageBoxButtons.OK,
                        MessageBoxIcon.Exclamation)

                Case ResourceStrings.GetString(-1354080870)
                    MessageBox.Show(ResourceStrings.GetString(-1354083831), ResourceStrings.GetString(-1354089608), MessageBoxButtons.OK,
                        MessageBoxIcon.Information)

                Case ResourceStrings.GetString(-1354080785)
                    ' Events stay disabled from this splash-show step until the matching hide step
                    ' below, so ExportToExcel returns at once while the splash is up.
                    bEnableEvents = False
                    _loadingSplash.SetProgressValue(0)
                    _loadingSplash.Show(ResourceStrings.GetString(-1354100006), ResourceStrings.GetString(-1354083743))

                Case ResourceStrings.GetString(-1354080771)
                    _loadingSplash.Hide()
                    bEnableEvents = True

                Case ResourceStrings.GetString(-1354080821)
                    _loadingSplash.SetCaption(e.Response.MssgGral)
                    _loadingSplash.SetDescription(e.Response.MssgDet)
                    ' IntValue is used directly as the progress bar position for this step.
                    _loadingSplash.SetProgressValue(e.Response.IntValue)

                Case ResourceStrings.GetString(-1354083786)
                    MessageBox.Show(e.Response.StrValue, ResourceStrings.GetString(-1354089608), MessageBoxButtons.OK,
                        MessageBoxIcon.Information)

                Case ResourceStrings.GetString(-1354080806)
                    ' Obj must be a DataRow of the bound table; any other object is silently
                    ' ignored. Writing to the row updates the grid through binding.
                    dr = TryCast(e.Response.Obj, DataRow)
                    If dr IsNot Nothing Then dr(ResourceStrings.GetString(-1354080956)) = e.Response.StrValue

                Case ResourceStrings.GetString(-1354083802)
                    drx = TryCast(e.Response.Obj, DataRow)
                    If drx IsNot Nothing Then
                        ' The status code, its message and its display text are written together,
                        ' and the text comes from the same GetEstatusCancelacion call that
                        ' LoadCancellations uses, so all three stay consistent. For example, an
                        ' IntValue equal to AceptacionCancelacion later lets HighlightPendingRows
                        ' paint the row yellow once 24 hours have passed.
                        drx(ResourceStrings.GetString(-1354075393).ToUpper()) = e.Response.IntValue
                        drx(ResourceStrings.GetString(-1354080956)) = e.Response.StrValue
                        drx(ResourceStrings.GetString(-1354083763)) =
                            CLS_CancelacionCFDI.GetEstatusCancelacion(
                                CType(e.Response.IntValue,
                                    LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo.eEstatusCancelacion))
                    End If

            End Select
        Catch err As Exception
            MessageBox.Show(String.Format(ResourceStrings.GetString(-1354083745), err.Message), ResourceStrings.GetString(-1354089608), MessageBoxButtons.OK,
                MessageBoxIcon.Exclamation)
        End Try
    End Sub


    Private Sub ExportToExcel(sender As Object, e As ItemClickEventArgs)
        ' bEnableEvents acts as a re-entrancy guard, so a second click during an export or while
        ' the splash is visible does nothing. Finally restores the cursor and the flag even when
        ' the export throws.
        If Not bEnableEvents Then Return
        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Exports only when the grid is bound to data; an unbound grid produces no file and no
            ' message.
            If Me.grdPersonas IsNot Nothing AndAlso Me.grdPersonas.DataSource IsNot Nothing Then _
                LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(grdPersonas)
        Catch ex As Exception
            MessageBox.Show(String.Format(ResourceStrings.GetString(-1354083652), ex.Message), ResourceStrings.GetString(-1354089608), MessageBoxButtons.OK,
                MessageBoxIcon.Exclamation)
        Finally
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub


    Private Sub SaveGridLayoutOnClose(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            Dim dxLayout As New CLS_xtraGridControl
            ' The layout is saved per form name and TipoCancelacion, so each cancellation type
            ' keeps its own column layout. Any failure is swallowed so the form can still close.
            dxLayout.SaveDevexpressLayout(Me.Name, CStr(Me.TipoCancelacion), gridView)
        Catch
        End Try
    End Sub

#Region "Consulta y Carga de datos para el Grid"

    '''<summary>
    '''Obtiene la Tabla de Facturas de Cancelación
    '''</summary>
    '''<remarks>
    '''11/03/2020 - Se realiza la Implementación del Módulo en Multiempresas
    '''</remarks>
    Public Function LoadCancellations(bRecargaAutomatica As Boolean) As DataTable
        ' The result is built in a DataSet so that a master-detail relation can link the merged
        ' cancellation rows to their detail rows. Both tables begin with no columns and take their
        ' schema from the first table merged into them.
        Try
            Dim tblDataSet As New DataSet
            Dim tblDatos As New DataTable
            Dim tbldetalles As New DataTable
            For Each itemEmpresa As CancelacionConfigProjectsConfig In _cancelConfig.ProjectsConfig
                ' ActivateProject rewrites the global CONFIG connection strings, so the BAL must
                ' be created after it in order to query this company. When the loop ends, CONFIG
                ' still points at the last company in the list. A failed switch to a company
                ' other than the one already loaded skips that company.
                If Not Me.ActivateProject(itemEmpresa.ProjectId) AndAlso CStr(itemEmpresa.ProjectId) <> LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode Then Continue For
                Dim oFacturasCancelacionBAL = New CLS_FacturasCancelacion_BAL
                Dim tblInfoCancelacion As DataTable = Nothing
                ' Without grouped columns, every company runs the pending-cancellation query. With
                ' grouped columns, only companies whose RFC maps to a non-empty entry are queried;
                ' the rest leave tblInfoCancelacion as Nothing and add nothing.
                If _groupedColumns Is Nothing OrElse _groupedColumns.Count <= 0 Then
                    tblInfoCancelacion = oFacturasCancelacionBAL.GetCancelacionesPendientes(Me.TipoCancelacion, bRecargaAutomatica)
                ElseIf _groupedColumns.ContainsKey(itemEmpresa.RFC) AndAlso _groupedColumns(itemEmpresa.RFC) IsNot Nothing AndAlso _groupedColumns(itemEmpresa.RFC).Count > 0 Then
                    tblInfoCancelacion = oFacturasCancelacionBAL.GetCancelaciones(_groupedColumns(itemEmpresa.RFC))
                End If
                If tblInfoCancelacion IsNot Nothing Then
                    ' The three computed columns are added only when the query did not return
                    ' them, so tables from different companies merge with the same schema.
                    If Not tblInfoCancelacion.Columns.Contains(ResourceStrings.GetString(-1354083763)) Then _
                        tblInfoCancelacion.Columns.Add(ResourceStrings.GetString(-1354083763), GetType(String))
                    If Not tblInfoCancelacion.Columns.Contains(ResourceStrings.GetString(-1354080956)) Then _
                        tblInfoCancelacion.Columns.Add(ResourceStrings.GetString(-1354080956), GetType(String))
                    If Not tblInfoCancelacion.Columns.Contains(ResourceStrings.GetString(-1354083604)) Then _
                        tblInfoCancelacion.Columns.Add(ResourceStrings.GetString(-1354083604), GetType(Boolean))
                    ' Collects the distinct, non-null values of one column from this company's
                    ' rows, which are passed to GetCancelacionesDetails below.
                    Dim listTramites As New List(Of Integer)
                    ' This runs after ActivateProject, so the configuration read here belongs to
                    ' the company currently being processed.
                    Dim confEmpresa As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo = (New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL).LoadGeneralConfiguracion()
                    ' When a company is not in production, the StringResources grid column is
                    ' shown and grouped first. Nothing in this method ungroups it when a later
                    ' company is in production.
                    If Not confEmpresa.CFDIEnProduccion Then
                        StringResources.Visible = True
                        StringResources.Group()
                        StringResources.GroupIndex = 0
                    End If
                    For Each drv As DataRow In tblInfoCancelacion.Rows
                        If Not IsDBNull(drv(ResourceStrings.GetString(-1354102570).ToUpper())) Then
                            If Not listTramites.Contains(CInt(drv(ResourceStrings.GetString(-1354102570).ToUpper()))) Then _
                                listTramites.Add(CInt(drv(ResourceStrings.GetString(-1354102570).ToUpper())))
                        End If
                        Dim StatusCanStr As String = CLS_CancelacionCFDI.GetEstatusCancelacion(
                            CType(drv(ResourceStrings.GetString(-1354075393).ToUpper()),
                                LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo.eEstatusCancelacion))
                        drv(ResourceStrings.GetString(-1354083763)) = StatusCanStr
                        ' Rows whose first checked column is blank get a default text in the
                        ' message column, which HighlightPendingRows then leaves as it is.
                        If String.IsNullOrWhiteSpace(drv(ResourceStrings.GetString(-1354072793).ToUpper()).ToString()) Then _
                            drv(ResourceStrings.GetString(-1354080956)) = ResourceStrings.GetString(-1354083593)
                        ' Each row records its own company's production flag, because rows from
                        ' several companies end up in the same table.
                        drv(ResourceStrings.GetString(-1354083604)) = confEmpresa.CFDIEnProduccion
                    Next

                    ' DataTable.Merge appends these rows and adds any missing columns. If the
                    ' table carries a primary key, rows with matching keys overwrite each other
                    ' instead of being appended.
                    tblDatos.Merge(tblInfoCancelacion)
                    Dim tblDetallesEmpresa As DataTable = oFacturasCancelacionBAL.GetCancelacionesDetails(listTramites)
                    If tblDetallesEmpresa IsNot Nothing Then tbldetalles.Merge(tblDetallesEmpresa)
                End If
            Next
            tblDatos.TableName = ResourceStrings.GetString(-1354083551)
            tbldetalles.TableName = ResourceStrings.GetString(-1354083534)
            tblDataSet.Tables.Add(tblDatos)
            tblDataSet.Tables.Add(tbldetalles)

            ' The relation is created only when both key columns exist. For example, when no
            ' company returned rows, tblDatos has no columns and the relation is skipped. Passing
            ' False for createConstraints means detail rows without a matching parent do not
            ' throw.
            If tblDatos.Columns.Contains(ResourceStrings.GetString(-1354075489)) AndAlso
               tbldetalles.Columns.Contains(ResourceStrings.GetString(-1354076573)) Then
                Dim rel As New DataRelation(ResourceStrings.GetString(-1354076487), tblDatos.Columns(ResourceStrings.GetString(-1354075489)),
                        tbldetalles.Columns(ResourceStrings.GetString(-1354076573)), False)
                tblDataSet.Relations.Add(rel)
            End If
            ' Data columns that the grid view lacks are added as hidden GridColumns, so columns
            ' already configured, for example by a restored layout, keep their settings.
            For Each DCol As DataColumn In tblDataSet.Tables(ResourceStrings.GetString(-1354083551)).Columns
                Dim ClnX As GridColumn = gridView.Columns.ColumnByFieldName(DCol.ColumnName)
                If ClnX Is Nothing Then
                    ClnX = New GridColumn
                    ClnX.FieldName = DCol.ColumnName
                    ClnX.Caption = DCol.Caption
                    ClnX.Visible = False
                    gridView.Columns.Add(ClnX)
                End If
            Next
            Return tblDataSet.Tables(ResourceStrings.GetString(-1354083551))
        Catch ex As Exception
            ' Only the inner message is carried into the new exception, formatted with a resource
            ' template.
            Throw New Exception(String.Format(ResourceStrings.GetString(-1354083580), ex.Message))
        End Try
    End Function

#End Region

#Region "Funciones de Configuración Básica"

    ''' <summary>
    ''' Starts from a one-company list built from the current company's RFC and ProjectCode, then
    ''' replaces it with the config that LoadOrSaveFromFile returns for the formatted
    ''' _configFilePath. This throws when no company info can be read.
    ''' </summary>
    Public Sub LoadConfiguration()
        Dim infoCompania As CLS_CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo()
        If infoCompania Is Nothing Then Throw New Exception(ResourceStrings.GetString(-1354075107))
        _cancelConfig = New CLS_CancelacionConfig_Info
        _cancelConfig.ProjectsConfig = New List(Of CancelacionConfigProjectsConfig)
        _cancelConfig.ProjectsConfig.Add(New CancelacionConfigProjectsConfig() With _
                                              {.RFC = infoCompania.Rfc, .ProjectId = CInt(LORVAVEX.EVRERA.[GLOBAL].CONFIG.ProjectCode)})
        _cancelConfig = _cancelConfig.LoadOrSaveFromFile(String.Format(ResourceStrings.GetString(-1354095009), _configFilePath))
        ' With zero or one company in the loaded config, the list is rebuilt from the live
        ' company, so a single-company setup always uses the current RFC and ProjectCode rather
        ' than values read from the file.
        If _cancelConfig.ProjectsConfig.Count <= 1 Then
            _cancelConfig.ProjectsConfig.Clear()
            _cancelConfig.ProjectsConfig.Add(New CancelacionConfigProjectsConfig() With _
                                                  {.RFC = infoCompania.Rfc, .ProjectId = CInt(LORVAVEX.EVRERA.[GLOBAL].CONFIG.ProjectCode)})
        End If
        ' This check runs after the reset above, so it is true only when the file lists several
        ' companies.
        If _cancelConfig.ProjectsConfig.Count > 1 Then _cancelConfig.GeneralConfig.Attemps = 0
    End Sub

#End Region

#Region "Métodos para sobreescribir la configuración con la Licencia"

    ''' <summary>
    ''' Returns True only when a project with Id greater than 0 is found, and only then overwrites
    ''' the global CONFIG. The project is looked up first through CLS_Project.GetProjectFromSys and,
    ''' if that returns Nothing, through the license service. Any exception yields False, and CONFIG
    ''' may already be partly rewritten by then.
    ''' </summary>
    Public Function ActivateProject(projectId As Integer) As Boolean
        Try
            ' Ids of zero or below are rejected before any lookup.
            If projectId <= 0 Then Return False

            ' ***************************************************************************
            ' Feb/sep 2020.  A partir de esta fecha la consulta se hace de manera 
            ' directa a lic_projects.  Existen 2 métodos para hacerlo, BL Project y 
            ' LicenseServiceProxy.  Por el momento, se opta por usar BL Project
            ' dado que se reusa el (mismo) código.

            Dim licServ As New CLS_LicenseServiceProxy
            licServ.LicenseServiceActive()

            Dim o As New CLS_Project
            ' ***************************************************************************

            Dim p As CLS_ProjectInfo = o.GetProjectFromSys(projectId)

            If p Is Nothing Then p = licServ.GetProject(projectId)

            If p IsNot Nothing AndAlso p.Id > 0 Then
                With LORVAVEX.EVRERA.[GLOBAL].CONFIG
                    .DbSystem = p.EbookDatabase
                    .DbEstuder = p.EstuderDatabase
                    .DbPass = p.PasswordDatabase

                    .ProjectName = p.ConfigurationName
                    .LicenseSerial = p.LicenseSerial
                    .LicenseObjectId = p.LicenseObjectId

                    ' ProjectCode becomes the project Id as a string, which is the value
                    ' LoadCancellations compares with a company's ProjectId after a failed switch.
                    .ProjectCode = CStr(p.Id)

                    .SystemConnectionString = SqlHelper.BuildSQLConnectionString(p.EbookServer, p.EbookUser, _
                        p.EbookPassword, p.EbookDatabase)
                    .EstuderConnectionString = SqlHelper.BuildSQLConnectionString(p.EstuderServer, p.EstuderUser, _
                        p.EstuderPassword, p.EstuderDatabase)
                    .PassConnectionString = SqlHelper.BuildSQLConnectionString(p.PasswordServer, p.PasswordUser, _
                        p.PasswordPassword, p.PasswordDatabase)

                    ' The aliases map across: CONN_STRING_SIST takes the Estuder string, while
                    ' CONN_STRING_BOOK takes the system (eBook) string built above.
                    .CONN_STRING_SIST = .EstuderConnectionString
                    .CONN_STRING_PASS = .PassConnectionString
                    .CONN_STRING_BOOK = .SystemConnectionString
                End With
                Return True
            End If
        Catch
        End Try
        Return False
    End Function

#End Region

    ''' <summary>
    ''' Activates the project of the company whose RFC matches exactly. When no company matches, it
    ''' throws, choosing one resource message when several companies are configured and another when
    ''' there is only one; both messages are formatted with the RFC.
    ''' </summary>
    Private Sub ApplyProjectByRfc(rfcEmpresa As String)
        Dim empresa As CancelacionConfigProjectsConfig = _cancelConfig.ProjectsConfig.Find(Function(obj) obj.RFC = rfcEmpresa)
        If empresa IsNot Nothing Then
            Me.ActivateProject(empresa.ProjectId)
            Exit Sub
        End If
        If _cancelConfig.ProjectsConfig.Count > 1 Then
            Throw New Exception(String.Format(ResourceStrings.GetString(-1354083478), rfcEmpresa))
        Else
            Throw New Exception(String.Format(ResourceStrings.GetString(-1354083426), rfcEmpresa))
        End If
    End Sub

    ''' <summary>
    ''' Se crea la Interfaz para hacer referencia en la Capa de Negocios para Generar el XML de Cancelación
    ''' </summary>
    Private Sub InitializeInvoiceFunctions(ByRef singleCancelacionBal As CLS_CancelacionCFDI)
        ' Each call attaches new CLS_Invoices and CLS_Interface2Guardata instances, so separate
        ' cancellation objects never share them.
        Dim capaNegocio As New CLS_Invoices()
        Dim interfaz2Guardata As New CLS_Interface2Guardata()

        singleCancelacionBal.InvoiceFunctions = capaNegocio
        singleCancelacionBal.Interface2Guardata = interfaz2Guardata
    End Sub

    Private Function GetProjectIdByRfc(rfc As String) As Integer
        ' When no company has this RFC, Find returns Nothing and reading ProjectId throws a
        ' NullReferenceException instead of returning a default value.
        Return _cancelConfig.ProjectsConfig.Find(Function(obj) obj.RFC = rfc).ProjectId
    End Function
End Class
