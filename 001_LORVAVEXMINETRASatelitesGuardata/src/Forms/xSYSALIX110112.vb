' Imports comprobante rows from an external SQL table into the local gMaestra store in batches,
' and shows each row's validation and import result in a grid. Load checks that company data and
' the external server settings (id 1, key "GuardataLayoutImport") exist, then keeps the server
' entry, the field bindings and a connection string in fields. LoadImportOptions creates the grid
' table and the branch lookup. A search click or a branch change runs
' GetComprobantesFromExternalDB, which pulls unmarked rows, maps and validates each one in
' ImportToSourceTable, and saves it through ImportComprobante, Import, the importar_comprobante
' routines and gMaestraSave, writing a status back to the external table for each row. The shared
' flag bEnableEvents keeps handlers from running again during a run, and IsAutomatic suppresses
' the UI and closes the form after one run.
Imports System.IO
Imports DevExpress.XtraEditors.Repository
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports SpreadsheetGear
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Drawing
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports DevExpress.XtraEditors

Namespace Forms
Public Class xSYSALIX110112
    Inherits WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Server entry chosen in Load; its TableName is the external table used by every count, fetch,
    ''' status write and delete, and its server and credentials build ConnectionString.
    ''' </summary>
    Private ServerConfigInfo As CLS_ExternalTable_InfoServerConfig
    ''' <summary>
    ''' Column bindings for the same id and key; FindBindingField turns logical names such as UUID,
    ''' FechaTimbrado or Observaciones3 into external column names when the fetch filter is built.
    ''' </summary>
    Private BindingFieldsInfo As CLS_ExternalTable_InfoBindingFields

    ''' <summary>
    ''' Rows built by ImportToSourceTable, one per fetched source row. CreateSourceTable replaces
    ''' this table, and the branch lookup changes the default of its Sucursal column.
    ''' </summary>
    Private GridDataSource As DataTable

    ''' <summary>
    ''' When set, LoadImportOptions converts it with CDec and assigns it to the branch lookup, which
    ''' starts an import for that branch; a non-numeric value makes CDec throw.
    ''' </summary>
    Public Property SucursalParam As String

    ''' <summary>
    ''' Points at the external database only. Local saves use PROCNASA's global
    ''' SystemConnectionString, which ImportComprobante may switch for each row.
    ''' </summary>
    Private Property ConnectionString As String

    ''' <summary>
    ''' When True, Load starts the search at once and the form closes after it. The grid is never
    ''' bound, and row colouring, row focus, DoEvents and most message boxes are skipped.
    ''' </summary>
    Public Property IsAutomatic As Boolean

    Private Sub xSYSALIX110010_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Without company info the form offers the company editor and then closes in both
            ' cases, so after configuring, the user has to reopen this form.
            Dim obalCompania As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
            Dim ob As New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
            ob = obalCompania.GetCompaniaInfo()
            If ob Is Nothing Then
                Dim s As DialogResult = MessageBox.Show(String.Format("Configure los datos de la compañia antes de continuar.{0}¿Abrir configuración?", vbNewLine), "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                If s = System.Windows.Forms.DialogResult.Yes Then
                    Dim bookid As Integer = 0
                    Dim bki As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                    Dim bkb As New CoreFoundation.eBook.BusinessLayer.CLS_Book
                    ' The company editor is opened by the Id of the book "eFact_CompanyInfo".
                    bki = bkb.GetBook("eFact_CompanyInfo")
                    Using f As New WinForms.eBook.xEBC110014()
                        With f
                            .BookId = bki.Id
                            .ShowDialog()
                        End With
                    End Using
                End If
                Me.Close()
                Me.Dispose()
                Exit Sub
            End If
        Catch ex As Exception
            ' An error in the company check is only reported, and loading goes on.
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        ' bStart makes this setup run only once per activation. bEnableEvents is cleared so that
        ' handlers triggered by the setup return at once. The Finally below sets both back to
        ' True.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                SetProgramMessage("Cargando módulo.")

                FormNameBarStaticItem.Caption = Me.Name
                Try
                    Dim externalServerConfig As CLS_ExternalTable_Info

                    ' The existence check runs twice: first to offer the configuration dialog,
                    ' then again to see whether the dialog actually produced the file.
                    If Not CLS_InterfazSql_BAL.ConfigExists("ExternalServerConfig.xml", 1, "GuardataLayoutImport") Then
                        If MessageBox.Show("No se ha configurado el servidor para la importación BD a BD. ¿Abrir configuración?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = System.Windows.Forms.DialogResult.Yes Then
                            Dim f As New DatabaseImportConfigForm
                            f.ShowDialog()
                            f.Dispose()
                        End If
                    End If
                    externalServerConfig = Nothing
                    If CLS_InterfazSql_BAL.ConfigExists("ExternalServerConfig.xml", 1, "GuardataLayoutImport") Then
                        externalServerConfig = New CLS_ExternalTable_Info()
                        ' LoadOrSaveFromFile returns the loaded instance, which replaces the empty
                        ' one made on the line above.
                        externalServerConfig = externalServerConfig.LoadOrSaveFromFile("ExternalServerConfig.xml")
                    Else
                        MessageBox.Show("No es posible continuar si no realiza la configuración del servidor donde se tomarán los comprobantes.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.Close()
                        Exit Sub
                    End If

                    ' Both lookups use the same id 1 and key "GuardataLayoutImport" as
                    ' ConfigExists, so they read the entries that check confirmed.
                    ServerConfigInfo = externalServerConfig.ServerConfig.Find(Function(x) x.Id = 1 AndAlso x.Key = "GuardataLayoutImport")
                    BindingFieldsInfo = externalServerConfig.BindingFields.Find(Function(x) x.ConfigId = 1 AndAlso x.ConfigKey = "GuardataLayoutImport")
                    If BindingFieldsInfo Is Nothing Then
                        MessageBox.Show("No se encontró la relación de campos para la importación.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.Close()
                        Exit Sub
                    End If
                    ConnectionString = SqlHelper.BuildSQLConnectionString(ServerConfigInfo.Server, ServerConfigInfo.UserName, ServerConfigInfo.Password, ServerConfigInfo.DataBaseName)

                    Try
                        Dim bal As New CLS_InterfazSql_BAL

                        bal.ConnectionString = ConnectionString
                        ' Any layout error closes the form. Exit Sub inside this Try still runs
                        ' the outer Finally, which restores the flags, message and cursor.
                        bal.LayoutCheckConfig(externalServerConfig, 1, "GuardataLayoutImport")
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.Close()
                        Exit Sub
                    End Try

                    ' When SucursalParam is set, this call can already run an import through the
                    ' branch lookup's EditValueChanged.
                    LoadImportOptions()

                    ' The flag must be True before PerformClick because the search handler returns
                    ' immediately when it is False. In automatic mode that handler closes the form
                    ' when it finishes.
                    If IsAutomatic Then
                        bEnableEvents = True
                        SearchBarButtonItem.PerformClick()
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message & Chr(13) & Chr(10) & ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    bStart = True
                    bEnableEvents = True

                    SetProgramMessage(String.Empty)
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Re-entry guard: clicks that arrive while a search is running, for example through DoEvents,
    ''' are ignored.
    ''' </summary>
    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Try
            GetComprobantesFromExternalDB()
        Catch ex As Exception
            ' In automatic mode errors are swallowed, and the form closes in Finally whether or
            ' not the run succeeded.
            If Not IsAutomatic Then
                MessageBox.Show(String.Format("SearchBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Finally
            bEnableEvents = True
            If IsAutomatic Then
                Me.Close()
                Me.Dispose()
            End If
        End Try
    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        ValidatedFilesGridControl.ShowPrintPreview()
    End Sub

    Private Sub ExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExcelBarButtonItem.ItemClick
        ' Exports what the grid shows. In interactive mode each batch clears the grid, so that is
        ' the last batch.
        WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(ValidatedFilesGridControl)
    End Sub

    Private Sub ValidateFiles1GridView_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles ValidateFiles1GridView.RowStyle
        If IsAutomatic Then Exit Sub
        Try
            ' Negative handles belong to special rows, such as group rows, that have no data
            ' values.
            If e.RowHandle >= 0 Then
                If Not IsDBNull(ValidateFiles1GridView.GetRowCellValue(e.RowHandle, ValidateFiles1GridView.Columns("IsValid"))) Then
                    ' IsValid is an Integer column, so CStr yields "2" for rows that failed. Only
                    ' that value is coloured; 1 and blank rows keep the default look.
                    Dim estatus As String = CStr(ValidateFiles1GridView.GetRowCellValue(e.RowHandle, ValidateFiles1GridView.Columns("IsValid")))
                    If Not String.IsNullOrEmpty(estatus) Then
                        Select Case estatus
                            Case "2"
                                e.Appearance.BackColor = Color.Salmon
                                e.Appearance.BackColor2 = Color.SeaShell
                            Case Else
                                Exit Sub
                        End Select
                    End If
                End If
            End If
        Catch ex As Exception
            If Not IsAutomatic Then
                MessageBox.Show(ex.Message & Chr(13) & Chr(10) & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Try
    End Sub

    Private Sub SucursalLookUpEdit_EditValueChanged(sender As Object, e As EventArgs) Handles SucursalLookUpEdit.EditValueChanged
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False

        Try
            SetProgramMessage("Cargamos la configuración de la sucursal a importar...")
            ' The lookup value must be numeric because it is matched against NUM_DOC below and
            ' becomes the Sucursal column default.
            If SucursalLookUpEdit.EditValue IsNot Nothing AndAlso IsNumeric(SucursalLookUpEdit.EditValue) Then
                Dim CurrentSucursalId As Integer = CInt(SucursalLookUpEdit.EditValue)

                Dim Sucursales As DataTable = DirectCast(SucursalLookUpEdit.Properties.DataSource, DataTable)
                If Sucursales IsNot Nothing AndAlso Sucursales.Rows.Count > 0 Then
                    ' Only the presence of the ImportFilePath column is checked here. Without it
                    ' the import is refused, and Finally still re-enables events.
                    If Not Sucursales.Columns.Contains("ImportFilePath") Then
                        If Not IsAutomatic Then
                            MessageBox.Show("Esta opcion no funcionará correctamente si no crea y configura el campo [ImportFilePath] del book [aud_sucursal]")
                        End If
                        Exit Sub
                    End If
                    ' NUM_DOC is the ValueMember set in LoadImportOptions. A match only confirms
                    ' the branch exists; nothing is read from the found row.
                    Dim Rows As DataRow() = Sucursales.Select(String.Format("NUM_DOC = {0}", CurrentSucursalId), "", DataViewRowState.CurrentRows)
                    If Rows IsNot Nothing AndAlso Rows.Length > 0 Then
                        With GridDataSource
                            ' Clearing drops the rows of the previous run. The new DefaultValue is
                            ' applied by NewRow in ImportToSourceTable, so every imported row
                            ' carries this branch id instead of 0.
                            .Clear()
                            .Columns.Item("Sucursal").DefaultValue = CurrentSucursalId
                        End With
                        ' Runs the whole import inline. Errors reach the Catch below, which
                        ' prefixes the handler name.
                        GetComprobantesFromExternalDB()
                    End If
                End If
            Else
                If Not IsAutomatic Then
                    MessageBox.Show("Debe seleccionar una sucursal válida del combo.")
                End If
            End If
        Catch ex As Exception
            If Not IsAutomatic Then
                MessageBox.Show(String.Format("SucursalLookUpEdit_EditValueChanged: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Finally
            SetProgramMessage(String.Empty)
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try

    End Sub

    ''' <summary>
    ''' Maps a month number to its Spanish name and returns Nothing outside 1 to 12; for example, a
    ''' date in month 3 gives "Marzo". ImportToSourceTable uses it to fill the Mes column.
    ''' </summary>
    Public Function MesEsp(Op As Integer) As String
        Select Case Op
            Case 1 : Return "Enero"
            Case 2 : Return "Febrero"
            Case 3 : Return "Marzo"
            Case 4 : Return "Abril"
            Case 5 : Return "Mayo"
            Case 6 : Return "Junio"
            Case 7 : Return "Julio"
            Case 8 : Return "Agosto"
            Case 9 : Return "Septiembre"
            Case 10 : Return "Octubre"
            Case 11 : Return "Noviembre"
            Case 12 : Return "Diciembre"
            Case Else : Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Appends a message with "; " as separator and ignores blank ones. For example, "" plus "A"
    ''' gives "A", and then adding "B" gives "A; B".
    ''' </summary>
    Private Sub MessageAdd(ByRef MsgVar As String, MsgStr As String)
        If Not String.IsNullOrWhiteSpace(MsgStr) Then
            If Not String.IsNullOrWhiteSpace(MsgVar) Then
                MsgVar &= "; "
            End If
            MsgVar &= MsgStr
        End If
    End Sub

    ''' <summary>
    ''' Columns added without a type are String. The names must match those that
    ''' ImportToSourceTable, Import, the importar routines and gMaestraSave read by name.
    ''' </summary>
    Private Function CreateSourceTable() As DataTable
        GridDataSource = New DataTable

        GridDataSource.Columns.Add("Version")
        GridDataSource.Columns.Add("Origen")
        GridDataSource.Columns.Add("TipoComprobante")
        GridDataSource.Columns.Add("Folio")
        GridDataSource.Columns.Add("Serie")
        GridDataSource.Columns.Add("UUID")
        GridDataSource.Columns.Add("FechaTimbrado", GetType(Date))
        GridDataSource.Columns.Add("FechaFacturacion", GetType(Date))
        GridDataSource.Columns.Add("FechaPago", GetType(Date))
        GridDataSource.Columns.Add("RazonSocialEmisor")
        GridDataSource.Columns.Add("RazonSocialReceptor")
        GridDataSource.Columns.Add("RFCEmisor")
        GridDataSource.Columns.Add("RFCReceptor")
        GridDataSource.Columns.Add("FormaDePago")
        GridDataSource.Columns.Add("MetodoDePago")
        GridDataSource.Columns.Add("Moneda")
        GridDataSource.Columns.Add("TipoCambio", GetType(Double))
        GridDataSource.Columns.Add("Subtotal", GetType(Double))
        GridDataSource.Columns.Add("Iva", GetType(Double))
        GridDataSource.Columns.Add("Total", GetType(Double))
        GridDataSource.Columns.Add("Cancelado", GetType(Boolean))
        GridDataSource.Columns.Add("ClaveNomina")
        GridDataSource.Columns.Add("TipoNomina")
        GridDataSource.Columns.Add("PeriodicidadPago")
        GridDataSource.Columns.Add("PolizaGenerada", GetType(Boolean))
        GridDataSource.Columns.Add("FechaGeneracionPoliza", GetType(Date))
        GridDataSource.Columns.Add("Observaciones1")
        GridDataSource.Columns.Add("Observaciones2")
        GridDataSource.Columns.Add("Observaciones3")
        GridDataSource.Columns.Add("Observaciones4")
        GridDataSource.Columns.Add("Observaciones5")
        ' 1 means the row passed validation and 2 means it failed. Import saves only rows with 1,
        ' and RowStyle colours rows with 2.
        GridDataSource.Columns.Add("IsValid", GetType(Integer))
        GridDataSource.Columns.Add("Xml")
        GridDataSource.Columns.Add("Anio", GetType(Integer))
        GridDataSource.Columns.Add("Mes")
        ' Its DefaultValue is set by the branch lookup. ImportToSourceTable writes 0 only while
        ' the value is still DBNull.
        GridDataSource.Columns.Add("Sucursal", GetType(Integer))

        ' Holds 0 until a save returns a positive gMaestra id.
        GridDataSource.Columns.Add("IdgMaestra", GetType(Integer))
        GridDataSource.Columns.Add("ResultMessage")

        Return GridDataSource
    End Function

    Private Sub LoadImportOptions()
        ' The table is rebuilt on every call, which drops all previous rows and any Sucursal
        ' default.
        Call CreateSourceTable()
        If Not IsAutomatic Then
            ' In automatic mode the grid gets no DataSource, which later makes the per-batch grid
            ' clear a no-op.
            ValidatedFilesGridControl.DataSource = GridDataSource
        End If

        Dim ob As New CoreFoundation.eBook.BusinessLayer.CLS_Book
        Dim books As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = Nothing

        ' The branch book is optional. If it is missing or has no rows, the branch selector is
        ' hidden and imports run without a branch, so Sucursal is 0.
        If ob.ChkifBookExists("aud_sucursales") Then
            books = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("aud_sucursales", "")
        End If

        If books IsNot Nothing AndAlso books.HeaderTable.Rows.Count > 0 Then
            SucursalLookUpEdit.Properties.DataSource = books.HeaderTable

            SucursalLookUpEdit.Properties.DisplayMember = "Nombre"
            SucursalLookUpEdit.Properties.ValueMember = "NUM_DOC"

            ' Here a missing ImportFilePath column only warns; the branch change handler refuses
            ' to run without it.
            If Not books.HeaderTable.Columns.Contains("ImportFilePath") Then
                If Not IsAutomatic Then
                    MessageBox.Show("Para que la importación funcione por sucursal, deber crear y configurar el campo [ImportFilePath] en el book [Aud_Sucursales].")
                End If
            End If

            ' Load cleared bEnableEvents, so it is set again here. That lets the EditValue
            ' assignment raise EditValueChanged and import for the given branch.
            If SucursalParam IsNot Nothing Then
                bEnableEvents = True
                SucursalLookUpEdit.EditValue = CDec(SucursalParam)
                End
            End If
        Else
            SucursalLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        End If
    End Sub

    ''' <summary>
    ''' Pulls rows in batches of up to "top" that pass the filter, maps and saves each one, then
    ''' asks the external side to delete processed rows. It repeats until a fetch returns nothing.
    ''' </summary>
    Private Sub GetComprobantesFromExternalDB()

        Try
            SplashScreenManager2.ShowWaitForm()
            SplashScreenManager2.SetWaitFormCaption("Espere un momento.")
            SplashScreenManager2.SetWaitFormDescription("Preparando datos iniciales...")

            Dim moduleDAL As New CLS_gMaestraDAL
            Dim objExternalDBBAL As CLS_InterfazSql_BAL
            SetProgramMessage("Obteniendo información de la base de datos...")
            objExternalDBBAL = New CLS_InterfazSql_BAL()
            objExternalDBBAL.ConnectionString = ConnectionString

            Dim uuidField As String = CStr(CLS_InterfazSql_BAL.FindBindingField(BindingFieldsInfo, "UUID"))
            ' The external column bound to Observaciones3 serves as each row's import marker: the
            ' filter below takes only rows where it is blank.
            Dim bookImportField = CStr(CLS_InterfazSql_BAL.FindBindingField(BindingFieldsInfo, NameOf(CLS_gMaestraObservaciones_Info.Observaciones3)))
            Dim dateField As String = String.Empty
            ' Index 1 filters on the stamping date; any other index, including no selection,
            ' filters on the invoice date.
            Select Case FieldDateComboBoxEdit.SelectedIndex
                Case 1
                    dateField = CStr(CLS_InterfazSql_BAL.FindBindingField(BindingFieldsInfo, NameOf(CLS_gMaestraInfo.FechaTimbrado)))
                Case Else
                    dateField = CStr(CLS_InterfazSql_BAL.FindBindingField(BindingFieldsInfo, NameOf(CLS_gMaestraInfo.FechaFacturacion)))
            End Select

            Dim StartDate As Date = StartDateDateEdit.DateTime
            Dim EndDate As Date = EndDateDateEdit.DateTime
            Dim filterByDate As String = String.Empty

            ' An empty result means no date clause at all; otherwise it is joined to the filter
            ' with "and".
            filterByDate = CLS_InterfazSql_BAL.GetFilterByDateRange(dateField, StartDate, EndDate)
            If Not String.IsNullOrEmpty(filterByDate) Then
                filterByDate = String.Format("and {0}", filterByDate)
            End If

            ' For example, with UUID column ColUuid, marker column ColMark and an empty date
            ' clause, the filter reads "rtrim(isnull(ColUuid,'')) <> '' and
            ' rtrim(isnull(ColMark,'')) = ''".
            Dim filter As String = "rtrim(isnull({0},'')) <> '' and rtrim(isnull({1},'')) = '' {2}"
            filter = String.Format(filter, uuidField, bookImportField, filterByDate)

            ' Rows fetched per batch. For example, a line "GuardataWellarioSqlTop=500" in
            ' LorvavexDebug.txt makes batches of 500. Zero, negative or unreadable values keep
            ' 10000.
            Dim top As Integer = 10000
            Dim v = GetDebugOptionValue("GuardataWellarioSqlTop", GetType(Integer))
            If v IsNot Nothing AndAlso v > 0 Then
                top = CInt(v)
            End If

            ' Counted once before the loop and used only for the "n de m" progress text, so rows
            ' that arrive later can push n above m.
            Dim totalRegisters As Integer = objExternalDBBAL.GetTotalRegisters(ServerConfigInfo.TableName, filter)
            Dim stopProcess As Boolean = False
            Dim ProcessedCount As Integer = 0
            ' Every pass reuses the same filter. Rows leave it only when the marker column gets
            ' filled or DeleteProcessed removes them, and that is what lets a later fetch come
            ' back empty.
            Do Until stopProcess
                Dim ComprobantesTable As DataTable = Nothing

                Try
                    SplashScreenManager2.SetWaitFormCaption("Cargando comprobantes")
                    SetProgramMessage("Cargando comprobantes...")
                    ComprobantesTable = objExternalDBBAL.GetComprobantes(ServerConfigInfo.TableName, BindingFieldsInfo, filter, top)

                    If ComprobantesTable Is Nothing OrElse ComprobantesTable.Rows.Count <= 0 Then
                        Exit Do
                    End If

                    Try
                        ' In automatic mode DataSource is Nothing, so TryCast returns Nothing and
                        ' the swallowed exception leaves GridDataSource holding the rows of
                        ' earlier batches.
                        TryCast(ValidatedFilesGridControl.DataSource, DataTable).Rows.Clear()
                    Catch
                    End Try

                    Dim importFail As New CLS_gImportFail_BAL

                    SplashScreenManager2.SetWaitFormCaption("Importando comprobantes")
                    SetProgramMessage("Importando comprobantes...")

                    ' counter is the 1-based position within the batch, and Import focuses Counter
                    ' - 1. gridCounter is the index the new row gets, because ImportToSourceTable
                    ' appends exactly one row. For the third row after a clear, both give handle
                    ' 2.
                    Dim counter As Integer = 1
                    Dim gridCounter As Integer = GridDataSource.Rows.Count
                    For Each row As DataRow In ComprobantesTable.Rows
                        Dim DestRow As DataRow = Nothing
                        Try
                            DestRow = ImportToSourceTable(row)
                            ' Rows that fail mapping are not saved. The throw carries the
                            ' collected messages into the failure-logging Catch.
                            If DestRow IsNot Nothing AndAlso CDbl(DestRow("IsValid").ToString.Trim) = 2 Then
                                Throw New Exception(DestRow("ResultMessage").ToString.Trim)
                            End If
                            ImportComprobante(DestRow, counter)
                            ' Import sets IsValid to 2 on a save error, so this check sends those
                            ' rows to the same failure log as mapping errors.
                            If DestRow IsNot Nothing AndAlso CDbl(DestRow("IsValid").ToString.Trim) = 2 Then
                                Throw New Exception(DestRow("ResultMessage").ToString.Trim)
                            End If
                        Catch ex As Exception

                            ' Failures are written back as status to the external row and kept in
                            ' the local fail log, with the message cut to 500 characters by
                            ' StringLimit. The values come from the source row, so this works even
                            ' without DestRow.
                            Try
                                Dim importFailInfo As New Facturak.Entity.CLS_gImportFail_Info()
                                With importFailInfo
                                    .UUID = CStr(row("UUID"))
                                    .Serie = CStr(row("Serie"))
                                    .Folio = CStr(row("Folio"))
                                    .Mensaje = PROCNASA.Funciones.StringLimit(ex.Message, 500, "...")
                                End With
                                ActualizarEstatusImportacionCliente(importFailInfo.UUID, importFailInfo.Mensaje)
                                importFail.Save(importFailInfo)
                            Catch ex1 As Exception
                                If DestRow IsNot Nothing Then
                                    DestRow("ResultMessage") = String.Format("{0}; {1}", DestRow("ResultMessage"), ex1.Message)
                                End If
                            End Try

                        End Try
                        If Not IsAutomatic Then
                            ValidateFiles1GridView.FocusedRowHandle = gridCounter
                        End If
                        gridCounter += 1
                        counter += 1
                        ProcessedCount += 1

                        SplashScreenManager2.SetWaitFormDescription(String.Format("{0} de {1}", ProcessedCount, totalRegisters))

                        If Not IsAutomatic Then
                            ' DoEvents repaints the grid and the progress text. Handlers that run
                            ' meanwhile find bEnableEvents False and return.
                            Application.DoEvents()
                        End If
                    Next
                Catch ex As Exception
                    ' Passes the error to the outer Catch, which adds the stack trace to the
                    ' message.
                    Throw ex
                Finally
                    Try
                        ' Runs after every batch, even a failed one. Processed rows are deleted
                        ' through the marker column, and any error from that delete is ignored.
                        Dim processedField As String = CStr(CLS_InterfazSql_BAL.FindBindingField(BindingFieldsInfo, NameOf(CLS_gMaestraObservaciones_Info.Observaciones3)))
                        objExternalDBBAL.DeleteProcessed(ServerConfigInfo.TableName, processedField)
                    Catch
                    End Try
                    If ComprobantesTable IsNot Nothing Then
                        ComprobantesTable.Dispose()
                    End If
                End Try
                ' A fetch with no rows has already left through Exit Do above, so the loop
                ' normally ends there.
                stopProcess = ComprobantesTable Is Nothing OrElse ComprobantesTable.Rows.Count <= 0
            Loop

        Catch ex As Exception
            ' The caller shows this message with its own handler-name prefix, or drops it in
            ' automatic mode.
            Throw New Exception(String.Format("{0}: {1}{2}", ex.Message, vbNewLine, ex.StackTrace))
        Finally
            SetProgramMessage(String.Empty)
            ' Checked because an error before ShowWaitForm completes can leave no wait form to
            ' close.
            If SplashScreenManager2.IsSplashFormVisible Then
                SplashScreenManager2.CloseWaitForm()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Copies one source row into a new grid row and always appends it to GridDataSource. Small
    ''' problems are gathered in MsgStr, while a missing stamp or invoice date throws. IsValid ends
    ''' as 1 when no message was gathered, otherwise 2.
    ''' </summary>
    Private Function ImportToSourceTable(ByVal ComprobanteRow As DataRow) As DataRow
        Dim DestRow As DataRow = Nothing
        Dim MsgStr As String
        Try

            MsgStr = String.Empty
            DestRow = GridDataSource.NewRow

            'Campos 1.x hasta 3.2
            If String.IsNullOrWhiteSpace(ComprobanteRow("Version").ToString.Trim) Then
                MessageAdd(MsgStr, "No se recibió la versión del comprobante")
            Else
                ' Only versions 2.2, 3.2 and 3.3 pass. For example, "4.0" adds a message and the
                ' row ends with IsValid 2. A blank version gets only the "not received" message.
                If ComprobanteRow("Version") <> "2.2" AndAlso ComprobanteRow("Version") <> "3.2" AndAlso ComprobanteRow("Version") <> "3.3" Then
                    MessageAdd(MsgStr, String.Format("No es posible importar un comprobante con la versión <{0}>", ComprobanteRow("Version").ToString))
                End If
            End If
            DestRow("Version") = ComprobanteRow("Version").ToString.Trim

            ' Folio must pass IsNumeric, so "A12" is flagged while "12" passes.
            If String.IsNullOrWhiteSpace(ComprobanteRow("Folio").ToString) OrElse Not IsNumeric(ComprobanteRow("Folio").ToString) Then
                MessageAdd(MsgStr, "El número de Folio no es válido")
            End If

            DestRow("Folio") = ComprobanteRow("Folio").ToString
            DestRow("Serie") = ComprobanteRow("Serie").ToString

            If String.IsNullOrWhiteSpace(ComprobanteRow("UUID").ToString) Then
                MessageAdd(MsgStr, "No se recibió el UUID")
            End If
            DestRow("UUID") = ComprobanteRow("UUID").ToString

            ' The two required dates throw instead of adding a message. The Catch then keeps the
            ' fields copied so far but replaces every earlier message with this one.
            If String.IsNullOrWhiteSpace(ComprobanteRow("FechaTimbrado").ToString.Trim) Then
                Throw New Exception("Falta la fecha de timbrado")
            End If
            DestRow("FechaTimbrado") = ComprobanteRow("FechaTimbrado")

            If String.IsNullOrWhiteSpace(ComprobanteRow("FechaFacturacion").ToString.Trim) Then
                Throw New Exception("Falta la fecha de facturación")
            End If
            DestRow("FechaFacturacion") = ComprobanteRow("FechaFacturacion")

            ' FechaPago is optional and stays DBNull when blank.
            If Not String.IsNullOrWhiteSpace(ComprobanteRow("FechaPago").ToString.Trim) Then
                DestRow("FechaPago") = ComprobanteRow("FechaPago")
            End If

            DestRow("RazonSocialEmisor") = ComprobanteRow("RazonSocialEmisor").ToString
            DestRow("RazonSocialReceptor") = ComprobanteRow("RazonSocialReceptor").ToString

            If String.IsNullOrWhiteSpace(ComprobanteRow("RFCEmisor").ToString) Then
                MessageAdd(MsgStr, "No se recibió el RFC del Emisor")
            End If
            DestRow("RFCEmisor") = ComprobanteRow("RFCEmisor").ToString

            If String.IsNullOrWhiteSpace(ComprobanteRow("RFCReceptor").ToString) Then
                MessageAdd(MsgStr, "No se recibió el RFC del Receptor")
            End If
            DestRow("RFCReceptor") = ComprobanteRow("RFCReceptor").ToString

            If String.IsNullOrWhiteSpace(ComprobanteRow("FormaDePago").ToString) Then
                MessageAdd(MsgStr, "No se recibió la Forma de Pago")
            End If
            DestRow("FormaDePago") = ComprobanteRow("FormaDePago").ToString

            If String.IsNullOrWhiteSpace(ComprobanteRow("MetodoDePago").ToString) Then
                MessageAdd(MsgStr, "No se recibió el Método de pago")
            End If
            DestRow("MetodoDePago") = ComprobanteRow("MetodoDePago").ToString

            If String.IsNullOrWhiteSpace(ComprobanteRow("Moneda").ToString) Then
                MessageAdd(MsgStr, "No se recibió el Tipo de Moneda")
            End If
            DestRow("Moneda") = ComprobanteRow("Moneda").ToString

            'Campos 3.3
            DestRow("ClaveNomina") = ComprobanteRow("ClaveNomina").ToString

            ' Copied without ToString, so a DBNull value stays DBNull in the string column.
            DestRow("PeriodicidadPago") = ComprobanteRow("PeriodicidadPago")

            If Not String.IsNullOrWhiteSpace(ComprobanteRow("FechaGeneracionPoliza").ToString.Trim) Then
                DestRow("FechaGeneracionPoliza") = ComprobanteRow("FechaGeneracionPoliza")
            End If

            DestRow("Observaciones1") = ComprobanteRow("Observaciones1").ToString
            DestRow("Observaciones2") = ComprobanteRow("Observaciones2").ToString
            DestRow("Observaciones3") = ComprobanteRow("Observaciones3").ToString
            DestRow("Observaciones4") = ComprobanteRow("Observaciones4").ToString
            DestRow("Observaciones5") = ComprobanteRow("Observaciones5").ToString

            ' Provisional: the Finally lowers it to 2 whenever ResultMessage is not blank.
            DestRow("IsValid") = 1
            DestRow("Xml") = String.Empty
            ' NewRow has already applied the Sucursal default from the branch lookup; 0 is written
            ' only when no default was set.
            If IsDBNull(DestRow("Sucursal")) Then DestRow("Sucursal") = 0

            ' Blank amounts are written back as 0 into the source row itself before being copied
            ' into the Double columns; for example, a blank Subtotal ends as 0 in both rows.
            If String.IsNullOrWhiteSpace(ComprobanteRow("TipoCambio").ToString) Then
                ComprobanteRow("TipoCambio") = 0
            End If
            DestRow("TipoCambio") = ComprobanteRow("TipoCambio")

            If String.IsNullOrWhiteSpace(ComprobanteRow("Subtotal").ToString) Then
                ComprobanteRow("Subtotal") = 0
            End If
            DestRow("Subtotal") = ComprobanteRow("Subtotal")

            If String.IsNullOrWhiteSpace(ComprobanteRow("Iva").ToString) Then
                ComprobanteRow("Iva") = 0
            End If
            DestRow("Iva") = ComprobanteRow("Iva")

            If String.IsNullOrWhiteSpace(ComprobanteRow("Total").ToString) Then
                ComprobanteRow("Total") = 0
            End If
            DestRow("Total") = ComprobanteRow("Total")

            If String.IsNullOrWhiteSpace(ComprobanteRow("Cancelado").ToString) Then
                ComprobanteRow("Cancelado") = 0
            End If
            ' A blank value becomes 0, and CBool of the string "0" gives False.
            DestRow("Cancelado") = CBool(ComprobanteRow("Cancelado").ToString)

            If String.IsNullOrWhiteSpace(ComprobanteRow("PolizaGenerada").ToString) Then
                ComprobanteRow("PolizaGenerada") = 0
            End If
            ' Any non-zero value counts as a generated poliza.
            DestRow("PolizaGenerada") = ComprobanteRow("PolizaGenerada") <> 0

            ' The general config is read again for every row. TipoFecha "Fecha de Timbrado" takes
            ' Anio and Mes from the stamping date, any other value takes them from the invoice
            ' date, and without config both stay DBNull.
            Dim blGeneralConfig As New CLS_GeneralConfigDAL
            Dim GeneralConfigInfo As CLS_GeneralConfigInfo = blGeneralConfig.GetEntityObjects()
            If GeneralConfigInfo IsNot Nothing Then
                If GeneralConfigInfo.TipoFecha = "Fecha de Timbrado" Then
                    DestRow("Anio") = Year(CDate(ComprobanteRow("FechaTimbrado")))
                    DestRow("Mes") = MesEsp(Month(CDate(ComprobanteRow("FechaTimbrado"))))
                Else
                    DestRow("Anio") = Year(CDate(ComprobanteRow("FechaFacturacion")))
                    DestRow("Mes") = MesEsp(Month(CDate(ComprobanteRow("FechaFacturacion"))))
                End If

            End If

            If Not String.IsNullOrWhiteSpace(ComprobanteRow("Origen").ToString) Then
                Select Case ComprobanteRow("Origen").ToString.ToUpper
                    ' Codes are upper-cased first. N and R both map to the payroll origin, and any
                    ' other code or a blank adds a message.
                    Case "C"
                        DestRow("Origen") = "Clientes"
                    Case "P"
                        DestRow("Origen") = "Proveedores"
                    Case "N", "R"
                        DestRow("Origen") = "Recibos de Nómina"
                    Case Else
                        MessageAdd(MsgStr, "El origen del comprobante no tiene el valor esperado: C-Clientes, P-Proveedores, N-Recibos de Nómina.")
                End Select
            Else
                MessageAdd(MsgStr, "El origen del comprobante no tiene el valor esperado: C-Clientes, P-Proveedores, N-Recibos de Nómina.")
            End If

            If Not String.IsNullOrWhiteSpace(ComprobanteRow("TipoComprobante").ToString) Then
                Select Case ComprobanteRow("TipoComprobante").ToString.ToUpper
                    ' Two-letter codes become the enum member names I, E, P and T.
                    Case "IN"
                        DestRow("TipoComprobante") = Facturak.c_TipoDeComprobante.I.ToString()
                    Case "EG"
                        DestRow("TipoComprobante") = Facturak.c_TipoDeComprobante.E.ToString()
                    Case "PY"
                        DestRow("TipoComprobante") = Facturak.c_TipoDeComprobante.P.ToString
                    Case "TR"
                        DestRow("TipoComprobante") = Facturak.c_TipoDeComprobante.T.ToString
                    Case Else
                        MessageAdd(MsgStr, "El tipo de comprobante no tiene el valor esperado: IN-Ingreso, EG-Egreso, PY-Pago, TR-Traslado.")
                End Select
            Else
                MessageAdd(MsgStr, "El tipo de comprobante no tiene el valor esperado: IN-Ingreso, EG-Egreso, PY-Pago, TR-Traslado.")
            End If

            ' TipoNomina is optional: a blank is accepted, while a non-blank value must be the
            ' trimmed letter or full word.
            If Not String.IsNullOrWhiteSpace(ComprobanteRow("TipoNomina").ToString) Then
                Select Case ComprobanteRow("TipoNomina").ToString.ToUpper.Trim
                    Case "O", "ORDINARIA"
                        DestRow("TipoNomina") = "Ordinaria"
                    Case "E", "EXTRAORDINARIA"
                        DestRow("TipoNomina") = "Extraordinaria"
                    Case Else
                        MessageAdd(MsgStr, "El tipo de nómina no tiene el valor esperado: O-Ordinaria, E-Extraordinaria.")
                End Select
            End If

            DestRow("IdgMaestra") = 0

            DestRow("ResultMessage") = MsgStr

            GridDataSource.Rows.Add(DestRow)
        Catch ex As Exception
            ' DestRow is Nothing only if NewRow itself failed. Otherwise the partly filled row is
            ' reused, and the identifying fields are copied again only in the first case.
            If DestRow Is Nothing Then
                DestRow = GridDataSource.NewRow()

                DestRow("UUID") = ComprobanteRow("UUID").ToString.Trim
                DestRow("Serie") = ComprobanteRow("Serie").ToString.Trim
                DestRow("Folio") = ComprobanteRow("Folio").ToString.Trim
            End If
            DestRow("ResultMessage") = ex.Message
            GridDataSource.Rows.Add(DestRow)
        Finally
            ' Decides the final state in every path: any non-blank message, whether gathered or
            ' from an exception, marks the row as 2.
            If DestRow IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(DestRow("ResultMessage").ToString) Then
                DestRow("IsValid") = 2
            End If
        End Try

        Return DestRow

    End Function

    'Busca un configuracion adicional para el RFC y la conexion
    Private Sub ImportComprobante(ByVal Row As DataRow, ByVal Counter As Integer)

        ' Saved so the global connection can be restored after an RFC-specific database was used.
        ' The saves in Import read that global connection through gMaestraSave.
        Dim conexionOriginal As String = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString


        Dim blComConBAL As New CLS_ComConBAL
        Dim gpComConBAL As New List(Of CLS_CompConInfo)
        Dim ConnRFCEmisor As String = ""
        Dim ConnRFCReceptor As String = ""

        ' Each entry links an RFC to its own connection string.
        gpComConBAL = blComConBAL.GetEntityObjects()

        ' The loop never stops early, so when several entries share an RFC, the last one in the
        ' list wins.
        For Each gpComConInfo As CLS_CompConInfo In gpComConBAL
            If gpComConInfo.RFC = Row("RFCEmisor") Then
                ConnRFCEmisor = gpComConInfo.Conn
            End If
            If gpComConInfo.RFC = Row("RFCReceptor") Then
                ConnRFCReceptor = gpComConInfo.Conn
            End If

        Next

        ' The default connection is used only when neither RFC has its own connection. If both
        ' match different databases, the row is imported once into each database, and the status
        ' is written back once per import.
        If ConnRFCEmisor = "" And ConnRFCReceptor = "" Then
            ' Outside the Try because the global connection has not been changed yet.
            Import(Row, Counter)
        End If

        Try
            If ConnRFCEmisor <> "" Then
                PROCNASA.[GLOBAL].CONFIG.SystemConnectionString = ConnRFCEmisor
                Import(Row, Counter)
            End If
            ' The receptor's database is skipped when it equals the emisor's, so one database
            ' never gets the same row twice in one call.
            If ConnRFCReceptor <> "" AndAlso ConnRFCReceptor <> ConnRFCEmisor Then
                PROCNASA.[GLOBAL].CONFIG.SystemConnectionString = ConnRFCReceptor
                Import(Row, Counter)
            End If
        Finally
            ' Restored even when an import throws, so the next row and the rest of the application
            ' go back to the original connection.
            PROCNASA.[GLOBAL].CONFIG.SystemConnectionString = conexionOriginal
        End Try
    End Sub

    ''' <summary>
    ''' Saves one validated row through the routine for its version, records the result in
    ''' ResultMessage and IsValid, and always writes that result back to the external table.
    ''' </summary>
    Private Sub Import(ByVal Row As DataRow, ByVal Counter As Integer)

        Dim gMaestraBal As New CLS_gMaestraBAL
        Try

            ' When ImportComprobante calls this twice, a failure in the first call has already set
            ' IsValid to 2, so the second call skips saving but still writes the status.
            If Not IsDBNull(Row("IsValid")) AndAlso (CDbl(Row("IsValid").ToString)) = 1 Then 'Se validó
                Row("ResultMessage") = "Procesando.."
                If Not IsAutomatic Then
                    ValidatedFilesGridControl.Refresh()
                End If
                ' ImportToSourceTable flagged every other version as invalid, so those rows never
                ' reach this Select.
                Select Case Row("Version")
                    Case 2.2
                        importar_comprobante_22(Row, gMaestraBal)
                    Case 3.2
                        importar_comprobante_32(Row, gMaestraBal)
                    Case 3.3
                        importar_comprobante_33(Row, gMaestraBal)
                End Select
            End If

        Catch ex As Exception
            ' Marks the row failed; GetComprobantesFromExternalDB sees the 2 and logs the failure.
            Row("ResultMessage") = ex.Message
            Row("IsValid") = 2
        Finally
            Try
                ' The status written back is "Importado ok", the error text, or "Procesando.."
                ' when the save returned no positive id.
                Dim uuid As String = Row("UUID").ToString.Trim
                ActualizarEstatusImportacionCliente(uuid, CStr(Row("ResultMessage")))
            Catch ex As Exception
                Row("ResultMessage") = String.Format("{0}: {1}", Row("ResultMessage"), ex.Message)
            End Try

            If Not IsAutomatic Then
                ' Counter is 1-based and row handles are 0-based.
                ValidateFiles1GridView.FocusedRowHandle = Counter - 1
            End If
        End Try

    End Sub

    Private Sub importar_comprobante_22(ByVal Row As DataRow, gMaestraBal As CLS_gMaestraBAL)

        ' Builds the entity from the grid row; a Nothing result becomes an error that Import
        ' catches.
        Dim gMaestraInfo As CLS_gMaestraInfo = CLS_IoXMLBAL.CreategMaestraObject(Row)

        If gMaestraInfo Is Nothing Then Throw New Exception("No he podido crear el objeto gMaestraInfo")

        ' An existing id for the UUID makes the save an update, and the success message then adds
        ' " (Actualizado)".
        gMaestraInfo.ID = gMaestraBal.GetComprobanteId(Row("UUID").ToString)
        Dim actualizacion As Boolean = (gMaestraInfo.ID > 0)

        With gMaestraInfo
            ' Blank values keep what CreategMaestraObject set; non-blank ones override it.
            If Not String.IsNullOrWhiteSpace(Row("Cancelado").ToString) Then
                .Cancelado = CBool(Row("Cancelado"))
            End If
            If Not String.IsNullOrWhiteSpace(Row("PolizaGenerada").ToString) Then
                .PolizaGenerada = CBool(Row("PolizaGenerada"))
            End If
            If Not String.IsNullOrWhiteSpace(Row("FechaGeneracionPoliza").ToString) Then
                .FechaGeneracionPoliza = CDate(Row("FechaGeneracionPoliza"))
            End If
        End With

        ' The message and IdgMaestra are set only for a positive id, so any other result leaves
        ' "Procesando..".
        Dim IdgMaestra As Integer = gMaestraSave(gMaestraInfo, gMaestraBal, Row)
        If IdgMaestra > 0 Then
            Row("ResultMessage") = "Importado ok" & If(actualizacion, " (Actualizado)", String.Empty)
            Row("IdgMaestra") = IdgMaestra
        End If

    End Sub

    ''' <summary>
    ''' Same steps as importar_comprobante_22.
    ''' </summary>
    Private Sub importar_comprobante_32(ByVal Row As DataRow, gMaestraBal As CLS_gMaestraBAL)

        Dim gMaestraInfo As CLS_gMaestraInfo = CLS_IoXMLBAL.CreategMaestraObject(Row)

        If gMaestraInfo Is Nothing Then Throw New Exception("No he podido crear el objeto gMaestraInfo")

        gMaestraInfo.ID = gMaestraBal.GetComprobanteId(Row("UUID").ToString)
        Dim actualizacion As Boolean = (gMaestraInfo.ID > 0)

        With gMaestraInfo
            If Not String.IsNullOrWhiteSpace(Row("Cancelado").ToString) Then
                .Cancelado = CBool(Row("Cancelado"))
            End If
            If Not String.IsNullOrWhiteSpace(Row("PolizaGenerada").ToString) Then
                .PolizaGenerada = CBool(Row("PolizaGenerada"))
            End If
            If Not String.IsNullOrWhiteSpace(Row("FechaGeneracionPoliza").ToString) Then
                .FechaGeneracionPoliza = CDate(Row("FechaGeneracionPoliza"))
            End If
        End With

        Dim IdgMaestra As Integer = gMaestraSave(gMaestraInfo, gMaestraBal, Row)
        If IdgMaestra > 0 Then
            Row("ResultMessage") = "Importado ok" & If(actualizacion, " (Actualizado)", String.Empty)
            Row("IdgMaestra") = IdgMaestra
        End If
    End Sub

    ''' <summary>
    ''' Same steps as the other versions, plus payroll fields and a payment-specific flag.
    ''' </summary>
    Private Sub importar_comprobante_33(ByVal Row As DataRow, gMaestraBal As CLS_gMaestraBAL)

        Dim gMaestraInfo As CLS_gMaestraInfo = CLS_IoXMLBAL.CreategMaestraObject(Row)

        If gMaestraInfo Is Nothing Then Throw New Exception("No he podido crear el objeto gMaestraInfo")

        gMaestraInfo.ID = gMaestraBal.GetComprobanteId(Row("UUID").ToString)
        Dim actualizacion As Boolean = (gMaestraInfo.ID > 0)

        With gMaestraInfo
            If Not String.IsNullOrWhiteSpace(Row("Cancelado").ToString) Then
                .Cancelado = CBool(Row("Cancelado"))
            End If
            If Not String.IsNullOrWhiteSpace(Row("PolizaGenerada").ToString) Then
                .PolizaGenerada = CBool(Row("PolizaGenerada"))
            End If
            If Not String.IsNullOrWhiteSpace(Row("FechaGeneracionPoliza").ToString) Then
                .FechaGeneracionPoliza = CDate(Row("FechaGeneracionPoliza"))
            End If
        End With

        ' Payroll comprobantes also copy ClaveNomina, TipoNomina, PeriodicidadPago and, when
        ' present, FechaPago from the grid row.
        If gMaestraInfo.Origen = "Recibos de Nómina" Then
            With gMaestraInfo
                .ClaveNomina = Row("ClaveNomina").ToString
                .TipoNomina = Row("TipoNomina").ToString
                If Not String.IsNullOrWhiteSpace(Row("FechaPago").ToString) Then .FechaPago = CDate(Row("FechaPago"))
                .PeriodicidadPago = Row("PeriodicidadPago").ToString
            End With

            Dim IdgMaestra As Integer = gMaestraSave(gMaestraInfo, gMaestraBal, Row)
            If IdgMaestra > 0 Then
                Row("ResultMessage") = "Importado ok" & If(actualizacion, " (Actualizado)", String.Empty)
                Row("IdgMaestra") = IdgMaestra
            End If
        ElseIf gMaestraInfo.TipoComprobante = "pago" Then
            ' Payment comprobantes are marked valid before saving; other types keep the IsValid
            ' set by CreategMaestraObject.
            gMaestraInfo.IsValid = True
            Dim IdgMaestra As Integer = gMaestraSave(gMaestraInfo, gMaestraBal, Row)
            If IdgMaestra > 0 Then
                Row("ResultMessage") = "Importado ok" & If(actualizacion, " (Actualizado)", String.Empty)
                Row("IdgMaestra") = IdgMaestra
            End If

        Else
            Dim IdgMaestra As Integer = gMaestraSave(gMaestraInfo, gMaestraBal, Row)
            If IdgMaestra > 0 Then
                Row("ResultMessage") = "Importado ok" & If(actualizacion, " (Actualizado)", String.Empty)
                Row("IdgMaestra") = IdgMaestra
            End If
        End If

    End Sub

    ''' <summary>
    ''' Creates a new BAL on every call and always uses the external ConnectionString, whatever
    ''' database the local save went to.
    ''' </summary>
    Private Sub ActualizarEstatusImportacionCliente(UUID As String, Estatus As String)
        Dim objExternalDBBAL As New CLS_InterfazSql_BAL()
        objExternalDBBAL.ConnectionString = ConnectionString
        objExternalDBBAL.UpdateExternalImportationStatus(ServerConfigInfo.TableName, BindingFieldsInfo, UUID, Estatus)
    End Sub

    ''' <summary>
    ''' Saves the comprobante, its observations and the clearing of old failures in one transaction
    ''' on the global connection at call time, which ImportComprobante may have pointed at an RFC's
    ''' database.
    ''' </summary>
    Private Function gMaestraSave(gMaestraInfo As CLS_gMaestraInfo, ByVal gMaestraBal As CLS_gMaestraBAL, ByVal Row As DataRow) As Integer
        Dim cmd As New CLS_SqlCommandWithTransaction(PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
        Try
            Dim IdgMaestra As Integer = gMaestraBal.Save(gMaestraInfo, CType(Nothing, String), cmd)

            Dim ObsBal As New CLS_gMaestraObservaciones_BAL
            Dim ObsInfo As New CLS_gMaestraObservaciones_Info()

            With ObsInfo
                ' The existing observations id for the UUID is read inside the same transaction,
                ' so the save updates that record when one exists.
                .Id = ObsBal.GetObservacionesId(gMaestraInfo.uuid, cmd)
                .UUID = gMaestraInfo.uuid

                .Observaciones1 = Row("Observaciones1").ToString
                .Observaciones2 = Row("Observaciones2").ToString
                .Observaciones3 = Row("Observaciones3").ToString
                .Observaciones4 = Row("Observaciones4").ToString
                .Observaciones5 = Row("Observaciones5").ToString
            End With

            ObsBal.Save(ObsInfo, cmd)
            If IdgMaestra > 0 Then
                Dim importFailBAL As New CLS_gImportFail_BAL()
                ' Earlier failure records for the UUID are removed only after a successful save
                ' and are committed together with it.
                importFailBAL.DeleteByUUID(gMaestraInfo.uuid, cmd)
            End If
            cmd.CommitTransaction()
            Return IdgMaestra
        Catch ex As Exception
            ' Nothing from this row is kept on error; the exception goes on to Import, which
            ' records its message.
            cmd.RollBackTransaction()
            Throw ex
        Finally
            If cmd IsNot Nothing Then cmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Reads "key=value" lines from LorvavexDebug.txt in the current working directory, and the
    ''' first matching key wins. A line that fails to convert is skipped. Returns Nothing when the
    ''' file or key is missing.
    ''' </summary>
    Public Function GetDebugOptionValue(DebugOption As String, ValueType As Type) As Object
        Try
            If File.Exists("LorvavexDebug.txt") Then
                Dim lines As String() = File.ReadAllLines("LorvavexDebug.txt")
                For i As Integer = 0 To lines.Length - 1
                    Try
                        ' Only the text between the first and second "=" is used as the value:
                        ' "GuardataWellarioSqlTop=500" gives "500", while "a=b=c" gives "b".
                        Dim parts As String() = lines(i).Split(New Char() {"="c})
                        If parts.Length > 1 Then
                            If parts(0).Trim = DebugOption.Trim Then
                                ' For example, "500" with Integer gives 500. A value such as "abc"
                                ' fails to convert, and the empty Catch moves on to the next line.
                                Return CTypeDynamic(parts(1).Trim, ValueType)
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

End Class
End Namespace
