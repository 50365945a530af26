' Handles a form that gathers XML documents into a grid of validated files and then imports them.
' They come from a chosen file, a chosen folder, or up to three configured folders, and the third
' case can first be fed from a database table. Load checks the company, checks the server
' configuration when GetXmlFromBD is set, loads the options, and then clicks Search. Search
' downloads pending XML into the import folder before scanning the folders with GetDirectoryFiles.
' Every handler shares the bEnableEvents flag as a guard against re-entry, and all of them fill
' the DataTable bound to ValidatedFilesGridControl. IsAutomatic hides the message boxes and makes
' the form close itself.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace Forms
Partial Public Class GuardataImportForm2
    Inherits MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Variables"
    Public Property SucursalParam As String
    ''' <summary>
    ''' Wait form for long steps; handlers close it in Finally only when IsSplashFormVisible,
    ''' because the dialog may be cancelled before it is shown.
    ''' </summary>
    Private WithEvents SplashScreenManager2 As DevExpress.XtraSplashScreen.SplashScreenManager
    ''' <summary>
    ''' When True, Load must get a True from VerifyServerConfig or it closes the form, and Search
    ''' may download XML from the server table before scanning folders.
    ''' </summary>
    Public Property GetXmlFromBD As Boolean
    ''' <summary>
    ''' Matched against each ServerConfig entry's Id and each BindingFields entry's ConfigId in
    ''' VerifyServerConfig.
    ''' </summary>
    Public Property ServerConfigId As Integer
    ''' <summary>
    ''' Set only by VerifyServerConfig, so DescargarXmlPorPaquetes can use it only after that check
    ''' has passed; Load runs the check first whenever GetXmlFromBD is set.
    ''' </summary>
    Private Property ConnectionStringEx As String
    ' 05/01/2021 PARA HACER EL PROCESO EN BACKGROUND
    Public Property IsAutomatic As Boolean
    ' ================================================================================
