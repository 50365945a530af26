' Loads cancellation records for one or more configured projects into a grid, styles and limits
' grid selection, and reacts to progress messages from a background cancellation task.
' LoadConfiguration builds the project list that LoadCancellations walks. ActivateProject repoints
' the global connection settings before each project's queries run, so every query below it reads
' from the project just activated. bEnableEvents is shared state: the FTPS progress messages clear
' and restore it, and the Excel export checks it before running. Responses from the background
' task update the same DataRow objects that the grid shows.
Imports System.ComponentModel
Imports DevExpress.XtraGrid.Columns
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.EVRERA.Controls

Partial Public NotInheritable Class CancellationForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Runs for each grid row as it is drawn. A row with no cancellation start time is shown in
    ''' salmon. A row whose cancellation is still in process is shown in yellow once at least 24
    ''' hours have passed since its start time. For example, a start of 10:00 yesterday checked at
    ''' 11:00 today gives 25 hours, which is at least 24, so the row turns yellow. Any exception is
    ''' swallowed, so a row whose start time is blank or cannot be converted keeps the colour
    ''' already set.
    ''' </summary>
    Private Sub HighlightOverdueRows(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs)
        Dim _Facha As Date
        Dim _Hora As Date

        Try
            ' The grid field names are matched in upper case, so "HoraInicioCanc" becomes
            ' "HORAINICIOCANC".
            If String.IsNullOrWhiteSpace(GridView1.GetRowCellValue(e.RowHandle, "HoraInicioCanc".ToUpper).ToString) Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If

            If CInt(GridView1.GetRowCellValue(e.RowHandle, "estcancelacion".ToUpper)) = CInt(LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso) Then
                _Facha = CDate(GridView1.GetRowCellValue(e.RowHandle, "HoraInicioCanc".ToUpper))
                _Hora = Now

                If _Hora.Subtract(_Facha) >= New TimeSpan(24, 0, 0) Then
                    e.Appearance.BackColor = Color.Yellow
                    e.Appearance.BackColor2 = Color.LightYellow

                    ' The message is written only when Mssg is blank, so a message already
                    ' received from the background task is not overwritten.
                    If String.IsNullOrWhiteSpace(GridView1.GetRowCellValue(e.RowHandle, "Mssg").ToString) Then
                        GridView1.SetRowCellValue(e.RowHandle, "Mssg", "La cancelación se encuentra en un Estatus que no ha cambiado en mas de 24 horas, por favor vuelva a consultar su estatus")
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the grid's find panel if it is hidden and hides it if it is shown.
    ''' </summary>
    Private Sub ToggleFindPanel(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        If GridView1.IsFindPanelVisible Then
            GridView1.HideFindPanel()
        Else
            GridView1.ShowFindPanel()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the grid to a single selected row. When a row is added, every other selected row is
    ''' unselected. Those unselect calls raise Remove actions, which this check ignores, so the
    ''' handler does not recurse.
    ''' </summary>
    Private Sub LimitRowSelection(sender As Object, e As DevExpress.Data.SelectionChangedEventArgs)
        Try
            If e.Action = CollectionChangeAction.Add Then
                For Each rowHandler As Integer In GridView1.GetSelectedRows
                    If Not (rowHandler = e.ControllerRow) Then GridView1.UnselectRow(rowHandler)
                Next
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Acts on each progress message by its StepCustom key, and ignores any key not listed. The
    ''' FTPS steps must come in order: ObteniendoCanceladoFTPS opens the splash and turns off
    ''' bEnableEvents, the Details steps update the splash, and FTPSTerminado hides the splash and
    ''' turns events back on.
    ''' </summary>
    Private Sub HandleBackgroundResponse(sender As Object, backgroundResponse As LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponse)
        Try
            Select Case backgroundResponse.Response.StepCustom
                Case "Invoices.Cancelacion.Error"
                    MessageBox.Show(backgroundResponse.Response.StrValue,
                                    "Aviso",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Exclamation)
                Case "Invoices.Cancelacion.Iniciada"
                    MessageBox.Show("Inicia proceso de cancelación del FTPS y lectura de pendientes a cancelar",
                                    "Aviso",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                Case "Invoices.Cancelacion.ObteniendoCanceladoFTPS"
                    ' While this is False, ExportToExcel does nothing.
                    Me.bEnableEvents = False
                    _loadingSplash.SetProgressValue(0)
                    _loadingSplash.Show("Realizando validación contra FTPS...", "Por favor espere")
                Case "Invoices.Cancelacion.FTPSTerminado"
                    _loadingSplash.Hide()
                    Me.bEnableEvents = True
                Case "Invoices.Cancelacion.ObteniendoCanceladoFTPS.Details"
                    Me._loadingSplash.SetCaption(backgroundResponse.Response.MssgGral)
                    Me._loadingSplash.SetDescription(backgroundResponse.Response.MssgDet)
                    Me._loadingSplash.SetProgressValue(backgroundResponse.Response.IntValue)
                ' Response.Obj carries the grid's own DataRow, so writing to it updates the
                ' visible row directly. A non-DataRow object is ignored.
                Case "Invoices.Cancelacion.RowSummary.Details"
                    Dim _drSummary As DataRow = TryCast(backgroundResponse.Response.Obj, DataRow)

                    If _drSummary IsNot Nothing Then
                        _drSummary("Mssg") = backgroundResponse.Response.StrValue
                    End If
                Case "Invoices.Cancelacion.RowCancelacion.Details"
                    Dim _drCancelacion As DataRow = TryCast(backgroundResponse.Response.Obj, DataRow)

                    If _drCancelacion IsNot Nothing Then
                        _drCancelacion("estcancelacion".ToUpper) = backgroundResponse.Response.IntValue
                        _drCancelacion("Mssg") = backgroundResponse.Response.StrValue
                        ' The status text is derived from the same integer that was just stored,
                        ' so the code column and the text column stay in step.
                        _drCancelacion("estado") = CLS_CancelacionCFDI.GetEstatusCancelacion(backgroundResponse.Response.IntValue)
                    End If
                Case "Invoices.Info.Cancelacion"
                    MessageBox.Show(backgroundResponse.Response.StrValue,
                                   "Aviso",
                                   MessageBoxButtons.OK,
                                   MessageBoxIcon.Information)
            End Select
        Catch ex As Exception
            MessageBox.Show($"Crítical error {ex.Message}",
                             "Aviso",
                             MessageBoxButtons.OK,
                             MessageBoxIcon.Exclamation)
        End Try
    End Sub
    ''' <summary>
    ''' bEnableEvents works as a guard against running this twice at once, and it also blocks export
    ''' while the FTPS validation is running. The Finally block restores the cursor and the flag
    ''' even when the export fails.
    ''' </summary>
    Private Sub ExportToExcel(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                If Me.gridControl1 IsNot Nothing Then
                    If Me.gridControl1.DataSource IsNot Nothing Then
                        CLS_Excel.ExportAndOpenExcelFile(Me.gridControl1)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show($"No se pudo exportar la información [{ex.Message}]",
                                "Aviso",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Warning)
            Finally
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Saves the grid layout under a key made from the form name and the cancellation type, so each
    ''' type keeps its own layout. Errors are swallowed so that they never stop the form from
    ''' closing.
    ''' </summary>
    Private Sub SaveGridLayout(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            Dim obj_xtGrid As New CLS_xtraGridControl
            obj_xtGrid.SaveDevexpressLayout(Me.Name, CStr(GetCancelationType()), GridView1)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Runs once the form is first shown. External tools run only when the data source is "MANUAL".
    ''' In every case with pending items, the pending items are cleared, view mode 1 is set and the
    ''' view is refreshed.
    ''' </summary>
    Private Sub ReloadPendingItems(sender As Object, e As EventArgs) Handles Me.Shown
        If GetPendingChanges().Count > 0 Then
            If _cancelConfig.GeneralConfig.DataSource.ToUpper = "MANUAL" Then
                For Each key As KeyValuePair(Of String, String) In GetPendingChanges()
                    RunExternalTool(key.Key, key.Value)
                Next
            End If

            GetPendingChanges().Clear()
            SetViewMode(1)
            RefreshCancellationView()
        End If
    End Sub
    ''' <summary>
    ''' Builds a summary table of cancellations and a details table by merging the results from
    ''' every configured project. It links the two tables by facturaid and returns the summary
    ''' table; the details are reachable through the "Summary_Details" relation.
    ''' </summary>
    Public Function LoadCancellations(ByVal blnIniciales As Boolean) As DataTable
        Dim _ds As New DataSet
        Dim _dtSummary As New DataTable
        Dim _dtDetails As New DataTable
        Dim _dtDetails2 As DataTable = Nothing

        Try
            For Each _projectCfg As CancelacionConfigProjectsConfig In _cancelConfig.ProjectsConfig
                ' This sets the global connection settings to this project before its queries run
                ' below. A failed switch to a project other than the one already loaded skips it.
                If Not ActivateProject(_projectCfg.ProjectId) AndAlso CStr(_projectCfg.ProjectId) <> LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode Then Continue For

                With New CLS_FacturasCancelacion_BAL
                    Dim _canceladoDt As DataTable = Nothing
                    ' With no grouped fields, pending cancellations are fetched by type and
                    ' blnIniciales. Otherwise only the fields listed under this project's RFC are
                    ' queried. A project whose RFC is absent, or whose list is empty or Nothing,
                    ' gets no table and adds no rows.
                    If _groupedFields Is Nothing OrElse _groupedFields.Count <= 0 Then
                        _canceladoDt = .GetCancelacionesPendientes(GetCancelationType(), blnIniciales)
                    Else
                        If _groupedFields.ContainsKey(_projectCfg.RFC) Then
                            If _groupedFields(_projectCfg.RFC) IsNot Nothing Then
                                If _groupedFields(_projectCfg.RFC).Count > 0 Then
                                    _canceladoDt = .GetCancelaciones(_groupedFields(_projectCfg.RFC))
                                End If
                            End If
                        End If
                    End If

                    If _canceladoDt IsNot Nothing Then
                        ' These columns are added so the per-row loop and later background
                        ' responses can write to them whatever the query returned.
                        If Not _canceladoDt.Columns.Contains("estado") Then _canceladoDt.Columns.Add("estado", GetType(String))
                        If Not _canceladoDt.Columns.Contains("Mssg") Then _canceladoDt.Columns.Add("Mssg", GetType(String))
                        If Not _canceladoDt.Columns.Contains("IsProduction") Then _canceladoDt.Columns.Add("IsProduction", GetType(Boolean))

                        Dim _consecutivos As New List(Of Integer)

                        _canceladoDt.Columns("projectid").Ordinal.ToString()

                        Dim _eBookGeneralConfig As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                        Dim _inProduccion As Boolean = _eBookGeneralConfig.CFDIEnProduccion

                        ' Outside production, the status column is shown and grouped first. The
                        ' grid then separates rows by that column's values, which are filled per
                        ' row from the CFDI production setting.
                        If Not _inProduccion Then
                            _statusColumn.Visible = True
                            _statusColumn.Group()
                            _statusColumn.GroupIndex = 0
                        End If

                        For Each _dr As DataRow In _canceladoDt.Rows
                            ' Collects distinct, non-null facturaid values for the details query.
                            ' For example, ids 5, 5 and 7 give the list [5, 7].
                            If Not IsDBNull(_dr("facturaid".ToUpper())) AndAlso Not _consecutivos.Contains(CInt(_dr("facturaid".ToUpper))) Then
                                _consecutivos.Add(CInt(_dr("facturaid".ToUpper)))
                            End If

                            Dim state As String = CLS_CancelacionCFDI.GetEstatusCancelacion(_dr("estcancelacion".ToUpper))
                            _dr("estado") = state

                            ' The read uses "MSSG" and the write uses "Mssg". DataTable column
                            ' lookup falls back to a case-insensitive match, so both name the same
                            ' column.
                            If String.IsNullOrWhiteSpace(_dr("Mssg".ToUpper).ToString) Then
                                _dr("Mssg") = "Cancelación aprobada por SAT"
                            End If

                            _dr("IsProduction") = _inProduccion
                        Next

                        ' Merge adds this project's rows to the rows already gathered from earlier
                        ' projects.
                        _dtSummary.Merge(_canceladoDt)

                        _dtDetails2 = .GetCancelacionesDetails(_consecutivos)
                        If _dtDetails2 IsNot Nothing Then _dtDetails.Merge(_dtDetails2)
                    End If
                End With
            Next

            _dtSummary.TableName = "Invoices.Cancelacion.Resumen"
            _dtDetails.TableName = "Invoices.Cancelacion.Detalle"

            _ds.Tables.Add(_dtSummary)
            _ds.Tables.Add(_dtDetails)

            ' Constraints are turned off, so the summary may repeat a facturaid and detail rows
            ' may have no summary parent without an exception. The relation is skipped when either
            ' table lacks the column, which happens when no project returned data.
            If _dtSummary.Columns.Contains("facturaid") AndAlso _dtDetails.Columns.Contains("facturaid") Then
                Dim _dataRelation As New DataRelation("Summary_Details",
                                                      _dtSummary.Columns("facturaid"),
                                                      _dtDetails.Columns("facturaid"),
                                                      False)
                _ds.Relations.Add(_dataRelation)
            End If

            'Add columns needed 
            For Each _dcustomColumn As DataColumn In _ds.Tables("Invoices.Cancelacion.Resumen").Columns
                ' Every data column missing from the grid is added as a hidden column, so code and
                ' saved layouts can refer to it. Columns already in the grid keep their settings.
                If GridView1.Columns.ColumnByFieldName(_dcustomColumn.ColumnName) Is Nothing Then
                    Dim _gridcolumn As GridColumn = New GridColumn

                    _gridcolumn.FieldName = _dcustomColumn.ColumnName
                    _gridcolumn.Caption = _dcustomColumn.Caption
                    _gridcolumn.Visible = False
                    GridView1.Columns.Add(_gridcolumn)
                End If
            Next

            LoadCancellations = _ds.Tables("Invoices.Cancelacion.Resumen")
        Catch ex As Exception
            ' Any failure, including one in a single project's query, aborts the whole load. The
            ' original message is wrapped in a new exception.
            Throw New Exception($"Error while retreiving invoices [{ex.Message}]")
        End Try
    End Function
    ''' <summary>
    ''' Must run before LoadCancellations, which walks the project list built here. A missing
    ''' company record throws before anything is loaded.
    ''' </summary>
    Public Sub LoadConfiguration()
        _cancelConfig = New CLS_CancelacionConfig_Info

        Dim _myCompany As CLS_CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo()

        If _myCompany Is Nothing Then
            Throw New Exception("No se localizó información de la compañia, es indispensable contar con el registro")
        End If

        _cancelConfig.ProjectsConfig = New List(Of CancelacionConfigProjectsConfig)

        ' This default entry, made from the company RFC and the current project, is handed to
        ' LoadOrSaveFromFile together with the file path, and the object it returns replaces
        ' _cancelConfig.
        _cancelConfig.ProjectsConfig.Add(New CancelacionConfigProjectsConfig With {.RFC = _myCompany.Rfc, .ProjectId = LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode})

        _cancelConfig = _cancelConfig.LoadOrSaveFromFile($"{_configFilePath}")

        'Verifica si no existe algun Id de proyecto en la configuración se agrega
        If _cancelConfig.ProjectsConfig.Count <= 1 Then
            _cancelConfig.ProjectsConfig.Clear()
            _cancelConfig.ProjectsConfig.Add(New CancelacionConfigProjectsConfig With {.RFC = _myCompany.Rfc, .ProjectId = LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode})
        End If

        'inhabilitar cuando sea multiproyecto
        If _cancelConfig.ProjectsConfig.Count > 1 Then _cancelConfig.GeneralConfig.Attemps = 0
    End Sub
    ''' <summary>
    ''' Returns True only when the project is found with an Id above zero; in that case the global
    ''' connection settings are repointed to it. An Id of zero or below returns False without any
    ''' lookup. An exception falls through to the end of the function, which then returns the
    ''' Boolean default, False.
    ''' </summary>
    Public Function ActivateProject(ByVal ProjectIDx As Integer) As Boolean
        Try
            If ProjectIDx > 0 Then
                Dim obj_LicenseService As New CLS_LicenseServiceProxy

                obj_LicenseService.LicenseServiceActive()

                ' The local system lookup runs first. The license service is asked only when the
                ' local lookup returns Nothing.
                Dim _project As CLS_ProjectInfo = New CLS_Project().GetProjectFromSys(ProjectIDx)
                If _project Is Nothing Then _project = obj_LicenseService.GetProject(ProjectIDx)

                If _project IsNot Nothing AndAlso _project.Id > 0 Then
                    With LORVAVEX.EVRERA.GLOBAL.CONFIG
                        .DbSystem = _project.EbookDatabase
                        .DbEstuder = _project.EstuderDatabase
                        .DbPass = _project.PasswordDatabase
                        .ProjectName = _project.ConfigurationName
                        .LicenseSerial = _project.LicenseSerial
                        .LicenseObjectId = _project.LicenseObjectId
                        .ProjectCode = _project.Id

                        .SystemConnectionString = LORVAVEX.EVRERA.DataAccess.SQLHelper.BuildSQLConnectionString(_project.EbookServer, _project.EbookUser, _project.EbookPassword, _project.EbookDatabase)
                        .EstuderConnectionString = LORVAVEX.EVRERA.DataAccess.SQLHelper.BuildSQLConnectionString(_project.EstuderServer, _project.EstuderUser, _project.EstuderPassword, _project.EstuderDatabase)
                        .PassConnectionString = LORVAVEX.EVRERA.DataAccess.SQLHelper.BuildSQLConnectionString(_project.PasswordServer, _project.PasswordUser, _project.PasswordPassword, _project.PasswordDatabase)

                        ' The legacy CONN_STRING_* names are aliases. SIST takes the Estuder
                        ' connection, PASS takes the password connection and BOOK takes the system
                        ' connection.
                        .CONN_STRING_SIST = .EstuderConnectionString
                        .CONN_STRING_PASS = .PassConnectionString
                        .CONN_STRING_BOOK = .SystemConnectionString
                    End With

                    Return True
                End If
            End If

            Return False
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Activates the first configured project whose RFC matches exactly. When none matches, it
    ''' throws, and the message depends on whether several projects are configured or only one.
    ''' </summary>
    Private Sub SelectProject(ByVal rfc As String)
        Dim projectFind As CancelacionConfigProjectsConfig

        projectFind = _cancelConfig.ProjectsConfig.Find(Function(x) x.RFC = rfc)

        If projectFind IsNot Nothing Then
            ActivateProject(projectFind.ProjectId)
        Else
            If _cancelConfig.ProjectsConfig.Count > 1 Then
                Throw New Exception($"No se encontro configuración de proyecto para el RFC {rfc}, favor de validar configuracion")
            Else
                Throw New Exception($"No se encontro configuración de proyecto para el RFC {rfc}, el RFC del proyecto no corresponde al configurado")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the invoice and Guardata helpers that the CancelacionCFDI instance is given before it
    ''' is used.
    ''' </summary>
    Private Sub AttachInterfaces(ByRef objCancelacion As CLS_CancelacionCFDI)
        objCancelacion.InvoiceFunctions = New CLS_Invoices
        objCancelacion.Interface2Guardata = New CLS_Interface2Guardata
    End Sub
    ''' <summary>
    ''' Returns the ProjectId of the first configured project whose RFC equals facRfc.
    ''' </summary>
    Private Function GetProjectId(ByVal facRfc As String) As Integer
        Return _cancelConfig.ProjectsConfig.Find(Function(x) x.RFC = facRfc).ProjectId
    End Function
End Class