#End Region
#Region "Events"
    ''' <summary>
    ''' Loads the company first, then the server and import settings, and ends by running a search
    ''' so the grid is filled without a click.
    ''' </summary>
    Private Sub xSYSALIX110010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadCompanyConfig_()

        ' Both flags are cleared while loading so that handlers triggered by filling the controls,
        ' such as the branch lookup, return at once; Finally sets both back to True.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor

                ' IsMisatix is only ever set to True here, never cleared.
                If PROCNASA.GLOBAL.CONFIG.LicenseSerial.Contains("PACC-AR00-0000-000") Then
                    IsMisatix = True
                End If
                SetProgramMessage("Cargando módulo.")
                FormNameBarStaticItem.Caption = Name

                Try

                    ' ===================================================================================================
                    If GetXmlFromBD Then
                        ' A failed check returns from inside the Try, so Finally still restores
                        ' the flags and, in automatic mode, closes the form again.
                        If VerifyServerConfig() = False Then
                            Me.Close()
                            Exit Sub
                        End If
                    End If


                    ' ===================================================================================================
                    ' 08/02/2021
                    ' para la Multiempresas
                    ' ===================================================================================================
                    EmpresasProjectsConfig = DbImportConfigForm.CargarConfiguracionMultiempresa()
                    LoadImportOptions()

                    ' Must be True before PerformClick, because SearchBarButtonItem_ItemClick does
                    ' nothing while the flag is False.
                    bEnableEvents = True
                    SearchBarButtonItem.PerformClick()
                Catch ex As Exception
                    If Not IsAutomatic Then
                        MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Finally
                    bStart = True
                    bEnableEvents = True
                    SetProgramMessage("")
                    Cursor = Cursors.Default


                    ' Set only after the search above has run, so a non-automatic first search
                    ' downloads from the database only if the flag was already True; later Search
                    ' clicks download whenever GetXmlFromBD is set.
                    AllowFindXmlInDB = True
                    If IsAutomatic Then
                        Me.Close()
                        Me.Dispose()
                    End If


                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Imports one chosen file: it builds the grid row through ImportDocument, reads the addenda
    ''' and complement from that file, and passes everything to ImportComprobante.
    ''' </summary>
    Private Sub ImportXMLBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportXMLBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            SetProgramMessage("Iniciando proceso de importacion.")

            Try

                Dim gMaestraInfo As New Facturak.Entity.CLS_gMaestraInfo
                Dim GeneralConfigBAL As New Core.BusinessLayer.CLS_gMaestraBAL
                Dim GeneralConfigDAL As New Core.DataLayer.CLS_gMaestraDAL
                Dim CompaniaBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL

                ' Company data is read again on each import, not reused from Load.
                CompanyInfo = CompaniaBAL.GetCompaniaInfo()

                ' Each book dataset is opened with the condition "1 > 2", which no row can
                ' satisfy; clients and suppliers both use the book "eClient".
                ClientsDataset = New CLS_BookDataset("eClient", "1 > 2", Nothing, GeneralConfigBAL.ConnectionString)
                SuppliersDataset = New CLS_BookDataset("eClient", "1 > 2", Nothing, GeneralConfigBAL.ConnectionString)
                TrabajadorDataset = New CLS_BookDataset("eEmployee", "1 > 2", Nothing, GeneralConfigBAL.ConnectionString)
                ProductDataset = New CLS_BookDataset("eProduct", "1 > 2", Nothing, GeneralConfigBAL.ConnectionString)
                SupplierProductDataset = New CLS_BookDataset("eProductSupplier", "1 > 2", Nothing, GeneralConfigBAL.ConnectionString)
                TrabajadorProductDataset = New CLS_BookDataset("eProductTrabajador", "1 > 2", Nothing, GeneralConfigBAL.ConnectionString)
                ' -----------------------------------------------------------------------------------------------------------------------
                ' para el numero de orden
                ' -----------------------------------------------------------------------------------------------------------------------
                Dim AddendanumOrden As New Core.EntityObjects.CLS_AddendaNumOrden_Info
                ' 16/01/2020
                ' para el complemento vales de despensa
                ' -----------------------------------------------------------------------------------------------------------------------
                Dim ValesDespensaInfo As New Core.EntityObjects.Complementos.CLS_ValesDeDespensa_Info
                ' ======================================================================================================================
                Dim FilePath As String = MINETRA.WinForms.Common.Classes.CLS_FileAccess.PerformOpenFileDialog("Importacion de xml", "xml files (*.xml)|*.xml", ".xml")

                ' A cancelled dialog gives an empty path, and the handler then ends without
                ' touching the grid.
                If Not String.IsNullOrWhiteSpace(FilePath) Then
                    If MessageBox.Show("Desea Importar el archivo XML seleccionado ?" & vbNewLine & FilePath.Trim, "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) = Windows.Forms.DialogResult.Yes Then
                        SplashScreenManager2.ShowWaitForm()
                        SplashScreenManager2.SetWaitFormCaption("Obteniendo información")
                        SplashScreenManager2.SetWaitFormDescription("Validando xml...")

                        ' The grid gets a fresh table before ImportDocument runs, because
                        ' ImportDocument appends to whatever table is bound; the grid then shows
                        ' only this file.
                        m_DataSource = CreateSourceTable()
                        ValidatedFilesGridControl.DataSource = m_DataSource

                        Dim ErrorPath As String = ImportErrorPathButtonEdit.Text
                        Dim ProcessedPath As String = ImportProcesedPathButtonEdit.Text
                        ' Starts as Nothing and is passed ByRef through ImportDocument to
                        ' GetXmlFileInfo, so any log entry it holds afterwards comes from there.
                        Dim IoBitacoraInfo As Facturak.Entity.CLS_BitacoraInfo = Nothing
                        Dim iColumn As Integer = 1
                        Dim ComprobanteRow As DataRow

                        ComprobanteRow = ImportDocument(generalConfigInfo, FilePath, ErrorPath, IoBitacoraInfo)
                        ' 16/03/2021 para sacar el numero de orden y sacarlo del xml
                        ' -----------------------------------------------------------------------------------------------------------------------
                        If IsMisatix = True Then
                            ' metodo para las addendas
                            AddendanumOrden = GetAddendanumOrden(ComprobanteRow, AddendanumOrden)
                        End If
                        ' 16/01/2020
                        ' para el complemento vales de despensa
                        ValesDespensaInfo = GetComplementoValesDeDespensa(ComprobanteRow, ValesDespensaInfo)
                        ' ======================================================================================================================
                        ImportComprobante(ComprobanteRow, iColumn, IoBitacoraInfo, ProcessedPath, ErrorPath, AddendanumOrden, ValesDespensaInfo)
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
                SetProgramMessage("")

                ' The wait form is shown only after the user confirms, so it may not be open here.
                If SplashScreenManager2.IsSplashFormVisible Then
                    SplashScreenManager2.CloseWaitForm()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Imports every file of a folder chosen by the user; the grid is emptied before the folder is
    ''' asked for, so cancelling leaves the grid empty.
    ''' </summary>
    Private Sub DirectoryBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DirectoryBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try

                m_DataSource = CreateSourceTable()
                ValidatedFilesGridControl.DataSource = m_DataSource

                Dim folderPath As String = MINETRA.WinForms.Common.Classes.CLS_Directory.SelectPath()

                If Not String.IsNullOrEmpty(folderPath) Then
                    If MessageBox.Show("Desea Importar de la carpeta seleccionada ?" & vbNewLine & folderPath.Trim, "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) = Windows.Forms.DialogResult.Yes Then
                        ' Passes False as the second argument, where Search and the branch change
                        ' pass True.
                        GetDirectoryFiles(folderPath, False)
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
                ' This handler never shows the wait form itself, so a visible one comes from
                ' inside GetDirectoryFiles.
                If SplashScreenManager2.IsSplashFormVisible Then
                    SplashScreenManager2.CloseWaitForm()
                End If
            End Try
        End If
    End Sub

    Private Sub StartBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        If bEnableEvents Then
            bEnableEvents = False

            SetProgramMessage("Iniciando importacion al sistema.")

            Try
                ' CType of a Nothing DataSource yields Nothing, and reading Rows then throws; the
                ' Catch below reports that as a message.
                If CType(ValidatedFilesGridControl.DataSource, DataTable).Rows.Count > 0 Then
                    Dim ErrorPath As String = ImportErrorPathButtonEdit.Text
                    Dim ProcessedPath As String = ImportProcesedPathButtonEdit.Text
                    ' Unlike the single-file import, the log info starts here as a new object
                    ' rather than Nothing.
                    Dim IoBitacoraInfo As New Facturak.Entity.CLS_BitacoraInfo

                    SplashScreenManager2.ShowWaitForm()
                    SplashScreenManager2.SetWaitFormCaption("Importando al sistema.")

                    Dim iColumn As Integer = 1

                    For Each ComprobanteRow As DataRow In CType(ValidatedFilesGridControl.DataSource, DataTable).Rows
                    Next
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                SetProgramMessage("")
                If SplashScreenManager2.IsSplashFormVisible Then
                    SplashScreenManager2.CloseWaitForm()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Scans the configured import folders, downloading pending XML from the database first when
    ''' that is enabled.
    ''' </summary>
    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Try
                ' ====================================================================
                ' 06/12/2020
                'para buscar en la base de datos y descargar los xml todo eso se revisa y crea el xml

                ' solo se realizara una vez porque si no se pones 3 veces y se vuelve muy tardado
                If GetXmlFromBD AndAlso (IsAutomatic OrElse AllowFindXmlInDB) Then
                    DescargarXmlPorPaquetes()
                End If


                ' Each folder is skipped when blank, when it is missing on disk, or when its text
                ' equals a folder already scanned. For example, if Recibidas holds the same path
                ' as the import folder it is skipped, and Recibos is compared against both.
                If Not String.IsNullOrEmpty(ImportXmlPathButtonEdit.Text) Then
                    If IO.Directory.Exists(ImportXmlPathButtonEdit.Text) Then
                        GetDirectoryFiles(ImportXmlPathButtonEdit.Text, True)
                    End If
                End If

                If Not String.IsNullOrEmpty(ImportXMLRecibidasEdit.Text) Then
                    If ImportXMLRecibidasEdit.Text <> ImportXmlPathButtonEdit.Text Then
                        If IO.Directory.Exists(ImportXMLRecibidasEdit.Text) Then
                            GetDirectoryFiles(ImportXMLRecibidasEdit.Text, True)
                        End If
                    End If
                End If

                If Not String.IsNullOrEmpty(ImportXMLRecibosEdit.Text) Then
                    If ImportXMLRecibosEdit.Text <> ImportXmlPathButtonEdit.Text AndAlso ImportXMLRecibosEdit.Text <> ImportXMLRecibidasEdit.Text Then
                        If IO.Directory.Exists(ImportXMLRecibosEdit.Text) Then
                            GetDirectoryFiles(ImportXMLRecibosEdit.Text, True)
                        End If
                    End If
                End If

            Catch ex As Exception
                ' In automatic mode an error ends the search silently, and Finally still closes
                ' the form.
                If Not IsAutomatic Then
                    MessageBox.Show(String.Format("SearchBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Finally

                bEnableEvents = True
                ' An automatic run therefore performs exactly one search per form.
                If IsAutomatic Then
                    Me.Close()
                    Me.Dispose()
                End If
            End Try

        End If
    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        ValidatedFilesGridControl.ShowPrintPreview()
    End Sub

    Private Sub ExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExcelBarButtonItem.ItemClick
        ' Exports what the grid shows, so the exported rows are the same ones as in the preview.
        MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(ValidatedFilesGridControl)
    End Sub

    ''' <summary>
    ''' Colours with a Salmon to SeaShell gradient each data row whose IsValid text is "2"; negative
    ''' row handles, which DevExpress uses for non-data rows such as group rows, are ignored.
    ''' </summary>
    Private Sub RowStryle(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles ValidateFiles1GridView.RowStyle
        If Not IsAutomatic Then

            Try
                If e.RowHandle >= 0 Then
                    If Not IsDBNull(ValidateFiles1GridView.GetRowCellValue(e.RowHandle, ValidateFiles1GridView.Columns("IsValid"))) Then
                        ' The cell value is converted implicitly to String, which works because
                        ' every column of CreateSourceTable is untyped and holds text.
                        Dim sIsValid As String = ValidateFiles1GridView.GetRowCellValue(e.RowHandle, ValidateFiles1GridView.Columns("IsValid"))


                        If Not String.IsNullOrEmpty(sIsValid) Then
                            If sIsValid = "2" Then 'Sin Conexion a Internet
                                e.Appearance.BackColor = Color.Salmon
                                e.Appearance.BackColor2 = Color.SeaShell
                            End If
                        End If

                    End If

                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try


        End If
    End Sub

    ''' <summary>
    ''' One handler serves the processed, import and error path editors; sender is the editor whose
    ''' button was pressed, so the chosen folder goes only to that field.
    ''' </summary>
    Private Sub ImportXmlPathButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ImportProcesedPathButtonEdit.ButtonClick, ImportXmlPathButtonEdit.ButtonClick, ImportErrorPathButtonEdit.ButtonClick
        Try
            If FolderBrowserDialog1.ShowDialog() = DialogResult.OK AndAlso Not String.IsNullOrEmpty(FolderBrowserDialog1.SelectedPath) Then
                Dim TheSender As DevExpress.XtraEditors.ButtonEdit = TryCast(sender, DevExpress.XtraEditors.ButtonEdit)
                TheSender.Text = FolderBrowserDialog1.SelectedPath
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Switches the import to a branch. It looks up the branch row for the selected id, takes its
    ''' ImportFilePath as the import folder, empties the grid and rescans that folder.
    ''' </summary>
    Private Sub SucursalLookUpEdit_EditValueChanged(sender As Object, e As EventArgs) Handles SucursalLookUpEdit.EditValueChanged

        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Cargamos la configuración de la sucursal a importar...")

                ' A Nothing or non-numeric selection only shows a message; the grid and import
                ' path stay as they were.
                If SucursalLookUpEdit.EditValue IsNot Nothing AndAlso IsNumeric(SucursalLookUpEdit.EditValue) Then
                    Dim SucursalId As Integer = CInt(SucursalLookUpEdit.EditValue)
                    Dim SucursalDt As DataTable = SucursalLookUpEdit.Properties.DataSource

                    If SucursalDt IsNot Nothing AndAlso SucursalDt.Rows.Count > 0 Then
                        If Not SucursalDt.Columns.Contains("ImportFilePath") Then
                            MessageBox.Show("Esta opcion no funcionará correctamente si no crea y configura el campo [ImportFilePath] del book [aud_sucursal]")
                            ' Exit Sub inside the Try still runs Finally, so the message and the
                            ' flags are reset.
                            Exit Sub
                        End If

                        ' With SucursalId 3 the filter is "NUM_DOC = 3"; only the first match is
                        ' used.
                        Dim dr() As DataRow = SucursalDt.Select(String.Format("NUM_DOC = {0}", SucursalId), "", DataViewRowState.CurrentRows)
                        If dr IsNot Nothing AndAlso dr.Length > 0 Then
                            ImportXmlPathButtonEdit.EditValue = dr(0).Item("ImportFilePath").ToString

                            ' -- refrescamos el datasource
                            Dim dt As DataTable = CType(ValidatedFilesGridControl.DataSource, DataTable)
                            ' Clears the grid's table, which throws if no table has been bound
                            ' yet; the Catch shows that error.
                            dt.Clear()
                            ' Rows added to the table from now on take this branch id in Sucursal
                            ' unless they set it themselves.
                            dt.Columns("Sucursal").DefaultValue = SucursalId

                            GetDirectoryFiles(ImportXmlPathButtonEdit.EditValue, True)
                        End If

                    End If
                Else
                    MessageBox.Show("Debe seleccionar una sucursal válida del combo.")
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

#End Region
#Region "Funtions"
    ''' <summary>
    ''' Builds the grid's table from 30 untyped, hence String, columns, so every value in it is
    ''' compared as text, such as IsValid against "2".
    ''' </summary>
    Private Function CreateSourceTable() As DataTable
        Dim ValidatedFilesDataTable As New DataTable()

        Dim ColumnNames() As String = {"FechaFacturacion", "FechaTimbrado", "IsValid", "Origen", "uuid", "Serie", "RFCEmisor", "RFCReceptor", "RazonSocialEmisor", _
                                       "RazonSocialReceptor", "Subtotal", "FullFileName", "Iva", "Total", "XML", "Folio", "TipoComprobante", "ResultMessage", _
                                       "FileName", "IdBitacora", "Anio", "Mes", "Moneda", "TipoCambio", "Sucursal", "Version", _
                                       "FormaDePago", "MetodoDePago", "IdgMaestra", "Cancelado"}

        ' Column names are unique here; DocumentOf reads "uuid" as "UUID", which
        ' DataColumnCollection resolves without regard to case.
        For Each sColumnName As String In ColumnNames
            Dim Column As New DataColumn(sColumnName)
            ValidatedFilesDataTable.Columns.Add(Column)
        Next

        Return ValidatedFilesDataTable
    End Function

    ''' <summary>
    ''' Reads one XML file into a new row of the grid's table through GetXmlFileInfo, adds that row
    ''' to the grid, and returns it. The grid's DataSource must already be a DataTable.
    ''' </summary>
    Public Function ImportDocument(ByVal GeneralConfigInfo As Facturak.Entity.CLS_GeneralConfigInfo, ByVal FilePath As String, ByVal ErrorPath As String,
                                   ByRef BitacoraInfo As Facturak.Entity.CLS_BitacoraInfo) As DataRow

        Dim ComprobanteRow As DataRow
        Dim IoXMLBAL As New Core.BusinessLayer.CLS_IoXMLBAL

        ComprobanteRow = IoXMLBAL.GetXmlFileInfo(GeneralConfigInfo.TipoFecha, FilePath, ErrorPath, ValidatedFilesGridControl.DataSource, BitacoraInfo, False)
        CType(ValidatedFilesGridControl.DataSource, DataTable).Rows.Add(ComprobanteRow)
        ' Read from the same CLS_IoXMLBAL instance right after GetXmlFileInfo, so it reflects the
        ' file just read.
        ComplementoComercioExterior = IoXMLBAL.ComplementoComercioExteriorInfoFile

        ' Lets the grid repaint, which matters when many files are read in a row.
        System.Windows.Forms.Application.DoEvents()

        Return ComprobanteRow
    End Function
#Region "Company and database download"
    ''' <summary>
    ''' The company the documents are imported for; without its data the user is told to configure
    ''' it and the form closes.
    ''' </summary>
    Private Sub LoadCompanyConfig_()
        ' Replaces CompanyInfo on every call, so a missing company clears it.
        CompanyInfo = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL().GetCompaniaInfo()
        If CompanyInfo Is Nothing Then
            If Not IsAutomatic Then MessageBox.Show("Configure los datos de la compañia antes de continuar.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The server ServerConfigId and its column bindings, as DbImportConfigForm keeps them in its
    ''' file; False, with the reason, when either is missing.
    ''' </summary>
    Private Function VerifyServerConfig() As Boolean
        Dim Config As CLS_ExternalTable_Info = Nothing
        ' A missing file leaves Config as Nothing, and the check below then fails.
        If IO.File.Exists(DbImportConfigForm.FileConfigName) Then Config = CLS_ExternalTable_Info.LoadFromFile(DbImportConfigForm.FileConfigName)
        If Config IsNot Nothing AndAlso Config.ServerConfig IsNot Nothing AndAlso Config.BindingFields IsNot Nothing Then
            ' List.Find returns the first match or Nothing, so duplicate ids use the first entry
            ' and a missing id fails the check.
            ServerConfigInfo = Config.ServerConfig.Find(Function(s) s.Id = ServerConfigId)
            BindingFieldsInfo = Config.BindingFields.Find(Function(b) b.ConfigId = ServerConfigId)
        End If
        If ServerConfigInfo Is Nothing OrElse BindingFieldsInfo Is Nothing Then
            If Not IsAutomatic Then MessageBox.Show(String.Format("No se encontró la configuración del servidor {0}.", ServerConfigId), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If
        ' Built only after both parts are found, from the server, user, password and database name
        ' of the matched entry.
        ConnectionStringEx = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(ServerConfigInfo.Server, ServerConfigInfo.UserName, ServerConfigInfo.Password, ServerConfigInfo.DataBaseName)
        Return True
    End Function

    ''' <summary>
    ''' Writes the XML of the server table's rows not yet processed, a thousand at a time, into the
    ''' import folder that the search then imports, and marks those rows processed ("1").
    ''' </summary>
    Private Sub DescargarXmlPorPaquetes()
        ' Maps a logical field name to its server column through the bindings; a name with no
        ' binding makes Find return Nothing, so reading BindingFieldName throws.
        Dim Binding = Function(Name As String) BindingFieldsInfo.Field.Find(Function(f) f.FieldName = Name).BindingFieldName
        Dim XMLAccess As New Core.BusinessLayer.CLS_InterfazSql_BAL
        ' NULL and 0 both count as not processed. If "Procesado" is bound to column P, the filter
        ' is "ISNULL(P, 0) = 0".
        Dim Filter As String = String.Format("ISNULL({0}, 0) = 0", Binding("Procesado"))
        Dim Pending As Integer = XMLAccess.GetTotalCFDI(ServerConfigInfo.TableName, Filter, ConnectionStringEx)
        ' CreateDirectory does nothing when the folder already exists and also creates missing
        ' parent folders.
        IO.Directory.CreateDirectory(ImportXmlPathButtonEdit.Text)
        Do While Pending > 0
            ' Each pass reads from offset 0 with a count of 1000, because rows marked "1" after
            ' the previous pass no longer match the filter.
            Dim Rows As DataTable = XMLAccess.GetXMLCFDIByRange(ServerConfigInfo.TableName, 0, 1000, String.Format("{0}, {1}", Binding("XML"), Binding("XMLName")), Filter, Binding("Fecha"), ConnectionStringEx)
            ' Ends early when the server returns no rows even though Pending is above zero, so the
            ' loop cannot spin forever.
            If Rows Is Nothing OrElse Rows.Rows.Count = 0 Then Exit Do
            Dim Written As New List(Of String)
            For Each Row As DataRow In Rows.Rows
                Dim Name As String = CStr(Row(Binding("XMLName")))
                ' GetFileName removes any folder part of the stored name so every file lands in
                ' the import folder; rows with the same name overwrite each other.
                IO.File.WriteAllText(IO.Path.Combine(ImportXmlPathButtonEdit.Text, IO.Path.GetFileName(Name)), CStr(Row(Binding("XML"))))
                Written.Add(Name)
            Next
            ' Rows are marked by XMLName, so rows sharing a name are marked together.
            XMLAccess.UpdateStatuImport(ServerConfigInfo.TableName, Written, Binding("Procesado"), Binding("XMLName"), "1", ConnectionStringEx)
            ' With 2500 pending, the passes read 1000, 1000 and 500, and Pending reaches 0.
            Pending -= Rows.Rows.Count
        Loop
    End Sub

    ''' <summary>
    ''' The order-number addenda and the food-voucher complement of the file of a row of the grid,
    ''' read from its XML as BulkXmlImportForm reads them from a document.
    ''' </summary>
    Private Function GetAddendanumOrden(ByVal Row As DataRow, ByVal AddendaNumOrden As Core.EntityObjects.CLS_AddendaNumOrden_Info) As Core.EntityObjects.CLS_AddendaNumOrden_Info
        ' The incoming AddendaNumOrden is handed on to BulkXmlImportForm.GetAddendaNumOrden
        ' together with the document built from the row.
        Return BulkXmlImportForm.GetAddendaNumOrden(DocumentOf(Row), AddendaNumOrden)
    End Function

    Private Function GetComplementoValesDeDespensa(ByVal Row As DataRow, ByVal ValesDeDespensa As Core.EntityObjects.Complementos.CLS_ValesDeDespensa_Info) As Core.EntityObjects.Complementos.CLS_ValesDeDespensa_Info
        Return BulkXmlImportForm.GetComplementoValesDeDespensa(DocumentOf(Row))
    End Function

    ''' <summary>
    ''' Builds a document holding only the XML text and uuid, reading the file at FullFileName when
    ''' called; the file must still be there, and ImportXML calls this before ImportComprobante.
    ''' </summary>
    Private Shared Function DocumentOf(ByVal Row As DataRow) As Facturak.Entity.CLS_gMaestraInfo
        Return New Facturak.Entity.CLS_gMaestraInfo With {.XML = IO.File.ReadAllText(CStr(Row("FullFileName"))), .uuid = CStr(Row("UUID"))}
    End Function
#End Region
#End Region
End Class
End Namespace
